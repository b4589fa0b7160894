' Turns one fixed-layout record string into a D_MDL_CONTROL value, and a format name chooses which
' of two source layouts the string is read with. FromString first splits the raw text into named
' character fields with an intermediate layout: sQDBIInt for the QDBI format and sHPInt for every
' other format. It then converts each raw field into the matching member of a new D_MDL_CONTROL
' through a conversion routine for that field's type. Both branches fill the same set of members,
' including six ten-slot arrays, so a member added to the structure has to be added to both
' branches. The converted members go into a new value that is returned, and any failure is shown
' in a message box and then rethrown as an ApplicationException.
#Region "Imports"

Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase
#End Region  'Imports

Partial Public Class BDEVOL
  Partial Public Structure D_MDL_CONTROL   'One of the Coordinating Division Master types
    Implements TELTANORNetBase.IMasterfileRetriever

#Region " CLASS variables --------------------------------------------------------------------------------------------------------"

#End Region  ' CLASS variables    

    ''' <summary>
    ''' str is one whole record in the raw layout that DataFormatString selects. The method builds
    ''' and returns a separate D_MDL_CONTROL, so callers must use the return value, in the same x =
    ''' x.FromString(...) pattern this method uses for sQDBIInt and sHPInt. Each member is converted
    ''' once from its own raw field, with no checks across fields, so a malformed field shows up
    ''' only as an exception from its own conversion call.
    ''' </summary>
    Public Function FromString(ByVal str As String, DataFormatString As String) As D_MDL_CONTROL
      ' The Try covers both the layout parsing and every field conversion, so an error in any
      ' single field aborts the whole record and no partly filled structure is returned.
      Try
        ' The structure is created through its constructor with Nothing as the argument rather
        ' than as a plain default value. The indexed writes below into Desc, Counter, SourceId,
        ' AuditId, AuditDate and AuditTime rely on that construction leaving each array with slots
        ' 0 to 9. Otherwise the first indexed write throws and the Catch handles it.
        Dim TempStruct As D_MDL_CONTROL = New D_MDL_CONTROL(Nothing)
        ' The format name is upper-cased and trimmed before the comparison, so the match ignores
        ' case and surrounding spaces. For example, " qdbi " and "Qdbi" both take the QDBI branch,
        ' while "QDBI2" or "QDB I" take Case Else. Only this one name is tested, and every other
        ' value is read with the distributed layout.
        Select Case Trim(UCase(DataFormatString))
          Case "QDBI"
            ' The raw record is split into named character fields and stored back into sQDBIInt,
            ' which afterwards holds the last QDBI record parsed. Each line below wraps one of its
            ' character arrays in a new String and passes that array's length as the field width,
            ' so most widths come from the layout itself rather than from written-in numbers.
            sQDBIInt = sQDBIInt.FromString(str)
            With TempStruct
              ' DiNo and DiNo2 are the only fields in this branch converted with the extra
              ' arguments 2 and True on top of the width. Every conversion call in this branch
              ' also passes the same trailing "XX" argument.
              .DiNo = QSSNETDecToQDBIString(new string(sQDBIInt.DiNo), sQDBIInt.DiNo.length, 2, "XX", True)
              ' The year routine takes no width argument, unlike the string and number conversions
              ' around it, so no field length is passed for YrNo.
              .YrNo = QSSNETYearToQDBIString(new string(sQDBIInt.YrNo), "XX")
              .Model = QSSNETStrToQDBIString(new string(sQDBIInt.Model), sQDBIInt.Model.length, "XX")
              .DiNo2 = QSSNETDecToQDBIString(new string(sQDBIInt.DiNo), sQDBIInt.DiNo.length, 2, "XX", True)
              .YrNo2 = QSSNETYearToQDBIString(new string(sQDBIInt.YrNo), "XX")
              .ModelType = QSSNETStrToQDBIString(new string(sQDBIInt.ModelType), sQDBIInt.ModelType.length, "XX")
              ' The ten description fields Desc_1 to Desc_10 map one for one onto Desc(0) to
              ' Desc(9), the index being the suffix minus one; for example, Desc_3 goes to
              ' Desc(2). The same offset holds for Counter, SourceId, AuditId, AuditDate and
              ' AuditTime below.
              .Desc(0) = QSSNETStrToQDBIString(new string(sQDBIInt.Desc_1), sQDBIInt.Desc_1.length, "XX")
              .Desc(1) = QSSNETStrToQDBIString(new string(sQDBIInt.Desc_2), sQDBIInt.Desc_2.length, "XX")
              .Desc(2) = QSSNETStrToQDBIString(new string(sQDBIInt.Desc_3), sQDBIInt.Desc_3.length, "XX")
              .Desc(3) = QSSNETStrToQDBIString(new string(sQDBIInt.Desc_4), sQDBIInt.Desc_4.length, "XX")
              .Desc(4) = QSSNETStrToQDBIString(new string(sQDBIInt.Desc_5), sQDBIInt.Desc_5.length, "XX")
              .Desc(5) = QSSNETStrToQDBIString(new string(sQDBIInt.Desc_6), sQDBIInt.Desc_6.length, "XX")
              .Desc(6) = QSSNETStrToQDBIString(new string(sQDBIInt.Desc_7), sQDBIInt.Desc_7.length, "XX")
              .Desc(7) = QSSNETStrToQDBIString(new string(sQDBIInt.Desc_8), sQDBIInt.Desc_8.length, "XX")
              .Desc(8) = QSSNETStrToQDBIString(new string(sQDBIInt.Desc_9), sQDBIInt.Desc_9.length, "XX")
              .Desc(9) = QSSNETStrToQDBIString(new string(sQDBIInt.Desc_10), sQDBIInt.Desc_10.length, "XX")
              ' The status members come in pairs, Status1n and Status2n for n from 1 to 10, with
              ' Status110 and Status210 as n = 10, and they are filled pair by pair. Each is an
              ' independent string conversion, so the order of these lines does not change the
              ' result.
              .Status11 = QSSNETStrToQDBIString(new string(sQDBIInt.Status11), sQDBIInt.Status11.length, "XX")
              .Status21 = QSSNETStrToQDBIString(new string(sQDBIInt.Status21), sQDBIInt.Status21.length, "XX")
              .Status12 = QSSNETStrToQDBIString(new string(sQDBIInt.Status12), sQDBIInt.Status12.length, "XX")
              .Status22 = QSSNETStrToQDBIString(new string(sQDBIInt.Status22), sQDBIInt.Status22.length, "XX")
              .Status13 = QSSNETStrToQDBIString(new string(sQDBIInt.Status13), sQDBIInt.Status13.length, "XX")
              .Status23 = QSSNETStrToQDBIString(new string(sQDBIInt.Status23), sQDBIInt.Status23.length, "XX")
              .Status14 = QSSNETStrToQDBIString(new string(sQDBIInt.Status14), sQDBIInt.Status14.length, "XX")
              .Status24 = QSSNETStrToQDBIString(new string(sQDBIInt.Status24), sQDBIInt.Status24.length, "XX")
              .Status15 = QSSNETStrToQDBIString(new string(sQDBIInt.Status15), sQDBIInt.Status15.length, "XX")
              .Status25 = QSSNETStrToQDBIString(new string(sQDBIInt.Status25), sQDBIInt.Status25.length, "XX")
              .Status16 = QSSNETStrToQDBIString(new string(sQDBIInt.Status16), sQDBIInt.Status16.length, "XX")
              .Status26 = QSSNETStrToQDBIString(new string(sQDBIInt.Status26), sQDBIInt.Status26.length, "XX")
              .Status17 = QSSNETStrToQDBIString(new string(sQDBIInt.Status17), sQDBIInt.Status17.length, "XX")
              .Status27 = QSSNETStrToQDBIString(new string(sQDBIInt.Status27), sQDBIInt.Status27.length, "XX")
              .Status18 = QSSNETStrToQDBIString(new string(sQDBIInt.Status18), sQDBIInt.Status18.length, "XX")
              .Status28 = QSSNETStrToQDBIString(new string(sQDBIInt.Status28), sQDBIInt.Status28.length, "XX")
              .Status19 = QSSNETStrToQDBIString(new string(sQDBIInt.Status19), sQDBIInt.Status19.length, "XX")
              .Status29 = QSSNETStrToQDBIString(new string(sQDBIInt.Status29), sQDBIInt.Status29.length, "XX")
              .Status110 = QSSNETStrToQDBIString(new string(sQDBIInt.Status110), sQDBIInt.Status110.length, "XX")
              .Status210 = QSSNETStrToQDBIString(new string(sQDBIInt.Status210), sQDBIInt.Status210.length, "XX")
              ' Counters are converted with the unsigned integer routine, as are AuditTime and
              ' AcCount further down. The distributed branch sends the same members through
              ' HPCompressedToVar instead, so a change to how counters are converted touches both
              ' branches.
              .Counter(0) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.Counter_1), sQDBIInt.Counter_1.length, "XX")
              .Counter(1) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.Counter_2), sQDBIInt.Counter_2.length, "XX")
              .Counter(2) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.Counter_3), sQDBIInt.Counter_3.length, "XX")
              .Counter(3) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.Counter_4), sQDBIInt.Counter_4.length, "XX")
              .Counter(4) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.Counter_5), sQDBIInt.Counter_5.length, "XX")
              .Counter(5) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.Counter_6), sQDBIInt.Counter_6.length, "XX")
              .Counter(6) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.Counter_7), sQDBIInt.Counter_7.length, "XX")
              .Counter(7) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.Counter_8), sQDBIInt.Counter_8.length, "XX")
              .Counter(8) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.Counter_9), sQDBIInt.Counter_9.length, "XX")
              .Counter(9) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.Counter_10), sQDBIInt.Counter_10.length, "XX")
              ' SourceId slots use the plain string routine, like Desc and the status fields.
              .SourceId(0) = QSSNETStrToQDBIString(new string(sQDBIInt.SourceId_1), sQDBIInt.SourceId_1.length, "XX")
              .SourceId(1) = QSSNETStrToQDBIString(new string(sQDBIInt.SourceId_2), sQDBIInt.SourceId_2.length, "XX")
              .SourceId(2) = QSSNETStrToQDBIString(new string(sQDBIInt.SourceId_3), sQDBIInt.SourceId_3.length, "XX")
              .SourceId(3) = QSSNETStrToQDBIString(new string(sQDBIInt.SourceId_4), sQDBIInt.SourceId_4.length, "XX")
              .SourceId(4) = QSSNETStrToQDBIString(new string(sQDBIInt.SourceId_5), sQDBIInt.SourceId_5.length, "XX")
              .SourceId(5) = QSSNETStrToQDBIString(new string(sQDBIInt.SourceId_6), sQDBIInt.SourceId_6.length, "XX")
              .SourceId(6) = QSSNETStrToQDBIString(new string(sQDBIInt.SourceId_7), sQDBIInt.SourceId_7.length, "XX")
              .SourceId(7) = QSSNETStrToQDBIString(new string(sQDBIInt.SourceId_8), sQDBIInt.SourceId_8.length, "XX")
              .SourceId(8) = QSSNETStrToQDBIString(new string(sQDBIInt.SourceId_9), sQDBIInt.SourceId_9.length, "XX")
              .SourceId(9) = QSSNETStrToQDBIString(new string(sQDBIInt.SourceId_10), sQDBIInt.SourceId_10.length, "XX")
              ' AuditId slots are plain strings as well, with slot i fed from the field whose
              ' suffix is i plus one.
              .AuditId(0) = QSSNETStrToQDBIString(new string(sQDBIInt.AuditId_1), sQDBIInt.AuditId_1.length, "XX")
              .AuditId(1) = QSSNETStrToQDBIString(new string(sQDBIInt.AuditId_2), sQDBIInt.AuditId_2.length, "XX")
              .AuditId(2) = QSSNETStrToQDBIString(new string(sQDBIInt.AuditId_3), sQDBIInt.AuditId_3.length, "XX")
              .AuditId(3) = QSSNETStrToQDBIString(new string(sQDBIInt.AuditId_4), sQDBIInt.AuditId_4.length, "XX")
              .AuditId(4) = QSSNETStrToQDBIString(new string(sQDBIInt.AuditId_5), sQDBIInt.AuditId_5.length, "XX")
              .AuditId(5) = QSSNETStrToQDBIString(new string(sQDBIInt.AuditId_6), sQDBIInt.AuditId_6.length, "XX")
              .AuditId(6) = QSSNETStrToQDBIString(new string(sQDBIInt.AuditId_7), sQDBIInt.AuditId_7.length, "XX")
              .AuditId(7) = QSSNETStrToQDBIString(new string(sQDBIInt.AuditId_8), sQDBIInt.AuditId_8.length, "XX")
              .AuditId(8) = QSSNETStrToQDBIString(new string(sQDBIInt.AuditId_9), sQDBIInt.AuditId_9.length, "XX")
              .AuditId(9) = QSSNETStrToQDBIString(new string(sQDBIInt.AuditId_10), sQDBIInt.AuditId_10.length, "XX")
              ' Audit dates use their own unsigned date routine, again sized by each raw field's
              ' length. A slot's date and its time, filled just after, come from fields with the
              ' same suffix; for example, AuditDate_4 and AuditTime_4 both land at index 3.
              .AuditDate(0) = QSSNETDateToQDBIString_Unsigned(new string(sQDBIInt.AuditDate_1), sQDBIInt.AuditDate_1.length, "XX")
              .AuditDate(1) = QSSNETDateToQDBIString_Unsigned(new string(sQDBIInt.AuditDate_2), sQDBIInt.AuditDate_2.length, "XX")
              .AuditDate(2) = QSSNETDateToQDBIString_Unsigned(new string(sQDBIInt.AuditDate_3), sQDBIInt.AuditDate_3.length, "XX")
              .AuditDate(3) = QSSNETDateToQDBIString_Unsigned(new string(sQDBIInt.AuditDate_4), sQDBIInt.AuditDate_4.length, "XX")
              .AuditDate(4) = QSSNETDateToQDBIString_Unsigned(new string(sQDBIInt.AuditDate_5), sQDBIInt.AuditDate_5.length, "XX")
              .AuditDate(5) = QSSNETDateToQDBIString_Unsigned(new string(sQDBIInt.AuditDate_6), sQDBIInt.AuditDate_6.length, "XX")
              .AuditDate(6) = QSSNETDateToQDBIString_Unsigned(new string(sQDBIInt.AuditDate_7), sQDBIInt.AuditDate_7.length, "XX")
              .AuditDate(7) = QSSNETDateToQDBIString_Unsigned(new string(sQDBIInt.AuditDate_8), sQDBIInt.AuditDate_8.length, "XX")
              .AuditDate(8) = QSSNETDateToQDBIString_Unsigned(new string(sQDBIInt.AuditDate_9), sQDBIInt.AuditDate_9.length, "XX")
              .AuditDate(9) = QSSNETDateToQDBIString_Unsigned(new string(sQDBIInt.AuditDate_10), sQDBIInt.AuditDate_10.length, "XX")
              ' Audit times go through the same unsigned integer routine as the counters, not
              ' through the date routine.
              .AuditTime(0) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.AuditTime_1), sQDBIInt.AuditTime_1.length, "XX")
              .AuditTime(1) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.AuditTime_2), sQDBIInt.AuditTime_2.length, "XX")
              .AuditTime(2) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.AuditTime_3), sQDBIInt.AuditTime_3.length, "XX")
              .AuditTime(3) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.AuditTime_4), sQDBIInt.AuditTime_4.length, "XX")
              .AuditTime(4) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.AuditTime_5), sQDBIInt.AuditTime_5.length, "XX")
              .AuditTime(5) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.AuditTime_6), sQDBIInt.AuditTime_6.length, "XX")
              .AuditTime(6) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.AuditTime_7), sQDBIInt.AuditTime_7.length, "XX")
              .AuditTime(7) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.AuditTime_8), sQDBIInt.AuditTime_8.length, "XX")
              .AuditTime(8) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.AuditTime_9), sQDBIInt.AuditTime_9.length, "XX")
              .AuditTime(9) = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.AuditTime_10), sQDBIInt.AuditTime_10.length, "XX")
              ' Unlike the other fields, the fixed-point conversions get written-in numbers
              ' instead of a raw field length: 13 and 2 for Expense and Revenue, and 3 and 4 for
              ' Fte. The distributed branch passes the same pairs to HPPackedToVar, so these
              ' numbers must be changed in both branches together. These three fields are the only
              ' signed conversions in the method.
              .Expense = QSSNETFixedPointToQDBIString_Signed(new string(sQDBIInt.Expense), 13, 2, "XX")
              .Revenue = QSSNETFixedPointToQDBIString_Signed(new string(sQDBIInt.Revenue), 13, 2, "XX")
              .Fte = QSSNETFixedPointToQDBIString_Signed(new string(sQDBIInt.Fte), 3, 4, "XX")
              ' AcCount is a single unsigned integer, converted the same way as each counter slot.
              .AcCount = QSSNETIntegerToQDBIString_Unsigned(new string(sQDBIInt.AcCount), sQDBIInt.AcCount.length, "XX")
              ' LinkedToModel is the last member filled, by plain string conversion, which
              ' completes the same set of members that the distributed branch fills.
              .LinkedToModel = QSSNETStrToQDBIString(new string(sQDBIInt.LinkedToModel), sQDBIInt.LinkedToModel.length, "XX")
            End With

          ' Every format name other than QDBI reaches this branch, so an unexpected or mistyped
          ' format name is not rejected. It is read with the distributed layout and fails only if
          ' that layout or one of its conversions cannot handle the text.
          Case Else  'Distributed method
            ' As in the QDBI branch, the parsed layout is kept in sHPInt, which afterwards holds
            ' the last record read in this format. Its character arrays are wrapped into Strings
            ' and their own lengths passed as widths.
            sHPInt = sHPInt.FromString(str)
            With TempStruct
              ' All text and key fields here, including DiNo and YrNo, go through the one routine
              ' QSSNETStrToVBStr with the field width. There is no separate year or decimal
              ' routine and no "XX" argument as in the QDBI branch.
              .DiNo = QSSNETStrToVBStr(new string(sHPInt.DiNo), sHPInt.DiNo.length)
              .YrNo = QSSNETStrToVBStr(new string(sHPInt.YrNo), sHPInt.YrNo.length)
              .Model = QSSNETStrToVBStr(new string(sHPInt.Model), sHPInt.Model.length)
              .DiNo2 = QSSNETStrToVBStr(new string(sHPInt.DiNo2), sHPInt.DiNo2.length)
              .YrNo2 = QSSNETStrToVBStr(new string(sHPInt.YrNo2), sHPInt.YrNo2.length)
              .ModelType = QSSNETStrToVBStr(new string(sHPInt.ModelType), sHPInt.ModelType.length)
              ' The Desc index is the field suffix minus one here as well, so Desc_10 fills
              ' Desc(9).
              .Desc(0) = QSSNETStrToVBStr(new string(sHPInt.Desc_1), sHPInt.Desc_1.length)
              .Desc(1) = QSSNETStrToVBStr(new string(sHPInt.Desc_2), sHPInt.Desc_2.length)
              .Desc(2) = QSSNETStrToVBStr(new string(sHPInt.Desc_3), sHPInt.Desc_3.length)
              .Desc(3) = QSSNETStrToVBStr(new string(sHPInt.Desc_4), sHPInt.Desc_4.length)
              .Desc(4) = QSSNETStrToVBStr(new string(sHPInt.Desc_5), sHPInt.Desc_5.length)
              .Desc(5) = QSSNETStrToVBStr(new string(sHPInt.Desc_6), sHPInt.Desc_6.length)
              .Desc(6) = QSSNETStrToVBStr(new string(sHPInt.Desc_7), sHPInt.Desc_7.length)
              .Desc(7) = QSSNETStrToVBStr(new string(sHPInt.Desc_8), sHPInt.Desc_8.length)
              .Desc(8) = QSSNETStrToVBStr(new string(sHPInt.Desc_9), sHPInt.Desc_9.length)
              .Desc(9) = QSSNETStrToVBStr(new string(sHPInt.Desc_10), sHPInt.Desc_10.length)
              ' Status pairs are read as plain strings in the same Status1n, Status2n order as the
              ' QDBI branch, so the two branches line up field for field when compared.
              .Status11 = QSSNETStrToVBStr(new string(sHPInt.Status11), sHPInt.Status11.length)
              .Status21 = QSSNETStrToVBStr(new string(sHPInt.Status21), sHPInt.Status21.length)
              .Status12 = QSSNETStrToVBStr(new string(sHPInt.Status12), sHPInt.Status12.length)
              .Status22 = QSSNETStrToVBStr(new string(sHPInt.Status22), sHPInt.Status22.length)
              .Status13 = QSSNETStrToVBStr(new string(sHPInt.Status13), sHPInt.Status13.length)
              .Status23 = QSSNETStrToVBStr(new string(sHPInt.Status23), sHPInt.Status23.length)
              .Status14 = QSSNETStrToVBStr(new string(sHPInt.Status14), sHPInt.Status14.length)
              .Status24 = QSSNETStrToVBStr(new string(sHPInt.Status24), sHPInt.Status24.length)
              .Status15 = QSSNETStrToVBStr(new string(sHPInt.Status15), sHPInt.Status15.length)
              .Status25 = QSSNETStrToVBStr(new string(sHPInt.Status25), sHPInt.Status25.length)
              .Status16 = QSSNETStrToVBStr(new string(sHPInt.Status16), sHPInt.Status16.length)
              .Status26 = QSSNETStrToVBStr(new string(sHPInt.Status26), sHPInt.Status26.length)
              .Status17 = QSSNETStrToVBStr(new string(sHPInt.Status17), sHPInt.Status17.length)
              .Status27 = QSSNETStrToVBStr(new string(sHPInt.Status27), sHPInt.Status27.length)
              .Status18 = QSSNETStrToVBStr(new string(sHPInt.Status18), sHPInt.Status18.length)
              .Status28 = QSSNETStrToVBStr(new string(sHPInt.Status28), sHPInt.Status28.length)
              .Status19 = QSSNETStrToVBStr(new string(sHPInt.Status19), sHPInt.Status19.length)
              .Status29 = QSSNETStrToVBStr(new string(sHPInt.Status29), sHPInt.Status29.length)
              .Status110 = QSSNETStrToVBStr(new string(sHPInt.Status110), sHPInt.Status110.length)
              .Status210 = QSSNETStrToVBStr(new string(sHPInt.Status210), sHPInt.Status210.length)
              ' Counters, AuditTime and AcCount are the numeric fields read with
              ' HPCompressedToVar, each given its own raw width. Their results are assigned
              ' directly, without the Val call applied to the packed money fields.
              .Counter(0) = HPCompressedToVar(new string(sHPInt.Counter_1), sHPInt.Counter_1.length)
              .Counter(1) = HPCompressedToVar(new string(sHPInt.Counter_2), sHPInt.Counter_2.length)
              .Counter(2) = HPCompressedToVar(new string(sHPInt.Counter_3), sHPInt.Counter_3.length)
              .Counter(3) = HPCompressedToVar(new string(sHPInt.Counter_4), sHPInt.Counter_4.length)
              .Counter(4) = HPCompressedToVar(new string(sHPInt.Counter_5), sHPInt.Counter_5.length)
              .Counter(5) = HPCompressedToVar(new string(sHPInt.Counter_6), sHPInt.Counter_6.length)
              .Counter(6) = HPCompressedToVar(new string(sHPInt.Counter_7), sHPInt.Counter_7.length)
              .Counter(7) = HPCompressedToVar(new string(sHPInt.Counter_8), sHPInt.Counter_8.length)
              .Counter(8) = HPCompressedToVar(new string(sHPInt.Counter_9), sHPInt.Counter_9.length)
              .Counter(9) = HPCompressedToVar(new string(sHPInt.Counter_10), sHPInt.Counter_10.length)
              ' SourceId and AuditId slots are plain strings, with suffixes 1 to 10 mapped onto
              ' indexes 0 to 9.
              .SourceId(0) = QSSNETStrToVBStr(new string(sHPInt.SourceId_1), sHPInt.SourceId_1.length)
              .SourceId(1) = QSSNETStrToVBStr(new string(sHPInt.SourceId_2), sHPInt.SourceId_2.length)
              .SourceId(2) = QSSNETStrToVBStr(new string(sHPInt.SourceId_3), sHPInt.SourceId_3.length)
              .SourceId(3) = QSSNETStrToVBStr(new string(sHPInt.SourceId_4), sHPInt.SourceId_4.length)
              .SourceId(4) = QSSNETStrToVBStr(new string(sHPInt.SourceId_5), sHPInt.SourceId_5.length)
              .SourceId(5) = QSSNETStrToVBStr(new string(sHPInt.SourceId_6), sHPInt.SourceId_6.length)
              .SourceId(6) = QSSNETStrToVBStr(new string(sHPInt.SourceId_7), sHPInt.SourceId_7.length)
              .SourceId(7) = QSSNETStrToVBStr(new string(sHPInt.SourceId_8), sHPInt.SourceId_8.length)
              .SourceId(8) = QSSNETStrToVBStr(new string(sHPInt.SourceId_9), sHPInt.SourceId_9.length)
              .SourceId(9) = QSSNETStrToVBStr(new string(sHPInt.SourceId_10), sHPInt.SourceId_10.length)
              .AuditId(0) = QSSNETStrToVBStr(new string(sHPInt.AuditId_1), sHPInt.AuditId_1.length)
              .AuditId(1) = QSSNETStrToVBStr(new string(sHPInt.AuditId_2), sHPInt.AuditId_2.length)
              .AuditId(2) = QSSNETStrToVBStr(new string(sHPInt.AuditId_3), sHPInt.AuditId_3.length)
              .AuditId(3) = QSSNETStrToVBStr(new string(sHPInt.AuditId_4), sHPInt.AuditId_4.length)
              .AuditId(4) = QSSNETStrToVBStr(new string(sHPInt.AuditId_5), sHPInt.AuditId_5.length)
              .AuditId(5) = QSSNETStrToVBStr(new string(sHPInt.AuditId_6), sHPInt.AuditId_6.length)
              .AuditId(6) = QSSNETStrToVBStr(new string(sHPInt.AuditId_7), sHPInt.AuditId_7.length)
              .AuditId(7) = QSSNETStrToVBStr(new string(sHPInt.AuditId_8), sHPInt.AuditId_8.length)
              .AuditId(8) = QSSNETStrToVBStr(new string(sHPInt.AuditId_9), sHPInt.AuditId_9.length)
              .AuditId(9) = QSSNETStrToVBStr(new string(sHPInt.AuditId_10), sHPInt.AuditId_10.length)
              ' Each audit date goes through HPDateCompressedToVBDate with its raw width. It
              ' shares its index with the AuditTime slot filled below from the field with the same
              ' suffix.
              .AuditDate(0) = HPDateCompressedToVBDate(new string(sHPInt.AuditDate_1), sHPInt.AuditDate_1.length)
              .AuditDate(1) = HPDateCompressedToVBDate(new string(sHPInt.AuditDate_2), sHPInt.AuditDate_2.length)
              .AuditDate(2) = HPDateCompressedToVBDate(new string(sHPInt.AuditDate_3), sHPInt.AuditDate_3.length)
              .AuditDate(3) = HPDateCompressedToVBDate(new string(sHPInt.AuditDate_4), sHPInt.AuditDate_4.length)
              .AuditDate(4) = HPDateCompressedToVBDate(new string(sHPInt.AuditDate_5), sHPInt.AuditDate_5.length)
              .AuditDate(5) = HPDateCompressedToVBDate(new string(sHPInt.AuditDate_6), sHPInt.AuditDate_6.length)
              .AuditDate(6) = HPDateCompressedToVBDate(new string(sHPInt.AuditDate_7), sHPInt.AuditDate_7.length)
              .AuditDate(7) = HPDateCompressedToVBDate(new string(sHPInt.AuditDate_8), sHPInt.AuditDate_8.length)
              .AuditDate(8) = HPDateCompressedToVBDate(new string(sHPInt.AuditDate_9), sHPInt.AuditDate_9.length)
              .AuditDate(9) = HPDateCompressedToVBDate(new string(sHPInt.AuditDate_10), sHPInt.AuditDate_10.length)
              ' Audit times use the compressed numeric routine, like the counters, rather than the
              ' date routine.
              .AuditTime(0) = HPCompressedToVar(new string(sHPInt.AuditTime_1), sHPInt.AuditTime_1.length)
              .AuditTime(1) = HPCompressedToVar(new string(sHPInt.AuditTime_2), sHPInt.AuditTime_2.length)
              .AuditTime(2) = HPCompressedToVar(new string(sHPInt.AuditTime_3), sHPInt.AuditTime_3.length)
              .AuditTime(3) = HPCompressedToVar(new string(sHPInt.AuditTime_4), sHPInt.AuditTime_4.length)
              .AuditTime(4) = HPCompressedToVar(new string(sHPInt.AuditTime_5), sHPInt.AuditTime_5.length)
              .AuditTime(5) = HPCompressedToVar(new string(sHPInt.AuditTime_6), sHPInt.AuditTime_6.length)
              .AuditTime(6) = HPCompressedToVar(new string(sHPInt.AuditTime_7), sHPInt.AuditTime_7.length)
              .AuditTime(7) = HPCompressedToVar(new string(sHPInt.AuditTime_8), sHPInt.AuditTime_8.length)
              .AuditTime(8) = HPCompressedToVar(new string(sHPInt.AuditTime_9), sHPInt.AuditTime_9.length)
              .AuditTime(9) = HPCompressedToVar(new string(sHPInt.AuditTime_10), sHPInt.AuditTime_10.length)
              ' HPPackedToVar gets the same 13 and 2 pair used for Expense in the QDBI branch. Its
              ' result then passes through Val, which turns text into a Double by reading its
              ' leading numeric part. If that result is text with no leading number, such as a
              ' blank, the member becomes 0 instead of raising an exception.
              .Expense = Val(HPPackedToVar(new string(sHPInt.Expense), 13, 2))
              .Revenue = Val(HPPackedToVar(new string(sHPInt.Revenue), 13, 2))
              ' Fte uses the 3 and 4 pair, matching the QDBI branch, and is also passed through
              ' Val.
              .Fte = Val(HPPackedToVar(new string(sHPInt.Fte), 3, 4))
              ' AcCount is the single numeric count outside the arrays and uses the same routine
              ' as Counter.
              .AcCount = HPCompressedToVar(new string(sHPInt.AcCount), sHPInt.AcCount.length)
              ' LinkedToModel is the last member filled, as in the QDBI branch.
              .LinkedToModel = QSSNETStrToVBStr(new string(sHPInt.LinkedToModel), sHPInt.LinkedToModel.length)
            End With

        End Select

        ' This is reached only when every conversion in the chosen branch succeeded, and the
        ' filled structure becomes the function result.
        Return TempStruct
      Catch ex As System.Exception
        ' The error is shown in a message box before it is rethrown, so the call blocks until the
        ' box is dismissed. The original message and stack trace are joined into one string,
        ' tagged with the class and structure names.
        MsgBox("Error in Public FromString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
        ' The rethrown ApplicationException carries the original message and stack trace only as
        ' text, and the original exception object is not attached as an inner exception. Callers
        ' therefore cannot inspect its type and see an ApplicationException for every kind of
        ' failure, from a short record to an array index out of range.
        Throw New System.ApplicationException("Error in Public FromString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
      End Try
    End Function

  End Structure  'D_MDL_CONTROL

End Class  ' BDEVOL
