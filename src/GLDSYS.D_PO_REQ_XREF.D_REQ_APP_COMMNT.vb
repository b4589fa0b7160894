Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS

    Partial Public Structure D_PO_REQ_XREF
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Fields are laid out in declaration order, one byte per Char under the default ANSI
        ''' marshalling, so reordering or resizing a field moves every later field in the file
        ''' record. Total: 2+2+6+2+2+6+2+2+4+4+4+8+4 = 48 bytes.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend PrxPoRefDist() As Char              ' Po reference district {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend PrxPoRefYear() As Char              ' Po reference year {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend PrxPoNo() As Char                   ' Po number {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend PrxPrRefDist() As Char              ' Req reference district {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend PrxPrRefYear() As Char              ' Req reference year {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend PrxPrNo() As Char                   ' Req number {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend PrxZero() As Char                   ' Fill {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend PrxStatus() As Char                 ' Active status {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PrxDate() As Char                   ' Doc date (MMYY) {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PrxAuditDate() As Char              ' Audit date {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PrxAuditId() As Char                ' Audit id {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PrxAuditSource() As Char            ' Audit source {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PrxAuditTime() As Char              ' Audit time {All Files}

            Friend Function AsString() As String
                '******************************************************************************
                '* Method:      HPStruct.AsString (Private)
                '*
                '* Description: Copies the HP structure into string for writing.
                '*
                '* Parameters:  none
                '*
                '* Returns:     string as sized for the data file
                '******************************************************************************

                Try
                    ' SizeOf is fixed by the SizeConst attributes, not by the current array
                    ' contents.
                    Dim arraysize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(arraysize)
                    ' Each Char is narrowed to one byte here, which is why the buffer holds
                    ' exactly SizeOf bytes.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, arraysize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' Each byte becomes one character, so a 48-byte HP record yields a
                    ' 48-character string.
                    Return ByteArrayToString(arr)

                Catch ex As Exception

                    ' MsgBox blocks until the user dismisses it, and only then is the exception
                    ' rethrown. The original exception is not attached as InnerException; only its
                    ' message and stack trace text are carried.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  " & _
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  " & _
                                                   "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' This is an instance method, but it uses Me only for its size and type. No instance
            ''' data is read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                '******************************************************************************
                '* Method:      HPStruct.FromString (Private)
                '*
                '* Description: Creates the HP structure from the random access file buffer.
                '*
                '* Parameters:  str (String) - record buffer
                '*
                '* Returns:     HPStruct filled with string
                '******************************************************************************

                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character plus a trailing null,
                    ' matching the one-byte-per-char layout the fields are marshalled with.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads SizeOf bytes from the buffer, so a shorter str is first
                    ' padded with spaces to the record length and the read stays within the copied
                    ' data. Characters beyond the record length are ignored.
                    Dim t As HPStruct = Marshal.PtrToStructure(ptr, Me.GetType())
                    Marshal.FreeHGlobal(ptr)

                    ' The result is a new value and Me is left unchanged, so callers must use the
                    ' returned structure.
                    Return t

                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  " & _
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  " & _
                                                   "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                '******************************************************************************
                '* Method:      ByteArrayToString (Private)
                '*
                '* Description: Copies the byte array into a string (probably inefficiently).
                '*
                '* Parameters:  byteArray (Byte) - sized through SizeOf() of structure
                '*
                '* Returns:     string
                '******************************************************************************

                Try

                    Dim llength As Integer = Marshal.SizeOf(sHPInt)

                    ' With no bytes, this returns a record-length string of spaces, with the
                    ' length taken from sHPInt.
                    If byteArray Is Nothing Then

                        Return New String(Space(1), llength)

                    Else

                        Dim RetString As New System.Text.StringBuilder

                        For Each b As Byte In byteArray
                            ' Bytes 0 to 127 map straight to ASCII. Higher bytes are decoded
                            ' through the system ANSI code page, so non-ASCII content depends on
                            ' that setting.
                            RetString.Append(Chr(b))
                        Next

                        Return RetString.ToString

                    End If

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  " & _
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  " & _
                                                   "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                '******************************************************************************
                '* Method:      StringToByteArray (Private)
                '*
                '* Description: Copies a string into a byte array
                '*
                '* Parameters:  str (String) - string to copy
                '*
                '* Returns:     byte array
                '******************************************************************************

                Try

                    ' UTF-16 gives two bytes per character, so a 48-character record becomes 96
                    ' bytes. That is not the inverse of ByteArrayToString, which uses one
                    ' character per byte.
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)

                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_PO_REQ_XREF.  " & _
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_PO_REQ_XREF.  " & _
                                                   "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

        End Structure

        ''' <summary>
        ''' This layout has wider district, year, date and audit fields and no requisition or fill
        ''' fields. It is not interchangeable with HPStruct. Total: 3+4+6+2+8+8+8+8+8 = 55 bytes.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> Friend PrxPoRefDist() As Char              ' Po reference district {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend PrxPoRefYear() As Char              ' Po reference year {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> Friend PrxPoNo() As Char                   ' Po number {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend PrxStatus() As Char                 ' Active status {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PrxDate() As Char                   ' Doc month/day (YYMMDD) {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PrxAuditDate() As Char              ' Audit date {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PrxAuditId() As Char                ' Audit id {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PrxAuditSource() As Char            ' Audit source {All Files}
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend PrxAuditTime() As Char              ' Audit time {All Files}


            Friend Function AsString() As String
                '******************************************************************************
                '* Method:      QDBIStruct.AsString (Private)
                '*
                '* Description: Copies the QDBI structure into string for writing.
                '*
                '* Parameters:  none
                '*
                '* Returns:     string as sized for the data file
                '******************************************************************************

                Try
                    Dim arraysize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(arraysize)
                    ' Each Char is narrowed to one byte, so the 55-byte buffer is filled exactly.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, arraysize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(arr)

                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  " & _
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  " & _
                                                   "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                '******************************************************************************
                '* Method:      QDBIStruct.FromString (Private)
                '*
                '* Description: Creates the QDBI structure from the random access file buffer.
                '*
                '* Parameters:  str (String) - record buffer
                '*
                '* Returns:     QDBIStruct filled with string
                '******************************************************************************

                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' A shorter string is padded with spaces to 55 characters, because PtrToStructure
                    ' reads that many bytes.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim t As QDBIStruct = Marshal.PtrToStructure(ptr, Me.GetType())
                    Marshal.FreeHGlobal(ptr)

                    ' A new value is returned and Me is unchanged.
                    Return t

                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  " & _
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  " & _
                                                   "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                '******************************************************************************
                '* Method:      ByteArrayToString (Private)
                '*
                '* Description: Copies the byte array into a string (probably inefficiently).
                '*
                '* Parameters:  byteArray (Byte) - sized through SizeOf() of structure
                '*
                '* Returns:     string
                '******************************************************************************

                Try

                    Dim llength As Integer = Marshal.SizeOf(sQDBIInt)

                    ' With no bytes, this returns a record-length string of spaces, with the
                    ' length taken from sQDBIInt.
                    If byteArray Is Nothing Then

                        Return New String(Space(1), llength)

                    Else

                        Dim RetString As New System.Text.StringBuilder

                        For Each b As Byte In byteArray
                            ' Bytes above 127 are decoded through the system ANSI code page.
                            RetString.Append(Chr(b))
                        Next

                        Return RetString.ToString

                    End If

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  " & _
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PO_REQ_XREF.  " & _
                                                   "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                '******************************************************************************
                '* Method:      StringToByteArray (Private)
                '*
                '* Description: Copies a string into a byte array
                '*
                '* Parameters:  str (String) - string to copy
                '*
                '* Returns:     byte array
                '******************************************************************************

                Try

                    ' UTF-16 gives two bytes per character, which does not match the
                    ' one-byte-per-char record layout.
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)

                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_PO_REQ_XREF.  " & _
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_PO_REQ_XREF.  " & _
                                                   "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

        End Structure

    End Structure
    Partial Public Structure D_REQ_APP_COMMNT
        Implements TELTANORNetBase.IMasterfileRetriever
        Public Tag As Object
        ''' <summary>
        ''' Copying this structure copies the reference, so every copy shares one dictionary.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean                  ' because this is a structure, and it can't initialize the private void new, I added this

        ' member variable descriptions from datadictionary.xls
        Public RqamDiNo As String                  ' 'district code__
        Public RqamYrNo As String                  ' 'year code____
        Public RqamPrNo As String                  ' 'req no_______
        Public RqamZero As String                  ' 'zero____________
        Public RqamSeries As String                  ' 'series__________
        Public RqamSeq As String                  ' 'sequence________
        Public RqamSuffix As String                  ' 'suffix__________
        Public RqamComSeq As String                  ' 'comment seq_____
        Public RqamComment As String                  ' 'comment_________
        Public RqamAuditDate As Date          ' 'audit date
        Public RqamAuditTime As Integer         ' 'audit time
        Public RqamAuditId As String                  ' 'audit id

        '+++Start Custom Code Block[ClassLevel][D_REQ_APP_COMMNT][d_req_app_commnt]+++


        '+++End Custom Code Block[ClassLevel][D_REQ_APP_COMMNT][d_req_app_commnt]+++

        Public Sub New(ByVal dummy As String)
            ' The dummy argument is ignored. A Structure cannot declare a parameterless Sub New,
            ' so this constructor is what sets Tag and ExtraData. A default-constructed value
            ' leaves both as Nothing.
            Tag = New Object

            ' Init collection
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' These instances are used here only to measure the layouts with Marshal.SizeOf. Their
        ''' field contents never matter.
        ''' </summary>
        Private Shared sHPInt As New HPStruct


        Private Shared sQDBIInt As New QDBIStruct

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' After trimming and upper-casing, only "QDBI" selects the QDBI layout. Any other
            ' value, including Nothing or an empty string, returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception

                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  " & _
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  " & _
                                                   "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            Else
                Try
                    ' The error text for this branch names it MPE, but it measures the HP layout.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception

                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  " & _
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  " & _
                                                   "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End If
        End Function

        '+++Start Custom Code Block[Real][None][d_req_app_commnt]+++


        '+++End Custom Code Block[Real][None][d_req_app_commnt]+++

    End Structure
End Class
