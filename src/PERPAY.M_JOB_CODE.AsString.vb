Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class PERPAY
   Partial Public Structure M_JOB_CODE
      Implements TELTANORNetBase.IMasterfileRetriever

      ''' <summary>
      ''' Builds one fixed-width record for this job code. "QDBI" selects the sQDBIInt layout,
      ''' ignoring case and surrounding spaces. Every other value, including an empty or unknown
      ''' one, falls to the sHPInt layout. Each field is assigned on every path in both branches,
      ''' so a field added to either buffer needs an assignment here in both its null and
      ''' non-null forms.
      ''' </summary>
      Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString


         ' Trim and UCase make " qdbi" and "QDBI" equal. Any new format name added as another
         ' Case must be written in upper case with no spaces, or it can never match.
         Select Case Trim(UCase(DataFormatString))
            ' A Nothing DataFormatString can never equal "QDBI", so it lands in Case Else along
            ' with empty and unknown names. Only this one label leads to sQDBIInt, and no other
            ' string in the method selects it.
            Case "QDBI"


               ' Everything from the first field to the final AsString call sits inside this Try.
               ' An exception from any encoder, from reading past the end of an array, or from
               ' indexing an array that is Nothing goes to the same Catch. sQDBIInt is not
               ' declared in this method, so fields assigned before a failure stay in it until the
               ' next call overwrites them.
               Try

                  ' All fields of sQDBIInt written below are assigned on every call, in both
                  ' the null and non-null cases. Values from an earlier record therefore never
                  ' survive in them.
                  With sQDBIInt
                     ' The IsNot Nothing test has to come before PadRight, and every text field in
                     ' this method has the same shape. PadRight on a Nothing string throws, which
                     ' would abandon the whole record through the Catch instead of writing blanks
                     ' for one field.
                     If Dist IsNot Nothing Then

                        ' The two layouts differ on Dist. Here it is 3 characters and goes
                        ' through InflateString with "0" and False, while the other layout
                        ' writes 2 characters with VBStrToHPStr. PadRight only pads, so a Dist
                        ' longer than 3 characters reaches InflateString unshortened.
                        .Dist = InflateString(Dist.PadRight(3), 3, "0", False).ToCharArray

                     Else
                        ' A null Dist still goes through InflateString, as three spaces. The
                        ' field is built by the same call whether or not Dist is set.
                        .Dist = InflateString(Space(3), 3, "0", False).ToCharArray
                     End If

                     ' Code takes the same VarToHPUnsignedNum arguments (6, 0) in both layouts.
                     ' It is one of the few numeric fields that the two branches encode
                     ' identically.
                     .Code = VarToHPUnsignedNum(Code, 6, 0).ToCharArray

                     If Name IsNot Nothing Then

                        ' Name is padded to 30 characters. "CLERK" becomes "CLERK" plus 25
                        ' spaces, and a null Name becomes 30 spaces rather than raising
                        ' NullReferenceException on PadRight.
                        .Name = VBStrToHPStr(Name.PadRight(30), 30).ToCharArray

                     Else
                        ' Space(30) gives the same thirty characters that PadRight(30) gives for
                        ' any name up to thirty long, so VBStrToHPStr receives one length for both
                        ' null and short names. A 35-character name is not cut here and reaches
                        ' VBStrToHPStr at 35.
                        .Name = VBStrToHPStr(Space(30), 30).ToCharArray
                     End If

                     ' NameAbbr follows the Name pattern at width 8. For example "SR CLK" (6
                     ' characters) becomes "SR CLK" plus two spaces, and a Nothing NameAbbr
                     ' becomes eight spaces.
                     If NameAbbr IsNot Nothing Then

                        .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8).ToCharArray

                     Else
                        .NameAbbr = VBStrToHPStr(Space(8), 8).ToCharArray
                     End If

                     ' In this layout Category, ReqExpYears, ReqTestScore and AuditTime use
                     ' VarToHPUnsignedNum, and AuditDate uses VBDateToHPUnsignedNum. The other
                     ' layout uses VarToCOMP and VBDateToCOMP for these same fields. A numeric
                     ' field copied between branches must take the encoder of the branch it
                     ' lands in.
                     .Category = VarToHPUnsignedNum(Category, 4, 0).ToCharArray

                     ' Each array element is tested on its own. A Nothing element becomes eight
                     ' spaces, and an empty string pads to the same eight spaces, so the output
                     ' cannot tell them apart. For example, "RN" becomes "RN" followed by six
                     ' spaces before VBStrToHPStr. The fixed indices need ReqCredential to hold
                     ' at least 3 elements. If the array is Nothing or shorter, this line
                     ' throws and the Catch below handles it.
                     If ReqCredential(0) IsNot Nothing Then

                        .ReqCredential_1 = VBStrToHPStr(ReqCredential(0).PadRight(8), 8).ToCharArray

                     Else
                        ' The Else path writes eight blanks so that ReqCredential_1 is set even
                        ' when the element is Nothing. Leaving it unassigned would let the value
                        ' from a previous call remain in sQDBIInt.
                        .ReqCredential_1 = VBStrToHPStr(Space(8), 8).ToCharArray
                     End If

                     ' Each array element feeds the field whose suffix is its index plus one, so
                     ' ReqCredential(1) fills ReqCredential_2. The same mapping holds for every
                     ' indexed field in both branches, so moving a value to another index moves it
                     ' to another field of the record.
                     If ReqCredential(1) IsNot Nothing Then

                        .ReqCredential_2 = VBStrToHPStr(ReqCredential(1).PadRight(8), 8).ToCharArray

                     Else
                        .ReqCredential_2 = VBStrToHPStr(Space(8), 8).ToCharArray
                     End If

                     If ReqCredential(2) IsNot Nothing Then

                        .ReqCredential_3 = VBStrToHPStr(ReqCredential(2).PadRight(8), 8).ToCharArray

                     Else
                        .ReqCredential_3 = VBStrToHPStr(Space(8), 8).ToCharArray
                     End If

                     ' The indices used below set these minimum array sizes. ReqSkill,
                     ' ReqExperience, ReqExpYears, ReqDegree, ReqProgGrad, ReqCr, ReqSk, ReqEx,
                     ' ReqDt and ReqPg need at least 3 elements. ReqSubject, ReqTest,
                     ' ReqTestScore, ReqSu and ReqTs need at least 6. A shorter array ends in
                     ' the Catch block.
                     If ReqSkill(0) IsNot Nothing Then

                        ' ReqSkill elements are padded to 4. "WELD" already fills the width and
                        ' passes unchanged, while "CPR" gains one trailing space. A Nothing
                        ' element and "" both give four spaces.
                        .ReqSkill_1 = VBStrToHPStr(ReqSkill(0).PadRight(4), 4).ToCharArray

                     Else
                        .ReqSkill_1 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     If ReqSkill(1) IsNot Nothing Then

                        .ReqSkill_2 = VBStrToHPStr(ReqSkill(1).PadRight(4), 4).ToCharArray

                     Else
                        .ReqSkill_2 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     If ReqSkill(2) IsNot Nothing Then

                        .ReqSkill_3 = VBStrToHPStr(ReqSkill(2).PadRight(4), 4).ToCharArray

                     Else
                        .ReqSkill_3 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     ' ReqExperience is 2 wide, the same as ReqDegree below. A one-letter value
                     ' such as "A" becomes "A " before encoding.
                     If ReqExperience(0) IsNot Nothing Then

                        .ReqExperience_1 = VBStrToHPStr(ReqExperience(0).PadRight(2), 2).ToCharArray

                     Else
                        .ReqExperience_1 = VBStrToHPStr(Space(2), 2).ToCharArray
                     End If

                     If ReqExperience(1) IsNot Nothing Then

                        .ReqExperience_2 = VBStrToHPStr(ReqExperience(1).PadRight(2), 2).ToCharArray

                     Else
                        .ReqExperience_2 = VBStrToHPStr(Space(2), 2).ToCharArray
                     End If

                     If ReqExperience(2) IsNot Nothing Then

                        .ReqExperience_3 = VBStrToHPStr(ReqExperience(2).PadRight(2), 2).ToCharArray

                     Else
                        .ReqExperience_3 = VBStrToHPStr(Space(2), 2).ToCharArray
                     End If

                     ' The numeric array elements are passed without a null check. Any handling
                     ' of a missing value here is left entirely to VarToHPUnsignedNum.
                     .ReqExpYears_1 = VarToHPUnsignedNum(ReqExpYears(0), 4, 0).ToCharArray
                     .ReqExpYears_2 = VarToHPUnsignedNum(ReqExpYears(1), 4, 0).ToCharArray
                     .ReqExpYears_3 = VarToHPUnsignedNum(ReqExpYears(2), 4, 0).ToCharArray

                     ' ReqDegree repeats ReqExperience's width of 2 and its three-element layout,
                     ' with indices 0 to 2 mapped to ReqDegree_1 to ReqDegree_3.
                     If ReqDegree(0) IsNot Nothing Then

                        .ReqDegree_1 = VBStrToHPStr(ReqDegree(0).PadRight(2), 2).ToCharArray

                     Else
                        .ReqDegree_1 = VBStrToHPStr(Space(2), 2).ToCharArray
                     End If

                     If ReqDegree(1) IsNot Nothing Then

                        .ReqDegree_2 = VBStrToHPStr(ReqDegree(1).PadRight(2), 2).ToCharArray

                     Else
                        .ReqDegree_2 = VBStrToHPStr(Space(2), 2).ToCharArray
                     End If

                     If ReqDegree(2) IsNot Nothing Then

                        .ReqDegree_3 = VBStrToHPStr(ReqDegree(2).PadRight(2), 2).ToCharArray

                     Else
                        .ReqDegree_3 = VBStrToHPStr(Space(2), 2).ToCharArray
                     End If

                     ' ReqSubject goes through the numeric encoder, while ReqTest, which has the
                     ' same six-element count, is text. The six reads span indices 0 to 5. An
                     ' array of five elements throws at ReqSubject(5) after ReqSubject_1 to
                     ' ReqSubject_5 are already written to the buffer.
                     .ReqSubject_1 = VarToHPUnsignedNum(ReqSubject(0), 4, 0).ToCharArray
                     .ReqSubject_2 = VarToHPUnsignedNum(ReqSubject(1), 4, 0).ToCharArray
                     .ReqSubject_3 = VarToHPUnsignedNum(ReqSubject(2), 4, 0).ToCharArray
                     .ReqSubject_4 = VarToHPUnsignedNum(ReqSubject(3), 4, 0).ToCharArray
                     .ReqSubject_5 = VarToHPUnsignedNum(ReqSubject(4), 4, 0).ToCharArray
                     .ReqSubject_6 = VarToHPUnsignedNum(ReqSubject(5), 4, 0).ToCharArray
                     ' ReqProgGrad has three elements read as numbers, and ReqPg further down has
                     ' three one-character text elements. Like the other numeric arrays, its
                     ' elements are passed unchecked even when Nothing.
                     .ReqProgGrad_1 = VarToHPUnsignedNum(ReqProgGrad(0), 4, 0).ToCharArray
                     .ReqProgGrad_2 = VarToHPUnsignedNum(ReqProgGrad(1), 4, 0).ToCharArray
                     .ReqProgGrad_3 = VarToHPUnsignedNum(ReqProgGrad(2), 4, 0).ToCharArray

                     ' ReqTest is the only six-element text array at width 4. Its null test runs
                     ' per element, so a Nothing ReqTest(3) blanks only ReqTest_4 and leaves the
                     ' other five as given.
                     If ReqTest(0) IsNot Nothing Then

                        .ReqTest_1 = VBStrToHPStr(ReqTest(0).PadRight(4), 4).ToCharArray

                     Else
                        .ReqTest_1 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     If ReqTest(1) IsNot Nothing Then

                        .ReqTest_2 = VBStrToHPStr(ReqTest(1).PadRight(4), 4).ToCharArray

                     Else
                        .ReqTest_2 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     If ReqTest(2) IsNot Nothing Then

                        .ReqTest_3 = VBStrToHPStr(ReqTest(2).PadRight(4), 4).ToCharArray

                     Else
                        .ReqTest_3 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     If ReqTest(3) IsNot Nothing Then

                        .ReqTest_4 = VBStrToHPStr(ReqTest(3).PadRight(4), 4).ToCharArray

                     Else
                        .ReqTest_4 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     If ReqTest(4) IsNot Nothing Then

                        .ReqTest_5 = VBStrToHPStr(ReqTest(4).PadRight(4), 4).ToCharArray

                     Else
                        .ReqTest_5 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     If ReqTest(5) IsNot Nothing Then

                        .ReqTest_6 = VBStrToHPStr(ReqTest(5).PadRight(4), 4).ToCharArray

                     Else
                        .ReqTest_6 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     ' The six score reads, indices 0 to 5, line up with the six ReqTest reads
                     ' above. Nothing in this method links a test to its score beyond the shared
                     ' index.
                     .ReqTestScore_1 = VarToHPUnsignedNum(ReqTestScore(0), 4, 0).ToCharArray
                     .ReqTestScore_2 = VarToHPUnsignedNum(ReqTestScore(1), 4, 0).ToCharArray
                     .ReqTestScore_3 = VarToHPUnsignedNum(ReqTestScore(2), 4, 0).ToCharArray
                     .ReqTestScore_4 = VarToHPUnsignedNum(ReqTestScore(3), 4, 0).ToCharArray
                     .ReqTestScore_5 = VarToHPUnsignedNum(ReqTestScore(4), 4, 0).ToCharArray
                     .ReqTestScore_6 = VarToHPUnsignedNum(ReqTestScore(5), 4, 0).ToCharArray

                     ' On one-character fields, PadRight(1) only turns a zero-length string
                     ' into a single space. A longer value is not cut here, so its length is
                     ' left to VBStrToHPStr.
                     If ReqCr(0) IsNot Nothing Then

                        .ReqCr_1 = VBStrToHPStr(ReqCr(0).PadRight(1), 1).ToCharArray

                     Else
                        .ReqCr_1 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     ' Each ReqCr element is tested on its own. A Nothing ReqCr(1) still lets
                     ' ReqCr(0) and ReqCr(2) through, and only ReqCr_2 becomes a space.
                     If ReqCr(1) IsNot Nothing Then

                        .ReqCr_2 = VBStrToHPStr(ReqCr(1).PadRight(1), 1).ToCharArray

                     Else
                        .ReqCr_2 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqCr(2) IsNot Nothing Then

                        .ReqCr_3 = VBStrToHPStr(ReqCr(2).PadRight(1), 1).ToCharArray

                     Else
                        .ReqCr_3 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqSk(0) IsNot Nothing Then

                        .ReqSk_1 = VBStrToHPStr(ReqSk(0).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSk_1 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqSk(1) IsNot Nothing Then

                        .ReqSk_2 = VBStrToHPStr(ReqSk(1).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSk_2 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqSk(2) IsNot Nothing Then

                        .ReqSk_3 = VBStrToHPStr(ReqSk(2).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSk_3 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqEx(0) IsNot Nothing Then

                        .ReqEx_1 = VBStrToHPStr(ReqEx(0).PadRight(1), 1).ToCharArray

                     Else
                        .ReqEx_1 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqEx(1) IsNot Nothing Then

                        .ReqEx_2 = VBStrToHPStr(ReqEx(1).PadRight(1), 1).ToCharArray

                     Else
                        .ReqEx_2 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqEx(2) IsNot Nothing Then

                        .ReqEx_3 = VBStrToHPStr(ReqEx(2).PadRight(1), 1).ToCharArray

                     Else
                        .ReqEx_3 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqDt(0) IsNot Nothing Then

                        .ReqDt_1 = VBStrToHPStr(ReqDt(0).PadRight(1), 1).ToCharArray

                     Else
                        .ReqDt_1 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqDt(1) IsNot Nothing Then

                        .ReqDt_2 = VBStrToHPStr(ReqDt(1).PadRight(1), 1).ToCharArray

                     Else
                        .ReqDt_2 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqDt(2) IsNot Nothing Then

                        .ReqDt_3 = VBStrToHPStr(ReqDt(2).PadRight(1), 1).ToCharArray

                     Else
                        .ReqDt_3 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     ' ReqSu is the first one-character group with six elements, indices 0 to 5,
                     ' matching the six ReqSubject numbers. A three-element ReqSu throws at
                     ' ReqSu(3) after ReqSu_1 to ReqSu_3 are set.
                     If ReqSu(0) IsNot Nothing Then

                        .ReqSu_1 = VBStrToHPStr(ReqSu(0).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSu_1 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqSu(1) IsNot Nothing Then

                        .ReqSu_2 = VBStrToHPStr(ReqSu(1).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSu_2 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqSu(2) IsNot Nothing Then

                        .ReqSu_3 = VBStrToHPStr(ReqSu(2).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSu_3 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqSu(3) IsNot Nothing Then

                        .ReqSu_4 = VBStrToHPStr(ReqSu(3).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSu_4 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqSu(4) IsNot Nothing Then

                        .ReqSu_5 = VBStrToHPStr(ReqSu(4).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSu_5 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqSu(5) IsNot Nothing Then

                        .ReqSu_6 = VBStrToHPStr(ReqSu(5).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSu_6 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     ' ReqPg has three one-character elements, matching the three numeric
                     ' ReqProgGrad elements read earlier.
                     If ReqPg(0) IsNot Nothing Then

                        .ReqPg_1 = VBStrToHPStr(ReqPg(0).PadRight(1), 1).ToCharArray

                     Else
                        .ReqPg_1 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqPg(1) IsNot Nothing Then

                        .ReqPg_2 = VBStrToHPStr(ReqPg(1).PadRight(1), 1).ToCharArray

                     Else
                        .ReqPg_2 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqPg(2) IsNot Nothing Then

                        .ReqPg_3 = VBStrToHPStr(ReqPg(2).PadRight(1), 1).ToCharArray

                     Else
                        .ReqPg_3 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     ' ReqTs also reads six elements, the same count as ReqTest and ReqTestScore.
                     ' An element such as "Y" stays "Y" after PadRight(1), and "" becomes a single
                     ' space.
                     If ReqTs(0) IsNot Nothing Then

                        .ReqTs_1 = VBStrToHPStr(ReqTs(0).PadRight(1), 1).ToCharArray

                     Else
                        .ReqTs_1 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqTs(1) IsNot Nothing Then

                        .ReqTs_2 = VBStrToHPStr(ReqTs(1).PadRight(1), 1).ToCharArray

                     Else
                        .ReqTs_2 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqTs(2) IsNot Nothing Then

                        .ReqTs_3 = VBStrToHPStr(ReqTs(2).PadRight(1), 1).ToCharArray

                     Else
                        .ReqTs_3 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqTs(3) IsNot Nothing Then

                        .ReqTs_4 = VBStrToHPStr(ReqTs(3).PadRight(1), 1).ToCharArray

                     Else
                        .ReqTs_4 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqTs(4) IsNot Nothing Then

                        .ReqTs_5 = VBStrToHPStr(ReqTs(4).PadRight(1), 1).ToCharArray

                     Else
                        .ReqTs_5 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqTs(5) IsNot Nothing Then

                        .ReqTs_6 = VBStrToHPStr(ReqTs(5).PadRight(1), 1).ToCharArray

                     Else
                        .ReqTs_6 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     ' ReqRf is a single string, not an array, so it is tested directly and needs
                     ' no minimum length. A Nothing ReqRf yields one space, the same as an empty
                     ' one.
                     If ReqRf IsNot Nothing Then

                        .ReqRf = VBStrToHPStr(ReqRf.PadRight(1), 1).ToCharArray

                     Else
                        .ReqRf = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     ' ReqRfu is the widest text field after Name, at 12. Shorter values are
                     ' filled with trailing spaces, so "ABC" becomes "ABC" plus nine spaces. A
                     ' value of 12 characters or more passes without padding.
                     If ReqRfu IsNot Nothing Then

                        .ReqRfu = VBStrToHPStr(ReqRfu.PadRight(12), 12).ToCharArray

                     Else
                        .ReqRfu = VBStrToHPStr(Space(12), 12).ToCharArray
                     End If

                     ' Eeo1 and Eeo2 share a width of 6 and are handled independently, so one can
                     ' be blank while the other holds a value.
                     If Eeo1 IsNot Nothing Then

                        .Eeo1 = VBStrToHPStr(Eeo1.PadRight(6), 6).ToCharArray

                     Else
                        .Eeo1 = VBStrToHPStr(Space(6), 6).ToCharArray
                     End If

                     If Eeo2 IsNot Nothing Then

                        .Eeo2 = VBStrToHPStr(Eeo2.PadRight(6), 6).ToCharArray

                     Else
                        .Eeo2 = VBStrToHPStr(Space(6), 6).ToCharArray
                     End If

                     If AuditId IsNot Nothing Then

                        ' AuditId is 8 characters in this layout but only 4 in the other one.
                        .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8).ToCharArray

                     Else
                        ' For a Nothing AuditId this branch writes eight spaces, twice the four
                        ' that the other branch writes.
                        .AuditId = VBStrToHPStr(Space(8), 8).ToCharArray
                     End If

                     ' AuditDate is the only numeric field passed without width arguments, so
                     ' its width comes from VBDateToHPUnsignedNum alone.
                     .AuditDate = VBDateToHPUnsignedNum(AuditDate).ToCharArray
                     ' AuditTime passes 8, the largest first argument of any numeric call in this
                     ' method. Every other numeric call here passes 4 or 6, and every
                     ' VarToHPUnsignedNum call passes 0 last.
                     .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0).ToCharArray

                     ' The buffer's own AsString fixes the field order and the total record
                     ' length. The order of the assignments above does not affect the record.
                     Return sQDBIInt.AsString
                  End With
               Catch ex As Exception
                  ' MsgBox shows a modal dialog before the rethrow, so the caller receives the
                  ' exception only after someone dismisses the dialog.
                  MsgBox("Error in public AsString.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                  ' The ApplicationException carries the first message and stack trace only as
                  ' text. ex is not attached as InnerException, so callers can catch only
                  ' ApplicationException, never the original exception type.
                  Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
               End Try

            ' This branch runs for any DataFormatString other than "QDBI" after trimming and
            ' upper-casing, so a mistyped format name silently produces this layout.
            Case Else

               ' This Try covers the Else layout the same way, catching failures from the
               ' converters, from array indexing and from sHPInt.AsString itself. Only sHPInt is
               ' written in this branch, so an exception here leaves sQDBIInt untouched.
               Try

                  ' As in the QDBI branch, every field of sHPInt set below is written on every
                  ' call, whatever the input.
                  With sHPInt
                     ' The same null check guards Dist here, but the value is padded to 2 and goes
                     ' only to VBStrToHPStr. A Dist of "5" becomes "5 " in this layout, whereas
                     ' the QDBI branch pads it to "5" plus two spaces and hands it to
                     ' InflateString.
                     If Dist IsNot Nothing Then

                        ' Dist is 2 characters in this layout and skips InflateString, unlike
                        ' the 3-character field in the QDBI branch.
                        .Dist = VBStrToHPStr(Dist.PadRight(2), 2).ToCharArray

                     Else
                        ' For a null Dist this layout writes two spaces straight through
                        ' VBStrToHPStr, where the QDBI branch passes three spaces to
                        ' InflateString.
                        .Dist = VBStrToHPStr(Space(2), 2).ToCharArray
                     End If

                     ' Code, ReqSubject and ReqProgGrad are the only numeric fields this branch
                     ' encodes with VarToHPUnsignedNum. Every other numeric field here goes
                     ' through VarToCOMP or VBDateToCOMP.
                     .Code = VarToHPUnsignedNum(Code, 6, 0).ToCharArray

                     ' Name and NameAbbr keep the QDBI widths of 30 and 8 and the same
                     ' VBStrToHPStr call, so for the same input these two fields are built
                     ' identically in both layouts.
                     If Name IsNot Nothing Then

                        .Name = VBStrToHPStr(Name.PadRight(30), 30).ToCharArray

                     Else
                        .Name = VBStrToHPStr(Space(30), 30).ToCharArray
                     End If

                     If NameAbbr IsNot Nothing Then

                        .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8).ToCharArray

                     Else
                        .NameAbbr = VBStrToHPStr(Space(8), 8).ToCharArray
                     End If

                     ' From here on Category, ReqExpYears, ReqTestScore and AuditTime go
                     ' through VarToCOMP, and AuditDate through VBDateToCOMP. The same fields
                     ' use VarToHPUnsignedNum and VBDateToHPUnsignedNum in the QDBI branch.
                     .Category = VarToCOMP(Category, 4, 0).ToCharArray

                     ' From ReqCredential onwards, every text field in this branch uses the same
                     ' width and null handling as in the QDBI branch, except AuditId. The minimum
                     ' array sizes noted in the QDBI branch apply here too, because the same
                     ' indices are read.
                     If ReqCredential(0) IsNot Nothing Then

                        .ReqCredential_1 = VBStrToHPStr(ReqCredential(0).PadRight(8), 8).ToCharArray

                     Else
                        .ReqCredential_1 = VBStrToHPStr(Space(8), 8).ToCharArray
                     End If

                     If ReqCredential(1) IsNot Nothing Then

                        .ReqCredential_2 = VBStrToHPStr(ReqCredential(1).PadRight(8), 8).ToCharArray

                     Else
                        .ReqCredential_2 = VBStrToHPStr(Space(8), 8).ToCharArray
                     End If

                     If ReqCredential(2) IsNot Nothing Then

                        .ReqCredential_3 = VBStrToHPStr(ReqCredential(2).PadRight(8), 8).ToCharArray

                     Else
                        .ReqCredential_3 = VBStrToHPStr(Space(8), 8).ToCharArray
                     End If

                     If ReqSkill(0) IsNot Nothing Then

                        .ReqSkill_1 = VBStrToHPStr(ReqSkill(0).PadRight(4), 4).ToCharArray

                     Else
                        .ReqSkill_1 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     If ReqSkill(1) IsNot Nothing Then

                        .ReqSkill_2 = VBStrToHPStr(ReqSkill(1).PadRight(4), 4).ToCharArray

                     Else
                        .ReqSkill_2 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     If ReqSkill(2) IsNot Nothing Then

                        .ReqSkill_3 = VBStrToHPStr(ReqSkill(2).PadRight(4), 4).ToCharArray

                     Else
                        .ReqSkill_3 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     If ReqExperience(0) IsNot Nothing Then

                        .ReqExperience_1 = VBStrToHPStr(ReqExperience(0).PadRight(2), 2).ToCharArray

                     Else
                        .ReqExperience_1 = VBStrToHPStr(Space(2), 2).ToCharArray
                     End If

                     If ReqExperience(1) IsNot Nothing Then

                        .ReqExperience_2 = VBStrToHPStr(ReqExperience(1).PadRight(2), 2).ToCharArray

                     Else
                        .ReqExperience_2 = VBStrToHPStr(Space(2), 2).ToCharArray
                     End If

                     If ReqExperience(2) IsNot Nothing Then

                        .ReqExperience_3 = VBStrToHPStr(ReqExperience(2).PadRight(2), 2).ToCharArray

                     Else
                        .ReqExperience_3 = VBStrToHPStr(Space(2), 2).ToCharArray
                     End If

                     ' ReqExpYears keeps its 4, 0 arguments from the QDBI branch, and only
                     ' VarToCOMP replaces VarToHPUnsignedNum. As there, the elements are passed
                     ' without a null check.
                     .ReqExpYears_1 = VarToCOMP(ReqExpYears(0), 4, 0).ToCharArray
                     .ReqExpYears_2 = VarToCOMP(ReqExpYears(1), 4, 0).ToCharArray
                     .ReqExpYears_3 = VarToCOMP(ReqExpYears(2), 4, 0).ToCharArray

                     If ReqDegree(0) IsNot Nothing Then

                        .ReqDegree_1 = VBStrToHPStr(ReqDegree(0).PadRight(2), 2).ToCharArray

                     Else
                        .ReqDegree_1 = VBStrToHPStr(Space(2), 2).ToCharArray
                     End If

                     If ReqDegree(1) IsNot Nothing Then

                        .ReqDegree_2 = VBStrToHPStr(ReqDegree(1).PadRight(2), 2).ToCharArray

                     Else
                        .ReqDegree_2 = VBStrToHPStr(Space(2), 2).ToCharArray
                     End If

                     If ReqDegree(2) IsNot Nothing Then

                        .ReqDegree_3 = VBStrToHPStr(ReqDegree(2).PadRight(2), 2).ToCharArray

                     Else
                        .ReqDegree_3 = VBStrToHPStr(Space(2), 2).ToCharArray
                     End If

                     ' These nine ReqSubject and ReqProgGrad calls match the QDBI branch
                     ' exactly. Unlike Category and the score fields, they are not switched to
                     ' VarToCOMP in this layout.
                     .ReqSubject_1 = VarToHPUnsignedNum(ReqSubject(0), 4, 0).ToCharArray
                     .ReqSubject_2 = VarToHPUnsignedNum(ReqSubject(1), 4, 0).ToCharArray
                     .ReqSubject_3 = VarToHPUnsignedNum(ReqSubject(2), 4, 0).ToCharArray
                     .ReqSubject_4 = VarToHPUnsignedNum(ReqSubject(3), 4, 0).ToCharArray
                     .ReqSubject_5 = VarToHPUnsignedNum(ReqSubject(4), 4, 0).ToCharArray
                     .ReqSubject_6 = VarToHPUnsignedNum(ReqSubject(5), 4, 0).ToCharArray
                     .ReqProgGrad_1 = VarToHPUnsignedNum(ReqProgGrad(0), 4, 0).ToCharArray
                     .ReqProgGrad_2 = VarToHPUnsignedNum(ReqProgGrad(1), 4, 0).ToCharArray
                     .ReqProgGrad_3 = VarToHPUnsignedNum(ReqProgGrad(2), 4, 0).ToCharArray

                     ' ReqTest is encoded exactly as in the QDBI branch: six elements at width 4,
                     ' each with its own null test.
                     If ReqTest(0) IsNot Nothing Then

                        .ReqTest_1 = VBStrToHPStr(ReqTest(0).PadRight(4), 4).ToCharArray

                     Else
                        .ReqTest_1 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     If ReqTest(1) IsNot Nothing Then

                        .ReqTest_2 = VBStrToHPStr(ReqTest(1).PadRight(4), 4).ToCharArray

                     Else
                        .ReqTest_2 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     If ReqTest(2) IsNot Nothing Then

                        .ReqTest_3 = VBStrToHPStr(ReqTest(2).PadRight(4), 4).ToCharArray

                     Else
                        .ReqTest_3 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     If ReqTest(3) IsNot Nothing Then

                        .ReqTest_4 = VBStrToHPStr(ReqTest(3).PadRight(4), 4).ToCharArray

                     Else
                        .ReqTest_4 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     If ReqTest(4) IsNot Nothing Then

                        .ReqTest_5 = VBStrToHPStr(ReqTest(4).PadRight(4), 4).ToCharArray

                     Else
                        .ReqTest_5 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     If ReqTest(5) IsNot Nothing Then

                        .ReqTest_6 = VBStrToHPStr(ReqTest(5).PadRight(4), 4).ToCharArray

                     Else
                        .ReqTest_6 = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     ' ReqTestScore switches to VarToCOMP with unchanged 4, 0 arguments. In this
                     ' layout the six scores and the six ReqSubject values, though both numeric,
                     ' therefore go through different encoders.
                     .ReqTestScore_1 = VarToCOMP(ReqTestScore(0), 4, 0).ToCharArray
                     .ReqTestScore_2 = VarToCOMP(ReqTestScore(1), 4, 0).ToCharArray
                     .ReqTestScore_3 = VarToCOMP(ReqTestScore(2), 4, 0).ToCharArray
                     .ReqTestScore_4 = VarToCOMP(ReqTestScore(3), 4, 0).ToCharArray
                     .ReqTestScore_5 = VarToCOMP(ReqTestScore(4), 4, 0).ToCharArray
                     .ReqTestScore_6 = VarToCOMP(ReqTestScore(5), 4, 0).ToCharArray

                     ' The one-character groups from ReqCr to ReqTs follow the QDBI branch element
                     ' for element. ReqCr, ReqSk, ReqEx, ReqDt and ReqPg read indices 0 to 2, and
                     ' ReqSu and ReqTs read 0 to 5.
                     If ReqCr(0) IsNot Nothing Then

                        .ReqCr_1 = VBStrToHPStr(ReqCr(0).PadRight(1), 1).ToCharArray

                     Else
                        .ReqCr_1 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqCr(1) IsNot Nothing Then

                        .ReqCr_2 = VBStrToHPStr(ReqCr(1).PadRight(1), 1).ToCharArray

                     Else
                        .ReqCr_2 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqCr(2) IsNot Nothing Then

                        .ReqCr_3 = VBStrToHPStr(ReqCr(2).PadRight(1), 1).ToCharArray

                     Else
                        .ReqCr_3 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqSk(0) IsNot Nothing Then

                        .ReqSk_1 = VBStrToHPStr(ReqSk(0).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSk_1 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqSk(1) IsNot Nothing Then

                        .ReqSk_2 = VBStrToHPStr(ReqSk(1).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSk_2 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqSk(2) IsNot Nothing Then

                        .ReqSk_3 = VBStrToHPStr(ReqSk(2).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSk_3 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqEx(0) IsNot Nothing Then

                        .ReqEx_1 = VBStrToHPStr(ReqEx(0).PadRight(1), 1).ToCharArray

                     Else
                        .ReqEx_1 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqEx(1) IsNot Nothing Then

                        .ReqEx_2 = VBStrToHPStr(ReqEx(1).PadRight(1), 1).ToCharArray

                     Else
                        .ReqEx_2 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqEx(2) IsNot Nothing Then

                        .ReqEx_3 = VBStrToHPStr(ReqEx(2).PadRight(1), 1).ToCharArray

                     Else
                        .ReqEx_3 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqDt(0) IsNot Nothing Then

                        .ReqDt_1 = VBStrToHPStr(ReqDt(0).PadRight(1), 1).ToCharArray

                     Else
                        .ReqDt_1 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqDt(1) IsNot Nothing Then

                        .ReqDt_2 = VBStrToHPStr(ReqDt(1).PadRight(1), 1).ToCharArray

                     Else
                        .ReqDt_2 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqDt(2) IsNot Nothing Then

                        .ReqDt_3 = VBStrToHPStr(ReqDt(2).PadRight(1), 1).ToCharArray

                     Else
                        .ReqDt_3 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqSu(0) IsNot Nothing Then

                        .ReqSu_1 = VBStrToHPStr(ReqSu(0).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSu_1 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqSu(1) IsNot Nothing Then

                        .ReqSu_2 = VBStrToHPStr(ReqSu(1).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSu_2 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqSu(2) IsNot Nothing Then

                        .ReqSu_3 = VBStrToHPStr(ReqSu(2).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSu_3 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqSu(3) IsNot Nothing Then

                        .ReqSu_4 = VBStrToHPStr(ReqSu(3).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSu_4 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqSu(4) IsNot Nothing Then

                        .ReqSu_5 = VBStrToHPStr(ReqSu(4).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSu_5 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqSu(5) IsNot Nothing Then

                        .ReqSu_6 = VBStrToHPStr(ReqSu(5).PadRight(1), 1).ToCharArray

                     Else
                        .ReqSu_6 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqPg(0) IsNot Nothing Then

                        .ReqPg_1 = VBStrToHPStr(ReqPg(0).PadRight(1), 1).ToCharArray

                     Else
                        .ReqPg_1 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqPg(1) IsNot Nothing Then

                        .ReqPg_2 = VBStrToHPStr(ReqPg(1).PadRight(1), 1).ToCharArray

                     Else
                        .ReqPg_2 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqPg(2) IsNot Nothing Then

                        .ReqPg_3 = VBStrToHPStr(ReqPg(2).PadRight(1), 1).ToCharArray

                     Else
                        .ReqPg_3 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqTs(0) IsNot Nothing Then

                        .ReqTs_1 = VBStrToHPStr(ReqTs(0).PadRight(1), 1).ToCharArray

                     Else
                        .ReqTs_1 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqTs(1) IsNot Nothing Then

                        .ReqTs_2 = VBStrToHPStr(ReqTs(1).PadRight(1), 1).ToCharArray

                     Else
                        .ReqTs_2 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqTs(2) IsNot Nothing Then

                        .ReqTs_3 = VBStrToHPStr(ReqTs(2).PadRight(1), 1).ToCharArray

                     Else
                        .ReqTs_3 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqTs(3) IsNot Nothing Then

                        .ReqTs_4 = VBStrToHPStr(ReqTs(3).PadRight(1), 1).ToCharArray

                     Else
                        .ReqTs_4 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqTs(4) IsNot Nothing Then

                        .ReqTs_5 = VBStrToHPStr(ReqTs(4).PadRight(1), 1).ToCharArray

                     Else
                        .ReqTs_5 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     If ReqTs(5) IsNot Nothing Then

                        .ReqTs_6 = VBStrToHPStr(ReqTs(5).PadRight(1), 1).ToCharArray

                     Else
                        .ReqTs_6 = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     ' ReqRf is again tested as a single value rather than by index, and gives one
                     ' space when Nothing.
                     If ReqRf IsNot Nothing Then

                        .ReqRf = VBStrToHPStr(ReqRf.PadRight(1), 1).ToCharArray

                     Else
                        .ReqRf = VBStrToHPStr(Space(1), 1).ToCharArray
                     End If

                     ' ReqRfu keeps its width of 12 here, so "ABC" again becomes "ABC" plus nine
                     ' spaces.
                     If ReqRfu IsNot Nothing Then

                        .ReqRfu = VBStrToHPStr(ReqRfu.PadRight(12), 12).ToCharArray

                     Else
                        .ReqRfu = VBStrToHPStr(Space(12), 12).ToCharArray
                     End If

                     ' Eeo1 and Eeo2 are unchanged from the QDBI branch, at 6 characters each with
                     ' separate null tests.
                     If Eeo1 IsNot Nothing Then

                        .Eeo1 = VBStrToHPStr(Eeo1.PadRight(6), 6).ToCharArray

                     Else
                        .Eeo1 = VBStrToHPStr(Space(6), 6).ToCharArray
                     End If

                     If Eeo2 IsNot Nothing Then

                        .Eeo2 = VBStrToHPStr(Eeo2.PadRight(6), 6).ToCharArray

                     Else
                        .Eeo2 = VBStrToHPStr(Space(6), 6).ToCharArray
                     End If

                     ' AuditId and Dist are the only text fields whose widths differ between the
                     ' two layouts.
                     If AuditId IsNot Nothing Then

                        ' AuditId is 4 characters here, against 8 in the QDBI layout.
                        .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4).ToCharArray

                     Else
                        ' A Nothing AuditId becomes four spaces here. A value such as "ABCDEF" is
                        ' not shortened by PadRight(4) and reaches VBStrToHPStr at six characters.
                        .AuditId = VBStrToHPStr(Space(4), 4).ToCharArray
                     End If

                     ' As with its QDBI counterpart, this call passes only AuditDate, so
                     ' VBDateToCOMP alone decides the field's size.
                     .AuditDate = VBDateToCOMP(AuditDate).ToCharArray
                     ' AuditTime keeps the arguments 8 and 0 that the QDBI branch uses. Only
                     ' the encoder changes between the two layouts.
                     .AuditTime = VarToCOMP(AuditTime, 8, 0).ToCharArray

                     ' Return inside the With block exits the With, the Try and the Select at
                     ' once, so nothing after End Select runs on success. On failure the Catch
                     ' rethrows, so the function never ends without either a value or an
                     ' exception.
                     Return sHPInt.AsString
                  End With
               Catch ex As Exception
                  ' This is the same dialog-then-rethrow handling as the QDBI branch. The text
                  ' is word for word the same, so neither the dialog nor the exception says
                  ' which layout failed.
                  MsgBox("Error in public AsString.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                  ' The Throw runs inside the Catch, so this Try does not catch it again. It
                  ' leaves AsString and reaches the caller only after the dialog above is closed.
                  Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
               End Try


         End Select
      End Function

   End Structure
End Class
