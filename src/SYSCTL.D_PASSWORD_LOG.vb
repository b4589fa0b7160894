' Converts the SYSCTL.D_PASSWORD_LOG record between a fixed-width character layout and one flat
' string. The nested QDBIStruct holds twelve fixed-size character fields in the order of the
' description comments above. Under ANSI marshaling each Char takes one byte, so a record is
' 30+16+16+8*5+60+16*3 = 210 bytes. AsString copies the structure into unmanaged memory and maps
' each byte to one character. FromString pads a string to that size and reads it back into a new
' QDBIStruct. Any error shows a message box and then throws ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class SYSCTL

    Partial Public Structure D_PASSWORD_LOG
        Implements IMasterfileRetriever
        'QDBI Data Description Language
        'CLASS SYSCTL
        'STRUCT D_PASSWORD_LOG
        'ENTRY PASSWORD_LOG 
        'FIELD UserId TYPE STRING(30)	 LABEL "UserId"
        'FIELD UsUserUser TYPE STRING(16)	 LABEL "UsUserUser"
        'FIELD UsUserAcct TYPE STRING(16)	 LABEL "UsUserAcct"
        'FIELD AuditId TYPE STRING(8)	 LABEL "AuditId"
        'FIELD AuditDate TYPE DATE	 LABEL "AuditDate"
        'FIELD AuditTime TYPE TIME	 LABEL "AuditTime"
        'FIELD DateChanged TYPE DATE	 LABEL "DateChanged"
        'FIELD TimeChanged TYPE TIME	 LABEL "TimeChanged"
        'FIELD Password TYPE STRING(60)	 LABEL "Password"
        'FIELD Salt TYPE STRING(16)	 LABEL "Salt"
        'FIELD Key1 TYPE STRING(16)	 LABEL "Key1"
        'FIELD Key2 TYPE STRING(16)	 LABEL "Key2"
        'END
#Region "Variable Declarations"


        ''' <summary>
        ''' Field order and SizeConst values fix the byte offsets, so both directions depend on them
        ''' matching the stored data. For example, Password starts at byte 102, after
        ''' 30+16+16+8+8+8+8+8.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend UserId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend UsUserUser As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend UsUserAcct As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChanged As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TimeChanged As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Password As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Salt As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Key1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Key2 As Char()
            Friend Function AsString() As String
                Dim n As Integer
                Dim bArr() As Byte
                Dim ptr As IntPtr
                Try
                    n = Marshal.SizeOf(Me)
                    ReDim bArr(Marshal.SizeOf(Me) - 1)
                    ptr = Marshal.AllocHGlobal(n)
                    Try
                        ' Each Char array must hold exactly its SizeConst elements, because
                        ' marshaling a by-value array of another length raises an exception, which
                        ' the Catch below reports.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bArr, 0, n)
                    Finally
                        ' Freed in Finally so the unmanaged block is released even when
                        ' StructureToPtr or Copy fails.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(bArr)
                Catch ex As Exception
                    ' The dialog appears before the throw, so a caller that catches the exception
                    ' still cannot suppress it.
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim n As Integer
                Dim ptr As IntPtr
                Dim temp As New QDBIStruct
                Try
                    n = Marshal.SizeOf(Me)
                    ' Padding to n characters gives PtrToStructure at least n bytes to read; a
                    ' 100-character input gains 110 trailing spaces. Longer input is not cut, and
                    ' only its first n bytes are read.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(n)))
                    ' The result is a new structure, because Me supplies only the type and size
                    ' and its own fields stay unchanged.
                    temp = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    FromString = temp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim n As Integer
                Try
                    n = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' With no bytes the result is a blank record of n spaces rather than
                        ' Nothing.
                        Return New String(Space(1), n)
                    End If

                    Dim sb As New System.Text.StringBuilder()
                    For Each bt As Byte In byteArray
                        ' One character per byte keeps the string length equal to the record size,
                        ' so string offsets match layout offsets. Chr maps values above 127
                        ' through the current code page.
                        sb.Append(Chr(bt))
                    Next bt

                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_PASSWORD_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
    End Structure
End Class
