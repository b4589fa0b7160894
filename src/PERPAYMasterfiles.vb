' Converts D_EMP_CREDENTIAL records to and from fixed-width text in two layouts, QDBI and HP, for
' the IMasterfileRetriever interface. StringToObject passes the text to FromString. FromString
' picks a layout by the format name, lets the matching private structure marshal the text into
' fixed-size char arrays, and then converts each array into a typed field of a new record. Each
' layout structure pairs FromString, which copies an ANSI buffer into its fields, with AsString,
' which marshals the fields back out and turns each byte into one character. Every error is shown
' in a message box and then rethrown as an ApplicationException that carries the message and stack
' trace as text.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Public Structure D_EMP_CREDENTIAL
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds a fresh record rather than changing this one, so the caller must use the return
        ''' value. The format name is trimmed and uppercased, so "qdbi " selects QDBI; every other
        ''' value, including an empty name, falls through to the HP layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_CREDENTIAL
            Try
                Dim rec As New D_EMP_CREDENTIAL(Nothing)
                Dim fmt As String = Trim(UCase(DataFormatString))
                If fmt = "QDBI" Then
                    ' The parsed layout is stored in sQDBIInt before any field is read, so every
                    ' conversion below reads from the structure just filled by this call.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' DiSsn is the 3-character QDBI field, one wider than its HP counterpart, and
                    ' goes through DeflateString rather than HPStrToVBStr.
                    rec.DiSsn = DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                    ' The 9-character Ssn text goes through HPUnsignedNumToVar and then CInt, so a
                    ' value outside Integer range throws and is reported by the Catch below.
                    rec.Ssn = CInt(HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0))
                    rec.DiNo = DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                    rec.CrCode = HPStrToVBStr(New String(sQDBIInt.CrCode))
                    ' QDBI dates are 8-character fields read with HPUnsignedNumToVBDate, while the
                    ' HP layout holds them in 4 positions and uses COMPToVBDate; each branch must
                    ' stay matched to its own layout.
                    rec.DateExp = HPUnsignedNumToVBDate(New String(sQDBIInt.DateExp))
                    rec.CertLevel = HPStrToVBStr(New String(sQDBIInt.CertLevel))
                    rec.CertNumber = HPStrToVBStr(New String(sQDBIInt.CertNumber))
                    rec.CertType = HPStrToVBStr(New String(sQDBIInt.CertType))
                    rec.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                    rec.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    rec.AuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                Else
                    ' The HP layout has Ssn0, which the QDBI branch never sets, so a QDBI record
                    ' leaves Ssn0 as the constructor set it.
                    sHPInt = sHPInt.FromString(str)
                    ' In the HP layout DiSsn and DiNo are separate 2-character fields, each read
                    ' with HPStrToVBStr.
                    rec.DiSsn = HPStrToVBStr(New String(sHPInt.DiSsn))
                    rec.Ssn0 = CInt(HPUnsignedNumToVar(New String(sHPInt.Ssn0), 0))
                    rec.Ssn = CInt(HPUnsignedNumToVar(New String(sHPInt.Ssn), 0))
                    rec.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
                    rec.CrCode = HPStrToVBStr(New String(sHPInt.CrCode))
                    rec.DateExp = COMPToVBDate(New String(sHPInt.DateExp))
                    rec.CertLevel = HPStrToVBStr(New String(sHPInt.CertLevel))
                    rec.CertNumber = HPStrToVBStr(New String(sHPInt.CertNumber))
                    rec.CertType = HPStrToVBStr(New String(sHPInt.CertType))
                    rec.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                    rec.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                    ' AuditTime is a 4-position COMP field here, read with COMPToVar and then
                    ' narrowed by CInt.
                    rec.AuditTime = CInt(COMPToVar(New String(sHPInt.AuditTime), 0))
                End If
                Return rec
            Catch ex As Exception
                ' The user sees the message box first. The rethrow carries only text, because the
                ' original exception is not attached as InnerException, so callers cannot see its
                ' type.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is never read: the text always comes from the instance this is called
        ''' on, through AsString with the same format name.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the record that FromString builds, boxed as IMasterfileRetriever; the instance
        ''' this is called on is left unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fixed-width HP layout of 52 positions, 2+1+9+2+8+4+2+10+2+4+4+4. Each field is a
        ''' ByValArray of SizeConst characters, so the field order and sizes fix every offset and
        ''' must match the source text exactly.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Ssn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend CrCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateExp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CertLevel() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CertNumber() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CertType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime() As Char

            ''' <summary>
            ''' Marshals the fields into unmanaged memory, copies that many bytes into arr, and
            ''' turns them into a string of one character per byte.
            ''' </summary>
            Friend Function AsString() As String


                Try
                    Dim size As Integer
                    size = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        ' Each char array is written into its fixed slot as ANSI bytes, one byte
                        ' per character.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
                        ' The native buffer is freed after Copy has taken its bytes, or by the Finally
                        ' when marshalling throws.
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)

                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' Pads str with spaces to the structure size, so a short line still fills every field.
            ''' A longer line is not cut, but PtrToStructure reads only the first size bytes, so the
            ''' tail is ignored. For example, a 40-character line becomes 52 characters, and the
            ''' last 12, all spaces, land in AuditId, AuditDate and AuditTime.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts to the ANSI code page, so characters outside it
                    ' may be replaced and will not come back unchanged.
                    Dim StrPtr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim strct As HPStruct = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(StrPtr, Me.GetType()), HPStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(StrPtr)
                    Return strct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, so the string length equals the byte
            ''' count. A Nothing array yields a string of spaces as long as the HP layout, 52
            ''' characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim struSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(Space(1), struSize)
                    Dim strBuilder = New System.Text.StringBuilder()
                    For Each b In byteArray
                        strBuilder.Append(Chr(b))
                    Next
                    Return strBuilder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character; ByteArrayToString instead maps one byte
            ''' to one character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Return New Text.UnicodeEncoding().GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI layout of 66 positions. DiSsn is 3 wide, and DateExp and the three audit fields are
        ''' 8 wide each, all wider than in HP. There is no Ssn0 or DiNo field, so the field order
        ''' here differs from HPStruct.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend CrCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateExp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CertLevel() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CertNumber() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CertType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime() As Char


            ''' <summary>
            ''' Same marshalling as the HP AsString, over the 66-position QDBI layout.
            ''' </summary>
            Friend Function AsString() As String


                Try
                    Dim size As Integer
                    size = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)

                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' Same steps as the HP FromString, but a shorter input is padded with spaces to the full
            ''' 66-character QDBI layout.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim StrPtr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim strct As QDBIStruct = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(StrPtr, Me.GetType()), QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(StrPtr)
                    Return strct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function

            ''' <summary>
            ''' Same as the HP version, except that a Nothing array yields 66 spaces, the QDBI size
            ''' taken from sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim struSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(Space(1), struSize)
                    Dim strBuilder = New System.Text.StringBuilder()
                    For Each b In byteArray
                        strBuilder.Append(Chr(b))
                    Next
                    Return strBuilder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, as the HP version does.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Return New Text.UnicodeEncoding().GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_CREDENTIAL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
End Class
