' Converts M_EMP_ADDTL_DATA values to and from fixed-width text records of 254 bytes. Public
' FromString reads DataFormatString to choose between two decodings. The string is first laid over
' the private HPStruct through unmanaged memory, which gives one fixed-length Char array per
' field. Each array is then decoded into the matching member of a new M_EMP_ADDTL_DATA, with six
' separate Ea fields going into each six-element array. HPStruct.AsString runs the same layout the
' other way, writing one character per byte. The IMasterfileRetriever methods send StringToObject
' through FromString and ObjectToString through the outer AsString, and each parse leaves its raw
' record in sQDBIInt or sHPInt.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared.Masterfile
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
    Partial Public Structure M_EMP_ADDTL_DATA
        Implements IMasterfileRetriever

#Region "**FIELD INFO**"
#End Region

        ''' <summary>
        ''' Byte image of one record. With Pack:=1 and CharSet.Ansi, each Char array marshals as
        ''' exactly SizeConst one-byte characters, in declaration order and with no padding. The
        ''' fields therefore sit at fixed offsets and add up to 254 bytes
        ''' (2+1+9+12+24+36+48+60+50+12). Reordering, adding or resizing a field shifts every later
        ''' offset and changes the length that FromString pads to.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)>
        Private Structure HPStruct
            ''' <summary>
            ''' Bytes 0-1 of the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiSsn() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Ssn0() As Char

            ''' <summary>
            ''' Bytes 3-11, nine characters; Ssn0 above is the single byte 2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend Ssn() As Char
            ''' <summary>
            ''' Bytes 12-23 hold six 2-character fields, which Public FromString copies into
            ''' Ea6x2(0) through Ea6x2(5) in order. The Ea6x4, Ea6x6, Ea6x8 and Ea6x10 groups below
            ''' follow the same pattern at bytes 24-47, 48-83, 84-131 and 132-191.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Ea6x2_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Ea6x2_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Ea6x2_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Ea6x2_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Ea6x2_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Ea6x2_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Ea6x4_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Ea6x4_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Ea6x4_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Ea6x4_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Ea6x4_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Ea6x4_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Ea6x6_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Ea6x6_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Ea6x6_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Ea6x6_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Ea6x6_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Ea6x6_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Ea6x8_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Ea6x8_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Ea6x8_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Ea6x8_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Ea6x8_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Ea6x8_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ea6x10_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ea6x10_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ea6x10_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ea6x10_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ea6x10_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ea6x10_6() As Char
            ''' <summary>
            ''' Bytes 192-241.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend ParmAvailable() As Char
            ''' <summary>
            ''' The three audit fields take the last 12 bytes, 242-253. Public FromString decodes
            ''' AuditDate and AuditTime as numbers rather than as text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime() As Char
            ''' <summary>
            ''' Marshals the structure into a scratch buffer of Marshal.SizeOf(Me) bytes, then turns
            ''' each byte into one character, so the result is 254 characters long. StructureToPtr
            ''' rejects an embedded array whose length differs from its SizeConst, and that error
            ''' reaches the Catch below.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim szBuf As Int32
                    Dim byteArray As Byte()
                    Dim pointer As IntPtr

                    ' szBuf and the array length both come from Marshal.SizeOf(Me), so Copy fills
                    ' the array exactly, with no slack and no overrun.
                    szBuf = Marshal.SizeOf(Me)
                    byteArray = New Byte(Marshal.SizeOf(Me) - 1) {}
                    pointer = Marshal.AllocHGlobal(szBuf)
                    Try
                        Marshal.StructureToPtr(Me, pointer, True)
                        Marshal.Copy(pointer, byteArray, 0, szBuf)
                    Finally
                        ' Runs whether or not StructureToPtr or Copy throws, so the unmanaged
                        ' buffer is released on both paths.
                        Marshal.FreeHGlobal(pointer)
                    End Try
                    Return (ByteArrayToString(byteArray))
                Catch ex As Exception
                    ' The error text is shown in a blocking message box and then thrown again as
                    ' an ApplicationException. The original exception is not attached as
                    ' InnerException, so callers get its message and stack trace only as text.
                    ' Every other Catch in this file follows the same pattern.
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "M_EMP_ADDTL_DATA" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "M_EMP_ADDTL_DATA" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Uses Me only for its type and size: none of its fields are read, and the parsed
            ''' record is returned as a new value. For a str longer than 254 characters, only the
            ''' first 254 bytes of its ANSI form are used, because PtrToStructure reads no further.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim szBuf As Integer
                Dim mi As HPStruct
                Dim pointer As IntPtr
                Dim obj1 As Object
                Dim hpstructTemp As HPStruct

                Try
                    szBuf = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi encodes str with the system ANSI code page and adds
                    ' a terminating zero. PtrToStructure then reads Marshal.SizeOf bytes (254)
                    ' whatever the length of str, so a shorter str is first padded with spaces to a
                    ' whole record.
                    pointer = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(szBuf)))
                    ' Me.GetType() is HPStruct, so the bytes are read back with the same layout
                    ' that AsString writes.
                    obj1 = Marshal.PtrToStructure(pointer, Me.GetType())
                    ' When PtrToStructure returns Nothing, as with a Nothing str, a default
                    ' HPStruct is used instead. All of its Char arrays are Nothing, and New String
                    ' over such an array in Public FromString gives an empty string.
                    If obj1 Is Nothing Then
                        hpstructTemp = New HPStruct()
                    Else
                        hpstructTemp = CType(obj1, HPStruct)
                    End If
                    mi = hpstructTemp
                    ' PtrToStructure has already copied the bytes into managed arrays, so
                    ' releasing the buffer here does not affect mi.
                    Marshal.FreeHGlobal(pointer)
                    Return (mi)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "M_EMP_ADDTL_DATA" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "M_EMP_ADDTL_DATA" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Builds the text one character per byte with Chr, so a 254-byte array gives a
            ''' 254-character string. A Nothing array instead gives a string of spaces as long as
            ''' the marshalled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim sb As StringBuilder

                Try
                    Dim szBuf As Integer
                    szBuf = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return (New String(CChar(Space(1)), szBuf))
                    End If
                    sb = New StringBuilder()
                    For Each byteTemp As Byte In byteArray
                        ' Chr maps values 0-127 to the matching ASCII characters; values above 127
                        ' go through the ANSI code page of the current culture.
                        sb.Append(Chr(byteTemp))
                    Next
                    Return (sb.ToString())
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "M_EMP_ADDTL_DATA" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "M_EMP_ADDTL_DATA" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian with two bytes per character and no byte
            ''' order mark. Its output is therefore twice as long as str and is not the
            ''' one-byte-per-character form that ByteArrayToString reads. A Nothing str throws and
            ''' is reported by the Catch.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "M_EMP_ADDTL_DATA" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "M_EMP_ADDTL_DATA" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Decodes str into a new M_EMP_ADDTL_DATA, and DataFormatString only picks the decoding.
        ''' The format is upper-cased and trimmed before comparison, so " qdbi " selects the QDBI
        ''' branch. Each Ea6x array of mi is written at indexes 0 to 5, so New
        ''' M_EMP_ADDTL_DATA(Nothing) must leave each one with at least six elements. Otherwise the
        ''' first such assignment throws and is reported through the Catch.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_EMP_ADDTL_DATA
            Try
                Dim mi As M_EMP_ADDTL_DATA = New M_EMP_ADDTL_DATA(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Parses str into sQDBIInt, replacing whatever it held before; mi's fields
                        ' are then decoded from that record.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' In this branch DiSsn goes through DeflateString with 2, "0" and True,
                        ' while the other branch passes it through HPStrToVBStr.
                        mi.DiSsn = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                        ' CInt rounds a fractional result to the nearest integer, with halves
                        ' going to the even neighbour. It throws OverflowException outside the
                        ' Int32 range, which tops out at 2,147,483,647, so any nine-digit value up
                        ' to 999,999,999 fits.
                        mi.Ssn = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0))
                        ' Field Ea6x2_1 goes to index 0 and Ea6x2_6 to index 5. The same shift by
                        ' one applies to every Ea group in both branches.
                        mi.Ea6x2(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x2_1))
                        mi.Ea6x2(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x2_2))
                        mi.Ea6x2(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x2_3))
                        mi.Ea6x2(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x2_4))
                        mi.Ea6x2(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x2_5))
                        mi.Ea6x2(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x2_6))
                        mi.Ea6x4(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x4_1))
                        mi.Ea6x4(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x4_2))
                        mi.Ea6x4(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x4_3))
                        mi.Ea6x4(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x4_4))
                        mi.Ea6x4(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x4_5))
                        mi.Ea6x4(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x4_6))
                        mi.Ea6x6(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x6_1))
                        mi.Ea6x6(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x6_2))
                        mi.Ea6x6(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x6_3))
                        mi.Ea6x6(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x6_4))
                        mi.Ea6x6(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x6_5))
                        mi.Ea6x6(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x6_6))
                        mi.Ea6x8(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x8_1))
                        mi.Ea6x8(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x8_2))
                        mi.Ea6x8(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x8_3))
                        mi.Ea6x8(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x8_4))
                        mi.Ea6x8(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x8_5))
                        mi.Ea6x8(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x8_6))
                        mi.Ea6x10(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x10_1))
                        mi.Ea6x10(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x10_2))
                        mi.Ea6x10(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x10_3))
                        mi.Ea6x10(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x10_4))
                        mi.Ea6x10(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x10_5))
                        mi.Ea6x10(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ea6x10_6))
                        mi.ParmAvailable = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ParmAvailable))
                        mi.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' Here the audit date and time use HPUnsignedNumToVBDate and
                        ' HPUnsignedNumToVar. The other branch uses COMPToVBDate and COMPToVar, so
                        ' the same 8 bytes are read by different decoders depending on
                        ' DataFormatString.
                        mi.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        mi.AuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))

                    Case Else
                        ' Any other format, including an empty one, parses str into sHPInt,
                        ' replacing whatever it held before.
                        sHPInt = sHPInt.FromString(str)
                        mi.DiSsn = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DiSsn))
                        ' Ssn0, byte 2 of the record, is assigned only in this branch.
                        mi.Ssn0 = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn0), 0))
                        mi.Ssn = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn), 0))
                        mi.Ea6x2(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x2_1))
                        mi.Ea6x2(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x2_2))
                        mi.Ea6x2(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x2_3))
                        mi.Ea6x2(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x2_4))
                        mi.Ea6x2(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x2_5))
                        mi.Ea6x2(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x2_6))
                        mi.Ea6x4(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x4_1))
                        mi.Ea6x4(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x4_2))
                        mi.Ea6x4(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x4_3))
                        mi.Ea6x4(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x4_4))
                        mi.Ea6x4(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x4_5))
                        mi.Ea6x4(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x4_6))
                        mi.Ea6x6(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x6_1))
                        mi.Ea6x6(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x6_2))
                        mi.Ea6x6(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x6_3))
                        mi.Ea6x6(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x6_4))
                        mi.Ea6x6(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x6_5))
                        mi.Ea6x6(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x6_6))
                        mi.Ea6x8(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x8_1))
                        mi.Ea6x8(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x8_2))
                        mi.Ea6x8(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x8_3))
                        mi.Ea6x8(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x8_4))
                        mi.Ea6x8(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x8_5))
                        mi.Ea6x8(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x8_6))
                        mi.Ea6x10(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x10_1))
                        mi.Ea6x10(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x10_2))
                        mi.Ea6x10(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x10_3))
                        mi.Ea6x10(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x10_4))
                        mi.Ea6x10(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x10_5))
                        mi.Ea6x10(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ea6x10_6))
                        mi.ParmAvailable = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.ParmAvailable))
                        mi.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        mi.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        mi.AuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))

                End Select

                ' mi was built separately from sHPInt and sQDBIInt, so a later parse that
                ' overwrites those fields leaves this result unchanged.
                Return (mi)
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>" & "PERPAY" & " and structure>" & "M_EMP_ADDTL_DATA" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>" & "PERPAY" & " and structure>" & "M_EMP_ADDTL_DATA" & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' obj is not read. The text comes from AsString on this instance, so callers must call
        ''' this on the value they want serialized.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return (AsString(DataFormatString))
        End Function
        ''' <summary>
        ''' M_EMP_ADDTL_DATA is a structure, so the value returned as IMasterfileRetriever is a
        ''' boxed copy of the new record. The only change to this instance is the sQDBIInt or sHPInt
        ''' field that FromString writes.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return (FromString(str, DataFormatString))
        End Function
    End Structure
End Class
