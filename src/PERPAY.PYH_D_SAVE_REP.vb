Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
#Region "TELTANOR-HiddenPart(For HP-BASE Access only)"
#Region "IRIS/GOLD Configuration Data"
    ''' <summary>
    ''' * Description of the system/program:	Houses traditional pay periods and allows daily
    ''' *     pay to use the IRIS data structures.
    ''' </summary>
    Partial Public Structure PYH_D_SAVE_REP
        Implements TELTANORNetBase.IMasterfileRetriever
#Region "HP Definitions"
#Region "Structure and Size"
        ''' <summary>
        ''' Pack 1 and Ansi make every Char one byte with no padding, so Size 98 is the sum of the
        ''' field widths: 6+2+12+2+6+4+4+50+4+4+4 = 98. Change a sizeconst and this Size together.
        ''' </summary>
        <System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential, pack:=1,
        CharSet:=System.Runtime.InteropServices.CharSet.Ansi,
        Size:=98)>
        Private Structure HPStruct
            ''' <summary>
            ''' ByValArray with an Ansi charset stores exactly sizeconst one-byte characters in the
            ''' record. When marshalling out, the array length has to match sizeconst.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)>
            Friend PysrSaveId() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend PysrDiRepCycle() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)>
            Friend PysrReportCycle() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend PysrDiPayName() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)>
            Friend PysrPayName() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend PysrDatePaid() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend PysrType() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)>
            Friend PysrRfu() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend PysrAuditId() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend PysrAuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend PysrAuditTime() As Char
            ''' <summary>
            ''' This member exists to convert a entire HPStruct to a string.
            ''' This function expects the following:
            ''' All compatible system settings are respected, such as EnterKey setting found in TELTANOR.INI .
            ''' </summary>
            ''' <returns> That string.</returns>
            Friend Function AsString() As String
                Try
                    ' SizeOf is the marshalled width (98 here), not the managed size of the Char
                    ' arrays.
                    Dim StrLen As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim b(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim p As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(StrLen)
                    ' StructureToPtr writes the fixed 98-byte layout into unmanaged memory so the
                    ' record bytes can be copied out in field order.
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, p, True)
                        Runtime.InteropServices.Marshal.Copy(p, b, 0, StrLen)
                        ' The unmanaged buffer is released before the bytes are turned into text,
                        ' because the managed copy in b is all that is needed.
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(p)
                    End Try
                    ' Each byte becomes one character, so the returned string is always 98
                    ' characters long.
                    AsString = ByteArrayToString(b)
                Catch ex As Exception
                    ' The message box shows the original message and stack text, and then an
                    ' ApplicationException is thrown so the caller still sees the failure. The
                    ' original exception is not kept as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" &
                       ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" &
                       ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' This member exists to convert a string into a HPStruct.  
            ''' This function expects the following:
            ''' All compatible system settings are respected, such as EnterKey setting found in TELTANOR.INI .
            ''' </summary>
            ''' <param name="str"> That string to convert to a HPStruct.</param>
            ''' <returns> That string as a HPStruct.</returns>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim StrLen As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies str into unmanaged memory as ANSI, one byte per
                    ' character, plus a terminating null.
                    Dim p As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(StrLen)))
                    ' PtrToStructure reads 98 bytes from that copy, so a shorter str is padded with
                    ' spaces to 98 characters. Characters beyond 98 are ignored.
                    FromString = CType(Runtime.InteropServices.Marshal.PtrToStructure(p, Me.GetType()), HPStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(p)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" &
                       ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' This member exists to Convert a byte array to a string. 
            ''' This function expects the following:
            ''' The array passed is ANSI or a direct ASCII implementation (eg. MS-DOS).
            ''' </summary>
            ''' <param name="byteArray"></param>
            ''' <returns> A string.</returns>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' For a Nothing array the result is still the full record width, 98 spaces, so
                    ' callers always get a fixed-length string.
                    Dim ByteLength As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(" "c, ByteLength)
                    Else
                        Dim s As String = ""
                        ' this byte by byte works fine as blank spaces are x20
                        For Each b As Byte In byteArray
                            ' Chr maps each byte through the current ANSI code page. Bytes below
                            ' 128 come out as the same ASCII character, so spaces stay spaces.
                            s = s & Chr(b).ToString
                        Next
                        ByteArrayToString = s
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" &
                       ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces little-endian UTF-16, two bytes per character (98
                    ' characters give 196 bytes). That is not the one-byte-per-character layout
                    ' used by the rest of this structure.
                    Dim encoding As New System.Text.UnicodeEncoding
                    ' Store string in byte array.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" &
                       ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
#Region "QDBI"
        ''' <summary>
        ''' The same rules as the HP layout apply: 8+3+12+6+8+4+50+8+8+8 = 115. This layout has no
        ''' PysrDiPayName field.
        ''' </summary>
        <System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential, pack:=1,
        CharSet:=System.Runtime.InteropServices.CharSet.Ansi,
        Size:=115)>
        Private Structure QDBIStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend PysrSaveId() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)>
            Friend PysrDiRepCycle() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)>
            Friend PysrReportCycle() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)>
            Friend PysrPayName() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend PysrDatePaid() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend PysrType() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)>
            Friend PysrRfu() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend PysrAuditId() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend PysrAuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend PysrAuditTime() As Char
            ''' <summary>
            ''' This member exists to convert a entire QDBIStruct to a string.
            ''' This function expects the following:
            ''' All compatible system settings are respected, such as EnterKey setting found in TELTANOR.INI .
            ''' </summary>
            ''' <returns> That string.</returns>
            Friend Function AsString() As String
                Try
                    Dim StrLen As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim b(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim p As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(StrLen)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, p, True)
                        Runtime.InteropServices.Marshal.Copy(p, b, 0, StrLen)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(p)
                    End Try
                    ' The result is always 115 characters, one per byte of the record.
                    AsString = ByteArrayToString(b)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" &
                       ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" &
                       ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' This member exists to convert a string into a QDBIStruct.  
            ''' This function expects the following:
            ''' All compatible system settings are respected, such as EnterKey setting found in TELTANOR.INI .
            ''' </summary>
            ''' <param name="str"> That string to convert to a QDBIStruct.</param>
            ''' <returns> That string as a QDBIStruct.</returns>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim StrLen As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim p As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(StrLen)))
                    ' PtrToStructure reads 115 bytes from the ANSI copy, so a shorter str is padded
                    ' with spaces to 115 characters.
                    FromString = CType(Runtime.InteropServices.Marshal.PtrToStructure(p, Me.GetType()), QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(p)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" &
                       ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' This member exists to Convert a byte array to a string. 
            ''' This function expects the following:
            ''' The array passed is ANSI or a direct ASCII implementation (eg. MS-DOS).
            ''' </summary>
            ''' <param name="byteArray"></param>
            ''' <returns> A string.</returns>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' A Nothing array yields 115 spaces, the QDBI record width.
                    Dim ByteLength As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(" "c, ByteLength)
                    Else
                        Dim s As String = ""
                        ' this byte by byte works fine as blank spaces are x20
                        For Each b As Byte In byteArray
                            s = s & Chr(b).ToString
                        Next
                        ByteArrayToString = s
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" &
                       ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    ' Store string in byte array.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" &
                       ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

#End Region
#Region "Data Items"

#End Region
#Region "Convertors"
        ''' <summary>
        ''' This member exists to convert a string into a PYH_D_SAVE_REP.  
        ''' This function expects the following:
        ''' All compatible system settings are respected, such as EnterKey setting found in TELTANOR.INI .
        ''' </summary>
        ''' <param name="str"> That string to convert to a PYH_D_SAVE_REP.</param>
        ''' <param name="DataFormatString">The format of the incoming string.</param>
        ''' <returns> That string as a PYH_D_SAVE_REP.</returns>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PYH_D_SAVE_REP
            Try
                ' Create a new object to avoid aliasing the current one
                Dim newPYH_D_SAVE_REP As New PYH_D_SAVE_REP(Nothing)
                ' Trim and UCase make the match tolerant of case and surrounding blanks, so " qdbi
                ' " selects QDBI. Any other value, including an empty one, is read with the HP
                ' layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The decoded record goes into the shared scratch field. The assignments
                        ' below read it back, so they rely on no other FromString call overwriting
                        ' it in between.
                        sQDBIInt = sQDBIInt.FromString(str)
                        newPYH_D_SAVE_REP.PysrSaveId = HPStrToVBStr(sQDBIInt.PysrSaveId)
                        ' DeflateString narrows the three-character QDBI field to the two
                        ' characters kept in PysrDiRepCycle.
                        newPYH_D_SAVE_REP.PysrDiRepCycle = DeflateString(sQDBIInt.PysrDiRepCycle, 2)
                        newPYH_D_SAVE_REP.PysrReportCycle = HPStrToVBStr(sQDBIInt.PysrReportCycle)
                        newPYH_D_SAVE_REP.PysrDiPayName = DeflateString(sQDBIInt.PysrDiRepCycle, 2)
                        newPYH_D_SAVE_REP.PysrPayName = HPStrToVBStr(sQDBIInt.PysrPayName)
                        ' QDBI keeps dates as 8-character unsigned numbers, while the HP layout
                        ' below keeps them as 4-character COMP fields. That is why each branch
                        ' uses a different converter.
                        newPYH_D_SAVE_REP.PysrDatePaid = HPUnsignedNumToVBDate(sQDBIInt.PysrDatePaid)
                        newPYH_D_SAVE_REP.PysrType = HPStrToVBStr(sQDBIInt.PysrType)
                        newPYH_D_SAVE_REP.PysrRfu = HPStrToVBStr(sQDBIInt.PysrRfu)
                        newPYH_D_SAVE_REP.PysrAuditId = HPStrToVBStr(sQDBIInt.PysrAuditId)
                        newPYH_D_SAVE_REP.PysrAuditDate = HPUnsignedNumToVBDate(sQDBIInt.PysrAuditDate)
                        ' CInt throws on values outside the Integer range. That exception is
                        ' caught below and rethrown as an ApplicationException.
                        newPYH_D_SAVE_REP.PysrAuditTime = CInt(HPUnsignedNumToVar(sQDBIInt.PysrAuditTime, 0))
                    Case Else
                        ' The HP branch takes PysrDiPayName from its own field, which only the HP
                        ' layout carries.
                        sHPInt = sHPInt.FromString(str)
                        newPYH_D_SAVE_REP.PysrSaveId = HPStrToVBStr(sHPInt.PysrSaveId)
                        newPYH_D_SAVE_REP.PysrDiRepCycle = HPStrToVBStr(sHPInt.PysrDiRepCycle)
                        newPYH_D_SAVE_REP.PysrReportCycle = HPStrToVBStr(sHPInt.PysrReportCycle)
                        newPYH_D_SAVE_REP.PysrDiPayName = HPStrToVBStr(sHPInt.PysrDiPayName)
                        newPYH_D_SAVE_REP.PysrPayName = HPStrToVBStr(sHPInt.PysrPayName)
                        newPYH_D_SAVE_REP.PysrDatePaid = COMPToVBDate(sHPInt.PysrDatePaid)
                        newPYH_D_SAVE_REP.PysrType = HPStrToVBStr(sHPInt.PysrType)
                        newPYH_D_SAVE_REP.PysrRfu = HPStrToVBStr(sHPInt.PysrRfu)
                        newPYH_D_SAVE_REP.PysrAuditId = HPStrToVBStr(sHPInt.PysrAuditId)
                        newPYH_D_SAVE_REP.PysrAuditDate = COMPToVBDate(sHPInt.PysrAuditDate)
                        newPYH_D_SAVE_REP.PysrAuditTime = CInt(COMPToVar(sHPInt.PysrAuditTime, 0))
                End Select
                FromString = newPYH_D_SAVE_REP
            Catch ex As Exception
                ' This level reports through TELTANORDebug instead of a message box. Failures
                ' coming from the inner conversions have already shown their own box by the time
                ' they arrive here.
                TELTANORDebug.SendMsgs("Error in Public FromString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" &
                   ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PYH_D_SAVE_REP.  message>" &
                   ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String _
            Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' The text is produced by AsString for this instance, in the format named by
            ' DataFormatString.
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever _
            Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' The new PYH_D_SAVE_REP is returned boxed as the interface, so the caller gets a copy
            ' and not this value.
            Return FromString(str, DataFormatString)
        End Function

#End Region
    End Structure ' PYH_D_SAVE_REP
#End Region
#End Region
End Class
