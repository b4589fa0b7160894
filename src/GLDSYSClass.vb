' Converts accounts-payable records between the .NET APY_ACCOUNTS structure and two fixed-width
' text layouts, HP and QDBI, chosen by a format string. Each layout is a private structure whose
' Char-array fields are marshalled one byte per character. AsString turns a structure into one
' record string and FromString turns a record string back into a structure. The public FromString
' picks a layout, fills the shared sHPInt or sQDBIInt from the string, and then converts each raw
' field into the matching APY_ACCOUNTS field. ObjectToString and StringToObject expose this
' through IMasterfileRetriever.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class GLDSYS

	Partial Public Structure APY_ACCOUNTS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        'The field names all match with the HOSPNET
        ' file structure which matches the nomenclature
        ' of RM-COBOL, because the file layout and indexing
        ' schemas are derived from it.

        Private Structure HPStruct
#Region "File Structure: WRNo,DiNo,YrNo,DatePaid,VeNo,VeName,RefType,RefNo,Acctclass,Amount,LiabFlag,UtFlag,InvNo,Aa1099Flag,DiscountPct,OverrideTrans,Velposted,DiscountFlag,Filler,RcTransDate,RcVendorDesc,RcVeNo,RcObNo,RcCheckNo,ViDi,ViVe,ViInv,AuditDate,AuditId,AuditTime "      ''''offset(length)
            ''' <summary>
            ''' Fields marshal sequentially with no gaps, and each Char is marshalled as one ANSI
            ''' byte, so the offset comments add up to a 254-byte record: WrNo takes bytes 0-7, DiNo
            ''' takes 8-9, and the last field, AuditTime, ends at 250+4=254. Changing any SizeConst
            ''' shifts every later field, and AsString and FromString then read or write a different
            ''' record width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend WrNo() As Char      ''''0(8) was 1(4,byte2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo() As Char      ''''8(2) was 5(2,byte1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend YrNo() As Char      ''''10(2) was 6(2,byte1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DatePaid() As Char      ''''12(4) was 7(8,byte4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend VeNo() As Char      ''''16(6) was 8(6,byte3)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend VeName() As Char      ''''22(30)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefType() As Char      ''''52(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend RefNo() As Char      ''''54(6)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend Acctclass() As Char      ''''60(40)
            ''' <summary>
            ''' The public FromString passes these 8 raw characters to COMP3ToVar with 13 and 2, and
            ''' passes DatePaid, RcTransDate and AuditDate to COMPToVBDate, so these fields are not
            ''' read as plain text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Amount() As Char      ''''100(8) was 18(13,byte7)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend LiabFlag() As Char      ''''108(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend UtFlag() As Char      ''''109(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend InvNo() As Char      ''''110(30)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Aa1099Flag() As Char '''' 140(2) was 59(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiscountPct() As Char '''' 142(2) was 60(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OverrideTrans() As Char '''' 144(1) was 62(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Velposted() As Char '''' 145(1) was 63(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend DiscountFlag() As Char '''' 146(1) was 64(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Filler() As Char '''' 147(1) was 65(5)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RcTransDate() As Char '''' 148(4) was 68(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend RcVendorDesc() As Char '''' 152(30) was 76(30)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend RcVeNo() As Char '''' 182(6) was 106(6)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RcObNo() As Char '''' 188(8) was 112(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RcCheckNo() As Char '''' 196(8) was 120(8)
            ''' <summary>
            ''' Only the HP layout stores ViDi, ViVe and ViInv as fields of their own; the QDBI
            ''' layout has no such fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend ViDi() As Char '''' 204(2) was 128(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend ViVe() As Char '''' 206(6)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend ViInv() As Char '''' 212(30)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate() As Char '''' 242(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId() As Char '''' 246(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime() As Char '''' 250(4)
#End Region
            ''' <summary>
            ''' Copies the structure into a block of unmanaged memory of Marshal.SizeOf bytes (254
            ''' here) and reads those bytes back as a string with one character per byte. A record
            ''' written this way comes back through FromString with the same bytes while the system
            ''' ANSI code page maps one character to one byte.
            ''' </summary>
            Friend Function [AsString]() As String
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr
                    ptr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, size)
                    Finally
                        ' The Finally frees the unmanaged block even when StructureToPtr or Copy
                        ' throws, because the block would not be released otherwise.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The byte array is never Nothing at this point, so the result always has
                    ' exactly SizeOf characters.
                    [AsString] = ByteArrayToString(byteArray)
                Catch t As Exception
                    ' Shows a message box and then throws an ApplicationException that carries the
                    ' message and stack trace as text only. When this happens inside the public
                    ' FromString, that method catches it and shows a second box before throwing
                    ' again.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>APY_ACCOUNTS.  message>" & t.Message.ToString() & "<stacktrace>" & t.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>APY_ACCOUNTS.  message>" & t.Message.ToString() & "<stacktrace>" & t.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Builds and returns a new HPStruct from the string and leaves the fields of Me
            ''' unchanged, so the caller has to assign the result.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim ANewHPStruct As HPStruct
                    System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts the string through the system ANSI code page.
                    ' A shorter string is first padded with spaces to one full record, because
                    ' PtrToStructure copies the structure's whole size from this buffer.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure reads exactly SizeOf bytes from the start of the buffer. For
                    ' example, a 300-character string fills all 254 bytes and its last 46
                    ' characters are ignored, while a 200-character string is first padded with 54
                    ' spaces.
                    ANewHPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    ' The buffer can be freed here because PtrToStructure has already copied its
                    ' bytes into new managed Char arrays.
                    Marshal.FreeHGlobal(ptr)
                    FromString = ANewHPStruct
                Catch t As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>APY_ACCOUNTS.  message>" & t.Message.ToString() & "<stacktrace>" & t.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>APY_ACCOUNTS.  message>" & t.Message.ToString() & "<stacktrace>" & t.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to one character. A Nothing array gives a string of spaces as long as
            ''' the shared sHPInt marshals (254), so the result keeps the record width either way.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim temp As Integer
                    temp = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        ByteArrayToString = New String(Space(1), temp)
                        Exit Function
                    End If
                    Dim chrArr As New System.Text.StringBuilder()

                    For Each b As Byte In byteArray
                        ' Chr maps each byte through the current ANSI code page. Bytes 0-127 keep
                        ' their ASCII meaning, and values above 127 depend on that code page.
                        chrArr.Append(Chr(b))
                    Next b
                    ByteArrayToString = chrArr.ToString
                Catch t As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>APY_ACCOUNTS.  message>" & t.Message.ToString() & "<stacktrace>" & t.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>APY_ACCOUNTS.  message>" & t.Message.ToString() & "<stacktrace>" & t.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding gives UTF-16 little-endian bytes, two per character and with no
            ''' byte-order mark, so a 254-character record becomes 508 bytes. That is a different
            ''' byte form from the one-byte-per-character form used by ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch t As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>APY_ACCOUNTS.  message>" & t.Message.ToString() & "<stacktrace>" & t.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>APY_ACCOUNTS.  message>" & t.Message.ToString() & "<stacktrace>" & t.StackTrace.ToString())
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
#Region "File Structure: WRNo,DiNo,YrNo,DatePaid,VeNo,VeName,RefType,RefNo,Acctclass,Amount,LiabFlag,UtFlag,InvNo,Aa1099Flag,DiscountPct,OverrideTrans,Velposted,DiscountFlag,Filler,RcTransDate,RcVendorDesc,RcVeNo,RcObNo,RcCheckNo,AuditDate,AuditId,AuditTime "      ''''offset(length)
            ''' <summary>
            ''' The QDBI layout is 260 bytes: WrNo occupies 0-7 and AuditTime ends at 252+8=260.
            ''' Compared with HP, DiNo, YrNo, DatePaid, Acctclass, Amount, DiscountPct, the dates
            ''' and the audit fields are wider, and there are no ViDi, ViVe or ViInv fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
