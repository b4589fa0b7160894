' Parses one fixed-layout record string into a PERPAY.M_AUDIT_LOG value, picking one of two
' layouts by a format name. The string is first split into an intermediate layout structure
' (QDBIStruct for "QDBI", HPStruct for anything else) through that structure's own FromString, and
' each raw field is then converted by a helper into the matching M_AUDIT_LOG member. Besides a few
' scalar key fields, the record carries three parallel 30-slot arrays (audit dates, audit IDs,
' audit times), filled slot by slot so that layout field _n always lands in array index n-1. Any
' failure is shown in a message box and rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports System
Imports TELTANOR.HP.Data
Imports TELTANOR.TELTANORBase.Support
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Data.SqlClient
Partial Public Class PERPAY
#Region "Structures"
    Partial Public Structure M_AUDIT_LOG
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Builds and returns a new M_AUDIT_LOG; it reads nothing from the instance it is called
        ''' on, so it can be called on any value of the structure, including a default one.
        ''' DataFormatString only picks the branch: it is trimmed and upper-cased first, so " qdbi "
        ''' and "QDBI" both select the QDBI layout, and every other value, blank included, takes the
        ''' COBOL branch. str must match the chosen layout, since the split is done entirely by the
        ''' layout structure's FromString.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.M_AUDIT_LOG
            ' The whole parse, both the layout split and every field conversion, sits inside this
            ' Try. A bad field anywhere therefore ends in the same Catch, and no partly filled
            ' structure is returned.
            Try
                ' The array assignments below write indices 0 through 29 of MlogAuditDate,
                ' MlogAuditId and MlogAuditTime. This constructor call must leave those arrays
                ' with at least 30 slots, or the first assignment to them fails and control goes
                ' to the Catch.
                Dim Data As New M_AUDIT_LOG(Nothing)
                ' Upper-casing before trimming means the comparison does not depend on the
                ' caller's casing or on surrounding spaces; only the exact text QDBI selects the
                ' first branch.
                Select Case Microsoft.VisualBasic.Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' QDBIStruct is a value type, so calling FromString on this never-assigned
                        ' local works on its default value, and the parsed result then replaces
                        ' it.
                        Dim sQDBIInt As QDBIStruct
                        sQDBIInt = sQDBIInt.FromString(str)
                        With Data
                            ' In this layout MlogDiNo is a character array, so it is turned into a
                            ' String first and then passed through QSSHPNET.DeflateString with the
                            ' arguments shown. The COBOL branch fills the same member with
                            ' HPStrToVBStr instead, so the two branches need not give the same
                            ' text for the same key.
                            .MlogDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.MlogDiNo), 2, "0", True)
                            ' MlogSsn is also held as characters here and goes through
                            ' HPUnsignedNumToVar. This branch never sets MlogSsn0, so that member
                            ' keeps whatever the constructor gave it, while the COBOL branch fills
                            ' it.
                            .MlogSsn = HPUnsignedNumToVar(New String(sQDBIInt.MlogSsn))
                            ' The key sequence is converted with the same string helper the COBOL
                            ' branch uses; only the char-array wrapping differs.
                            .MlogAuditKeySeq = HPStrToVBStr(New String(sQDBIInt.MlogAuditKeySeq))
                            ' The 30 audit dates come from separately named fields _1 to _30, and
                            ' each goes to the index one lower. For example, MlogAuditDate_1 goes
                            ' to index 0 and MlogAuditDate_30 to index 29. Unlike the scalar
                            ' fields above, these are passed to HPUnsignedNumToVBDate without the
                            ' New String wrapping.
                            .MlogAuditDate(0) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_1)
                            .MlogAuditDate(1) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_2)
                            .MlogAuditDate(2) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_3)
                            .MlogAuditDate(3) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_4)
                            .MlogAuditDate(4) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_5)
                            .MlogAuditDate(5) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_6)
                            .MlogAuditDate(6) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_7)
                            .MlogAuditDate(7) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_8)
                            .MlogAuditDate(8) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_9)
                            .MlogAuditDate(9) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_10)
                            .MlogAuditDate(10) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_11)
                            .MlogAuditDate(11) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_12)
                            .MlogAuditDate(12) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_13)
                            .MlogAuditDate(13) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_14)
                            .MlogAuditDate(14) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_15)
                            .MlogAuditDate(15) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_16)
                            .MlogAuditDate(16) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_17)
                            .MlogAuditDate(17) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_18)
                            .MlogAuditDate(18) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_19)
                            .MlogAuditDate(19) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_20)
                            .MlogAuditDate(20) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_21)
                            .MlogAuditDate(21) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_22)
                            .MlogAuditDate(22) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_23)
                            .MlogAuditDate(23) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_24)
                            .MlogAuditDate(24) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_25)
                            .MlogAuditDate(25) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_26)
                            .MlogAuditDate(26) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_27)
                            .MlogAuditDate(27) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_28)
                            .MlogAuditDate(28) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_29)
                            .MlogAuditDate(29) = HPUnsignedNumToVBDate(sQDBIInt.MlogAuditDate_30)
                            ' The audit IDs follow the same numbering, _n into index n-1, using
                            ' HPStrToVBStr. Keeping the dates, IDs and times at the same index is
                            ' what lets a caller read slot k of the three arrays as one entry.
                            .MlogAuditId(0) = HPStrToVBStr(sQDBIInt.MlogAuditId_1)
                            .MlogAuditId(1) = HPStrToVBStr(sQDBIInt.MlogAuditId_2)
                            .MlogAuditId(2) = HPStrToVBStr(sQDBIInt.MlogAuditId_3)
                            .MlogAuditId(3) = HPStrToVBStr(sQDBIInt.MlogAuditId_4)
                            .MlogAuditId(4) = HPStrToVBStr(sQDBIInt.MlogAuditId_5)
                            .MlogAuditId(5) = HPStrToVBStr(sQDBIInt.MlogAuditId_6)
                            .MlogAuditId(6) = HPStrToVBStr(sQDBIInt.MlogAuditId_7)
                            .MlogAuditId(7) = HPStrToVBStr(sQDBIInt.MlogAuditId_8)
                            .MlogAuditId(8) = HPStrToVBStr(sQDBIInt.MlogAuditId_9)
                            .MlogAuditId(9) = HPStrToVBStr(sQDBIInt.MlogAuditId_10)
                            .MlogAuditId(10) = HPStrToVBStr(sQDBIInt.MlogAuditId_11)
                            .MlogAuditId(11) = HPStrToVBStr(sQDBIInt.MlogAuditId_12)
                            .MlogAuditId(12) = HPStrToVBStr(sQDBIInt.MlogAuditId_13)
                            .MlogAuditId(13) = HPStrToVBStr(sQDBIInt.MlogAuditId_14)
                            .MlogAuditId(14) = HPStrToVBStr(sQDBIInt.MlogAuditId_15)
                            .MlogAuditId(15) = HPStrToVBStr(sQDBIInt.MlogAuditId_16)
                            .MlogAuditId(16) = HPStrToVBStr(sQDBIInt.MlogAuditId_17)
                            .MlogAuditId(17) = HPStrToVBStr(sQDBIInt.MlogAuditId_18)
                            .MlogAuditId(18) = HPStrToVBStr(sQDBIInt.MlogAuditId_19)
                            .MlogAuditId(19) = HPStrToVBStr(sQDBIInt.MlogAuditId_20)
                            .MlogAuditId(20) = HPStrToVBStr(sQDBIInt.MlogAuditId_21)
                            .MlogAuditId(21) = HPStrToVBStr(sQDBIInt.MlogAuditId_22)
                            .MlogAuditId(22) = HPStrToVBStr(sQDBIInt.MlogAuditId_23)
                            .MlogAuditId(23) = HPStrToVBStr(sQDBIInt.MlogAuditId_24)
                            .MlogAuditId(24) = HPStrToVBStr(sQDBIInt.MlogAuditId_25)
                            .MlogAuditId(25) = HPStrToVBStr(sQDBIInt.MlogAuditId_26)
                            .MlogAuditId(26) = HPStrToVBStr(sQDBIInt.MlogAuditId_27)
                            .MlogAuditId(27) = HPStrToVBStr(sQDBIInt.MlogAuditId_28)
                            .MlogAuditId(28) = HPStrToVBStr(sQDBIInt.MlogAuditId_29)
                            .MlogAuditId(29) = HPStrToVBStr(sQDBIInt.MlogAuditId_30)
                            ' In this layout the audit times are read as unsigned numbers with
                            ' HPUnsignedNumToVar. The COBOL branch reads the same slots with
                            ' COMPToVar, so which converter applies depends only on the format
                            ' name.
                            .MlogAuditTime(0) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_1)
                            .MlogAuditTime(1) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_2)
                            .MlogAuditTime(2) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_3)
                            .MlogAuditTime(3) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_4)
                            .MlogAuditTime(4) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_5)
                            .MlogAuditTime(5) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_6)
                            .MlogAuditTime(6) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_7)
                            .MlogAuditTime(7) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_8)
                            .MlogAuditTime(8) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_9)
                            .MlogAuditTime(9) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_10)
                            .MlogAuditTime(10) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_11)
                            .MlogAuditTime(11) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_12)
                            .MlogAuditTime(12) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_13)
                            .MlogAuditTime(13) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_14)
                            .MlogAuditTime(14) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_15)
                            .MlogAuditTime(15) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_16)
                            .MlogAuditTime(16) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_17)
                            .MlogAuditTime(17) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_18)
                            .MlogAuditTime(18) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_19)
                            .MlogAuditTime(19) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_20)
                            .MlogAuditTime(20) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_21)
                            .MlogAuditTime(21) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_22)
                            .MlogAuditTime(22) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_23)
                            .MlogAuditTime(23) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_24)
                            .MlogAuditTime(24) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_25)
                            .MlogAuditTime(25) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_26)
                            .MlogAuditTime(26) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_27)
                            .MlogAuditTime(27) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_28)
                            .MlogAuditTime(28) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_29)
                            .MlogAuditTime(29) = HPUnsignedNumToVar(sQDBIInt.MlogAuditTime_30)
                        End With
                    ' Default branch: every format name other than QDBI is parsed with the
                    ' HPStruct layout.
                    Case Else   '..COBOL
                        Dim sHPInt As HPStruct
                        ' As with the QDBI branch, FromString is called on the default value of a
                        ' local structure, and its result replaces that value.
                        sHPInt = sHPInt.FromString(str)
                        With Data
                            ' Here the key comes straight through HPStrToVBStr, with no
                            ' DeflateString step, so no padding or reshaping is applied.
                            .MlogDiNo = HPStrToVBStr(sHPInt.MlogDiNo)
                            ' MlogSsn0 is filled only in this branch; records parsed as QDBI leave
                            ' it at its constructor value.
                            .MlogSsn0 = HPUnsignedNumToVar(sHPInt.MlogSsn0)
                            ' Both SSN members go through HPUnsignedNumToVar, the same helper the
                            ' QDBI branch uses for MlogSsn.
                            .MlogSsn = HPUnsignedNumToVar(sHPInt.MlogSsn)
                            ' The key sequence uses the same converter in both branches, so it
                            ' should read the same whichever layout produced it.
                            .MlogAuditKeySeq = HPStrToVBStr(sHPInt.MlogAuditKeySeq)
                            ' Dates in this layout go through COMPToVBDate rather than
                            ' HPUnsignedNumToVBDate. The index mapping is the same as in the QDBI
                            ' branch (_1 into index 0 up to _30 into index 29), and a change to
                            ' the array size has to be made in both branches.
                            .MlogAuditDate(0) = COMPToVBDate(sHPInt.MlogAuditDate_1)
                            .MlogAuditDate(1) = COMPToVBDate(sHPInt.MlogAuditDate_2)
                            .MlogAuditDate(2) = COMPToVBDate(sHPInt.MlogAuditDate_3)
                            .MlogAuditDate(3) = COMPToVBDate(sHPInt.MlogAuditDate_4)
                            .MlogAuditDate(4) = COMPToVBDate(sHPInt.MlogAuditDate_5)
                            .MlogAuditDate(5) = COMPToVBDate(sHPInt.MlogAuditDate_6)
                            .MlogAuditDate(6) = COMPToVBDate(sHPInt.MlogAuditDate_7)
                            .MlogAuditDate(7) = COMPToVBDate(sHPInt.MlogAuditDate_8)
                            .MlogAuditDate(8) = COMPToVBDate(sHPInt.MlogAuditDate_9)
                            .MlogAuditDate(9) = COMPToVBDate(sHPInt.MlogAuditDate_10)
                            .MlogAuditDate(10) = COMPToVBDate(sHPInt.MlogAuditDate_11)
                            .MlogAuditDate(11) = COMPToVBDate(sHPInt.MlogAuditDate_12)
                            .MlogAuditDate(12) = COMPToVBDate(sHPInt.MlogAuditDate_13)
                            .MlogAuditDate(13) = COMPToVBDate(sHPInt.MlogAuditDate_14)
                            .MlogAuditDate(14) = COMPToVBDate(sHPInt.MlogAuditDate_15)
                            .MlogAuditDate(15) = COMPToVBDate(sHPInt.MlogAuditDate_16)
                            .MlogAuditDate(16) = COMPToVBDate(sHPInt.MlogAuditDate_17)
                            .MlogAuditDate(17) = COMPToVBDate(sHPInt.MlogAuditDate_18)
                            .MlogAuditDate(18) = COMPToVBDate(sHPInt.MlogAuditDate_19)
                            .MlogAuditDate(19) = COMPToVBDate(sHPInt.MlogAuditDate_20)
                            .MlogAuditDate(20) = COMPToVBDate(sHPInt.MlogAuditDate_21)
                            .MlogAuditDate(21) = COMPToVBDate(sHPInt.MlogAuditDate_22)
                            .MlogAuditDate(22) = COMPToVBDate(sHPInt.MlogAuditDate_23)
                            .MlogAuditDate(23) = COMPToVBDate(sHPInt.MlogAuditDate_24)
                            .MlogAuditDate(24) = COMPToVBDate(sHPInt.MlogAuditDate_25)
                            .MlogAuditDate(25) = COMPToVBDate(sHPInt.MlogAuditDate_26)
                            .MlogAuditDate(26) = COMPToVBDate(sHPInt.MlogAuditDate_27)
                            .MlogAuditDate(27) = COMPToVBDate(sHPInt.MlogAuditDate_28)
                            .MlogAuditDate(28) = COMPToVBDate(sHPInt.MlogAuditDate_29)
                            .MlogAuditDate(29) = COMPToVBDate(sHPInt.MlogAuditDate_30)
                            ' IDs use HPStrToVBStr in both layouts, so only the source structure
                            ' differs here.
                            .MlogAuditId(0) = HPStrToVBStr(sHPInt.MlogAuditId_1)
                            .MlogAuditId(1) = HPStrToVBStr(sHPInt.MlogAuditId_2)
                            .MlogAuditId(2) = HPStrToVBStr(sHPInt.MlogAuditId_3)
                            .MlogAuditId(3) = HPStrToVBStr(sHPInt.MlogAuditId_4)
                            .MlogAuditId(4) = HPStrToVBStr(sHPInt.MlogAuditId_5)
                            .MlogAuditId(5) = HPStrToVBStr(sHPInt.MlogAuditId_6)
                            .MlogAuditId(6) = HPStrToVBStr(sHPInt.MlogAuditId_7)
                            .MlogAuditId(7) = HPStrToVBStr(sHPInt.MlogAuditId_8)
                            .MlogAuditId(8) = HPStrToVBStr(sHPInt.MlogAuditId_9)
                            .MlogAuditId(9) = HPStrToVBStr(sHPInt.MlogAuditId_10)
                            .MlogAuditId(10) = HPStrToVBStr(sHPInt.MlogAuditId_11)
                            .MlogAuditId(11) = HPStrToVBStr(sHPInt.MlogAuditId_12)
                            .MlogAuditId(12) = HPStrToVBStr(sHPInt.MlogAuditId_13)
                            .MlogAuditId(13) = HPStrToVBStr(sHPInt.MlogAuditId_14)
                            .MlogAuditId(14) = HPStrToVBStr(sHPInt.MlogAuditId_15)
                            .MlogAuditId(15) = HPStrToVBStr(sHPInt.MlogAuditId_16)
                            .MlogAuditId(16) = HPStrToVBStr(sHPInt.MlogAuditId_17)
                            .MlogAuditId(17) = HPStrToVBStr(sHPInt.MlogAuditId_18)
                            .MlogAuditId(18) = HPStrToVBStr(sHPInt.MlogAuditId_19)
                            .MlogAuditId(19) = HPStrToVBStr(sHPInt.MlogAuditId_20)
                            .MlogAuditId(20) = HPStrToVBStr(sHPInt.MlogAuditId_21)
                            .MlogAuditId(21) = HPStrToVBStr(sHPInt.MlogAuditId_22)
                            .MlogAuditId(22) = HPStrToVBStr(sHPInt.MlogAuditId_23)
                            .MlogAuditId(23) = HPStrToVBStr(sHPInt.MlogAuditId_24)
                            .MlogAuditId(24) = HPStrToVBStr(sHPInt.MlogAuditId_25)
                            .MlogAuditId(25) = HPStrToVBStr(sHPInt.MlogAuditId_26)
                            .MlogAuditId(26) = HPStrToVBStr(sHPInt.MlogAuditId_27)
                            .MlogAuditId(27) = HPStrToVBStr(sHPInt.MlogAuditId_28)
                            .MlogAuditId(28) = HPStrToVBStr(sHPInt.MlogAuditId_29)
                            .MlogAuditId(29) = HPStrToVBStr(sHPInt.MlogAuditId_30)
                            ' Times use COMPToVar, which pairs with COMPToVBDate above. Each
                            ' slot's date and time are read with the COMP helpers here and with
                            ' the unsigned-number helpers in the QDBI branch.
                            .MlogAuditTime(0) = COMPToVar(sHPInt.MlogAuditTime_1)
                            .MlogAuditTime(1) = COMPToVar(sHPInt.MlogAuditTime_2)
                            .MlogAuditTime(2) = COMPToVar(sHPInt.MlogAuditTime_3)
                            .MlogAuditTime(3) = COMPToVar(sHPInt.MlogAuditTime_4)
                            .MlogAuditTime(4) = COMPToVar(sHPInt.MlogAuditTime_5)
                            .MlogAuditTime(5) = COMPToVar(sHPInt.MlogAuditTime_6)
                            .MlogAuditTime(6) = COMPToVar(sHPInt.MlogAuditTime_7)
                            .MlogAuditTime(7) = COMPToVar(sHPInt.MlogAuditTime_8)
                            .MlogAuditTime(8) = COMPToVar(sHPInt.MlogAuditTime_9)
                            .MlogAuditTime(9) = COMPToVar(sHPInt.MlogAuditTime_10)
                            .MlogAuditTime(10) = COMPToVar(sHPInt.MlogAuditTime_11)
                            .MlogAuditTime(11) = COMPToVar(sHPInt.MlogAuditTime_12)
                            .MlogAuditTime(12) = COMPToVar(sHPInt.MlogAuditTime_13)
                            .MlogAuditTime(13) = COMPToVar(sHPInt.MlogAuditTime_14)
                            .MlogAuditTime(14) = COMPToVar(sHPInt.MlogAuditTime_15)
                            .MlogAuditTime(15) = COMPToVar(sHPInt.MlogAuditTime_16)
                            .MlogAuditTime(16) = COMPToVar(sHPInt.MlogAuditTime_17)
                            .MlogAuditTime(17) = COMPToVar(sHPInt.MlogAuditTime_18)
                            .MlogAuditTime(18) = COMPToVar(sHPInt.MlogAuditTime_19)
                            .MlogAuditTime(19) = COMPToVar(sHPInt.MlogAuditTime_20)
                            .MlogAuditTime(20) = COMPToVar(sHPInt.MlogAuditTime_21)
                            .MlogAuditTime(21) = COMPToVar(sHPInt.MlogAuditTime_22)
                            .MlogAuditTime(22) = COMPToVar(sHPInt.MlogAuditTime_23)
                            .MlogAuditTime(23) = COMPToVar(sHPInt.MlogAuditTime_24)
                            .MlogAuditTime(24) = COMPToVar(sHPInt.MlogAuditTime_25)
                            .MlogAuditTime(25) = COMPToVar(sHPInt.MlogAuditTime_26)
                            .MlogAuditTime(26) = COMPToVar(sHPInt.MlogAuditTime_27)
                            .MlogAuditTime(27) = COMPToVar(sHPInt.MlogAuditTime_28)
                            .MlogAuditTime(28) = COMPToVar(sHPInt.MlogAuditTime_29)
                            .MlogAuditTime(29) = COMPToVar(sHPInt.MlogAuditTime_30)
                        End With
                End Select   ' Format case
                ' The result is returned by assigning to the function name. This line runs only
                ' when every conversion above has succeeded, because any exception skips straight
                ' to the Catch.
                FromString = Data
            Catch ex As Exception
                ' The message box is shown before the exception is rethrown, so the caller
                ' receives the error only after the box is closed. Its text names the class and
                ' structure and includes the original message and stack trace.
                Microsoft.VisualBasic.MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' Callers always see an ApplicationException, whatever the original exception type
                ' was. The original message and stack trace are carried only inside this text and
                ' are not attached as an inner exception, so code that catches this exception
                ' cannot tell the original failure type from it.
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_AUDIT_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Finally

            End Try
        End Function
    End Structure
#End Region
End Class
