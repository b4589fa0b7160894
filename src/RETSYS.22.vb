Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
Imports System.Runtime.InteropServices
Partial Public Class RETSYS


    Partial Public Structure D_PERS_SC_USE_TY
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Serializes the structure into its fixed-width HP record by marshaling it to
            ''' unmanaged memory and reading the bytes back one character per byte.
            ''' </summary>
            Friend Function AsString() As String
                '*******************************************************************************
                '**Function:	AsString
                '**
                '**Description:	Serializes the structure information to and HP String to be
                '**             place d on the stream
                '**External:	
                '**Prameters:	
                '**Returns:	
                '**
                '*******************************************************************************
                Try
                    'create a new buffer of the appropriate size
                    'copy the memory from the structure to the byte array
                    'convert the byte array to an ascii string
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    ' Each Char array is written as SizeConst single bytes at its sequential
                    ' offset.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The byte array is exactly Marshal.SizeOf(Me) long, and each byte becomes one
                    ' character, so the string is as wide as the fixed-width record.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' MsgBox is modal, so the exception below is raised only after the user
                    ' dismisses the dialog. The new ApplicationException carries the original
                    ' message and stack trace as text but does not set InnerException.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new HPStruct from an HP-formatted record string. A shorter input is first
            ''' padded with spaces to one full record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                '*******************************************************************************
                '**Function:	FromString
                '**
                '**Description: Loads the structure information from an Hewlett Packard
                '**             formatted string.
                '**
                '**External:	
                '**Prameters:	
                '**Returns:	
                '**
                '*******************************************************************************
                Try
                    'convert the passed string to a byte array
                    'copy and convert the byte array to the Structure
                    Dim len As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi encodes with the system ANSI code page, one byte per
                    ' character, and adds a terminating null. The buffer is unmanaged and has to
                    ' be released with FreeHGlobal.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
                    ' PtrToStructure reads Marshal.SizeOf(Me) bytes from ptr no matter how long
                    ' str is, so str must supply at least that many characters for every field to
                    ' come from the input. Me is left unchanged; callers must use the returned
                    ' value.
                    Dim ret As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                '*******************************************************************************
                '**Function:	ByteArray
                '**
                '**Description: Copies byte by byte a byte array into a string.
                '**
                '**External:	
                '**Prameters:	
                '**Returns:	
                '**
                '*******************************************************************************
                Try
                    Dim numBytes As Integer = System.Runtime.InteropServices.Marshal.SizeOf(D_PERS_SC_USE_TY.sHPInt)
                    ' A missing array still yields a fixed-width record: one space per byte of the
                    ' shared HP layout.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), numBytes)
                    Dim retString As String = ""
                    For Each ByteCode As Byte In byteArray
                        ' Chr maps bytes above 127 through the current ANSI code page. This
                        ' matches the encoding StringToHGlobalAnsi uses in FromString, so a record
                        ' can round-trip through AsString and FromString byte for byte.
                        retString &= Chr(ByteCode).ToString
                    Next
                    Return retString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                '*******************************************************************************
                '**Function:	StringToByteArray
                '**
                '**Description: Loads the structure information from an Hewlett Packard
                '**             formatted string.
                '**
                '**External:	
                '**Prameters:	
                '**Returns:	
                '**
                '*******************************************************************************
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    ' UnicodeEncoding is UTF-16, two bytes per character. The output is twice the
                    ' string length and does not match the one-byte-per-character layout that
                    ' AsString and FromString use.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' With no StructLayout attribute, a VB Structure marshals its fields sequentially, so
        ''' field order here is the record layout. Reordering, resizing or inserting a field shifts
        ''' every later column. At one byte per character the record is 3 + 4 + 10 x 1 + 3 x 8 = 41
        ''' characters.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' SizeConst fixes the field width in the marshaled record regardless of the managed
            ''' array's length.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend PscuDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend PscuType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PscuAccessFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PscuMiscFlag02() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PscuMiscFlag03() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PscuMiscFlag04() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PscuMiscFlag05() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PscuMiscFlag06() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PscuMiscFlag07() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PscuMiscFlag08() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PscuMiscFlag09() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend PscuMiscFlag10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend PscuAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend PscuAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend PscuAuditTime() As Char

            ''' <summary>
            ''' Serializes the structure into its fixed-width QDBI record, one character per
            ''' marshaled byte.
            ''' </summary>
            Friend Function AsString() As String
                '*******************************************************************************
                '**Function:	AsString
                '**
                '**Description:	Serializes the internal data from the structure to a QDBI String 
                '**             suitable for transmission or immediate reloading via FromString()
                '**
                '**External:	
                '**Prameters:	
                '**Returns:	
                '**
                '*******************************************************************************
                Try
                    'create a new buffer of the appropriate size
                    'copy the memory from the structure to the byte array
                    'convert the byte array to an ascii string
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new QDBIStruct from a QDBI-formatted record string. A shorter input is
            ''' first padded with spaces to one full record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                '*******************************************************************************
                '**Function:	FromString
                '**
                '**Description: Loads the structure information from a QDBI formatted string.
                '**
                '**External:	
                '**Prameters:	
                '**Returns:	
                '**
                '*******************************************************************************
                Try
                    'convert the passed string to a byte array
                    'copy and convert the byte array to the Structure
                    Dim len As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
                    ' The same length rule as the HP FromString applies. A shorter str is padded
                    ' to Marshal.SizeOf(Me) characters, and the result is returned rather
                    ' than written into Me.
                    Dim ret As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                '*******************************************************************************
                '**Function:	ByteArray
                '**
                '**Description: Copies byte by byte a byte array into a string.
                '**
                '**External:	
                '**Prameters:	
                '**Returns:	
                '**
                '*******************************************************************************
                Try
                    Dim numBytes As Integer = System.Runtime.InteropServices.Marshal.SizeOf(D_PERS_SC_USE_TY.sQDBIInt)
                    ' A missing array still yields a fixed-width record: one space per byte of the
                    ' shared QDBI layout.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), numBytes)
                    Dim retString As String = ""
                    For Each ByteCode As Byte In byteArray
                        retString &= Chr(ByteCode).ToString
                    Next
                    Return retString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                '*******************************************************************************
                '**Function:	StringToByteArray
                '**
                '**Description: Loads the structure information from an Hewlett Packard
                '**             formatted string.
                '**
                '**External:	
                '**Prameters:	
                '**Returns:	
                '**
                '*******************************************************************************
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure

    ''' <summary>
    '''     Layout for the Personnel Transaction database.
    ''' </summary>
    ''' 
    Partial Public Structure D_PERS_TRANS
        Implements IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DptSsn0 As String
        Public DptSsn As String
        Public DptSsn02 As String
        Public DptSsn2 As String
        Public DptRepYear As String
        Public DptRepMonth As String
        Public DptWrNo As String
        Public DptWrNo2 As String
        Public DptDiNo As String
        ''' <summary>
        ''' Integer, Double and Date members hold parsed values. Their record widths come from the
        ''' HPStruct and QDBIStruct layouts, not from these declarations.
        ''' </summary>
        Public DptSeqNo As Integer
        Public DptStatus As String
        Public DptPersCoverageCode As String
        Public DptServMonth As String

        Public DptServYear As String
        Public DptRetPayCode As String
        Public DptRetBaseSalary As Double
        Public DptRetGross As Double
        Public DptRetRate As Double
        Public DptUnits As Double
        Public DptRetContCode As String
        Public DptRetContAmt As Double
        Public DptSurvBen As Double
        Public DptBoContCode As String
        Public DptBoContAmt As Double
        Public DptWorkSched As String
        Public DptAuditId As String
        Public DptAuditDate As Date
        Public DptAuditTime As Integer
        Public DptExtValidFlag As String
        Public DptServBegDate As Date
        Public DptServEndDate As Date
        Public DptPuContAmt As Double
        Public DptScType As String
        Public DptScCat As String
        Public DptMiscFlags As String
        Public DptApptId As String

        ' these are different based on the OS Version: MPE - HPStruct; 3000 - QDBIStruct
        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' These shared instances are used only for their layout. Marshal.SizeOf depends on the
        ''' structure type, not on the field contents, so one instance serves every record.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is ignored. A VB Structure cannot declare a parameterless constructor, so
        ''' this overload is the way to get Tag and ExtraData allocated. A value created with Dim or
        ''' New D_PERS_TRANS() leaves both Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Generic.Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' Only "QDBI", after Trim and UCase, selects the QDBI layout. Any other
            ' value, including Nothing or an empty string, returns the HP (MPE) size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then   '3000
                Try
                    ' The value returned is the marshaled byte width of one record, which can
                    ' differ from the managed size of the structure.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else                                'MPE
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

    End Structure

End Class
