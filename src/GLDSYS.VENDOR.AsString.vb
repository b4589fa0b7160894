' Serializes a vendor record into one of two fixed-width text layouts, chosen by the format string
' passed to the IMasterfileRetriever.AsString contract. Each member of the record is padded to its
' column width, or replaced by blanks when it is Nothing, and converted through a QSSHPNET helper.
' The converted value is stored in a layout-specific holder, sQDBIInt or sHPInt, and that holder's
' own AsString produces the returned text. Text fields mostly share widths between the layouts,
' but the numeric and date members use different converters, and each layout carries columns the
' other lacks. Any failure during conversion shows a message box and then reaches the caller as an
' ApplicationException.
Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

#Region "File Vendor.Dat - Class GLDSYS"

    ''' <summary>
    ''' QDBI structure.
    ''' </summary>
    Partial Public Structure VENDOR
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        '''  Returns the logical representation of a data structure formatted as either QDBI or HP.
        ''' </summary>
        ''' <param name="DataFormatString">A string indicating the format to convert to.  Values are 'QDBI' or 'HP'.</param>
        ''' <returns>A string</returns>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' Assigned only at the end of a successful branch; both Catch blocks throw, so the
            ' Return below never sees this unassigned.
            Dim szResult As String
            ' Trimming and upper-casing make the match ignore case and surrounding spaces, so "
            ' qdbi " selects the QDBI layout. "HP", "hp", an empty string and a misspelling such
            ' as "QBDI" all fall to Case Else, which makes HP the default layout rather than one
            ' reached only by the word HP.
            Select Case Trim(UCase(DataFormatString))
                ' QDBI layout: Dist is three characters and zero-filled, AuditId is eight
                ' characters, and the HP-only columns (DiNo, AsDist, AsName, AsExtension, Ssn0,
                ' Rfu) are absent.
                Case "QDBI"
                    ' Covers every field conversion and the final serialization, so a failure in
                    ' any single member aborts the whole record.
                    Try
                        ' Inside this With, dotted targets are members of the QDBI holder, while
                        ' unqualified names on the right read this VENDOR's own members. Dist
                        ' above is the only field in either branch converted with InflateString
                        ' and a "0" fill character instead of VBStrToHPStr.
                        With sQDBIInt
                            ' Default is 3 characters - see GLDMSYS.VENDOR
                            If Dist IsNot Nothing Then .Dist = QSSHPNET.InflateString(Dist.PadRight(3), 3, "0", False).ToCharArray Else .Dist = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                            ' Shared pattern for text fields: Nothing becomes Space(6), six
                            ' blanks, and No = "1234" becomes "1234  " before conversion. PadRight
                            ' never shortens a string, so "12345678" reaches the converter with
                            ' eight characters, and the width argument alone decides what is kept.
                            If No IsNot Nothing Then .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6).ToCharArray Else .No = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                            ' The thirty-character name and address columns use the same widths in
                            ' both branches; a width change here must be matched in the HP branch
                            ' and in both holder definitions.
                            If Name IsNot Nothing Then .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30).ToCharArray Else .Name = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Addr1 IsNot Nothing Then .Addr1 = QSSHPNET.VBStrToHPStr(Addr1.PadRight(30), 30).ToCharArray Else .Addr1 = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Addr2 IsNot Nothing Then .Addr2 = QSSHPNET.VBStrToHPStr(Addr2.PadRight(30), 30).ToCharArray Else .Addr2 = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Addr3 IsNot Nothing Then .Addr3 = QSSHPNET.VBStrToHPStr(Addr3.PadRight(30), 30).ToCharArray Else .Addr3 = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            ' City is eighteen characters and State two; the remittance columns
                            ' Rcity and Rstate below repeat these widths.
                            If City IsNot Nothing Then .City = QSSHPNET.VBStrToHPStr(City.PadRight(18), 18).ToCharArray Else .City = QSSHPNET.VBStrToHPStr(Space(18), 18).ToCharArray
                            If State IsNot Nothing Then .State = QSSHPNET.VBStrToHPStr(State.PadRight(2), 2).ToCharArray Else .State = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Zip IsNot Nothing Then .Zip = QSSHPNET.VBStrToHPStr(Zip.PadRight(10), 10).ToCharArray Else .Zip = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
                            If Rname IsNot Nothing Then .Rname = QSSHPNET.VBStrToHPStr(Rname.PadRight(30), 30).ToCharArray Else .Rname = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Raddr1 IsNot Nothing Then .Raddr1 = QSSHPNET.VBStrToHPStr(Raddr1.PadRight(30), 30).ToCharArray Else .Raddr1 = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Raddr2 IsNot Nothing Then .Raddr2 = QSSHPNET.VBStrToHPStr(Raddr2.PadRight(30), 30).ToCharArray Else .Raddr2 = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Raddr3 IsNot Nothing Then .Raddr3 = QSSHPNET.VBStrToHPStr(Raddr3.PadRight(30), 30).ToCharArray Else .Raddr3 = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Rcity IsNot Nothing Then .Rcity = QSSHPNET.VBStrToHPStr(Rcity.PadRight(18), 18).ToCharArray Else .Rcity = QSSHPNET.VBStrToHPStr(Space(18), 18).ToCharArray
                            If Rstate IsNot Nothing Then .Rstate = QSSHPNET.VBStrToHPStr(Rstate.PadRight(2), 2).ToCharArray Else .Rstate = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Rzip IsNot Nothing Then .Rzip = QSSHPNET.VBStrToHPStr(Rzip.PadRight(10), 10).ToCharArray Else .Rzip = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
                            ' For single-character flags, Nothing becomes one blank, so a missing
                            ' flag and an explicit " " produce identical output.
                            If Ve1099Flag IsNot Nothing Then .Ve1099Flag = QSSHPNET.VBStrToHPStr(Ve1099Flag.PadRight(1), 1).ToCharArray Else .Ve1099Flag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If HoldPymt IsNot Nothing Then .HoldPymt = QSSHPNET.VBStrToHPStr(HoldPymt.PadRight(1), 1).ToCharArray Else .HoldPymt = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If IdNo IsNot Nothing Then .IdNo = QSSHPNET.VBStrToHPStr(IdNo.PadRight(10), 10).ToCharArray Else .IdNo = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
                            If Ve1099Name IsNot Nothing Then .Ve1099Name = QSSHPNET.VBStrToHPStr(Ve1099Name.PadRight(30), 30).ToCharArray Else .Ve1099Name = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Deleted IsNot Nothing Then .Deleted = QSSHPNET.VBStrToHPStr(Deleted.PadRight(1), 1).ToCharArray Else .Deleted = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If Ve1099Preset IsNot Nothing Then .Ve1099Preset = QSSHPNET.VBStrToHPStr(Ve1099Preset.PadRight(1), 1).ToCharArray Else .Ve1099Preset = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If Contact IsNot Nothing Then .Contact = QSSHPNET.VBStrToHPStr(Contact.PadRight(20), 20).ToCharArray Else .Contact = QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
                            If PhoneAc IsNot Nothing Then .PhoneAc = QSSHPNET.VBStrToHPStr(PhoneAc.PadRight(3), 3).ToCharArray Else .PhoneAc = QSSHPNET.VBStrToHPStr(Space(3), 3).ToCharArray
                            If PhoneNo IsNot Nothing Then .PhoneNo = QSSHPNET.VBStrToHPStr(PhoneNo.PadRight(7), 7).ToCharArray Else .PhoneNo = QSSHPNET.VBStrToHPStr(Space(7), 7).ToCharArray
                            If Comment IsNot Nothing Then .Comment = QSSHPNET.VBStrToHPStr(Comment.PadRight(30), 30).ToCharArray Else .Comment = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            ' Rating is eight characters in both layouts.
                            If Rating IsNot Nothing Then .Rating = QSSHPNET.VBStrToHPStr(Rating.PadRight(8), 8).ToCharArray Else .Rating = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If TermsTime IsNot Nothing Then .TermsTime = QSSHPNET.VBStrToHPStr(TermsTime.PadRight(2), 2).ToCharArray Else .TermsTime = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' Numeric members skip the Nothing test and go straight to the
                            ' converter. QDBI passes 2, 2 where HP passes 0, 2 to VarToCOMP, so
                            ' the same TermsPcnt is encoded differently per layout.
                            .TermsPcnt = QSSHPNET.VarToQDBISignedNum(TermsPcnt, 2, 2)
                            ' Reads UTaxRate(0) and UTaxRate(1), so the array must hold at least
                            ' two elements. If it is Nothing or shorter, the indexing throws and
                            ' the record fails through the Catch below.
                            .UTaxRate_1 = QSSHPNET.VarToQDBISignedNum(UTaxRate(0), 2, 4)
                            .UTaxRate_2 = QSSHPNET.VarToQDBISignedNum(UTaxRate(1), 2, 4)
                            ' UTOb1, UTSo1, UTOb2, UTSo2 and RevCashOb are all eight characters,
                            ' identical in both branches.
                            If UTOb1 IsNot Nothing Then .UTOb1 = QSSHPNET.VBStrToHPStr(UTOb1.PadRight(8), 8).ToCharArray Else .UTOb1 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If UTSo1 IsNot Nothing Then .UTSo1 = QSSHPNET.VBStrToHPStr(UTSo1.PadRight(8), 8).ToCharArray Else .UTSo1 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If UTOb2 IsNot Nothing Then .UTOb2 = QSSHPNET.VBStrToHPStr(UTOb2.PadRight(8), 8).ToCharArray Else .UTOb2 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If UTSo2 IsNot Nothing Then .UTSo2 = QSSHPNET.VBStrToHPStr(UTSo2.PadRight(8), 8).ToCharArray Else .UTSo2 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If RevCashOb IsNot Nothing Then .RevCashOb = QSSHPNET.VBStrToHPStr(RevCashOb.PadRight(8), 8).ToCharArray Else .RevCashOb = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            ' VendorType takes two characters and Category four, the same in both
                            ' layouts.
                            If VendorType IsNot Nothing Then .VendorType = QSSHPNET.VBStrToHPStr(VendorType.PadRight(2), 2).ToCharArray Else .VendorType = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Category IsNot Nothing Then .Category = QSSHPNET.VBStrToHPStr(Category.PadRight(4), 4).ToCharArray Else .Category = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            ' Fax is split like the phone above: a three-character FaxAc followed
                            ' by a seven-character FaxNo.
                            If FaxAc IsNot Nothing Then .FaxAc = QSSHPNET.VBStrToHPStr(FaxAc.PadRight(3), 3).ToCharArray Else .FaxAc = QSSHPNET.VBStrToHPStr(Space(3), 3).ToCharArray
                            If FaxNo IsNot Nothing Then .FaxNo = QSSHPNET.VBStrToHPStr(FaxNo.PadRight(7), 7).ToCharArray Else .FaxNo = QSSHPNET.VBStrToHPStr(Space(7), 7).ToCharArray
                            ' Dates use VBDateToHPUnsignedNum here but VBDateToCOMP in the HP
                            ' branch, so a date member cannot be copied between the two holders
                            ' unchanged.
                            .DateUsed = QSSHPNET.VBDateToHPUnsignedNum(DateUsed)
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                            ' AuditId is eight characters here but four in the HP branch, so an
                            ' identifier of five to eight characters only fits in full in this
                            ' layout.
                            If AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8).ToCharArray Else .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            ' AuditTime passes the same 8, 0 arguments in both branches, but
                            ' through VarToHPUnsignedNum here and VarToCOMP there.
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                            ' Ssn is nine characters; this layout has no Ssn0 column ahead of it.
                            If Ssn IsNot Nothing Then .Ssn = QSSHPNET.VBStrToHPStr(Ssn.PadRight(9), 9).ToCharArray Else .Ssn = QSSHPNET.VBStrToHPStr(Space(9), 9).ToCharArray
                            If MsgFlag IsNot Nothing Then .MsgFlag = QSSHPNET.VBStrToHPStr(MsgFlag.PadRight(1), 1).ToCharArray Else .MsgFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If UtDftFlag IsNot Nothing Then .UtDftFlag = QSSHPNET.VBStrToHPStr(UtDftFlag.PadRight(1), 1).ToCharArray Else .UtDftFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If ShipPct IsNot Nothing Then .ShipPct = QSSHPNET.VBStrToHPStr(ShipPct.PadRight(2), 2).ToCharArray Else .ShipPct = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' The column order and any encoding of the final text come from
                            ' sQDBIInt's own AsString, not from the order of the assignments
                            ' above.
                            szResult = sQDBIInt.AsString()
                        End With
                    Catch ex As Exception
                        ' A modal dialog is shown first, so the throw below runs only after the
                        ' user dismisses it.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>VENDOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' Wraps any failure in an ApplicationException whose text carries the
                        ' original message and stack trace, so callers receive one exception type
                        ' whichever member failed.
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>VENDOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Reached for "HP" and for every other value that is not QDBI after trimming and
                ' upper-casing.
                Case Else
                    Try
                        ' The HP holder has six columns the QDBI holder lacks, filled in below:
                        ' DiNo, AsDist, AsName, AsExtension, Ssn0 and Rfu.
                        With sHPInt
                            ' Dist is two characters here, without a zero fill: Dist = "7" becomes
                            ' "7 " before conversion, unlike the three-character zero-filled QDBI
                            ' column.
                            If Dist IsNot Nothing Then .Dist = QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2).ToCharArray Else .Dist = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If No IsNot Nothing Then .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6).ToCharArray Else .No = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                            ' DiNo exists only in this layout: a two-character column placed
                            ' between No and Name.
                            If DiNo IsNot Nothing Then .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2).ToCharArray Else .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Name IsNot Nothing Then .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30).ToCharArray Else .Name = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Addr1 IsNot Nothing Then .Addr1 = QSSHPNET.VBStrToHPStr(Addr1.PadRight(30), 30).ToCharArray Else .Addr1 = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Addr2 IsNot Nothing Then .Addr2 = QSSHPNET.VBStrToHPStr(Addr2.PadRight(30), 30).ToCharArray Else .Addr2 = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Addr3 IsNot Nothing Then .Addr3 = QSSHPNET.VBStrToHPStr(Addr3.PadRight(30), 30).ToCharArray Else .Addr3 = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If City IsNot Nothing Then .City = QSSHPNET.VBStrToHPStr(City.PadRight(18), 18).ToCharArray Else .City = QSSHPNET.VBStrToHPStr(Space(18), 18).ToCharArray
                            If State IsNot Nothing Then .State = QSSHPNET.VBStrToHPStr(State.PadRight(2), 2).ToCharArray Else .State = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Zip IsNot Nothing Then .Zip = QSSHPNET.VBStrToHPStr(Zip.PadRight(10), 10).ToCharArray Else .Zip = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
                            If Rname IsNot Nothing Then .Rname = QSSHPNET.VBStrToHPStr(Rname.PadRight(30), 30).ToCharArray Else .Rname = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Raddr1 IsNot Nothing Then .Raddr1 = QSSHPNET.VBStrToHPStr(Raddr1.PadRight(30), 30).ToCharArray Else .Raddr1 = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Raddr2 IsNot Nothing Then .Raddr2 = QSSHPNET.VBStrToHPStr(Raddr2.PadRight(30), 30).ToCharArray Else .Raddr2 = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Raddr3 IsNot Nothing Then .Raddr3 = QSSHPNET.VBStrToHPStr(Raddr3.PadRight(30), 30).ToCharArray Else .Raddr3 = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Rcity IsNot Nothing Then .Rcity = QSSHPNET.VBStrToHPStr(Rcity.PadRight(18), 18).ToCharArray Else .Rcity = QSSHPNET.VBStrToHPStr(Space(18), 18).ToCharArray
                            If Rstate IsNot Nothing Then .Rstate = QSSHPNET.VBStrToHPStr(Rstate.PadRight(2), 2).ToCharArray Else .Rstate = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Rzip IsNot Nothing Then .Rzip = QSSHPNET.VBStrToHPStr(Rzip.PadRight(10), 10).ToCharArray Else .Rzip = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
                            If Ve1099Flag IsNot Nothing Then .Ve1099Flag = QSSHPNET.VBStrToHPStr(Ve1099Flag.PadRight(1), 1).ToCharArray Else .Ve1099Flag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If HoldPymt IsNot Nothing Then .HoldPymt = QSSHPNET.VBStrToHPStr(HoldPymt.PadRight(1), 1).ToCharArray Else .HoldPymt = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If IdNo IsNot Nothing Then .IdNo = QSSHPNET.VBStrToHPStr(IdNo.PadRight(10), 10).ToCharArray Else .IdNo = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
                            If Ve1099Name IsNot Nothing Then .Ve1099Name = QSSHPNET.VBStrToHPStr(Ve1099Name.PadRight(30), 30).ToCharArray Else .Ve1099Name = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Deleted IsNot Nothing Then .Deleted = QSSHPNET.VBStrToHPStr(Deleted.PadRight(1), 1).ToCharArray Else .Deleted = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If Ve1099Preset IsNot Nothing Then .Ve1099Preset = QSSHPNET.VBStrToHPStr(Ve1099Preset.PadRight(1), 1).ToCharArray Else .Ve1099Preset = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If Contact IsNot Nothing Then .Contact = QSSHPNET.VBStrToHPStr(Contact.PadRight(20), 20).ToCharArray Else .Contact = QSSHPNET.VBStrToHPStr(Space(20), 20).ToCharArray
                            If PhoneAc IsNot Nothing Then .PhoneAc = QSSHPNET.VBStrToHPStr(PhoneAc.PadRight(3), 3).ToCharArray Else .PhoneAc = QSSHPNET.VBStrToHPStr(Space(3), 3).ToCharArray
                            If PhoneNo IsNot Nothing Then .PhoneNo = QSSHPNET.VBStrToHPStr(PhoneNo.PadRight(7), 7).ToCharArray Else .PhoneNo = QSSHPNET.VBStrToHPStr(Space(7), 7).ToCharArray
                            If Comment IsNot Nothing Then .Comment = QSSHPNET.VBStrToHPStr(Comment.PadRight(30), 30).ToCharArray Else .Comment = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Rating IsNot Nothing Then .Rating = QSSHPNET.VBStrToHPStr(Rating.PadRight(8), 8).ToCharArray Else .Rating = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If TermsTime IsNot Nothing Then .TermsTime = QSSHPNET.VBStrToHPStr(TermsTime.PadRight(2), 2).ToCharArray Else .TermsTime = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' TermsPcnt goes through VarToCOMP with 0, 2 rather than the QDBI
                            ' signed-number converter with 2, 2.
                            .TermsPcnt = QSSHPNET.VarToCOMP(TermsPcnt, 0, 2)
                            ' AsDist, AsName and AsExtension are HP-only columns of two, eight and
                            ' two characters, blank-filled when Nothing.
                            If AsDist IsNot Nothing Then .AsDist = QSSHPNET.VBStrToHPStr(AsDist.PadRight(2), 2).ToCharArray Else .AsDist = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If AsName IsNot Nothing Then .AsName = QSSHPNET.VBStrToHPStr(AsName.PadRight(8), 8).ToCharArray Else .AsName = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If AsExtension IsNot Nothing Then .AsExtension = QSSHPNET.VBStrToHPStr(AsExtension.PadRight(2), 2).ToCharArray Else .AsExtension = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' Uses the same two-element UTaxRate array as the QDBI branch, so the
                            ' same failure applies when it is short or Nothing; here each rate
                            ' passes 1, 3 to VarToCOMP.
                            .UTaxRate_1 = QSSHPNET.VarToCOMP(UTaxRate(0), 1, 3)
                            .UTaxRate_2 = QSSHPNET.VarToCOMP(UTaxRate(1), 1, 3)
                            If UTOb1 IsNot Nothing Then .UTOb1 = QSSHPNET.VBStrToHPStr(UTOb1.PadRight(8), 8).ToCharArray Else .UTOb1 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If UTSo1 IsNot Nothing Then .UTSo1 = QSSHPNET.VBStrToHPStr(UTSo1.PadRight(8), 8).ToCharArray Else .UTSo1 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If UTOb2 IsNot Nothing Then .UTOb2 = QSSHPNET.VBStrToHPStr(UTOb2.PadRight(8), 8).ToCharArray Else .UTOb2 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If UTSo2 IsNot Nothing Then .UTSo2 = QSSHPNET.VBStrToHPStr(UTSo2.PadRight(8), 8).ToCharArray Else .UTSo2 = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If RevCashOb IsNot Nothing Then .RevCashOb = QSSHPNET.VBStrToHPStr(RevCashOb.PadRight(8), 8).ToCharArray Else .RevCashOb = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If VendorType IsNot Nothing Then .VendorType = QSSHPNET.VBStrToHPStr(VendorType.PadRight(2), 2).ToCharArray Else .VendorType = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Category IsNot Nothing Then .Category = QSSHPNET.VBStrToHPStr(Category.PadRight(4), 4).ToCharArray Else .Category = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            If FaxAc IsNot Nothing Then .FaxAc = QSSHPNET.VBStrToHPStr(FaxAc.PadRight(3), 3).ToCharArray Else .FaxAc = QSSHPNET.VBStrToHPStr(Space(3), 3).ToCharArray
                            If FaxNo IsNot Nothing Then .FaxNo = QSSHPNET.VBStrToHPStr(FaxNo.PadRight(7), 7).ToCharArray Else .FaxNo = QSSHPNET.VBStrToHPStr(Space(7), 7).ToCharArray
                            ' Both dates go through VBDateToCOMP, the HP counterpart of the
                            ' unsigned-number conversion used in the QDBI branch.
                            .DateUsed = QSSHPNET.VBDateToCOMP(DateUsed)
                            .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                            ' Width four here: "ABCDEFGH" stays eight characters after PadRight(4)
                            ' and reaches the converter whole, with the width argument of 4
                            ' governing the result.
                            If AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4).ToCharArray Else .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            ' AuditTime is stored as COMP with the same 8, 0 arguments that the
                            ' QDBI branch passes to its unsigned converter.
                            .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                            ' Ssn0 is a one-character, HP-only column written immediately before
                            ' the nine-character Ssn.
                            If Ssn0 IsNot Nothing Then .Ssn0 = QSSHPNET.VBStrToHPStr(Ssn0.PadRight(1), 1).ToCharArray Else .Ssn0 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If Ssn IsNot Nothing Then .Ssn = QSSHPNET.VBStrToHPStr(Ssn.PadRight(9), 9).ToCharArray Else .Ssn = QSSHPNET.VBStrToHPStr(Space(9), 9).ToCharArray
                            If MsgFlag IsNot Nothing Then .MsgFlag = QSSHPNET.VBStrToHPStr(MsgFlag.PadRight(1), 1).ToCharArray Else .MsgFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If UtDftFlag IsNot Nothing Then .UtDftFlag = QSSHPNET.VBStrToHPStr(UtDftFlag.PadRight(1), 1).ToCharArray Else .UtDftFlag = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If ShipPct IsNot Nothing Then .ShipPct = QSSHPNET.VBStrToHPStr(ShipPct.PadRight(2), 2).ToCharArray Else .ShipPct = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            ' Rfu is a sixteen-character, HP-only column and the last member
                            ' filled; a value of Nothing becomes sixteen blanks.
                            If Rfu IsNot Nothing Then .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(16), 16).ToCharArray Else .Rfu = QSSHPNET.VBStrToHPStr(Space(16), 16).ToCharArray
                            ' As in the QDBI branch, sHPInt's own AsString fixes the final column
                            ' order and encoding.
                            szResult = sHPInt.AsString()
                        End With
                    Catch ex As Exception
                        ' Same dialog text as the QDBI branch, so the text alone does not say
                        ' which layout was being built.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>VENDOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' Same wrapping as the QDBI branch; the caller must tell the two layouts
                        ' apart from the stack trace inside the text.
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>VENDOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            ' Only reached after one branch has completed without an exception, so the value is
            ' always the holder's serialized text.
            Return szResult
        End Function

    End Structure ' GLDSYS.VENDOR

#End Region ' File Vendor.Dat - Class GLDSYS

End Class
