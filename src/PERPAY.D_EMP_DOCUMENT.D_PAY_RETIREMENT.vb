' Converts fixed-width text records to and from marshalable structures, and declares the in-memory
' record D_PAY_RETIREMENT. QDBIStruct and HPStruct each turn a padded string into a structure by
' copying it as ANSI bytes into unmanaged memory and letting the marshaler split it into
' fixed-length character fields. QDBIStruct.AsString runs the same path backwards, producing one
' character per byte. The shared sQDBIInt and sHPInt values supply the record width used for
' Nothing input and by GetSize. Each method reports a failure in a message box and then throws an
' ApplicationException that carries the original message and stack trace as text.
Imports System.Runtime.InteropServices
Imports System.Text
Partial Public Class PERPAY

    Partial Public Structure D_EMP_DOCUMENT
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width record layout in which each ByValArray field takes exactly SizeConst
        ''' characters, marshaled one byte each. The whole record is therefore 172 bytes: EdoDiSsn
        ''' sits at offsets 0-2, EdoSsn at 3-11, EdoComment at 78-137 and EdoAuditTime at 164-171.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend EdoDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend EdoSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend EdoR20Type() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend EdoEffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend EdoDocumentLoc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend EdoComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend EdoMiscFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend EdoAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend EdoAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend EdoAuditTime() As Char

            ''' <summary>
            ''' Copies the structure into unmanaged memory, then into a byte array of the record
            ''' width, and maps each byte to one character. The result is as long as the record, 172
            ''' characters, which is the same text shape that FromString accepts.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    Dim intStructSize As Integer
                    Dim bytStr() As Byte
                    Dim ptrStruct As IntPtr
                    Dim str As String

                    'get the size of the structure
                    intStructSize = Marshal.SizeOf(Me)
                    'create a new Byte array to hold the structure
                    ReDim bytStr(Marshal.SizeOf(Me) - 1)
                    'Allocate HGlobal memory
                    ptrStruct = Marshal.AllocHGlobal(intStructSize)
                    'Call Marshal.StructureToPtr, which will copy the Structure into System memory (via the pointer)
                    Try
                        ' The marshaler writes each char array into its fixed slot as ANSI bytes.
                        ' The buffer is released in Finally, so unmanaged memory is returned even
                        ' when StructureToPtr or Copy throws.
                        Marshal.StructureToPtr(Me, ptrStruct, True)
                        'Call Marshal.Copy, which will copy the Structure into the Byte array
                        Marshal.Copy(ptrStruct, bytStr, 0, intStructSize)
                        'Free HGlobal memory
                    Finally
                        Marshal.FreeHGlobal(ptrStruct)
                    End Try

                    str = ByteArrayToString(bytStr)

                    Return str

                Catch ex As Exception
                    ' The message box blocks until the user dismisses it. The rethrow that follows
                    ' replaces the original exception type, so callers can only catch
                    ' ApplicationException from this method.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_DOCUMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_DOCUMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Example: a 100-character input is padded with 72 spaces to reach 172, so EdoComment
            ''' is partly blank and every later field is all spaces. An input longer than 172
            ''' characters is not cut, but only its first 172 bytes reach the fields.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct

                Try
                    Dim intStructSize As Integer
                    Dim ptrStruct As IntPtr
                    Dim structRetVal As QDBIStruct

                    intStructSize = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts to the system ANSI code page at one byte per
                    ' character, which lines up with the one-byte char slots of the layout.
                    ptrStruct = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intStructSize)))

                    ' PtrToStructure reads the full structure size from the buffer, so shorter
                    ' input was padded with spaces to the record width. The result is a new value,
                    ' and this instance is left as it was, so the caller must assign the return
                    ' value.
                    structRetVal = DirectCast(Marshal.PtrToStructure(ptrStruct, [GetType]()), QDBIStruct)
                    Marshal.FreeHGlobal(ptrStruct)

                    Return structRetVal

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_DOCUMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_DOCUMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Builds the text one character per byte through Chr. Chr maps values 0-127 as ASCII
            ''' and higher values through the current ANSI code page, which mirrors the ANSI copy
            ''' used by FromString.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String

                Try
                    Dim intStructSize As Integer
                    intStructSize = Marshal.SizeOf(sQDBIInt)

                    ' A Nothing array yields a string of spaces as wide as the sQDBIInt record
                    ' instead of an empty string, so callers still get a full-width blank record.
                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), intStructSize)
                    End If

                    Dim sb As New StringBuilder()
                    For Each bt As Byte In byteArray
                        sb.Append(Chr(bt))
                    Next
                    Return sb.ToString()

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_DOCUMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_DOCUMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Encodes as UTF-16 at two bytes per character, so a 172-character record becomes 344
            ''' bytes. This differs from the one-byte-per-character conversion used by the other
            ''' methods here.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()

                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_DOCUMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_DOCUMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Follows the same pad, copy and PtrToStructure path as QDBIStruct.FromString, but
            ''' uses this structure's own marshaled size as the width. The instance itself is not
            ''' changed, so the caller must keep the returned value.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct

                Try

                    Dim intStructSize As Integer
                    intStructSize = Marshal.SizeOf(Me)
                    Dim ptrStruct As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intStructSize)))

                    Dim structRetVal As HPStruct = DirectCast(Marshal.PtrToStructure(ptrStruct, [GetType]()), HPStruct)
                    Marshal.FreeHGlobal(ptrStruct)

                    Return structRetVal

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_DOCUMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_DOCUMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Identical to the QDBIStruct version except that a Nothing array produces spaces as
            ''' wide as sHPInt, not sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String

                Try
                    Dim intStructSize As Integer
                    intStructSize = Marshal.SizeOf(sHPInt)

                    Dim str As String

                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), intStructSize)
                    End If

                    Dim sb As New StringBuilder()
                    For Each bt As Byte In byteArray
                        sb.Append(Chr(bt))
                    Next
                    str = sb.ToString()

                    Return str

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_DOCUMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_DOCUMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns UTF-16 bytes, two per character, just like the QDBIStruct version.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()

                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Dim bytStr() As Byte
                    bytStr = encoding.GetBytes(str)

                    Return bytStr

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_DOCUMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_DOCUMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure

    Partial Public Structure D_PAY_RETIREMENT
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' A shared value is kept so that Marshal.SizeOf has an instance to measure. GetSize reads
        ''' only its marshaled width, never its contents.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Values here are held as typed members, for example Integer for PptSsn and Date for the
        ''' start, end and audit dates. They are not stored as the fixed-length char arrays used by
        ''' the marshaled layouts.
        ''' </summary>
        Public PptDiNo As String

        Public PptSsn As Integer

        Public PptYrNo As String

        Public PptSeqNo As Integer

        Public PptRetSeqNo As Integer

        Public PptDateStart As Date

        Public PptDateEnd As Date

        Public PptBaseHours As Double

        Public PptHoursDay As Double

        Public PptEarnings As Double

        Public PptAnnualRetBase As Double

        Public PptApptId As String

        Public PptExpectedPayPeriod As String

        Public PptServiceType As String

        Public PptEarningsType As String

        Public PptTimeBase As String

        Public PptTypeRfu01 As String

        Public PptTypeRfu02 As String

        Public PptTypeRfu03 As String

        Public PptTypeRfu04 As String

        Public PptTypeRfu05 As String

        Public PptAmountRfu01 As Double

        Public PptAmountRfu02 As Double

        Public PptAmountRfu03 As Double

        Public PptAmountRfu04 As Double

        Public PptAmountRfu05 As Double

        Public PptFlag01 As String

        Public PptFlag02 As String

        Public PptFlag03 As String

        Public PptFlag04 As String

        Public PptFlag05 As String

        Public PptFlag06 As String

        Public PptFlag07 As String

        Public PptFlag08 As String

        Public PptFlag09 As String

        Public PptFlag10 As String

        Public PptAuditId As String


        Public PptAuditDate As Date

        Public PptAuditTime As Integer

        ''' <summary>
        ''' The dummy argument is never read; it only lets callers choose this constructor over the
        ''' default one. Only this constructor creates Tag and ExtraData, so a value made with the
        ''' default constructor has both as Nothing, and code that uses them must first check for
        ''' Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Ignores DataFormatString and returns the marshaled width of the sQDBIInt layout, so
        ''' every format string gets the same record length.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer

            Try
                Return Marshal.SizeOf(sQDBIInt)
            Catch ex As Exception
                ' The error text says GetSizeQDBI rather than GetSize, so search for that text
                ' when tracing a report from this method.
                MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_RETIREMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_RETIREMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function


    End Structure



End Class
