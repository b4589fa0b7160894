' Defines two fixed-width text layouts of one record, HP and QDBI, each a sequence of character
' arrays whose declared widths fix every field's position. AsString marshals a record into
' unmanaged memory, copies the bytes back and turns each byte into one character, so the text is
' exactly as wide as the record. FromString runs the other way: it pads the text, copies it out as
' ANSI and reads the struct from the start of that copy. A round trip keeps the text unchanged
' only when each character fits in one ANSI byte. Every method shows a failure in a message box
' and then throws an ApplicationException carrying the message and stack trace.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS
    Partial Public Structure PAYROLL_ENC
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' HP layout of sixteen fields whose widths add up to 116 characters. Dist fills positions
        ''' 0-1, Year 2-3 and Acctclass 4-43, and each later field starts where the one before it
        ''' ends. Inserting, reordering or resizing a field therefore shifts every field after it
        ''' and changes the width that GetSize reports.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Year() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Kind() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Source() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateStamp() As Char
            ''' <summary>
            ''' Amount here is 8 characters wide and the four date and audit fields below are 4,
            ''' half their widths in QDBIStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LiabFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PostingCtl() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ActualDatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' Gives one character per marshaled byte, so an HP record of 116 one-byte characters
            ''' comes back as a 116-character string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim lSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    ' The unmanaged buffer is released in the Finally block, so it is freed even
                    ' when StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(lSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, lSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Text is built by ByteArrayToString, where each byte b becomes Chr(b); values
                    ' above 127 map through the current ANSI code page.
                    Return ByteArrayToString(byteArray)
                Catch excep As Exception
                    ' The original exception is not attached as the inner exception; only its
                    ' message and stack trace reach the caller, as text.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds and returns a new HPStruct; the instance it is called on only supplies the
            ''' type. The text is copied as ANSI bytes and the record is read from the start of that
            ''' copy, so str is expected in field order; a shorter one is first padded with spaces
            ''' to the full record width.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PAYROLL_ENC.HPStruct
                Try
                    Dim lsize As Integer = Marshal.SizeOf(Me)
                    ' Nothing is passed on unpadded. A string longer than the record keeps its
                    ' extra characters, but PtrToStructure reads only the record's width from the
                    ' start. Example: the HP text "0124" becomes "0124" plus 112 spaces, giving
                    ' Dist "01", Year "24" and every other field blank.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lsize)))
                    ' PtrToStructure copies each character array at its declared width, in
                    ' declaration order, from the start of the buffer.
                    Dim obj = Marshal.PtrToStructure(ptr, Me.GetType())
                    Dim strct As PAYROLL_ENC.HPStruct = CType(obj, PAYROLL_ENC.HPStruct)
                    ' The free must come after PtrToStructure, which has already copied the
                    ' characters into strct. The returned value does not point into this buffer.
                    Marshal.FreeHGlobal(ptr)
                    Return strct
                Catch excep As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Shared helper behind AsString. A Nothing array yields a run of spaces as wide as the
            ''' shared sHPInt record rather than an empty string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim iStructSize As Integer = Marshal.SizeOf(GLDSYS.PAYROLL_ENC.sHPInt)
                    If (byteArray IsNot Nothing) Then
                        Dim sb As New System.Text.StringBuilder
                        For Each element As Byte In byteArray
                            ' Chr maps each byte to exactly one character, so the result length
                            ' equals the byte count.
                            sb.Append(Chr(element))
                        Next
                        Return sb.ToString
                    Else
                        ' Space(1) is a one-character string, taken here as a Char, so this
                        ' repeats a single space iStructSize times.
                        Return New String(Space(1), iStructSize)
                    End If
                Catch excep As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian, two bytes per character. Its output is
            ''' twice the text length, unlike the one-byte-per-character form that AsString and
            ''' FromString work with.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch excep As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' QDBI layout of fourteen fields totalling 153 characters. It has no DiNo or YrNo, and
        ''' Dist, Year, Acctclass, DateStamp, Amount and the four date and audit fields are wider
        ''' than in HPStruct. Text in one layout therefore does not line up with the other.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Year() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Kind() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Source() As Char
            ''' <summary>
            ''' With the wider leading fields, Kind sits at position 57, Source at 58, DateStamp at
            ''' 59-66 and Amount at 67-82.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LiabFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PostingCtl() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ActualDatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Same conversion as the HP version, yielding 153 characters when each character takes
            ''' one byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim lSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(lSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, lSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch excep As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Same parsing as the HP version, padded to this record's width. For example, "001"
            ''' fills Dist and leaves Year and every later field as spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PAYROLL_ENC.QDBIStruct
                Try
                    Dim lsize As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lsize)))
                    ' Me.GetType() selects QDBIStruct, so the cast on the next line always matches
                    ' the type that was read.
                    Dim obj = Marshal.PtrToStructure(ptr, Me.GetType())
                    Dim strct As PAYROLL_ENC.QDBIStruct = CType(obj, PAYROLL_ENC.QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return strct
                Catch excep As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The blank fallback here is sized from sQDBIInt, the shared QDBI instance,
                    ' where the HP helper uses sHPInt.
                    Dim iStructSize As Integer = Marshal.SizeOf(GLDSYS.PAYROLL_ENC.sQDBIInt)
                    If (byteArray IsNot Nothing) Then
                        Dim sb As New System.Text.StringBuilder
                        For Each element As Byte In byteArray
                            sb.Append(Chr(element))
                        Next
                        Return sb.ToString
                    Else
                        ' With a Nothing array this returns 153 spaces when each character is one
                        ' byte wide.
                        Return New String(Space(1), iStructSize)
                    End If
                Catch excep As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Produces two bytes per character, so 153 characters of text would give 306 bytes,
            ''' not the record width.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' A Nothing str makes GetBytes throw, which ends in the message box and
                    ' ApplicationException below.
                    Return encoding.GetBytes(str)
                Catch excep As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    ' As elsewhere, the rethrown exception keeps only the text of the original
                    ' error.
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
End Class