Friend WrNo() As Char      ''''0(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend DiNo() As Char      ''''8(3)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
Friend YrNo() As Char      ''''11(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
Friend DatePaid() As Char      ''''15(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
Friend VeNo() As Char      ''''23(6)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
Friend VeName() As Char      ''''29(30)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
Friend RefType() As Char      ''''59(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
Friend RefNo() As Char      ''''61(6)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
Friend Acctclass() As Char      ''''67(50)
            ''' <summary>
            ''' These 16 characters go to QDBISignedNumToVar with 2, not to COMP3ToVar as in the HP
            ''' layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
Friend Amount() As Char      ''''117(16)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
Friend LiabFlag() As Char      ''''133(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
Friend UtFlag() As Char      ''''134(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
Friend InvNo() As Char      ''''135(30)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
Friend Aa1099Flag() As Char      ''''165(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
Friend DiscountPct() As Char      ''''167(5)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
Friend OverrideTrans() As Char      ''''172(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
Friend Velposted() As Char      ''''173(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
Friend DiscountFlag() As Char      ''''174(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
Friend Filler() As Char      ''''175(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
Friend RcTransDate() As Char      ''''176(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
Friend RcVendorDesc() As Char      ''''184(30)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
Friend RcVeNo() As Char      ''''214(6)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
Friend RcObNo() As Char      ''''220(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
Friend RcCheckNo() As Char      ''''228(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
Friend AuditDate() As Char      ''''236(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
Friend AuditId() As Char      ''''244(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
Friend AuditTime() As Char      ''''252(8)
#End Region
            ''' <summary>
            ''' Works like the HP AsString but produces a 260-character string, because that is this
            ''' layout's marshalled size.
            ''' </summary>
            Friend Function [AsString]() As String
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr
                    ptr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    [AsString] = ByteArrayToString(byteArray)
                Catch t As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>APY_ACCOUNTS.  message>" & t.Message.ToString() & "<stacktrace>" & t.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>APY_ACCOUNTS.  message>" & t.Message.ToString() & "<stacktrace>" & t.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Returns a new QDBIStruct and leaves Me unchanged. A string shorter than 260
            ''' characters is padded before the copy, and any characters past 260 are not read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim ANewHPStruct As QDBIStruct
                    System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' As in the HP version, a shorter str is padded with spaces to 260 characters,
                    ' because PtrToStructure reads the full structure size from this buffer.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ANewHPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    FromString = ANewHPStruct
                Catch t As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>APY_ACCOUNTS.  message>" & t.Message.ToString() & "<stacktrace>" & t.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>APY_ACCOUNTS.  message>" & t.Message.ToString() & "<stacktrace>" & t.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' A Nothing array gives a string of 260 spaces, since the width is taken from the
            ''' shared sQDBIInt. Any other array gives one character per byte, as in the HP version.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim temp As Integer
                    temp = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        ByteArrayToString = New String(Space(1), temp)
                        Exit Function
                    End If
                    Dim chrArr As New System.Text.StringBuilder()

                    For Each b As Byte In byteArray
                        chrArr.Append(Chr(b))
                    Next b
                    ByteArrayToString = chrArr.ToString
                Catch t As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>APY_ACCOUNTS.  message>" & t.Message.ToString() & "<stacktrace>" & t.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>APY_ACCOUNTS.  message>" & t.Message.ToString() & "<stacktrace>" & t.StackTrace.ToString())
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Parses one record string into a new APY_ACCOUNTS. The raw structure is stored in the
        ''' shared sQDBIInt or sHPInt first, so after a call that field holds the last record parsed
        ''' in that layout. Each raw Char array then becomes a String and goes through a converter
        ''' chosen for that field and layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As APY_ACCOUNTS
            Try
                Dim ANewAPY_ACCOUNTS As New APY_ACCOUNTS(Nothing)
                ' The format name is trimmed and uppercased first, so " qdbi " selects the QDBI
                ' layout. Any other value goes to the HP layout, including an empty string or
                ' Nothing, which VB compares as "".
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The assignment replaces the shared sQDBIInt, and the field reads below
                        ' depend on it having just been filled from str.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ANewAPY_ACCOUNTS.WrNo = HPStrToVBStr(New String(sQDBIInt.WrNo))
                        ' DiNo is 3 characters in QDBI and 2 in HP. It goes through DeflateString
                        ' with 2, "0" and True here, while the HP branch passes it straight to
                        ' HPStrToVBStr.
                        ANewAPY_ACCOUNTS.DiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                        ' The 4-character QDBI year goes through QDBIYearToVBStr with "XX",
                        ' whereas the 2-character HP year is copied as text.
                        ANewAPY_ACCOUNTS.YrNo = QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                        ANewAPY_ACCOUNTS.DatePaid = HPUnsignedNumToVBDate(New String(sQDBIInt.DatePaid))
                        ANewAPY_ACCOUNTS.VeNo = HPStrToVBStr(New String(sQDBIInt.VeNo))
                        ANewAPY_ACCOUNTS.VeName = HPStrToVBStr(New String(sQDBIInt.VeName))
                        ANewAPY_ACCOUNTS.RefType = HPStrToVBStr(New String(sQDBIInt.RefType))
                        ANewAPY_ACCOUNTS.RefNo = HPStrToVBStr(New String(sQDBIInt.RefNo))
                        ANewAPY_ACCOUNTS.Acctclass = HPStrToVBStr(New String(sQDBIInt.Acctclass))
                        ANewAPY_ACCOUNTS.Amount = QDBISignedNumToVar(New String(sQDBIInt.Amount), 2)
                        ANewAPY_ACCOUNTS.LiabFlag = HPStrToVBStr(New String(sQDBIInt.LiabFlag))
                        ANewAPY_ACCOUNTS.UtFlag = HPStrToVBStr(New String(sQDBIInt.UtFlag))
                        ANewAPY_ACCOUNTS.InvNo = HPStrToVBStr(New String(sQDBIInt.InvNo))
                        ANewAPY_ACCOUNTS.Aa1099Flag = HPStrToVBStr(New String(sQDBIInt.Aa1099Flag))
                        ANewAPY_ACCOUNTS.DiscountPct = QDBISignedNumToVar(New String(sQDBIInt.DiscountPct), 2)
                        ANewAPY_ACCOUNTS.OverrideTrans = HPStrToVBStr(New String(sQDBIInt.OverrideTrans))
                        ANewAPY_ACCOUNTS.Velposted = HPStrToVBStr(New String(sQDBIInt.Velposted))
                        ANewAPY_ACCOUNTS.DiscountFlag = HPStrToVBStr(New String(sQDBIInt.DiscountFlag))
                        ANewAPY_ACCOUNTS.Filler = HPStrToVBStr(New String(sQDBIInt.Filler))
                        ANewAPY_ACCOUNTS.RcTransDate = HPUnsignedNumToVBDate(New String(sQDBIInt.RcTransDate))
                        ANewAPY_ACCOUNTS.RcVendorDesc = HPStrToVBStr(New String(sQDBIInt.RcVendorDesc))
                        ANewAPY_ACCOUNTS.RcVeNo = HPStrToVBStr(New String(sQDBIInt.RcVeNo))
                        ANewAPY_ACCOUNTS.RcObNo = HPStrToVBStr(New String(sQDBIInt.RcObNo))
                        ANewAPY_ACCOUNTS.RcCheckNo = HPStrToVBStr(New String(sQDBIInt.RcCheckNo))
                        ' Because the QDBI record has no ViDi, ViVe or ViInv, these three are
                        ' filled from DiNo, VeNo and InvNo, with DiNo passing through the same
                        ' DeflateString call as above.
                        ANewAPY_ACCOUNTS.ViDi = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                        ANewAPY_ACCOUNTS.ViVe = HPStrToVBStr(New String(sQDBIInt.VeNo))
                        ANewAPY_ACCOUNTS.ViInv = HPStrToVBStr(New String(sQDBIInt.InvNo))
                        ANewAPY_ACCOUNTS.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        ANewAPY_ACCOUNTS.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' AuditTime uses HPUnsignedNumToVar with 0, while the QDBI dates use
                        ' HPUnsignedNumToVBDate.
                        ANewAPY_ACCOUNTS.AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                    Case Else
                        ' Any format other than QDBI parses str as the 254-byte HP layout and
                        ' replaces the shared sHPInt.
                        sHPInt = sHPInt.FromString(str)
                        ANewAPY_ACCOUNTS.WrNo = HPStrToVBStr(New String(sHPInt.WrNo))
                        ANewAPY_ACCOUNTS.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
                        ANewAPY_ACCOUNTS.YrNo = HPStrToVBStr(New String(sHPInt.YrNo))
                        ANewAPY_ACCOUNTS.DatePaid = COMPToVBDate(New String(sHPInt.DatePaid))
                        ANewAPY_ACCOUNTS.VeNo = HPStrToVBStr(New String(sHPInt.VeNo))
                        ANewAPY_ACCOUNTS.VeName = HPStrToVBStr(New String(sHPInt.VeName))
                        ANewAPY_ACCOUNTS.RefType = HPStrToVBStr(New String(sHPInt.RefType))
                        ANewAPY_ACCOUNTS.RefNo = HPStrToVBStr(New String(sHPInt.RefNo))
                        ANewAPY_ACCOUNTS.Acctclass = HPStrToVBStr(New String(sHPInt.Acctclass))
                        ' The HP amount is 8 raw characters and goes through COMP3ToVar with 13
                        ' and 2, whereas QDBI keeps the amount as 16 characters.
                        ANewAPY_ACCOUNTS.Amount = COMP3ToVar(New String(sHPInt.Amount), 13, 2)
                        ANewAPY_ACCOUNTS.LiabFlag = HPStrToVBStr(New String(sHPInt.LiabFlag))
                        ANewAPY_ACCOUNTS.UtFlag = HPStrToVBStr(New String(sHPInt.UtFlag))
                        ANewAPY_ACCOUNTS.InvNo = HPStrToVBStr(New String(sHPInt.InvNo))
                        ANewAPY_ACCOUNTS.Aa1099Flag = HPStrToVBStr(New String(sHPInt.Aa1099Flag))
                        ' DiscountPct and AuditTime go through COMPToVar, and the three HP dates
                        ' go through COMPToVBDate, not the text converter.
                        ANewAPY_ACCOUNTS.DiscountPct = COMPToVar(New String(sHPInt.DiscountPct), 2)
                        ANewAPY_ACCOUNTS.OverrideTrans = HPStrToVBStr(New String(sHPInt.OverrideTrans))
                        ANewAPY_ACCOUNTS.Velposted = HPStrToVBStr(New String(sHPInt.Velposted))
                        ANewAPY_ACCOUNTS.DiscountFlag = HPStrToVBStr(New String(sHPInt.DiscountFlag))
                        ANewAPY_ACCOUNTS.Filler = HPStrToVBStr(New String(sHPInt.Filler))
                        ANewAPY_ACCOUNTS.RcTransDate = COMPToVBDate(New String(sHPInt.RcTransDate))
                        ANewAPY_ACCOUNTS.RcVendorDesc = HPStrToVBStr(New String(sHPInt.RcVendorDesc))
                        ANewAPY_ACCOUNTS.RcVeNo = HPStrToVBStr(New String(sHPInt.RcVeNo))
                        ANewAPY_ACCOUNTS.RcObNo = HPStrToVBStr(New String(sHPInt.RcObNo))
                        ANewAPY_ACCOUNTS.RcCheckNo = HPStrToVBStr(New String(sHPInt.RcCheckNo))
                        ANewAPY_ACCOUNTS.ViDi = HPStrToVBStr(New String(sHPInt.ViDi))
                        ANewAPY_ACCOUNTS.ViVe = HPStrToVBStr(New String(sHPInt.ViVe))
                        ANewAPY_ACCOUNTS.ViInv = HPStrToVBStr(New String(sHPInt.ViInv))
                        ANewAPY_ACCOUNTS.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                        ANewAPY_ACCOUNTS.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                        ANewAPY_ACCOUNTS.AuditTime = COMPToVar(New String(sHPInt.AuditTime), 0)
                End Select
                ' The result is returned by value, and no field of Me is assigned in either
                ' branch.
                FromString = ANewAPY_ACCOUNTS
            Catch t As Exception
                ' A failure in the inner FromString has already shown its own message box and been
                ' wrapped once. It reaches this point as an ApplicationException, and its text is
                ' nested inside a second one.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>APY_ACCOUNTS.  message>" & t.Message.ToString() & "<stacktrace>" & t.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>APY_ACCOUNTS.  message>" & t.Message.ToString() & "<stacktrace>" & t.StackTrace.ToString())
            End Try
        End Function
        ''' <summary>
        ''' Serializes Me through AsString with the given format, and the obj argument is not read.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Parses str into a new APY_ACCOUNTS and converts it to IMasterfileRetriever, which boxes
        ''' a copy of the structure. Me is left unchanged apart from the shared sHPInt or sQDBIInt.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return CType(Me.FromString(str, DataFormatString), LorroZo.TELTANORNetBase.IMasterfileRetriever)
        End Function
    End Structure

End Class
