' Converts fixed-width text records to and from the D_OP_PROFILE structure, using one of two byte
' layouts chosen by a format name. The public FromString picks QDBIStruct when the format is QDBI
' and HPStruct for any other format. That layout's FromString marshals the padded text onto its
' character arrays, and then each field is converted into the matching D_OP_PROFILE member. Each
' layout's AsString goes the other way: it marshals the structure to unmanaged memory and reads
' the bytes back as characters. StringToObject and ObjectToString expose the conversion through
' IMasterfileRetriever, and the conversion methods show failures in a message box before
' rethrowing them.
Imports LorroZo.TELTANORNetBase
Imports System
Imports System.Runtime.InteropServices

Partial Public Class SYSCTL

#Region "D_OP_PROFILE"

    Partial Public Structure D_OP_PROFILE
        Implements TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Sequential fixed-width layout of 92 characters: 30 + 30 + 4 + 4 + 4 for the first five
        ''' fields plus twenty one-character flags. Declaration order is the byte order in the
        ''' record, so reordering or resizing any field shifts every field after it and changes the
        ''' 92 in FromString's padding.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend OppUserId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend OppProfileName() As Char
            ''' <summary>
            ''' The three audit fields are 4 characters each here. The public FromString decodes
            ''' date and time from them with the COMP helpers, not as plain text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OppAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OppAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OppAuditTime() As Char
            ''' <summary>
            ''' Flags _1 to _20 are copied to OppMiscFlag indexes 0 to 19, so flag N lands at index
            ''' N - 1.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_20() As Char
            ''' <summary>
            ''' Produces one character per marshaled byte, so a fully populated record gives a
            ''' 92-character string in the same field order as the layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    ' The array is sized to exactly the marshaled size, so Marshal.Copy fills
                    ' every element and no trailing bytes are left unset.
                    Dim iByteArray() As Byte = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim buffer As IntPtr
                    buffer = Marshal.AllocHGlobal(iLen)
                    Try
                        ' Writes each fixed-length array into the unmanaged buffer at its layout
                        ' offset, flattening the structure into contiguous bytes.
                        Marshal.StructureToPtr(Me, buffer, True)
                        Marshal.Copy(buffer, iByteArray, 0, iLen)
                    Finally
                        ' Freeing in Finally releases the unmanaged buffer even when
                        ' StructureToPtr or Copy throws, before the outer Catch runs.
                        Marshal.FreeHGlobal(buffer)
                    End Try
                    Return ByteArrayToString(iByteArray)
                Catch ex As Exception
                    ' The message box appears before the rethrow, so the user sees the error even
                    ' when a caller catches the exception. The new exception carries only the
                    ' message and stack text of the original.
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Reads one record from the start of str by the layout widths. Shorter input is first
            ''' padded with spaces to 92 characters, matching this layout.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim stemp As HPStruct
                    Dim ilen As Integer = Marshal.SizeOf(Me)
                    ' Padding to the record length means short input still supplies every byte
                    ' PtrToStructure reads. For example, "ABC" becomes ABC followed by 89 spaces,
                    ' so OppUserId holds ABC plus 27 spaces and every later field is blank. Longer
                    ' input is not cut, but only its first 92 bytes are read.
                    Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(ilen)))
                    ' Reads the ANSI bytes back in declaration order, splitting them into the
                    ' fixed-width arrays: bytes 0 to 29 go to OppUserId, 30 to 59 to
                    ' OppProfileName, and so on.
                    Dim u = Marshal.PtrToStructure(buffer, Me.GetType())
                    ' If marshaling yields Nothing, the uninitialised local is returned, so
                    ' callers get a default structure rather than a null.
                    Dim stemp1 As HPStruct = If(u Is Nothing, stemp, CType(u, HPStruct))
                    ' The buffer from StringToHGlobalAnsi must be released with FreeHGlobal. This
                    ' runs only on the success path.
                    Marshal.FreeHGlobal(buffer)
                    Return stemp1
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The record size is taken from the HP layout, so the fallback below matches
                    ' AsString's normal output length of 92.
                    Dim recordSize As Integer = Marshal.SizeOf(sHPInt)
                    ' A missing array yields a blank record of full width rather than an empty
                    ' string, which keeps fixed-width consumers aligned.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), recordSize)
                    Dim sb As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        ' Chr maps each byte to exactly one character, so the string length equals
                        ' the byte count.
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16, two bytes per character (92 characters give
                    ' 184 bytes). This differs from the one byte per character that AsString and
                    ' FromString use for the record.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Same field order as HPStruct, but the three audit fields are 8 characters wide, giving
        ''' 30 + 30 + 8 + 8 + 8 + 20 = 104 characters. That total is the padding length FromString
        ''' uses for this layout.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend OppUserId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend OppProfileName() As Char
            ''' <summary>
            ''' The 8-character audit date and time are decoded by the unsigned-number helpers in
            ''' the QDBI branch of the public FromString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OppAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OppAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OppAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OppMiscFlag_20() As Char
            ''' <summary>
            ''' Works like HPStruct.AsString but over 104 bytes, so the resulting string is 104
            ''' characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim iByteArray() As Byte = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim buffer As IntPtr
                    buffer = Marshal.AllocHGlobal(iLen)
                    Try
                        ' The wider audit fields shift every flag by 12 positions compared with
                        ' the HP layout: flag 1 starts at offset 84 here against 72 there.
                        Marshal.StructureToPtr(Me, buffer, True)
                        Marshal.Copy(buffer, iByteArray, 0, iLen)
                    Finally
                        ' Releases the unmanaged buffer on both success and failure paths.
                        Marshal.FreeHGlobal(buffer)
                    End Try
                    Return ByteArrayToString(iByteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Shorter input is first padded with spaces to 104 characters, matching
            ''' this layout.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim stemp As QDBIStruct
                    Dim ilen As Integer = Marshal.SizeOf(Me)
                    ' Short input is padded to 104, so a 92-character HP record read through this
                    ' layout leaves the last 12 characters as spaces and misaligns the audit
                    ' fields.
                    Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(ilen)))
                    Dim u = Marshal.PtrToStructure(buffer, Me.GetType())
                    ' Falls back to the default local when PtrToStructure returns Nothing,
                    ' mirroring HPStruct.FromString.
                    Dim stemp1 As QDBIStruct = If(u Is Nothing, stemp, CType(u, QDBIStruct))
                    ' This line is skipped when PtrToStructure throws, since control jumps
                    ' straight to the Catch.
                    Marshal.FreeHGlobal(buffer)
                    Return stemp1
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size comes from the QDBI layout, so the blank fallback is 104 spaces.
                    Dim recordSize As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A missing array returns full-width spaces so that fixed-width output stays
                    ' aligned.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), recordSize)
                    Dim sb As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' Encodes as UTF-16, two bytes per character, not the one byte per character
                    ' used by the record layout.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        'Do not remove the following.
        'used to convert a string to a structure.
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_OP_PROFILE
            Try
                ' Builds a fresh result and fills it from the layout chosen by the format. The
                ' instance this is called on keeps its own fields, so callers must use the
                ' returned value.
                Dim D_OP_PROFILEInst As New D_OP_PROFILE(Nothing)
                ' Trimming and upper-casing make " qdbi " select the QDBI layout. Every other
                ' value, including an empty string, falls through to the HP layout in Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is stored back into sQDBIInt, so after the call that
                        ' field holds the most recently read QDBI record.
                        sQDBIInt = sQDBIInt.FromString(str)
                        D_OP_PROFILEInst.OppUserId = HPStrToVBStr(sQDBIInt.OppUserId)
                        D_OP_PROFILEInst.OppProfileName = HPStrToVBStr(sQDBIInt.OppProfileName)
                        D_OP_PROFILEInst.OppAuditId = HPStrToVBStr(sQDBIInt.OppAuditId)
                        ' Date and time are read as unsigned numbers from the 8-character fields.
                        ' The time result is narrowed with CInt, which raises an overflow if the
                        ' value does not fit an Integer; that overflow is then reported by the
                        ' Catch below.
                        D_OP_PROFILEInst.OppAuditDate = HPUnsignedNumToVBDate(sQDBIInt.OppAuditDate)
                        D_OP_PROFILEInst.OppAuditTime = CInt(HPUnsignedNumToVar(sQDBIInt.OppAuditTime, 0))
                        ' Flags map one-to-one onto zero-based indexes: OppMiscFlag_1 goes to
                        ' index 0 and OppMiscFlag_20 to index 19.
                        D_OP_PROFILEInst.OppMiscFlag(0) = HPStrToVBStr(sQDBIInt.OppMiscFlag_1)
                        D_OP_PROFILEInst.OppMiscFlag(1) = HPStrToVBStr(sQDBIInt.OppMiscFlag_2)
                        D_OP_PROFILEInst.OppMiscFlag(2) = HPStrToVBStr(sQDBIInt.OppMiscFlag_3)
                        D_OP_PROFILEInst.OppMiscFlag(3) = HPStrToVBStr(sQDBIInt.OppMiscFlag_4)
                        D_OP_PROFILEInst.OppMiscFlag(4) = HPStrToVBStr(sQDBIInt.OppMiscFlag_5)
                        D_OP_PROFILEInst.OppMiscFlag(5) = HPStrToVBStr(sQDBIInt.OppMiscFlag_6)
                        D_OP_PROFILEInst.OppMiscFlag(6) = HPStrToVBStr(sQDBIInt.OppMiscFlag_7)
                        D_OP_PROFILEInst.OppMiscFlag(7) = HPStrToVBStr(sQDBIInt.OppMiscFlag_8)
                        D_OP_PROFILEInst.OppMiscFlag(8) = HPStrToVBStr(sQDBIInt.OppMiscFlag_9)
                        D_OP_PROFILEInst.OppMiscFlag(9) = HPStrToVBStr(sQDBIInt.OppMiscFlag_10)
                        D_OP_PROFILEInst.OppMiscFlag(10) = HPStrToVBStr(sQDBIInt.OppMiscFlag_11)
                        D_OP_PROFILEInst.OppMiscFlag(11) = HPStrToVBStr(sQDBIInt.OppMiscFlag_12)
                        D_OP_PROFILEInst.OppMiscFlag(12) = HPStrToVBStr(sQDBIInt.OppMiscFlag_13)
                        D_OP_PROFILEInst.OppMiscFlag(13) = HPStrToVBStr(sQDBIInt.OppMiscFlag_14)
                        D_OP_PROFILEInst.OppMiscFlag(14) = HPStrToVBStr(sQDBIInt.OppMiscFlag_15)
                        D_OP_PROFILEInst.OppMiscFlag(15) = HPStrToVBStr(sQDBIInt.OppMiscFlag_16)
                        D_OP_PROFILEInst.OppMiscFlag(16) = HPStrToVBStr(sQDBIInt.OppMiscFlag_17)
                        D_OP_PROFILEInst.OppMiscFlag(17) = HPStrToVBStr(sQDBIInt.OppMiscFlag_18)
                        D_OP_PROFILEInst.OppMiscFlag(18) = HPStrToVBStr(sQDBIInt.OppMiscFlag_19)
                        D_OP_PROFILEInst.OppMiscFlag(19) = HPStrToVBStr(sQDBIInt.OppMiscFlag_20)
                    Case Else
                        ' The default layout. Its parsed record overwrites sHPInt in the same way
                        ' the QDBI branch overwrites sQDBIInt.
                        sHPInt = sHPInt.FromString(str)
                        D_OP_PROFILEInst.OppUserId = HPStrToVBStr(sHPInt.OppUserId)
                        D_OP_PROFILEInst.OppProfileName = HPStrToVBStr(sHPInt.OppProfileName)
                        D_OP_PROFILEInst.OppAuditId = HPStrToVBStr(sHPInt.OppAuditId)
                        ' Here date and time come from the 4-character fields via the COMP
                        ' helpers. The same text therefore decodes differently from the QDBI
                        ' branch.
                        D_OP_PROFILEInst.OppAuditDate = COMPToVBDate(sHPInt.OppAuditDate)
                        D_OP_PROFILEInst.OppAuditTime = CInt(COMPToVar(sHPInt.OppAuditTime, 0))
                        ' Uses the same flag-to-index mapping as the QDBI branch.
                        D_OP_PROFILEInst.OppMiscFlag(0) = HPStrToVBStr(sHPInt.OppMiscFlag_1)
                        D_OP_PROFILEInst.OppMiscFlag(1) = HPStrToVBStr(sHPInt.OppMiscFlag_2)
                        D_OP_PROFILEInst.OppMiscFlag(2) = HPStrToVBStr(sHPInt.OppMiscFlag_3)
                        D_OP_PROFILEInst.OppMiscFlag(3) = HPStrToVBStr(sHPInt.OppMiscFlag_4)
                        D_OP_PROFILEInst.OppMiscFlag(4) = HPStrToVBStr(sHPInt.OppMiscFlag_5)
                        D_OP_PROFILEInst.OppMiscFlag(5) = HPStrToVBStr(sHPInt.OppMiscFlag_6)
                        D_OP_PROFILEInst.OppMiscFlag(6) = HPStrToVBStr(sHPInt.OppMiscFlag_7)
                        D_OP_PROFILEInst.OppMiscFlag(7) = HPStrToVBStr(sHPInt.OppMiscFlag_8)
                        D_OP_PROFILEInst.OppMiscFlag(8) = HPStrToVBStr(sHPInt.OppMiscFlag_9)
                        D_OP_PROFILEInst.OppMiscFlag(9) = HPStrToVBStr(sHPInt.OppMiscFlag_10)
                        D_OP_PROFILEInst.OppMiscFlag(10) = HPStrToVBStr(sHPInt.OppMiscFlag_11)
                        D_OP_PROFILEInst.OppMiscFlag(11) = HPStrToVBStr(sHPInt.OppMiscFlag_12)
                        D_OP_PROFILEInst.OppMiscFlag(12) = HPStrToVBStr(sHPInt.OppMiscFlag_13)
                        D_OP_PROFILEInst.OppMiscFlag(13) = HPStrToVBStr(sHPInt.OppMiscFlag_14)
                        D_OP_PROFILEInst.OppMiscFlag(14) = HPStrToVBStr(sHPInt.OppMiscFlag_15)
                        D_OP_PROFILEInst.OppMiscFlag(15) = HPStrToVBStr(sHPInt.OppMiscFlag_16)
                        D_OP_PROFILEInst.OppMiscFlag(16) = HPStrToVBStr(sHPInt.OppMiscFlag_17)
                        D_OP_PROFILEInst.OppMiscFlag(17) = HPStrToVBStr(sHPInt.OppMiscFlag_18)
                        D_OP_PROFILEInst.OppMiscFlag(18) = HPStrToVBStr(sHPInt.OppMiscFlag_19)
                        D_OP_PROFILEInst.OppMiscFlag(19) = HPStrToVBStr(sHPInt.OppMiscFlag_20)
                End Select
                ' The result is returned by value as a new structure, independent of the parsed
                ' layout kept in sHPInt or sQDBIInt.
                Return D_OP_PROFILEInst
            Catch ex As Exception
                ' Any failure in either branch, including one already reported by a nested
                ' FromString, shows a further message box here before this method rethrows.
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The obj argument is not read. The text always comes from the instance this method is
        ''' called on, in the layout named by DataFormatString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Returns a new boxed D_OP_PROFILE built from str. The receiving instance is not
            ' filled in, so callers must keep the returned object.
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure

#End Region 'D_OP_PROFILE

# Region "D_OP_PROFILE_PRM"

    Partial Public Structure D_OP_PROFILE_PRM
        Implements TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' A public flag with no logic in this structure. A new D_OP_PROFILE_PRM value starts with
        ''' it False.
        ''' </summary>
        Public IsDirty As Boolean

    End Structure

# End Region

End Class
