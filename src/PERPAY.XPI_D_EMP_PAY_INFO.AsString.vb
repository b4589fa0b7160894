' Turns one employee pay record, held in the XPI_D_EMP_PAY_INFO structure, into a fixed-width
' record string in one of two layouts, chosen by a format name. Each member of the structure is
' copied field by field into either the sQDBIInt or the sHPInt member. Each value is converted by
' a helper that suits the target layout and is padded to that field's width. The filled member's
' own AsString then produces the returned text. The two layouts share most fields but differ in
' their leading key fields, in the helpers used for numbers and dates, and in the width of the
' audit id. A failure while filling or serializing is shown in a message box and raised again as
' an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.Databases.DBI


Partial Public Class PERPAY

#Region " Define Structures and associated methods "

#Region " XPI_D_EMP_PAY_INFO "

    ''' <summary>
    ''' Output file of individual employee pay information.
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Structure XPI_D_EMP_PAY_INFO

        Implements IMasterfileRetriever


        ''' <summary>
        ''' Returns value of either an HPStruct structure (used by the ADO database tools) or a QDBIStruct (if the COBOL conversion program).
        ''' </summary>
        ''' <param name="DataFormatString"></param>
        ''' <returns></returns>
        ''' <remarks>Mirrors the function for the COBOL data structures.</remarks>
        Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString

            ' The format name is upper-cased and trimmed before the comparison, so "qdbi" or "
            ' QDBI " both pick the QDBI layout. Every other value, including an empty string,
            ' falls through to the HP layout in Case Else.
            Select Case (Trim(UCase(DataFormatString)))

                Case "QDBI" 'Build QDBI version of the data structure.

                    Try
                        ' sQDBIInt is a member of this structure rather than a local, so each call
                        ' refills it in place and its contents persist between calls. Every field
                        ' assigned below is rewritten on each pass.
                        With sQDBIInt

                            If Me.PieiDiSsn IsNot Nothing Then
                                ' In the QDBI layout this key is three characters wide and goes
                                ' through InflateString with "0" and False rather than
                                ' VBStrToHPStr. The HP layout gives the same member a width of
                                ' two. A Nothing member becomes three spaces before the call.
                                .PieiDiSsn = InflateString(Me.PieiDiSsn.PadRight(3), 3, "0", False)
                            Else
                                .PieiDiSsn = InflateString(Space(3), 3, "0", False)
                            End If

                            'Numeric type items.
                            If Me.PieiSsn IsNot Nothing Then
                                ' Every text member follows this pattern: a Nothing member is
                                ' replaced by Space(width), and otherwise PadRight(width) fills it
                                ' on the right with spaces. For example, "12345" padded to 9
                                ' becomes "12345" followed by four spaces. PadRight never
                                ' shortens, so a value longer than the width reaches the helper at
                                ' its full length, along with the width argument.
                                .PieiSsn = VBStrToHPStr(Me.PieiSsn.PadRight(9), 9)
                            Else
                                .PieiSsn = VBStrToHPStr(Space(9), 9)
                            End If

                            If Me.PieiYearNo IsNot Nothing Then
                                ' The year is the only member here given a QDBI-specific string
                                ' helper, with a four-character "XXXX" pattern. The HP branch
                                ' sends the same member as a plain two-character string.
                                .PieiYearNo = VBStrToQDBIYear(Me.PieiYearNo.PadRight(4), "XXXX")
                            Else
                                .PieiYearNo = VBStrToQDBIYear(Space(4), "XXXX")
                            End If

                            If Me.PieiId2 IsNot Nothing Then
                                .PieiId2 = VBStrToHPStr(Me.PieiId2.PadRight(4), 4)
                            Else
                                .PieiId2 = VBStrToHPStr(Space(4), 4)
                            End If

                            If Me.PieiSeq IsNot Nothing Then
                                .PieiSeq = VBStrToHPStr(Me.PieiSeq.PadRight(2), 2)
                            Else
                                .PieiSeq = VBStrToHPStr(Space(2), 2)
                            End If

                            ' Money members go straight to the signed-number helper with no null
                            ' check, so any handling of empty values rests with
                            ' VarToQDBISignedNum. Each per-period amount uses the arguments 5, 2.
                            .PieiGross = VarToQDBISignedNum(Me.PieiGross, 5, 2)
                            .PieiFedTax = VarToQDBISignedNum(Me.PieiFedTax, 5, 2)
                            .PieiStateTax = VarToQDBISignedNum(Me.PieiStateTax, 5, 2)
                            .PieiOasdi = VarToQDBISignedNum(Me.PieiOasdi, 5, 2)
                            .PieiOasdiGross = VarToQDBISignedNum(Me.PieiOasdiGross, 5, 2)

                            ' The code members (PieiMedicareCode, PieiRetCode, PieiRetAdjCode1,
                            ' PieiRetAdjCode2, PieiRetRedepCode and PieiEmpcCode) are each two
                            ' characters wide in both layouts. A one-character code "A" becomes "A
                            ' " before conversion.
                            If Me.PieiMedicareCode IsNot Nothing Then
                                .PieiMedicareCode = VBStrToHPStr(Me.PieiMedicareCode.PadRight(2), 2)
                            Else
                                .PieiMedicareCode = VBStrToHPStr(Space(2), 2)
                            End If

                            .PieiMedicare = VarToQDBISignedNum(Me.PieiMedicare, 5, 2)
                            .PieiMedicareGross = VarToQDBISignedNum(Me.PieiMedicareGross, 5, 2)

                            If Me.PieiRetCode IsNot Nothing Then
                                .PieiRetCode = VBStrToHPStr(Me.PieiRetCode.PadRight(2), 2)
                            Else
                                .PieiRetCode = VBStrToHPStr(Space(2), 2)
                            End If

                            .PieiRetire = VarToQDBISignedNum(Me.PieiRetire, 5, 2)
                            .PieiRetireGross = VarToQDBISignedNum(Me.PieiRetireGross, 5, 2)
                            .PieiRetDef = VarToQDBISignedNum(Me.PieiRetDef, 5, 2)

                            If Me.PieiRetAdjCode1 IsNot Nothing Then
                                .PieiRetAdjCode1 = VBStrToHPStr(Me.PieiRetAdjCode1.PadRight(2), 2)
                            Else
                                .PieiRetAdjCode1 = VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.PieiRetAdjCode2 IsNot Nothing Then
                                .PieiRetAdjCode2 = VBStrToHPStr(Me.PieiRetAdjCode2.PadRight(2), 2)
                            Else
                                .PieiRetAdjCode2 = VBStrToHPStr(Space(2), 2)
                            End If

                            .PieiRetAdj = VarToQDBISignedNum(Me.PieiRetAdj, 5, 2)

                            If Me.PieiRetRedepCode IsNot Nothing Then
                                .PieiRetRedepCode = VBStrToHPStr(Me.PieiRetRedepCode.PadRight(2), 2)
                            Else
                                .PieiRetRedepCode = VBStrToHPStr(Space(2), 2)
                            End If

                            .PieiRetRedep = VarToQDBISignedNum(Me.PieiRetRedep, 5, 2)
                            .PieiSdi = VarToQDBISignedNum(Me.PieiSdi, 5, 2)
                            .PieiSdiGross = VarToQDBISignedNum(Me.PieiSdiGross, 5, 2)
                            .PieiEic = VarToQDBISignedNum(Me.PieiEic, 5, 2)

                            If Me.PieiEmpcCode IsNot Nothing Then
                                .PieiEmpcCode = VBStrToHPStr(Me.PieiEmpcCode.PadRight(2), 2)
                            Else
                                .PieiEmpcCode = VBStrToHPStr(Space(2), 2)
                            End If

                            .PieiEsa = VarToQDBISignedNum(Me.PieiEsa, 5, 2)
                            .PieiDd = VarToQDBISignedNum(Me.PieiDd, 5, 2)
                            .PieiSummerDef = VarToQDBISignedNum(Me.PieiSummerDef, 5, 2)
                            .PieiSurvBen = VarToQDBISignedNum(Me.PieiSurvBen, 5, 2)
                            .PieiNetPay = VarToQDBISignedNum(Me.PieiNetPay, 5, 2)

                            If Me.PieiWrNo IsNot Nothing Then
                                .PieiWrNo = VBStrToHPStr(Me.PieiWrNo.PadRight(8), 8)
                            Else
                                .PieiWrNo = VBStrToHPStr(Space(8), 8)
                            End If

                            .PieiRetDedEmpr = VarToQDBISignedNum(Me.PieiRetDedEmpr, 5, 2)
                            .PieiRetAdjEmpr = VarToQDBISignedNum(Me.PieiRetAdjEmpr, 5, 2)
                            ' Cumulative gross amounts (the Ctd...Gross members) use 9 in place of
                            ' 5 as the first argument, while the cumulative tax and deduction
                            ' amounts keep 5, 2. The HP branch repeats the same split with
                            ' VarToCOMP3.
                            .PieiCtdGross = VarToQDBISignedNum(Me.PieiCtdGross, 9, 2)
                            .PieiCtdFedTax = VarToQDBISignedNum(Me.PieiCtdFedTax, 5, 2)
                            .PieiCtdStateTax = VarToQDBISignedNum(Me.PieiCtdStateTax, 5, 2)
                            .PieiCtdOasdi = VarToQDBISignedNum(Me.PieiCtdOasdi, 5, 2)
                            .PieiCtdOasdiGross = VarToQDBISignedNum(Me.PieiCtdOasdiGross, 9, 2)
                            .PieiCtdMedicare = VarToQDBISignedNum(Me.PieiCtdMedicare, 5, 2)
                            .PieiCtdMedicareGross = VarToQDBISignedNum(Me.PieiCtdMedicareGross, 9, 2)
                            .PieiCtdSdi = VarToQDBISignedNum(Me.PieiCtdSdi, 5, 2)
                            .PieiCtdSdiGross = VarToQDBISignedNum(Me.PieiCtdSdiGross, 9, 2)
                            .PieiCtdRetire = VarToQDBISignedNum(Me.PieiCtdRetire, 5, 2)
                            .PieiCtdRetireGross = VarToQDBISignedNum(Me.PieiCtdRetireGross, 9, 2)
                            .PieiCtdDeferred = VarToQDBISignedNum(Me.PieiCtdDeferred, 5, 2)
                            .PieiCtdEic = VarToQDBISignedNum(Me.PieiCtdEic, 5, 2)
                            .PieiCtdEsa = VarToQDBISignedNum(Me.PieiCtdEsa, 5, 2)
                            .PieiCtdSurvBen = VarToQDBISignedNum(Me.PieiCtdSurvBen, 5, 2)
                            ' Dates go through VBDateToHPUnsignedNum here rather than the signed
                            ' helper used for amounts. The HP branch uses VBDateToCOMP for the
                            ' same two date members.
                            .PieiDatePerEnd = VBDateToHPUnsignedNum(Me.PieiDatePerEnd)

                            ' Name and address members keep the same widths in both layouts (20,
                            ' 12, 2, 24, 22, 2 and 10 characters). A last name of "ABC" therefore
                            ' becomes "ABC" plus seventeen spaces in either output.
                            If Me.PieiLastName IsNot Nothing Then
                                .PieiLastName = VBStrToHPStr(Me.PieiLastName.PadRight(20), 20)
                            Else
                                .PieiLastName = VBStrToHPStr(Space(20), 20)
                            End If

                            If Me.PieiFirstName IsNot Nothing Then
                                .PieiFirstName = VBStrToHPStr(Me.PieiFirstName.PadRight(12), 12)
                            Else
                                .PieiFirstName = VBStrToHPStr(Space(12), 12)
                            End If

                            If Me.PieiMidInit IsNot Nothing Then
                                .PieiMidInit = VBStrToHPStr(Me.PieiMidInit.PadRight(2), 2)
                            Else
                                .PieiMidInit = VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.PieiStreet IsNot Nothing Then
                                .PieiStreet = VBStrToHPStr(Me.PieiStreet.PadRight(24), 24)
                            Else
                                .PieiStreet = VBStrToHPStr(Space(24), 24)
                            End If

                            If Me.PieiCity IsNot Nothing Then
                                .PieiCity = VBStrToHPStr(Me.PieiCity.PadRight(22), 22)
                            Else
                                .PieiCity = VBStrToHPStr(Space(22), 22)
                            End If

                            If Me.PieiState IsNot Nothing Then
                                .PieiState = VBStrToHPStr(Me.PieiState.PadRight(2), 2)
                            Else
                                .PieiState = VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.PieiZipCode IsNot Nothing Then
                                .PieiZipCode = VBStrToHPStr(Me.PieiZipCode.PadRight(10), 10)
                            Else
                                .PieiZipCode = VBStrToHPStr(Space(10), 10)
                            End If

                            .PieiAuditDate = VBDateToHPUnsignedNum(Me.PieiAuditDate)
                            ' Audit time is sent as an unsigned number with arguments 8, 0, a zero
                            ' second argument where the amounts pass 2. The HP branch passes the
                            ' same 8, 0 to VarToCOMP.
                            .PieiAuditTime = VarToHPUnsignedNum(Me.PieiAuditTime, 8, 0)

                            ' The audit id is eight characters wide here but only four in the HP
                            ' layout. An id such as "ABCDEF" is padded to eight in this branch,
                            ' yet reaches the HP helper unpadded at six characters with a width of
                            ' four.
                            If Me.PieiAuditId IsNot Nothing Then
                                .PieiAuditId = VBStrToHPStr(Me.PieiAuditId.PadRight(8), 8)
                            Else
                                .PieiAuditId = VBStrToHPStr(Space(8), 8)
                            End If

                        End With

                        ' This method only populates the fields. The returned text comes from
                        ' sQDBIInt.AsString, so the arrangement of the output string is determined
                        ' by that member.
                        Return sQDBIInt.AsString()

                    Catch ex As Exception
                        ' The message box runs before the throw, so in an interactive session the
                        ' user sees the error and the caller still receives an exception. The new
                        ' ApplicationException carries the original message and stack trace only
                        ' as text inside its message.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try


                ' Case Else also covers misspelled or unknown format names, so any name other than
                ' QDBI yields the HP layout rather than an error.
                Case Else 'Default to HP out structure.

                    Try
                        ' sHPInt is likewise a member of the structure and is refilled in place on
                        ' each call. This layout begins with more key fields than the QDBI layout.
                        With sHPInt

                            If Me.PieiDiSsn IsNot Nothing Then
                                ' The same DiSsn member is two characters wide here and uses
                                ' VBStrToHPStr, whereas the QDBI branch makes it three characters
                                ' via InflateString. One value therefore serializes differently in
                                ' the two outputs.
                                .PieiDiSsn = VBStrToHPStr(Me.PieiDiSsn.PadRight(2), 2)
                            Else
                                .PieiDiSsn = VBStrToHPStr(Space(2), 2)
                            End If

                            ' PieiSsn0, PieiDistNo, PieiDiNo2, PieiYrNo2, PieiDiNo, PieiYrNo,
                            ' PieiId, PieiSsn02 and PieiSsn2 are written only in this layout. The
                            ' QDBI branch never reads them, so changes to those members affect HP
                            ' output alone.
                            If Me.PieiSsn0 IsNot Nothing Then
                                .PieiSsn0 = VBStrToHPStr(Me.PieiSsn0.PadRight(1), 1)
                            Else
                                .PieiSsn0 = VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.PieiSsn IsNot Nothing Then
                                .PieiSsn = VBStrToHPStr(Me.PieiSsn.PadRight(9), 9)
                            Else
                                .PieiSsn = VBStrToHPStr(Space(9), 9)
                            End If

                            If Me.PieiDistNo IsNot Nothing Then
                                .PieiDistNo = VBStrToHPStr(Me.PieiDistNo.PadRight(2), 2)
                            Else
                                .PieiDistNo = VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.PieiYearNo IsNot Nothing Then
                                ' PieiYearNo is padded to two characters here, while the QDBI
                                ' branch pads it to four for VBStrToQDBIYear. A four-character
                                ' year is not shortened by PadRight, so it reaches VBStrToHPStr at
                                ' four characters with a width argument of 2.
                                .PieiYearNo = VBStrToHPStr(Me.PieiYearNo.PadRight(2), 2)
                            Else
                                .PieiYearNo = VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.PieiDiNo2 IsNot Nothing Then
                                .PieiDiNo2 = VBStrToHPStr(Me.PieiDiNo2.PadRight(2), 2)
                            Else
                                .PieiDiNo2 = VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.PieiYrNo2 IsNot Nothing Then
                                .PieiYrNo2 = VBStrToHPStr(Me.PieiYrNo2.PadRight(2), 2)
                            Else
                                .PieiYrNo2 = VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.PieiId2 IsNot Nothing Then
                                .PieiId2 = VBStrToHPStr(Me.PieiId2.PadRight(4), 4)
                            Else
                                .PieiId2 = VBStrToHPStr(Space(4), 4)
                            End If

                            If Me.PieiDiNo IsNot Nothing Then
                                .PieiDiNo = VBStrToHPStr(Me.PieiDiNo.PadRight(2), 2)
                            Else
                                .PieiDiNo = VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.PieiYrNo IsNot Nothing Then
                                .PieiYrNo = VBStrToHPStr(Me.PieiYrNo.PadRight(2), 2)
                            Else
                                .PieiYrNo = VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.PieiId IsNot Nothing Then
                                .PieiId = VBStrToHPStr(Me.PieiId.PadRight(4), 4)
                            Else
                                .PieiId = VBStrToHPStr(Space(4), 4)
                            End If

                            If Me.PieiSsn02 IsNot Nothing Then
                                .PieiSsn02 = VBStrToHPStr(Me.PieiSsn02.PadRight(1), 1)
                            Else
                                .PieiSsn02 = VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.PieiSsn2 IsNot Nothing Then
                                .PieiSsn2 = VBStrToHPStr(Me.PieiSsn2.PadRight(9), 9)
                            Else
                                .PieiSsn2 = VBStrToHPStr(Space(9), 9)
                            End If

                            If Me.PieiSeq IsNot Nothing Then
                                .PieiSeq = VBStrToHPStr(Me.PieiSeq.PadRight(2), 2)
                            Else
                                .PieiSeq = VBStrToHPStr(Space(2), 2)
                            End If

                            ' Amounts in this layout go through VarToCOMP3 with the same precision
                            ' arguments the QDBI branch gives VarToQDBISignedNum. Each amount thus
                            ' has matching arguments across the two outputs, and as there, no null
                            ' check is made first.
                            .PieiGross = VarToCOMP3(Me.PieiGross, 5, 2)
                            .PieiFedTax = VarToCOMP3(Me.PieiFedTax, 5, 2)
                            .PieiStateTax = VarToCOMP3(Me.PieiStateTax, 5, 2)
                            .PieiOasdi = VarToCOMP3(Me.PieiOasdi, 5, 2)
                            .PieiOasdiGross = VarToCOMP3(Me.PieiOasdiGross, 5, 2)

                            If Me.PieiMedicareCode IsNot Nothing Then
                                .PieiMedicareCode = VBStrToHPStr(Me.PieiMedicareCode.PadRight(2), 2)
                            Else
                                .PieiMedicareCode = VBStrToHPStr(Space(2), 2)
                            End If

                            .PieiMedicare = VarToCOMP3(Me.PieiMedicare, 5, 2)
                            .PieiMedicareGross = VarToCOMP3(Me.PieiMedicareGross, 5, 2)

                            If Me.PieiRetCode IsNot Nothing Then
                                .PieiRetCode = VBStrToHPStr(Me.PieiRetCode.PadRight(2), 2)
                            Else
                                .PieiRetCode = VBStrToHPStr(Space(2), 2)
                            End If

                            .PieiRetire = VarToCOMP3(Me.PieiRetire, 5, 2)
                            .PieiRetireGross = VarToCOMP3(Me.PieiRetireGross, 5, 2)
                            .PieiRetDef = VarToCOMP3(Me.PieiRetDef, 5, 2)

                            If Me.PieiRetAdjCode1 IsNot Nothing Then
                                .PieiRetAdjCode1 = VBStrToHPStr(Me.PieiRetAdjCode1.PadRight(2), 2)
                            Else
                                .PieiRetAdjCode1 = VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.PieiRetAdjCode2 IsNot Nothing Then
                                .PieiRetAdjCode2 = VBStrToHPStr(Me.PieiRetAdjCode2.PadRight(2), 2)
                            Else
                                .PieiRetAdjCode2 = VBStrToHPStr(Space(2), 2)
                            End If

                            .PieiRetAdj = VarToCOMP3(Me.PieiRetAdj, 5, 2)

                            If Me.PieiRetRedepCode IsNot Nothing Then
                                .PieiRetRedepCode = VBStrToHPStr(Me.PieiRetRedepCode.PadRight(2), 2)
                            Else
                                .PieiRetRedepCode = VBStrToHPStr(Space(2), 2)
                            End If

                            .PieiRetRedep = VarToCOMP3(Me.PieiRetRedep, 5, 2)
                            .PieiSdi = VarToCOMP3(Me.PieiSdi, 5, 2)
                            .PieiSdiGross = VarToCOMP3(Me.PieiSdiGross, 5, 2)
                            .PieiEic = VarToCOMP3(Me.PieiEic, 5, 2)

                            If Me.PieiEmpcCode IsNot Nothing Then
                                .PieiEmpcCode = VBStrToHPStr(Me.PieiEmpcCode.PadRight(2), 2)
                            Else
                                .PieiEmpcCode = VBStrToHPStr(Space(2), 2)
                            End If

                            .PieiEsa = VarToCOMP3(Me.PieiEsa, 5, 2)
                            .PieiDd = VarToCOMP3(Me.PieiDd, 5, 2)
                            .PieiSummerDef = VarToCOMP3(Me.PieiSummerDef, 5, 2)
                            .PieiSurvBen = VarToCOMP3(Me.PieiSurvBen, 5, 2)
                            .PieiNetPay = VarToCOMP3(Me.PieiNetPay, 5, 2)

                            If Me.PieiWrNo IsNot Nothing Then
                                .PieiWrNo = VBStrToHPStr(Me.PieiWrNo.PadRight(8), 8)
                            Else
                                .PieiWrNo = VBStrToHPStr(Space(8), 8)
                            End If

                            .PieiRetDedEmpr = VarToCOMP3(Me.PieiRetDedEmpr, 5, 2)
                            .PieiRetAdjEmpr = VarToCOMP3(Me.PieiRetAdjEmpr, 5, 2)
                            ' As in the QDBI branch, only the cumulative gross totals take 9 as
                            ' the first argument. The cumulative tax, deduction and benefit totals
                            ' stay at 5, 2.
                            .PieiCtdGross = VarToCOMP3(Me.PieiCtdGross, 9, 2)
                            .PieiCtdFedTax = VarToCOMP3(Me.PieiCtdFedTax, 5, 2)
                            .PieiCtdStateTax = VarToCOMP3(Me.PieiCtdStateTax, 5, 2)
                            .PieiCtdOasdi = VarToCOMP3(Me.PieiCtdOasdi, 5, 2)
                            .PieiCtdOasdiGross = VarToCOMP3(Me.PieiCtdOasdiGross, 9, 2)
                            .PieiCtdMedicare = VarToCOMP3(Me.PieiCtdMedicare, 5, 2)
                            .PieiCtdMedicareGross = VarToCOMP3(Me.PieiCtdMedicareGross, 9, 2)
                            .PieiCtdSdi = VarToCOMP3(Me.PieiCtdSdi, 5, 2)
                            .PieiCtdSdiGross = VarToCOMP3(Me.PieiCtdSdiGross, 9, 2)
                            .PieiCtdRetire = VarToCOMP3(Me.PieiCtdRetire, 5, 2)
                            .PieiCtdRetireGross = VarToCOMP3(Me.PieiCtdRetireGross, 9, 2)
                            .PieiCtdDeferred = VarToCOMP3(Me.PieiCtdDeferred, 5, 2)
                            .PieiCtdEic = VarToCOMP3(Me.PieiCtdEic, 5, 2)
                            .PieiCtdEsa = VarToCOMP3(Me.PieiCtdEsa, 5, 2)
                            .PieiCtdSurvBen = VarToCOMP3(Me.PieiCtdSurvBen, 5, 2)
                            ' Both date members use VBDateToCOMP in this layout. The audit time
                            ' uses VarToCOMP rather than VarToCOMP3, so dates and time go through
                            ' different helpers than the money amounts.
                            .PieiDatePerEnd = VBDateToCOMP(Me.PieiDatePerEnd)

                            If Me.PieiLastName IsNot Nothing Then
                                .PieiLastName = VBStrToHPStr(Me.PieiLastName.PadRight(20), 20)
                            Else
                                .PieiLastName = VBStrToHPStr(Space(20), 20)
                            End If

                            If Me.PieiFirstName IsNot Nothing Then
                                .PieiFirstName = VBStrToHPStr(Me.PieiFirstName.PadRight(12), 12)
                            Else
                                .PieiFirstName = VBStrToHPStr(Space(12), 12)
                            End If

                            If Me.PieiMidInit IsNot Nothing Then
                                .PieiMidInit = VBStrToHPStr(Me.PieiMidInit.PadRight(2), 2)
                            Else
                                .PieiMidInit = VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.PieiStreet IsNot Nothing Then
                                .PieiStreet = VBStrToHPStr(Me.PieiStreet.PadRight(24), 24)
                            Else
                                .PieiStreet = VBStrToHPStr(Space(24), 24)
                            End If

                            If Me.PieiCity IsNot Nothing Then
                                .PieiCity = VBStrToHPStr(Me.PieiCity.PadRight(22), 22)
                            Else
                                .PieiCity = VBStrToHPStr(Space(22), 22)
                            End If

                            If Me.PieiState IsNot Nothing Then
                                .PieiState = VBStrToHPStr(Me.PieiState.PadRight(2), 2)
                            Else
                                .PieiState = VBStrToHPStr(Space(2), 2)
                            End If

                            If Me.PieiZipCode IsNot Nothing Then
                                .PieiZipCode = VBStrToHPStr(Me.PieiZipCode.PadRight(10), 10)
                            Else
                                .PieiZipCode = VBStrToHPStr(Space(10), 10)
                            End If

                            .PieiAuditDate = VBDateToCOMP(Me.PieiAuditDate)
                            .PieiAuditTime = VarToCOMP(Me.PieiAuditTime, 8, 0)

                            If Me.PieiAuditId IsNot Nothing Then
                                ' The audit id is four characters wide here, against eight in the
                                ' QDBI branch. Any id longer than four characters passes unpadded
                                ' at its own length.
                                .PieiAuditId = VBStrToHPStr(Me.PieiAuditId.PadRight(4), 4)
                            Else
                                .PieiAuditId = VBStrToHPStr(Space(4), 4)
                            End If

                        End With

                        ' As in the QDBI branch, the returned text is produced by sHPInt.AsString
                        ' from the fields just assigned.
                        Return sHPInt.AsString()

                    Catch ex As Exception
                        ' This reporting matches the QDBI branch word for word, so the message box
                        ' and the exception text read the same whichever layout was being built.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

            End Select

        End Function

    End Structure

#End Region

#End Region

End Class
