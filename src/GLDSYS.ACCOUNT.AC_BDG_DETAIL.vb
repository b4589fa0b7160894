Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORInternationalization
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetShared


Partial Public Class GLDSYS

    ''' <summary>
    ''' Represents the GL system's ACCOUNT Masterfile. This holds info on the activity that has occurred in a given account.
    ''' </summary>
    Partial Public Structure ACCOUNT
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Converts a string into an Account structure.  Should be the exact opposite of AsString.
        ''' </summary>
        ''' <param name="str"></param>
        ''' <param name="DataFormatString"></param>
        ''' <returns></returns>
        Public Function FromString(str As String, DataFormatString As String) As ACCOUNT
            Try
                Dim tempStruct As New ACCOUNT(Nothing)
                Dim sTemp As String
                ' Any format other than QDBI, after trimming and upper-casing, goes to the HP
                ' layout, and that includes an empty string.
                sTemp = Trim(UCase(DataFormatString))
                Select Case sTemp
                    Case "QDBI"
                        '----NOTE---->  If Any changes are made to the QDBIStruct structure above,
                        '               then they should be reflected here!  Initialize first though!
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The QDBI district is 3 characters and the QDBI year 4, against 2 each in
                        ' the HP layout, and DeflateString is called with width 2.
                        tempStruct.Dist = DeflateString(sQDBIInt.Dist, 2, "0", True)
                        tempStruct.Year = QDBIYearToVBStr(sQDBIInt.Year, "XX")
                        tempStruct.Acctclass = HPStrToVBStr(sQDBIInt.Acctclass)
                        ' QDBIStruct has no DiNo, YrNo, PiDiNo or PiFyNo fields, so these are
                        ' filled from the same district and year as Dist and Year. After a QDBI
                        ' read they always equal those two.
                        tempStruct.DiNo = DeflateString(sQDBIInt.Dist, 2, "0", True)
                        tempStruct.YrNo = QDBIYearToVBStr(sQDBIInt.Year, "XX")
                        tempStruct.PiDiNo = DeflateString(sQDBIInt.Dist, 2, "0", True)
                        tempStruct.PiFyNo = QDBIYearToVBStr(sQDBIInt.Year, "XX")
                        tempStruct.PseudoCode = HPStrToVBStr(sQDBIInt.PseudoCode)
                        tempStruct.Status = HPStrToVBStr(sQDBIInt.Status)
                        tempStruct.RollFlag = HPStrToVBStr(sQDBIInt.RollFlag)
                        tempStruct.CloseDate = HPUnsignedNumToVBDate(sQDBIInt.CloseDate)
                        ' QDBI amounts are 16-character signed fields read with 2 implied
                        ' decimals, the same scale as the packed fields in the HP branch.
                        tempStruct.App = CDbl(QDBISignedNumToVar(sQDBIInt.App, 2))
                        tempStruct.Rev = CDbl(QDBISignedNumToVar(sQDBIInt.Rev, 2))
                        tempStruct.Work = CDbl(QDBISignedNumToVar(sQDBIInt.Work, 2))
                        tempStruct.Exp = CDbl(QDBISignedNumToVar(sQDBIInt.Exp, 2))
                        tempStruct.Pend = CDbl(QDBISignedNumToVar(sQDBIInt.Pend, 2))
                        tempStruct.Enc = CDbl(QDBISignedNumToVar(sQDBIInt.Enc, 2))
                        tempStruct.PreEnc = CDbl(QDBISignedNumToVar(sQDBIInt.PreEnc, 2))
                        tempStruct.Desc = HPStrToVBStr(sQDBIInt.Desc)
                        tempStruct.StCode = HPStrToVBStr(sQDBIInt.StCode)
                        tempStruct.DateLastUsed = HPUnsignedNumToVBDate(sQDBIInt.DateLastUsed)
                        ' Scale 0 gives a whole number. CType to Int32 throws OverflowException
                        ' above 2,147,483,647, and the Catch below reports it.
                        tempStruct.TimeLastUsed = CType(HPUnsignedNumToVar(sQDBIInt.TimeLastUsed, 0), Int32)
                        tempStruct.LastProcessName = HPStrToVBStr(sQDBIInt.LastProcessName)
                        tempStruct.OprLastUsed = HPStrToVBStr(sQDBIInt.OprLastUsed)
                        tempStruct.DateChanged = HPUnsignedNumToVBDate(sQDBIInt.DateChanged)
                        tempStruct.OprChanged = HPStrToVBStr(sQDBIInt.OprChanged)
                        tempStruct.TimeChanged = CType(HPUnsignedNumToVar(sQDBIInt.TimeChanged, 0), Int32)

                    Case Else
                        '----NOTE---->  If Any changes are made to the HPStruct structure above,
                        '               then they should be reflected here!  Initialize first though!
                        sHPInt = sHPInt.FromString(str)
                        tempStruct.Dist = HPStrToVBStr(sHPInt.Dist)
                        tempStruct.Year = HPStrToVBStr(sHPInt.Year)
                        tempStruct.Acctclass = HPStrToVBStr(sHPInt.Acctclass)
                        tempStruct.DiNo = HPStrToVBStr(sHPInt.DiNo)
                        tempStruct.YrNo = HPStrToVBStr(sHPInt.YrNo)
                        tempStruct.PiDiNo = HPStrToVBStr(sHPInt.PiDiNo)
                        tempStruct.PiFyNo = HPStrToVBStr(sHPInt.PiFyNo)
                        tempStruct.PseudoCode = HPStrToVBStr(sHPInt.PseudoCode)
                        tempStruct.Status = HPStrToVBStr(sHPInt.Status)
                        tempStruct.RollFlag = HPStrToVBStr(sHPInt.RollFlag)
                        ' HP dates and times are 4-byte COMP binary fields, while amounts are
                        ' 8-byte packed-decimal fields.
                        tempStruct.CloseDate = COMPToVBDate(sHPInt.CloseDate)
                        ' These are 13 digits with 2 implied decimals. Stored digits 0000001234567
                        ' read as 12345.67, and the largest magnitude is 99,999,999,999.99.
                        tempStruct.App = CDbl(COMP3ToVar(sHPInt.App, 13, 2))
                        tempStruct.Rev = CDbl(COMP3ToVar(sHPInt.Rev, 13, 2))
                        tempStruct.Work = CDbl(COMP3ToVar(sHPInt.Work, 13, 2))
                        tempStruct.Exp = CDbl(COMP3ToVar(sHPInt.Exp, 13, 2))
                        tempStruct.Pend = CDbl(COMP3ToVar(sHPInt.Pend, 13, 2))
                        tempStruct.Enc = CDbl(COMP3ToVar(sHPInt.Enc, 13, 2))
                        tempStruct.PreEnc = CDbl(COMP3ToVar(sHPInt.PreEnc, 13, 2))
                        tempStruct.Desc = HPStrToVBStr(sHPInt.Desc)
                        tempStruct.StCode = HPStrToVBStr(sHPInt.StCode)
                        tempStruct.DateLastUsed = COMPToVBDate(sHPInt.DateLastUsed)
                        tempStruct.TimeLastUsed = CType(COMPToVar(sHPInt.TimeLastUsed, 0), Int32)
                        tempStruct.LastProcessName = HPStrToVBStr(sHPInt.LastProcessName)
                        tempStruct.OprLastUsed = HPStrToVBStr(sHPInt.OprLastUsed)
                        tempStruct.DateChanged = COMPToVBDate(sHPInt.DateChanged)
                        tempStruct.OprChanged = HPStrToVBStr(sHPInt.OprChanged)
                        tempStruct.TimeChanged = CType(COMPToVar(sHPInt.TimeChanged, 0), Int32)
                End Select
                '----NOTE---->  The Schema Table name should be used for the next line!
                FromString = tempStruct

            Catch ex As Exception
                ' A modal message box is shown first, so the call waits until a user closes it.
                ' The rethrown ApplicationException carries the original message and stack trace
                ' as text only, not as InnerException.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not used, and the result is always this instance encoded in the requested layout.
        ''' </summary>
        Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' This instance is left unchanged. The caller gets a new boxed ACCOUNT and must cast it
        ''' back.
        ''' </summary>
        Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#Region "   Private Structures to support Public Functions"
        ' In the MARS 2.2 Studio program, this was the declaration that was used to 
        ' move information to and from ACF
        ' type VARACCTBAL is record              ! general account balance array
        '     D.YEAR lit(DI.YEAR)
        '     D.ACCTCLASS lit(DI.ACCTCLASS)
        '     D.DINO lit(DI.YEAR)
        '     D.YRNO lit(DI.YEAR)
        '     D.PIDINO lit(DI.YEAR)
        '     D.PIFYNO lit(DI.YEAR)
        '     D.PSEUDOCODE lit(DI.PSEUDOCODE)
        '     D.ACCTTYPE lit(DI.ACCTTYPE) when(&[50,1])
        '     D.STATUS lit(DI.STATUS)                 ! A account active, N non active
        '     D.ROLLFLAG lit(DI.ROLLFLAG)             ! A rollable at year-end, N non rollable
        '     D.CLOSEDATE lit(DI.CLOSEDATE) when(&[52,4])
        '     D.APP lit(ACCT.QDBI.BASE2) signed n(13) when(&[56,7])    ! signed number - 6 places scale 2
        '     D.REV lit(ACCT.QDBI.BASE2) signed n(13) when(&[63,7])    ! signed number - 6 places scale 2
        '     D.WORK lit(ACCT.QDBI.BASE2) signed n(13) when(&[70,7])    ! signed number - 6 places scale 2
        '     D.EXP lit(ACCT.QDBI.BASE1) signed n(13) when(&[77,7])    ! signed number - 6 places scale 2
        '     D.PEND lit(ACCT.QDBI.BASE1) signed n(13) when(&[84,7])    ! signed number - 6 places scale 2
        '     D.ENC lit(ACCT.QDBI.BASE1) signed n(13) when(&[91,7])    ! signed number - 6 places scale 2
        '     D.PREENC lit(ACCT.QDBI.BASE1) signed n(13) when(&[98,7])    ! signed number - 6 places scale 2
        '     D.DESC lit(DI.DESC) when(&[7,30])
        '     D.STCODE lit(DI.STCODE)
        '     D.LASTUSEDT lit(DI.TRANSDATE) when(&[135,4])
        '     D.LASTUSETM lit(DI.TRANSTIME) when(&[139,4])
        '     D.PROCESSNAME lit(DI.PROCESSNAME)
        '     D.LASTOPR lit(DI.OPERATOR)
        '     D.CHANGEDATE lit(DI.DATEVAR) when(&[156,4])
        '     D.CHANGEBY lit(DI.OPERATOR)
        '     D.CHANGETM lit(DI.TRANSTIME)
        ' end type

        ''' <summary>
        ''' Defines the layout of an HP9000 formatted Account structure in memory to assist in moving data between VB.NET and QuickBASIC.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)>
        Private Structure HPStruct
            ''' <summary>
            ''' Field order and SizeConst values fix the byte offsets of the record. With the
            ''' default Ansi character set each Char marshals as one byte, so this layout totals 196
            ''' bytes. Changing any width shifts every later field and must be matched in
            ''' ACCOUNT.FromString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Year() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PiDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PiFyNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PseudoCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Status() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RollFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CloseDate() As Char
            ''' <summary>
            ''' Each amount is an 8-byte packed-decimal field, and the seven of them span bytes 70
            ''' to 125.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend App() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Rev() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Work() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Exp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Pend() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Enc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PreEnc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend StCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateLastUsed() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TimeLastUsed() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LastProcessName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OprLastUsed() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateChanged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OprChanged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TimeChanged() As Char

            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf measures the unmanaged layout of 196 bytes, not the managed
                    ' arrays.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim Buffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim TmpIntPtr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, TmpIntPtr, True)
                        Marshal.Copy(TmpIntPtr, Buffer, 0, size)
                    Finally
                        Marshal.FreeHGlobal(TmpIntPtr)
                    End Try
                    ' Each byte becomes one character through Chr, which maps bytes above 127 by
                    ' the current ANSI code page. FromString reverses this with
                    ' StringToHGlobalAnsi, so packed bytes survive a round trip only while both
                    ' use the same single-byte code page.
                    AsString = ByteArrayToString(Buffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character plus a terminating zero,
                    ' and PtrToStructure then reads the full layout from that buffer. So a shorter
                    ' str is first padded with spaces to 196 characters, and anything past that is ignored.
                    If str IsNot Nothing AndAlso str.Length < size Then str = str.PadRight(size)
                    Dim TmpIntPtr As IntPtr = Marshal.StringToHGlobalAnsi(str)
                    Dim tempHPStruct As HPStruct = CType(Marshal.PtrToStructure(TmpIntPtr, Me.GetType), HPStruct)
                    ' PtrToStructure has already copied the bytes into new managed arrays, so the
                    ' buffer can be freed before returning.
                    Marshal.FreeHGlobal(TmpIntPtr)
                    FromString = tempHPStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing buffer yields a blank record of 196 spaces, while an empty array
                    ' yields an empty string.
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), size)
                        Exit Function
                    End If
                    Dim sb As New StringBuilder
                    For Each bValue As Byte In byteArray
                        sb.Append(Chr(bValue))
                    Next
                    ByteArrayToString = sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return (New UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Defines the layout of a QDBI formatted Account structure in memory to assist in moving data between VB.NET and QuickBASIC.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' The QDBI layout totals 313 bytes at one byte per Char, with wider fields than the HP
            ''' layout. Field order fixes byte offsets and must match the QDBI branch of
            ''' ACCOUNT.FromString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Year() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend PseudoCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Status() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RollFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CloseDate() As Char
            ''' <summary>
            ''' Each amount takes 16 bytes here, twice the HP packed width, and the seven of them
            ''' span bytes 91 to 202.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend App() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Rev() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Work() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Exp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Pend() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Enc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend PreEnc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend StCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateLastUsed() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TimeLastUsed() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LastProcessName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OprLastUsed() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChanged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OprChanged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TimeChanged() As Char

            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim Buffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim TmpIntPtr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, TmpIntPtr, True)
                        Marshal.Copy(TmpIntPtr, Buffer, 0, size)
                    Finally
                        Marshal.FreeHGlobal(TmpIntPtr)
                    End Try
                    AsString = ByteArrayToString(Buffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' As in HPStruct, a shorter str is padded with spaces to 313 characters, and
                    ' characters past that are ignored.
                    Dim TmpIntPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim tempQDBIStruct As QDBIStruct = CType(Marshal.PtrToStructure(TmpIntPtr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(TmpIntPtr)
                    FromString = tempQDBIStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A Nothing buffer yields 313 spaces, while an empty array yields an empty
                        ' string.
                        ByteArrayToString = New String(CChar(Space(1)), size)
                        Exit Function
                    End If
                    Dim sb As New StringBuilder
                    For Each bValue As Byte In byteArray
                        sb.Append(Chr(bValue))
                    Next
                    ByteArrayToString = sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return (New UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>ACCOUNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region

    End Structure

    ''' <summary>
    ''' A structure used to interact with the AC_BDG_DETAIL masterfile. Allows for easy transfer between .NET and HP masterfiles that use a COMP3 data type.
    ''' </summary>
    Partial Public Structure AC_BDG_DETAIL
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are created only by the New(dummy) constructor. A value made with Dim
        ''' or with New AC_BDG_DETAIL() has both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' A string representing the UCD/district code.
        ''' </summary>
        Public Dist As String

        ''' <summary>
        ''' A string representing the fiscal year code.
        ''' </summary>
        Public Year As String

        ''' <summary>
        ''' A string representing the account class for this balance.
        ''' </summary>
        Public Acctclass As String

        ''' <summary>
        ''' A string describing the detail item.
        ''' </summary>
        Public Desc As String

        ''' <summary>
        ''' A decimal representing the amount for the first budgeting period.
        ''' </summary>
        Public Amount1 As Double

        ''' <summary>
        ''' A decimal representing the amount for the second defined budgeting period.
        ''' </summary>
        Public Amount2 As Double

        ''' <summary>
        ''' A decimal representing the amount for the third defined budgeting period.
        ''' </summary>
        Public Amount3 As Double

        ''' <summary>
        ''' A date indicating when the record was added/changed last.
        ''' </summary>
        Public AuditDate As Date

        ''' <summary>
        ''' An int representing the time at which the detail line was added/changed.
        ''' </summary>
        Public AuditTime As Int32

        ''' <summary>
        ''' A string representing the ID of the last person to add/update the record (user ID).
        ''' </summary>
        Public AuditId As String

        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Structures cannot declare a parameterless Sub New, so this overload takes a parameter it
        ''' never reads. Me.New() resets every field to its default before the two objects are
        ''' created.
        ''' </summary>
        Public Sub New(dummy As String)
            Me.New()
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

    End Structure

End Class
