' Maps one fixed-width seniority record between its raw text form and a structure of typed public
' fields. The nested HPStruct lays the raw record out as consecutive char arrays whose SizeConst
' values fix each field's width and offset. Its AsString marshals those chars back into one
' string. FromString picks a layout from the format name: "QDBI" is parsed through sQDBIInt and
' any other name through sHPInt, and each raw field is then converted into the matching public
' field with QSSHPNET helpers. ObjectToString and StringToObject expose the two directions through
' IMasterfileRetriever, and each catch block shows a message box before rethrowing as
' ApplicationException.
Imports System.Runtime.InteropServices
Imports TELTANOR.TELTANORNetAPI.TELTANORNetAPI
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSNETBase
Imports VB = Microsoft.VisualBasic

Partial Public Class PERPAY

    Partial Public Structure PYH_D_CL_SENIORITY
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public DiSsn As String
        ''' <summary>
        ''' Only the HP layout path sets this field. After a QDBI parse it keeps the value it got
        ''' from the New(Nothing) construction.
        ''' </summary>
        Public Ssn0 As Integer
        Public Ssn As Integer
        Public DiNo As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
        Public WrNo As String
        ''' <summary>
        ''' The QDBI path converts this field with QDBIYearToVBStr and the extra argument "XX". The
        ''' HP path copies the two raw chars as text.
        ''' </summary>
        Public YrNo As String
        Public EffDate As Date
        Public PayPerBeg As Integer
        Public PayPerEnd As Integer
        Public Position As String
        Public JobCode As String
        Public JobCategory As String
        Public JobFamily As String
        Public BuNo As String
        Public Location As String
        Public SalSched As String
        Public Range As String
        Public [Step] As String
        ''' <summary>
        ''' Fte through Units are decoded with a final scale-like argument: 4 for Fte, 3 for
        ''' SenHours and 2 for the rest. Both layouts use the same value for a given field, so a
        ''' change in one branch must be mirrored in the other.
        ''' </summary>
        Public Fte As Double
        Public MoYr As Double
        Public DaYr As Double
        Public HrDa As Double
        Public SenHours As Double
        Public Gross As Double
        Public Net As Double
        Public Rate As Double
        Public Units As Double
        Public RateType As String
        Public UnitType As String
        Public PayType As String
        Public PaySchedule As String
        ''' <summary>
        ''' FromString writes indices 0 through 19 from MiscFlag_1 through MiscFlag_20, so the array
        ''' supplied at construction needs 20 slots. A shorter array raises an index error inside
        ''' the Try, which surfaces as ApplicationException.
        ''' </summary>
        <ArraySize(19)> Public MiscFlag() As String
        Public Remarks As String
        Public WorkCalendar As String
        ''' <summary>
        ''' Only the HP layout fills this field. A QDBI parse leaves it as constructed.
        ''' </summary>
        Public Rfu As String

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Offsets are running sums. DiSsn covers chars 0–1 and Ssn0 covers char 2, so Ssn
            ''' starts at offset 3 and ends at 11.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayPerBeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayPerEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Position() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend JobCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend JobCategory() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend JobFamily() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BuNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Location() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SalSched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Range() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend [Step]() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Fte() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MoYr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaYr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend HrDa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SenHours() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Gross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Net() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Rate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Units() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RateType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UnitType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PaySchedule() As Char
            ''' <summary>
            ''' The twenty one-char flags map to MiscFlag(0) through MiscFlag(19) in FromString,
            ''' which is one below their suffix.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Remarks() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WorkCalendar() As Char
            ''' <summary>
            ''' The char widths add up to 220, and Rfu holds the last 46 chars, from offset 174 to
            ''' 220.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=46)> Friend Rfu() As Char

            ''' <summary>
            ''' Produces the raw record text by marshaling the structure into a temporary unmanaged
            ''' block and reading its bytes back.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The same size is used for the allocation, the buffer and the copy, so all
                    ' three agree on the record length.
                    Dim readLen As Integer = Marshal.SizeOf(Me)
                    ' In VB the upper bound is SizeOf - 1, which gives exactly SizeOf bytes.
                    Dim buffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(readLen)
                    Try
                        ' Copies the fields in declaration order. A char array shorter than its
                        ' SizeConst makes this call throw, and the Catch below turns that into
                        ' ApplicationException.
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' Pulls the marshaled block into the managed buffer so that the unmanaged
                        ' memory can be released before the string is built.
                        Marshal.Copy(ptr, buffer, 0, readLen)
                    Finally
                        ' Runs even when marshaling or copying throws, so the unmanaged block is
                        ' always released.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The string is built from exactly readLen bytes, so its content follows the
                    ' field order and widths above.
                    AsString = ByteArrayToString(buffer)
                Catch ex As Exception
                    ' The dialog blocks until someone dismisses it, and only then is the exception
                    ' raised.
                    MsgBox("Error in Internal AsString.  " +
                       "Class>PERPAY and structure>PYH_D_CL_SENIORITY.  " +
                       "message>" + ex.Message.ToString + "<stacktrace>" +
                       ex.StackTrace.ToString)
                    ' The new exception carries only the text of the original message and stack
                    ' trace, with no inner exception, so callers cannot catch by the original
                    ' type.
                    Throw New ApplicationException("Error in Internal AsString.  " +
                       "Class>PERPAY and structure>PYH_D_CL_SENIORITY.  " +
                       "message>" + ex.Message.ToString + "<stacktrace>" +
                       ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Builds a new record from raw text. The format name chooses which raw layout parses the
        ''' string and which helper decodes each field.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As PYH_D_CL_SENIORITY
            Try
                ' Starting from a fresh instance means that fields a branch does not assign keep
                ' their constructed values, not values from the instance this method is called on.
                Dim tmpMasterfile As New PYH_D_CL_SENIORITY(Nothing)
                ' The format name is trimmed and upper-cased before matching, so " qdbi " selects
                ' the QDBI branch.
                Select Case String.Copy(Trim(UCase(DataFormatString)))
                    Case "QDBI"
                        ' Parses the raw string into sQDBIInt and stores the result back,
                        ' replacing what that variable held before.
                        sQDBIInt = sQDBIInt.FromString(str)
                        tmpMasterfile.DiSsn = QSSHPNET.DeflateString(sQDBIInt.DiSsn, 2, "0", True)
                        tmpMasterfile.Ssn = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Ssn, 0)
                        tmpMasterfile.DiNo = QSSHPNET.DeflateString(sQDBIInt.DiSsn, 2, "0", True)
                        tmpMasterfile.AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                        ' QDBI dates are decoded as unsigned numbers, while the HP branch decodes
                        ' the same fields with COMPToVBDate. Each branch has to keep its own
                        ' helper.
                        tmpMasterfile.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        tmpMasterfile.AuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                        tmpMasterfile.WrNo = QSSHPNET.HPStrToVBStr(sQDBIInt.WrNo)
                        tmpMasterfile.YrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
                        tmpMasterfile.EffDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.EffDate)
                        tmpMasterfile.PayPerBeg = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PayPerBeg, 0)
                        tmpMasterfile.PayPerEnd = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PayPerEnd, 0)
                        tmpMasterfile.Position = QSSHPNET.HPStrToVBStr(sQDBIInt.Position)
                        tmpMasterfile.JobCode = QSSHPNET.HPStrToVBStr(sQDBIInt.JobCode)
                        tmpMasterfile.JobCategory = QSSHPNET.HPStrToVBStr(sQDBIInt.JobCategory)
                        tmpMasterfile.JobFamily = QSSHPNET.HPStrToVBStr(sQDBIInt.JobFamily)
                        tmpMasterfile.BuNo = QSSHPNET.HPStrToVBStr(sQDBIInt.BuNo)
                        tmpMasterfile.Location = QSSHPNET.HPStrToVBStr(sQDBIInt.Location)
                        tmpMasterfile.SalSched = QSSHPNET.HPStrToVBStr(sQDBIInt.SalSched)
                        tmpMasterfile.Range = QSSHPNET.HPStrToVBStr(sQDBIInt.Range)
                        tmpMasterfile.Step = QSSHPNET.HPStrToVBStr(sQDBIInt.Step)
                        ' The QDBI branch decodes numeric amounts with QDBISignedNumToVar and a
                        ' single scale argument, which is the same as the last argument used for
                        ' that field in the HP branch.
                        tmpMasterfile.Fte = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Fte, 4)
                        tmpMasterfile.MoYr = QSSHPNET.QDBISignedNumToVar(sQDBIInt.MoYr, 2)
                        tmpMasterfile.DaYr = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DaYr, 2)
                        tmpMasterfile.HrDa = QSSHPNET.QDBISignedNumToVar(sQDBIInt.HrDa, 2)
                        tmpMasterfile.SenHours = QSSHPNET.QDBISignedNumToVar(sQDBIInt.SenHours, 3)
                        tmpMasterfile.Gross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Gross, 2)
                        tmpMasterfile.Net = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Net, 2)
                        tmpMasterfile.Rate = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Rate, 2)
                        tmpMasterfile.Units = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Units, 2)
                        tmpMasterfile.RateType = QSSHPNET.HPStrToVBStr(sQDBIInt.RateType)
                        tmpMasterfile.UnitType = QSSHPNET.HPStrToVBStr(sQDBIInt.UnitType)
                        tmpMasterfile.PayType = QSSHPNET.HPStrToVBStr(sQDBIInt.PayType)
                        tmpMasterfile.PaySchedule = QSSHPNET.HPStrToVBStr(sQDBIInt.PaySchedule)
                        ' The flag arrays are zero-based, so MiscFlag_1 lands in index 0 and
                        ' MiscFlag_20 lands in index 19.
                        tmpMasterfile.MiscFlag(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_1)
                        tmpMasterfile.MiscFlag(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_2)
                        tmpMasterfile.MiscFlag(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_3)
                        tmpMasterfile.MiscFlag(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_4)
                        tmpMasterfile.MiscFlag(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_5)
                        tmpMasterfile.MiscFlag(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_6)
                        tmpMasterfile.MiscFlag(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_7)
                        tmpMasterfile.MiscFlag(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_8)
                        tmpMasterfile.MiscFlag(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_9)
                        tmpMasterfile.MiscFlag(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_10)
                        tmpMasterfile.MiscFlag(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_11)
                        tmpMasterfile.MiscFlag(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_12)
                        tmpMasterfile.MiscFlag(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_13)
                        tmpMasterfile.MiscFlag(13) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_14)
                        tmpMasterfile.MiscFlag(14) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_15)
                        tmpMasterfile.MiscFlag(15) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_16)
                        tmpMasterfile.MiscFlag(16) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_17)
                        tmpMasterfile.MiscFlag(17) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_18)
                        tmpMasterfile.MiscFlag(18) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_19)
                        tmpMasterfile.MiscFlag(19) = QSSHPNET.HPStrToVBStr(sQDBIInt.MiscFlag_20)
                        tmpMasterfile.Remarks = QSSHPNET.HPStrToVBStr(sQDBIInt.Remarks)
                        tmpMasterfile.WorkCalendar = QSSHPNET.HPStrToVBStr(sQDBIInt.WorkCalendar)
                    ' Every format name other than "QDBI" falls through to this branch, including
                    ' an empty or misspelled one.
                    Case Else
                        ' Parses the raw string into sHPInt and stores the result back, replacing
                        ' what that variable held before.
                        sHPInt = sHPInt.FromString(str)
                        tmpMasterfile.DiSsn = QSSHPNET.HPStrToVBStr(sHPInt.DiSsn)
                        tmpMasterfile.Ssn0 = QSSHPNET.HPUnsignedNumToVar(sHPInt.Ssn0, 0)
                        tmpMasterfile.Ssn = QSSHPNET.HPUnsignedNumToVar(sHPInt.Ssn, 0)
                        tmpMasterfile.DiNo = QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
                        tmpMasterfile.AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                        ' This layout decodes dates and integer periods with the COMP helpers,
                        ' whereas the QDBI branch uses unsigned-number helpers for the same
                        ' fields.
                        tmpMasterfile.AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                        tmpMasterfile.AuditTime = QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
                        tmpMasterfile.WrNo = QSSHPNET.HPStrToVBStr(sHPInt.WrNo)
                        tmpMasterfile.YrNo = QSSHPNET.HPStrToVBStr(sHPInt.YrNo)
                        tmpMasterfile.EffDate = QSSHPNET.COMPToVBDate(sHPInt.EffDate)
                        tmpMasterfile.PayPerBeg = QSSHPNET.COMPToVar(sHPInt.PayPerBeg, 0)
                        tmpMasterfile.PayPerEnd = QSSHPNET.COMPToVar(sHPInt.PayPerEnd, 0)
                        tmpMasterfile.Position = QSSHPNET.HPStrToVBStr(sHPInt.Position)
                        tmpMasterfile.JobCode = QSSHPNET.HPStrToVBStr(sHPInt.JobCode)
                        tmpMasterfile.JobCategory = QSSHPNET.HPStrToVBStr(sHPInt.JobCategory)
                        tmpMasterfile.JobFamily = QSSHPNET.HPStrToVBStr(sHPInt.JobFamily)
                        tmpMasterfile.BuNo = QSSHPNET.HPStrToVBStr(sHPInt.BuNo)
                        tmpMasterfile.Location = QSSHPNET.HPStrToVBStr(sHPInt.Location)
                        tmpMasterfile.SalSched = QSSHPNET.HPStrToVBStr(sHPInt.SalSched)
                        tmpMasterfile.Range = QSSHPNET.HPStrToVBStr(sHPInt.Range)
                        tmpMasterfile.Step = QSSHPNET.HPStrToVBStr(sHPInt.Step)
                        ' COMP3ToVar takes two numbers per field. The last one matches the QDBI
                        ' scale (4 here). The middle one varies by field: 3 for Fte, 8 for
                        ' SenHours, 9 for Gross and Net, and 5 for Rate and Units.
                        tmpMasterfile.Fte = QSSHPNET.COMP3ToVar(sHPInt.Fte, 3, 4)
                        ' MoYr, DaYr and HrDa are read with COMPToVar and scale 2. HPStruct gives
                        ' them 2, 4 and 2 chars respectively.
                        tmpMasterfile.MoYr = QSSHPNET.COMPToVar(sHPInt.MoYr, 2)
                        tmpMasterfile.DaYr = QSSHPNET.COMPToVar(sHPInt.DaYr, 2)
                        tmpMasterfile.HrDa = QSSHPNET.COMPToVar(sHPInt.HrDa, 2)
                        tmpMasterfile.SenHours = QSSHPNET.COMP3ToVar(sHPInt.SenHours, 8, 3)
                        tmpMasterfile.Gross = QSSHPNET.COMP3ToVar(sHPInt.Gross, 9, 2)
                        tmpMasterfile.Net = QSSHPNET.COMP3ToVar(sHPInt.Net, 9, 2)
                        tmpMasterfile.Rate = QSSHPNET.COMP3ToVar(sHPInt.Rate, 5, 2)
                        tmpMasterfile.Units = QSSHPNET.COMP3ToVar(sHPInt.Units, 5, 2)
                        tmpMasterfile.RateType = QSSHPNET.HPStrToVBStr(sHPInt.RateType)
                        tmpMasterfile.UnitType = QSSHPNET.HPStrToVBStr(sHPInt.UnitType)
                        tmpMasterfile.PayType = QSSHPNET.HPStrToVBStr(sHPInt.PayType)
                        tmpMasterfile.PaySchedule = QSSHPNET.HPStrToVBStr(sHPInt.PaySchedule)
                        tmpMasterfile.MiscFlag(0) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_1)
                        tmpMasterfile.MiscFlag(1) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_2)
                        tmpMasterfile.MiscFlag(2) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_3)
                        tmpMasterfile.MiscFlag(3) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_4)
                        tmpMasterfile.MiscFlag(4) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_5)
                        tmpMasterfile.MiscFlag(5) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_6)
                        tmpMasterfile.MiscFlag(6) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_7)
                        tmpMasterfile.MiscFlag(7) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_8)
                        tmpMasterfile.MiscFlag(8) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_9)
                        tmpMasterfile.MiscFlag(9) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_10)
                        tmpMasterfile.MiscFlag(10) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_11)
                        tmpMasterfile.MiscFlag(11) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_12)
                        tmpMasterfile.MiscFlag(12) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_13)
                        tmpMasterfile.MiscFlag(13) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_14)
                        tmpMasterfile.MiscFlag(14) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_15)
                        tmpMasterfile.MiscFlag(15) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_16)
                        tmpMasterfile.MiscFlag(16) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_17)
                        tmpMasterfile.MiscFlag(17) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_18)
                        tmpMasterfile.MiscFlag(18) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_19)
                        tmpMasterfile.MiscFlag(19) = QSSHPNET.HPStrToVBStr(sHPInt.MiscFlag_20)
                        tmpMasterfile.Remarks = QSSHPNET.HPStrToVBStr(sHPInt.Remarks)
                        tmpMasterfile.WorkCalendar = QSSHPNET.HPStrToVBStr(sHPInt.WorkCalendar)
                        ' Only this branch copies Rfu, the last 46 chars of the record.
                        tmpMasterfile.Rfu = QSSHPNET.HPStrToVBStr(sHPInt.Rfu)
                End Select
                ' The result is assigned only after every conversion succeeds. Any failure goes to
                ' the Catch, so a partly filled record is never returned.
                FromString = tmpMasterfile
            Catch ex As Exception
                ' The dialog blocks until someone dismisses it, and only then is the exception
                ' raised.
                MsgBox("Error in Public FromString.  " +
           "Class>PERPAY and structure>PYH_D_CL_SENIORITY.  " +
           "message>" + ex.Message.ToString + "<stacktrace>" +
                       ex.StackTrace.ToString)
                ' The original exception is reduced to its message and stack trace text, and it is
                ' not attached as an inner exception.
                Throw New ApplicationException("Error in Public FromString.  " +
           "Class>PERPAY and structure>PYH_D_CL_SENIORITY.  " +
           "message>" + ex.Message.ToString + "<stacktrace>" +
                       ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes the current instance in the requested format through the one-argument
        ''' AsString overload.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The result comes from this instance's own fields, with DataFormatString passed
            ' through unchanged.
            ObjectToString = AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses the string into a new record through FromString and boxes it as the interface
        ''' type. Apart from the raw-layout variable that FromString refreshes, the record this is
        ''' called on keeps its fields.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' Because the structure is a value type, the returned interface refers to a boxed
            ' copy. Changes made through it do not reach any other instance.
            StringToObject = CType(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

    End Structure


End Class
