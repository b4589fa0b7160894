' Converts one fixed-width absence-log record string into a D_ABSENCE_LOG value, picking one of
' two byte layouts by a format name, and exposes that conversion through IMasterfileRetriever. For
' the HP layout, the private HPStruct mirrors the record as fixed-length Ansi character arrays.
' Its FromString copies a padded string into those arrays through unmanaged memory, and its
' AsString does the reverse. The public FromString first fills the raw layout, stored in sQDBIInt
' or sHPInt, and then decodes each raw field (plain text, packed decimal, binary dates and times)
' into the typed members of a fresh result. Option Strict Off lets converter results be assigned
' to typed members without explicit casts. Every step that fails shows a message box and is
' rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSVBNET
Partial Public Class PERPAY
#Region "Structures Declarations"

    Partial Public Structure D_ABSENCE_LOG
        Implements IMasterfileRetriever

        ' Generate an instance of this structure from string based on DataFormatString "HP" or "QDBI"
        Public Function FromString(str As String, DataFormatString As String) As D_ABSENCE_LOG
            ' The fields of Me are never read here, so the parsed record exists only in the return
            ' value, and callers must use what comes back.
            Try
                ' Any member that neither branch assigns keeps whatever this constructor gives it.
                ' The BaFlag assignments below index positions 0 to 9, so this constructor must
                ' leave BaFlag as an array of at least ten elements; otherwise they throw and end
                ' up in the Catch.
                Dim sREt As New D_ABSENCE_LOG(Nothing)

                ' The format name is uppercased and trimmed before matching, so " qdbi " selects
                ' the QDBI layout. Every other value, including "HP", an empty string or a
                ' misspelling, falls through to the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"

                        ' The raw layout must be parsed before any field is decoded, because every
                        ' assignment in this branch reads from sQDBIInt. That field keeps the last
                        ' parsed record after the call returns.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' In this branch DiSsn goes through DeflateString, where the HP branch
                        ' uses HPStrToVBStr. This branch never assigns Ssn0, so Ssn0 keeps its
                        ' constructed value.
                        sREt.DiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                        sREt.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0)
                        sREt.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                        sREt.SeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SeqNo))
                        sREt.TransFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TransFlag))
                        sREt.ArNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ArNo))
                        ' The QDBI signed-number converter is passed 2 and its result is wrapped
                        ' in CDbl before assignment. The HP branch below assigns its converter
                        ' results directly.
                        sREt.HoursAbsent = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.HoursAbsent), 2))
                        sREt.UnitsDocked = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UnitsDocked), 2))
                        sREt.UnitType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UnitType))
                        sREt.BorrowFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BorrowFlag))
                        ' QDBI dates are decoded by HPUnsignedNumToVBDate, where the HP layout
                        ' uses the binary COMPToVBDate.
                        sREt.DateStart = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateStart))
                        sREt.DateEnd = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateEnd))
                        sREt.DateEff = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateEff))
                        sREt.DockedAmt = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DockedAmt), 2))
                        sREt.DockProduced = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DockProduced))
                        sREt.DockPosted = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DockPosted))
                        sREt.LvGroup = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LvGroup))
                        ' The ten numbered raw flags map to the zero-based array, so BaFlag_n
                        ' lands at index n-1; BaFlag_1 goes to BaFlag(0) and BaFlag_10 to
                        ' BaFlag(9).
                        sREt.BaFlag(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BaFlag_1))
                        sREt.BaFlag(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BaFlag_2))
                        sREt.BaFlag(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BaFlag_3))
                        sREt.BaFlag(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BaFlag_4))
                        sREt.BaFlag(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BaFlag_5))
                        sREt.BaFlag(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BaFlag_6))
                        sREt.BaFlag(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BaFlag_7))
                        sREt.BaFlag(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BaFlag_8))
                        sREt.BaFlag(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BaFlag_9))
                        sREt.BaFlag(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BaFlag_10))
                        sREt.AddAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AddAuditId))
                        sREt.ChgAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ChgAuditId))
                        sREt.DocAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DocAuditId))
                        sREt.DchAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DchAuditId))
                        sREt.AddAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AddAuditDate))
                        sREt.ChgAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.ChgAuditDate))
                        sREt.DocAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DocAuditDate))
                        sREt.DchAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DchAuditDate))
                        ' Audit times are read with HPUnsignedNumToVar using 0, the same call used
                        ' for Ssn.
                        sREt.AddAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AddAuditTime), 0)
                        sREt.ChgAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ChgAuditTime), 0)
                        sREt.DocAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DocAuditTime), 0)
                        sREt.DchAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DchAuditTime), 0)
                        sREt.SourceId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SourceId))
                        sREt.Accrual = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Accrual))
                        sREt.AcrCorrected = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcrCorrected))
                        sREt.Orphaned = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Orphaned))
                        sREt.OrphanMoved = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OrphanMoved))
                        sREt.Category = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Category))
                        sREt.CatEntry = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CatEntry))
                        sREt.Remark = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Remark))

                    Case Else
                        ' HP layout: sHPInt is filled from str first, and every field below is
                        ' then decoded from it. Its layout and offsets are set by the HPStruct
                        ' declaration further down.
                        sHPInt = sHPInt.FromString(str)
                        sREt.DiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiSsn))
                        ' Ssn0 and Ssn sit next to each other in the raw record: one character at
                        ' offset 2 and nine at offsets 3 to 11, each decoded separately with 0.
                        sREt.Ssn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn0), 0)
                        sREt.Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn), 0)
                        sREt.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                        sREt.SeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SeqNo))
                        sREt.TransFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.TransFlag))
                        sREt.ArNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.ArNo))
                        ' Each of these amounts is a 4-character COMP-3 field. Under packed
                        ' decimal, 4 bytes hold eight nibbles, which is seven digits and a sign,
                        ' and the converter is given 5 and 2.
                        sREt.HoursAbsent = QSSHPNET.COMP3ToVar(New String(sHPInt.HoursAbsent), 5, 2)
                        sREt.UnitsDocked = QSSHPNET.COMP3ToVar(New String(sHPInt.UnitsDocked), 5, 2)
                        sREt.UnitType = QSSHPNET.HPStrToVBStr(New String(sHPInt.UnitType))
                        sREt.BorrowFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.BorrowFlag))
                        ' The dates are 4-character COMP fields decoded by COMPToVBDate, not digit
                        ' text.
                        sREt.DateStart = QSSHPNET.COMPToVBDate(New String(sHPInt.DateStart))
                        sREt.DateEnd = QSSHPNET.COMPToVBDate(New String(sHPInt.DateEnd))
                        sREt.DateEff = QSSHPNET.COMPToVBDate(New String(sHPInt.DateEff))
                        sREt.DockedAmt = QSSHPNET.COMP3ToVar(New String(sHPInt.DockedAmt), 5, 2)
                        sREt.DockProduced = QSSHPNET.HPStrToVBStr(New String(sHPInt.DockProduced))
                        sREt.DockPosted = QSSHPNET.HPStrToVBStr(New String(sHPInt.DockPosted))
                        sREt.LvGroup = QSSHPNET.HPStrToVBStr(New String(sHPInt.LvGroup))
                        sREt.BaFlag(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BaFlag_1))
                        sREt.BaFlag(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BaFlag_2))
                        sREt.BaFlag(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BaFlag_3))
                        sREt.BaFlag(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BaFlag_4))
                        sREt.BaFlag(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BaFlag_5))
                        sREt.BaFlag(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BaFlag_6))
                        sREt.BaFlag(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BaFlag_7))
                        sREt.BaFlag(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BaFlag_8))
                        sREt.BaFlag(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BaFlag_9))
                        sREt.BaFlag(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.BaFlag_10))
                        sREt.AddAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AddAuditId))
                        sREt.ChgAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.ChgAuditId))
                        sREt.DocAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DocAuditId))
                        sREt.DchAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DchAuditId))
                        sREt.AddAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AddAuditDate))
                        sREt.ChgAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.ChgAuditDate))
                        sREt.DocAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DocAuditDate))
                        sREt.DchAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DchAuditDate))
                        ' Audit times are also 4-character COMP fields, converted with COMPToVar
                        ' using 0.
                        sREt.AddAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AddAuditTime), 0)
                        sREt.ChgAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.ChgAuditTime), 0)
                        sREt.DocAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.DocAuditTime), 0)
                        sREt.DchAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.DchAuditTime), 0)
                        sREt.SourceId = QSSHPNET.HPStrToVBStr(New String(sHPInt.SourceId))
                        sREt.Accrual = QSSHPNET.HPStrToVBStr(New String(sHPInt.Accrual))
                        sREt.AcrCorrected = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcrCorrected))
                        sREt.Orphaned = QSSHPNET.HPStrToVBStr(New String(sHPInt.Orphaned))
                        sREt.OrphanMoved = QSSHPNET.HPStrToVBStr(New String(sHPInt.OrphanMoved))
                        sREt.Category = QSSHPNET.HPStrToVBStr(New String(sHPInt.Category))
                        sREt.CatEntry = QSSHPNET.HPStrToVBStr(New String(sHPInt.CatEntry))
                        sREt.Remark = QSSHPNET.HPStrToVBStr(New String(sHPInt.Remark))

                End Select

                ' D_ABSENCE_LOG is a structure, so the caller receives a copy of sREt.
                Return sREt


            Catch ex As Exception
                ' The user sees a modal box before the caller is told. The new
                ' ApplicationException carries the original message and stack trace only as text;
                ' the original exception is not attached as InnerException.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ' BEGIN OF IMasterfileRetriever Implementation
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The obj argument is never read. The result is always this instance serialized by
            ' AsString in the requested format.
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The new structure is boxed into the interface type. The instance that StringToObject
            ' is called on stays unchanged.
            Return FromString(str, DataFormatString)
        End Function
        ' END of IMasterfileRetriever Implementation

        Private Structure HPStruct
            ''' <summary>
            ''' Fields are marshalled in declaration order with no gaps, one Ansi byte per
            ''' character. Offsets therefore accumulate: HoursAbsent starts at 22, DateStart at 32,
            ''' DockedAmt at 44 and AddAuditId at 62. Changing any SizeConst or the field order
            ''' shifts every field after it and changes the record length.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DiSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn0() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend SeqNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend TransFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ArNo() As Char
            ''' <summary>
            ''' HoursAbsent occupies offsets 22 to 25 and UnitsDocked 26 to 29. Both are the COMP-3
            ''' fields decoded by COMP3ToVar.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend HoursAbsent() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend UnitsDocked() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend UnitType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BorrowFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DateStart() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DateEnd() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DateEff() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DockedAmt() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DockProduced() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DockPosted() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LvGroup() As Char
            ''' <summary>
            ''' The ten one-character flags occupy offsets 52 to 61, just after LvGroup at 50 to 51.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BaFlag_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BaFlag_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BaFlag_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BaFlag_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BaFlag_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BaFlag_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BaFlag_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BaFlag_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BaFlag_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BaFlag_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AddAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend ChgAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DocAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DchAuditId() As Char
            ''' <summary>
            ''' The audit block is three runs of four 4-character fields: ids from offset 62, dates
            ''' from 78 and times from 94.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AddAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend ChgAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DocAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DchAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AddAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend ChgAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DocAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DchAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend SourceId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Accrual() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AcrCorrected() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Orphaned() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend OrphanMoved() As Char
            ''' <summary>
            ''' Category starts at 116 and CatEntry at 124. Remark then fills offsets 130 to 145,
            ''' which closes the record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Category() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend CatEntry() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Friend Remark() As Char

            ''' <summary>
            ''' Produces the record text by marshalling this structure to unmanaged memory and
            ''' reading the bytes back, which is the reverse of FromString below.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The size comes from the marshalled layout, the sum of all SizeConst values,
                    ' not from the managed char arrays.
                    Dim intsize As Integer = Marshal.SizeOf(Me)
                    Dim AAnsi(Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged buffer is needed because Marshal performs the char-to-Ansi
                    ' conversion and the fixed-width packing only when it writes the structure
                    ' out.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(intsize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' The buffer is copied to a managed array before the Finally frees it, so
                        ' the bytes stay valid after release.
                        Marshal.Copy(ptr, AAnsi, 0, intsize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the string is exactly as long as the
                    ' marshalled record.
                    Return ByteArrayToString(AAnsi)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Me serves only for its size and type; its field values are ignored. Callers must
            ''' assign the returned value, as in sHPInt = sHPInt.FromString(str).
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim intsize As Integer = Marshal.SizeOf(Me)
                    ' The structure is read straight from this Ansi copy, and it reads as many
                    ' bytes as the structure is long, so a shorter str is first padded with
                    ' spaces to a full HP record of 146 characters. Each character passes
                    ' through the system Ansi code page on the way.
                    Dim temp2Ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intsize)))
                    ' The layout is read from the start of the buffer. If str is longer than the
                    ' record, PadRight leaves it unchanged and only the first bytes up to the
                    ' record size fill the fields; the rest is ignored.
                    Dim s As HPStruct = CType(Marshal.PtrToStructure(temp2Ptr, Me.GetType), HPStruct)
                    ' The unmanaged copy is released only after PtrToStructure has made the
                    ' managed arrays, which no longer point into this memory.
                    Marshal.FreeHGlobal(temp2Ptr)
                    Return s
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to a character with Chr. Bytes 0 to 127 keep their values, while 128
            ''' to 255 are mapped through the current culture's code page. FromString, by contrast,
            ''' goes through the system Ansi code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' The size is needed only for the Nothing case, where it gives a blank record
                    ' of full length.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A missing array yields a string of spaces as long as the marshalled
                        ' layout, not an empty string.
                        Return New String(CChar(Space(1)), size)
                    Else
                        Dim res As String = ""
                        For Each ch As Byte In byteArray
                            ' Building the string by repeated concatenation copies it on every
                            ' byte. This stays small for a record of this length.
                            res = res & Chr(CInt(ch)).ToString
                        Next
                        Return res
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian without a byte-order mark, two bytes per
            ''' character. A 146-character record therefore becomes 292 bytes, twice the Ansi size
            ''' that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim oEncoder As New System.Text.UnicodeEncoding()
                    ' A Nothing argument makes GetBytes throw ArgumentNullException, which is then
                    ' shown and rethrown as an ApplicationException like the other errors.
                    Return oEncoder.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

#End Region

End Class
