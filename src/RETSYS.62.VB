Imports LorroZo.TELTANORNetBase
Imports System.Text
Imports System.Runtime.InteropServices
Partial Public Class RETSYS
    Partial Public Structure M_RCA_STRS_CODES
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                Friend CodeType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
                Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                Friend PPPFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                 Friend UseCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                 Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                 Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                 Friend AuditTime() As Char

            Friend Function AsString() As String
                Try
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim iBuffer As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, iBuffer, True)
                        Marshal.Copy(iBuffer, byteArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(iBuffer)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString." & _
                           "  Class>RETSYS and structure>M_RCA_STRS_CODES." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New _
                       System.ApplicationException("Error in Internal AsString." & _
                           "  Class>RETSYS and structure>M_RCA_STRS_CODES." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    Dim iBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim obj As Object = _
                                  Marshal.PtrToStructure(iBuffer, Me.GetType())
                    Dim box As QDBIStruct = If(obj Is Nothing, Nothing, _
                                               CType(obj, QDBIStruct))
                    Marshal.FreeHGlobal(iBuffer)
                    FromString = box
                Catch ex As Exception
                    MsgBox("Error in Internal FromString." & _
                           "  Class>RETSYS and structure>M_RCA_STRS_CODES." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New _
                       System.ApplicationException("Error in Internal FromString." & _
                           "  Class>RETSYS and structure>M_RCA_STRS_CODES." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim returnString As String
                Dim sBuilder As StringBuilder
                Dim size As Int32
                Try
                    size = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), size)
                    End If
                    sBuilder = New StringBuilder
                    For Each b As Byte In byteArray
                        sBuilder.Append(Chr(b))
                    Next
                    returnString = sBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString." & _
                           "  Class>RETSYS and structure>M_RCA_STRS_CODES." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New _
                       System.ApplicationException("Error in ByteArrayToString." & _
                           "  Class>RETSYS and structure>M_RCA_STRS_CODES." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                ByteArrayToString = returnString
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    StringToByteArray = (enc.GetBytes(str))
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray." & _
                           "  Class>RETSYS and structure>M_RCA_STRS_CODES." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New _
                       System.ApplicationException("Error in StringToByteArray." & _
                           "  Class>RETSYS and structure>M_RCA_STRS_CODES." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
End Class
