#Region "Imports"
Imports System
Imports System.Text
Imports System.Data
Imports System.Data.OleDb
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
#End Region

Partial Public Class PERPAY

    Partial Public Structure XPI_D_PAYROLL_DEF
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Member Variable Declarations"
#End Region

#Region "Interface Method Implementations"

        ''' <summary>
        ''' Parses one record into a new value and leaves Me unchanged. "QDBI", compared after
        ''' trimming and upper-casing, selects the QDBI layout. Any other format string, including
        ''' an empty one, selects the HP layout. For example, " qdbi " still selects QDBI.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.XPI_D_PAYROLL_DEF
            ' Result is given a value only at the end of the Try. Every failure goes through the
            ' Catch, which always throws, so the Return at the bottom is reached only with a fully
            ' parsed value.
            Dim Result As XPI_D_PAYROLL_DEF
            Try
                ' A fresh value is built on every call and copied into Result at the end, so Me is
                ' never written. The two fields the QDBI branch skips, PipdDiNo2 and PipdYrNo2,
                ' keep whatever this constructor leaves in them. The flag assignments below index
                ' PipdMiscFlag(0) to PipdMiscFlag(19), so the constructor must leave an array of
                ' at least 20 elements. Otherwise the indexing error lands in the Catch.
                Dim ObjectOut As New XPI_D_PAYROLL_DEF(Nothing)
                ' A Nothing format string cannot equal "QDBI" after these calls, so it also takes
                ' the HP branch.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' In this branch PipdDiNo2 and PipdYrNo2 are not set from the record,
                        ' because the QDBI layout has no such fields.
                        PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt = PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.FromString(str)
                        ' The district is three characters wide in QDBI and is passed to
                        ' DeflateString with 2 and "0". The HP layout holds the district in two
                        ' characters.
                        ObjectOut.PipdDiNo = TELTANORNetBase.QSSHPNET.DeflateString(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdDiNo), 2, "0", True)
                        ' QDBI stores the year in four characters, while HP stores it in two and
                        ' reads it without conversion.
                        ObjectOut.PipdYrNo = TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdYrNo), "XX")
                        ' sQDBIInt is a Shared field, so the record just parsed is held in state
                        ' common to every XPI_D_PAYROLL_DEF value and to AsString, which fills the
                        ' same field when writing. Each field below is read from it straight after
                        ' the parse. Another parse or AsString call in between, for example on a
                        ' second thread, would replace what is read here. New String turns each
                        ' fixed Char array back into text of its field width, 4 characters here.
                        ObjectOut.PipdId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdId))
                        ' PipdMonth is read as plain 2-character text with the same converter in
                        ' both branches, so month values pass between the two layouts unchanged.
                        ObjectOut.PipdMonth = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMonth))
                        ' Flags are numbered from 1 in both record layouts and from 0 in
                        ' PipdMiscFlag, so flag _n goes to index n - 1. For example,
                        ' PipdMiscFlag_20 lands in index 19.
                        ObjectOut.PipdMiscFlag(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_1))
                        ObjectOut.PipdMiscFlag(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_2))
                        ObjectOut.PipdMiscFlag(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_3))
                        ObjectOut.PipdMiscFlag(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_4))
                        ObjectOut.PipdMiscFlag(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_5))
                        ObjectOut.PipdMiscFlag(5) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_6))
                        ObjectOut.PipdMiscFlag(6) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_7))
                        ObjectOut.PipdMiscFlag(7) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_8))
                        ObjectOut.PipdMiscFlag(8) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_9))
                        ObjectOut.PipdMiscFlag(9) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_10))
                        ObjectOut.PipdMiscFlag(10) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_11))
                        ObjectOut.PipdMiscFlag(11) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_12))
                        ObjectOut.PipdMiscFlag(12) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_13))
                        ObjectOut.PipdMiscFlag(13) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_14))
                        ObjectOut.PipdMiscFlag(14) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_15))
                        ObjectOut.PipdMiscFlag(15) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_16))
                        ObjectOut.PipdMiscFlag(16) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_17))
                        ObjectOut.PipdMiscFlag(17) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_18))
                        ObjectOut.PipdMiscFlag(18) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_19))
                        ObjectOut.PipdMiscFlag(19) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdMiscFlag_20))
                        ' QDBI dates are eight-character unsigned numbers. HP dates are four
                        ' characters and are read with COMPToVBDate further down.
                        ObjectOut.PipdDatePaid = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdDatePaid))
                        ObjectOut.PipdDateLoaded = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdDateLoaded))
                        ObjectOut.PipdDateLastProof = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdDateLastProof))
                        ' CType to Integer raises if the converted value does not fit in an
                        ' Integer. That exception ends in the Catch below like any other
                        ' conversion error. PipdAuditTime is converted the same way.
                        ObjectOut.PipdProofCount = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdProofCount), 0), Integer)
                        ' The audit date uses the same 8-character unsigned-number reader as the
                        ' three dates above, so all four QDBI dates share one encoding.
                        ObjectOut.PipdAuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdAuditDate))
                        ObjectOut.PipdAuditTime = CType(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdAuditTime), 0), Integer)
                        ObjectOut.PipdAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sQDBIInt.PipdAuditId))
                    Case Else
                        ' This branch handles every format other than QDBI, and it is the only one
                        ' that fills PipdDiNo2 and PipdYrNo2.
                        PERPAY.XPI_D_PAYROLL_DEF.sHPInt = PERPAY.XPI_D_PAYROLL_DEF.sHPInt.FromString(str)
                        ' Here the shared sHPInt holds the parsed record, with the same sharing as
                        ' sQDBIInt in the QDBI branch. District and year come back as plain
                        ' 2-character text with no DeflateString or year conversion. This matches
                        ' the plain writes that AsString uses for the COMP layout.
                        ObjectOut.PipdDiNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdDiNo))
                        ObjectOut.PipdYrNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdYrNo))
                        ObjectOut.PipdDiNo2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdDiNo2))
                        ObjectOut.PipdYrNo2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdYrNo2))
                        ObjectOut.PipdId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdId))
                        ObjectOut.PipdMonth = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMonth))
                        ObjectOut.PipdMiscFlag(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_1))
                        ObjectOut.PipdMiscFlag(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_2))
                        ObjectOut.PipdMiscFlag(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_3))
                        ObjectOut.PipdMiscFlag(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_4))
                        ObjectOut.PipdMiscFlag(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_5))
                        ObjectOut.PipdMiscFlag(5) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_6))
                        ObjectOut.PipdMiscFlag(6) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_7))
                        ObjectOut.PipdMiscFlag(7) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_8))
                        ObjectOut.PipdMiscFlag(8) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_9))
                        ObjectOut.PipdMiscFlag(9) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_10))
                        ObjectOut.PipdMiscFlag(10) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_11))
                        ObjectOut.PipdMiscFlag(11) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_12))
                        ObjectOut.PipdMiscFlag(12) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_13))
                        ObjectOut.PipdMiscFlag(13) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_14))
                        ObjectOut.PipdMiscFlag(14) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_15))
                        ObjectOut.PipdMiscFlag(15) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_16))
                        ObjectOut.PipdMiscFlag(16) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_17))
                        ObjectOut.PipdMiscFlag(17) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_18))
                        ObjectOut.PipdMiscFlag(18) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_19))
                        ObjectOut.PipdMiscFlag(19) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdMiscFlag_20))
                        ObjectOut.PipdDatePaid = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdDatePaid))
                        ObjectOut.PipdDateLoaded = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdDateLoaded))
                        ObjectOut.PipdDateLastProof = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdDateLastProof))
                        ObjectOut.PipdProofCount = CType(TELTANORNetBase.QSSHPNET.COMPToVar(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdProofCount), 0), Integer)
                        ObjectOut.PipdAuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdAuditDate))
                        ObjectOut.PipdAuditTime = CType(TELTANORNetBase.QSSHPNET.COMPToVar(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdAuditTime), 0), Integer)
                        ' PipdAuditId is the last field in both layouts, so after this line every
                        ' field the HP record holds has been copied into ObjectOut.
                        ObjectOut.PipdAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(PERPAY.XPI_D_PAYROLL_DEF.sHPInt.PipdAuditId))
                End Select
                ' Because XPI_D_PAYROLL_DEF is a structure, this copies every field into Result.
                ' The PipdMiscFlag array is shared by reference with ObjectOut, which goes out of
                ' scope when the call ends.
                Result = ObjectOut
            Catch ex As Exception
                ' The message box is modal and waits for the user before the ApplicationException
                ' is raised. The original exception is not attached as InnerException, so callers
                ' get its message and stack trace only as text. The same pattern is used in every
                ' Catch of this structure.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Formats this instance through AsString, so DataFormatString selects the QDBI or COMP
        ''' record as it does there. The returned text is the record of Me.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' XPI_D_PAYROLL_DEF is a structure, so the parsed value comes back boxed as
        ''' IMasterfileRetriever. The instance this is called on keeps its own fields.
        ''' </summary>
        Public Function StringToObject(str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' FromString never reads the fields of Me, so any instance, including a default one,
            ' can be used to parse a record.
            Return Me.FromString(str, DataFormatString)
        End Function

#End Region

        ''' <summary>
        ''' Fixed-width HP layout, read and written by sequential marshalling. Field order is the
        ''' byte order in the record, and each SizeConst is a field width. Moving or resizing one
        ''' field shifts every later field. The widths add up to 60 characters.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' No StructLayout attribute is given, so the structure uses the default sequential
            ''' layout and the ANSI character set. Each Char in a ByValArray then takes one byte,
            ''' which makes SizeOf equal to the character count of the record. PipdDiNo occupies
            ''' offsets 0 and 1, and PipdYrNo occupies offsets 2 and 3.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PipdDiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PipdYrNo() As Char
            ''' <summary>
            ''' PipdDiNo2 and PipdYrNo2 sit at offsets 4 to 7 and have no counterpart in QDBIStruct.
            ''' Because of this, every later field lies at a different offset in the two layouts.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PipdDiNo2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PipdYrNo2() As Char
            ''' <summary>
            ''' PipdId at offsets 8 to 11 and PipdMonth at 12 and 13 have the same widths in both
            ''' layouts.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PipdId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PipdMonth() As Char
            ''' <summary>
            ''' The twenty one-character flags fill offsets 14 to 33 in number order.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_13() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_14() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_15() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_16() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_17() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_18() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_19() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_20() As Char
            ''' <summary>
            ''' The three dates take offsets 34 to 45, four characters each, which is half the QDBI
            ''' date width.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PipdDatePaid() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PipdDateLoaded() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PipdDateLastProof() As Char
            ''' <summary>
            ''' The proof count at offsets 46 and 47 is the only 2-character numeric field in this
            ''' layout.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PipdProofCount() As Char
            ''' <summary>
            ''' The audit date takes offsets 48 to 51, and the audit time takes 52 to 55.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PipdAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PipdAuditTime() As Char
            ''' <summary>
            ''' PipdAuditId at offsets 56 to 59 ends the record. The widths
            ''' 2+2+2+2+4+2+20+4+4+4+2+4+4+4 give the 60 characters.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PipdAuditId() As Char

            ''' <summary>
            ''' Serialises this HP record in field order, one character per marshalled byte. The
            ''' result is therefore TheSize characters long, 60 for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Dim Result As String
                Try
                    Dim TheSize As Integer
                    ' SizeOf measures the marshalled size, 60 bytes, not the managed size of the
                    ' Char arrays. This keeps the buffer and the unmanaged block equal to the
                    ' record width.
                    TheSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim theBuffer As Byte()
                    ' ReDim takes the upper bound, so SizeOf - 1, here 59, gives exactly 60
                    ' elements for Marshal.Copy to fill.
                    ReDim theBuffer(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    Dim ptr As IntPtr
                    ' The unmanaged block exists only for the length of this call. The Finally
                    ' below frees it whether or not marshalling succeeds.
                    ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(TheSize)
                    Try
                        ' StructureToPtr writes each field at its offset and converts each Char to
                        ' one ANSI byte.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        ' Marshal.Copy reads exactly TheSize bytes, so the buffer holds the record
                        ' and nothing beyond it.
                        System.Runtime.InteropServices.Marshal.Copy(ptr, theBuffer, 0, TheSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString turns the 60 bytes back into 60 characters, one per byte.
                    ' This is the string that the public AsString returns for the COMP layout.
                    Result = ByteArrayToString(theBuffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                Return Result
            End Function
            ''' <summary>
            ''' Parses one HP record. Me supplies only the size and type, and the result is a new
            ''' value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.XPI_D_PAYROLL_DEF.HPStruct
                Dim Result As PERPAY.XPI_D_PAYROLL_DEF.HPStruct
                Try
                    Dim TheSize As Integer
                    TheSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As IntPtr
                    ' The string is copied to unmanaged memory as ANSI, one byte per character,
                    ' and PtrToStructure then reads SizeOf(Me) bytes from it. A shorter input is
                    ' first padded with spaces to one full record, which is 60 characters for this
                    ' layout.
                    ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(TheSize)))
                    Dim lTmp As Object
                    ' With a zero pointer, PtrToStructure returns Nothing, which the check below
                    ' handles. Otherwise it returns a boxed HPStruct whose ByValArray fields are
                    ' new Char arrays of their SizeConst widths, decoded from the ANSI bytes.
                    lTmp = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim ObjectOut As New PERPAY.XPI_D_PAYROLL_DEF.HPStruct
                    ' A Nothing result from PtrToStructure gives an HPStruct with default fields.
                    If lTmp Is Nothing Then
                        ' This default HPStruct has every Char array set to Nothing. New String on
                        ' such an array gives an empty string, so a Nothing record reaches the
                        ' caller's converters as empty strings.
                        ObjectOut = New HPStruct
                    Else
                        ' CType unboxes the returned Object into a copy of the structure.
                        ObjectOut = CType(lTmp, HPStruct)
                    End If
                    ' FreeHGlobal accepts the zero pointer that a Nothing input produces and does
                    ' nothing with it.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Result = ObjectOut
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                Return Result
            End Function

            ''' <summary>
            ''' Each byte becomes one character through Chr, which maps bytes 128 to 255 through the
            ''' current ANSI code page. For example, bytes 65, 66 give "AB". A Nothing array gives a
            ''' string of spaces as wide as the HP record, 60 characters. That is the only use of
            ''' BufferSize.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Dim Result As String
                Try
                    Dim BufferSize As Integer
                    BufferSize = System.Runtime.InteropServices.Marshal.SizeOf(PERPAY.XPI_D_PAYROLL_DEF.sHPInt)
                    If (byteArray Is Nothing) Then
                        Return New String(CChar(Space(1)), BufferSize)
                    End If
                    Dim ReturnValue As String
                    ' An empty array, unlike Nothing, skips the loop and returns an empty string
                    ' rather than 60 spaces.
                    ReturnValue = ""
                    For Each Character As Byte In byteArray
                        ReturnValue = ReturnValue + Chr(Character).ToString
                    Next
                    Result = ReturnValue
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                Return Result
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian, two bytes per character, so "A" gives
            ''' 65, 0. That is twice the width of the one-byte-per-character strings that
            ''' ByteArrayToString and the ANSI copy in FromString work with.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' A Nothing input makes GetBytes throw ArgumentNullException, which reaches
                    ' the Catch and comes back as an ApplicationException. An empty string gives
                    ' an empty array.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI layout of the same record, also marshalled in declaration order. It has no
            ''' PipdDiNo2 or PipdYrNo2. Its district, year, date, proof count and audit fields are
            ''' wider than in HP. The widths add up to 85 characters.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend PipdDiNo() As Char
            ''' <summary>
            ''' In QDBIStruct the 3-character district takes offsets 0 to 2. The year therefore sits
            ''' at offsets 3 to 6, PipdId at 7 to 10, and PipdMonth at 11 and 12.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PipdYrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PipdId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PipdMonth() As Char
            ''' <summary>
            ''' The flags fill offsets 13 to 32. That is one position earlier than in HPStruct, even
            ''' though the district and year are wider here, because the second district and year
            ''' fields are absent.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_13() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_14() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_15() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_16() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_17() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_18() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_19() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PipdMiscFlag_20() As Char
            ''' <summary>
            ''' The three dates take offsets 33 to 56, eight characters each, which is twice the HP
            ''' width.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PipdDatePaid() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PipdDateLoaded() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PipdDateLastProof() As Char
            ''' <summary>
            ''' The proof count takes offsets 57 to 60, four characters where HP uses two.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PipdProofCount() As Char
            ''' <summary>
            ''' The audit date takes offsets 61 to 68, and the audit time takes 69 to 76.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PipdAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PipdAuditTime() As Char
            ''' <summary>
            ''' The audit id at offsets 77 to 84 completes the 85 characters:
            ''' 3+4+4+2+20+8+8+8+4+8+8+8.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PipdAuditId() As Char
        End Structure

    End Structure

End Class
