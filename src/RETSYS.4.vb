' Turns one D_MASTER_PERS record into a fixed-width string, in one of two layouts picked by the
' format name given to AsString. Each of the structure's fields is padded and converted into an
' intermediate record: sQDBIInt for the "QDBI" layout and sHPInt for any other name. That record's
' own AsString then produces the final text. The two layouts share most fields and widths but
' differ for RmpDiNo, RmpRepYear, RmpRetireeEffRp, RmpAuditId and the audit date and time
' converters, and only the second carries RmpSsn0. A conversion failure is shown in a message box
' and rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase.QSSHPNET
Partial Public Class RETSYS
#Region "D_MASTER_PERS"
    Partial Public Structure D_MASTER_PERS

        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "D_MASTER_PERS.AsString"
            ''' <summary>
            ''' Implements IMasterfileRetriever.AsString, so callers that hold only the interface
            ''' reach this method. The format name is compared after uppercasing and trimming, so "
            ''' qdbi " becomes "QDBI" and selects the first layout. Every other value, including an
            ''' empty string or Nothing, which VB compares as an empty string, selects the sHPInt
            ''' layout. The method reads the structure's fields and writes only into the chosen
            ''' intermediate record, then returns that record's text or throws.
            ''' </summary>
            Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString

                ' ConvertedString is assigned only at the end of a branch that succeeded, and
                ' every failure path throws before the Return. So the Return never sees it
                ' unassigned.
                Dim ConvertedString As String
                ' Holds the normalized format name, so the raw parameter is uppercased and trimmed
                ' only once.
                Dim FormatString As String
                ''''''''''''''''''''''''''''''''''''''''''''''''''
                'Convert fields according to type.
                ''''''''''''''''''''''''''''''''''''''''''''''''''
                FormatString = Trim(UCase(DataFormatString))

                ' The match is exact after normalization. Values such as "QDBI2" or "Q DBI" do not
                ' raise an error; they silently fall through to the sHPInt layout.
                If FormatString = "QDBI" Then
                    ' One Try covers every conversion in this branch, so a failure in any single
                    ' field aborts the whole record and no partly built string is returned.
                    Try
                        ' Fills sQDBIInt field by field, and every text field follows one pattern.
                        ' A non-Nothing value is right-padded with spaces to the field width and
                        ' then converted; Nothing is replaced by that many spaces. PadRight only
                        ' lengthens, so a value longer than the width reaches the converter at
                        ' full length, and what happens to the excess is up to VBStrToHPStr.
                        ' Example: RmpLastName "SMITH" becomes "SMITH" followed by 25 spaces
                        ' before conversion to its 30-wide field.
                        With sQDBIInt
                            ' An empty string and Nothing give the same result here, because
                            ' "".PadRight(9) and Space(9) are both nine spaces. RmpSsn is nine
                            ' wide in both layouts.
                            If Not RmpSsn Is Nothing Then
                                .RmpSsn = VBStrToHPStr(RmpSsn.PadRight(9), 9)
                            Else
                                .RmpSsn = VBStrToHPStr(Space(9), 9)
                            End If
                            If Not RmpDiNo Is Nothing Then
                                ' In this layout RmpDiNo is three wide and goes through
                                ' InflateString with "0" and False rather than VBStrToHPStr. In
                                ' the sHPInt layout the same field is two wide and converted as
                                ' plain text. Example: "7" is padded to "7" plus two spaces before
                                ' InflateString receives it.
                                .RmpDiNo = InflateString(RmpDiNo.PadRight(3), 3, "0", False)
                            Else
                                .RmpDiNo = InflateString(Space(3), 3, "0", False)
                            End If
                            If Not RmpRepYear Is Nothing Then
                                ' RmpRepYear is four wide here and converted by VBStrToQDBIYear
                                ' with the "XXXX" argument, while the other layout keeps only a
                                ' two-wide plain text field. A Nothing year is passed to the same
                                ' converter as four spaces, so that converter decides how blanks
                                ' are treated.
                                .RmpRepYear = VBStrToQDBIYear(RmpRepYear.PadRight(4), "XXXX")
                            Else
                                .RmpRepYear = VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            ' RmpRepMonth is two wide and handled identically in both layouts.
                            If Not RmpRepMonth Is Nothing Then
                                .RmpRepMonth = VBStrToHPStr(RmpRepMonth.PadRight(2), 2)
                            Else
                                .RmpRepMonth = VBStrToHPStr(Space(2), 2)
                            End If
                            ' RmpLastName, RmpFirstName and RmpMid each take thirty characters,
                            ' with the same widths in both branches.
                            If Not RmpLastName Is Nothing Then
                                .RmpLastName = VBStrToHPStr(RmpLastName.PadRight(30), 30)
                            Else
                                .RmpLastName = VBStrToHPStr(Space(30), 30)
                            End If
                            If Not RmpFirstName Is Nothing Then
                                .RmpFirstName = VBStrToHPStr(RmpFirstName.PadRight(30), 30)
                            Else
                                .RmpFirstName = VBStrToHPStr(Space(30), 30)
                            End If
                            If Not RmpMid Is Nothing Then
                                .RmpMid = VBStrToHPStr(RmpMid.PadRight(30), 30)
                            Else
                                .RmpMid = VBStrToHPStr(Space(30), 30)
                            End If
                            ' The four RmpRetireeFlag elements, indexes 0 to 3, map in order to
                            ' RmpRetireeFlag_1 through RmpRetireeFlag_4, one character each. Only
                            ' the elements are checked for Nothing. If the array itself is Nothing
                            ' or has fewer than four elements, indexing throws and control goes to
                            ' the Catch below.
                            If Not RmpRetireeFlag(0) Is Nothing Then
                                .RmpRetireeFlag_1 = VBStrToHPStr(RmpRetireeFlag(0).PadRight(1), 1)
                            Else
                                .RmpRetireeFlag_1 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpRetireeFlag(1) Is Nothing Then
                                .RmpRetireeFlag_2 = VBStrToHPStr(RmpRetireeFlag(1).PadRight(1), 1)
                            Else
                                .RmpRetireeFlag_2 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpRetireeFlag(2) Is Nothing Then
                                .RmpRetireeFlag_3 = VBStrToHPStr(RmpRetireeFlag(2).PadRight(1), 1)
                            Else
                                .RmpRetireeFlag_3 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpRetireeFlag(3) Is Nothing Then
                                .RmpRetireeFlag_4 = VBStrToHPStr(RmpRetireeFlag(3).PadRight(1), 1)
                            Else
                                .RmpRetireeFlag_4 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' RmpRetireeCovCode elements 0 to 3 map to RmpRetireeCovCode_1 through
                            ' _4, six characters each, the same in both layouts.
                            If Not RmpRetireeCovCode(0) Is Nothing Then
                                .RmpRetireeCovCode_1 = VBStrToHPStr(RmpRetireeCovCode(0).PadRight(6), 6)
                            Else
                                .RmpRetireeCovCode_1 = VBStrToHPStr(Space(6), 6)
                            End If
                            If Not RmpRetireeCovCode(1) Is Nothing Then
                                .RmpRetireeCovCode_2 = VBStrToHPStr(RmpRetireeCovCode(1).PadRight(6), 6)
                            Else
                                .RmpRetireeCovCode_2 = VBStrToHPStr(Space(6), 6)
                            End If
                            If Not RmpRetireeCovCode(2) Is Nothing Then
                                .RmpRetireeCovCode_3 = VBStrToHPStr(RmpRetireeCovCode(2).PadRight(6), 6)
                            Else
                                .RmpRetireeCovCode_3 = VBStrToHPStr(Space(6), 6)
                            End If
                            If Not RmpRetireeCovCode(3) Is Nothing Then
                                .RmpRetireeCovCode_4 = VBStrToHPStr(RmpRetireeCovCode(3).PadRight(6), 6)
                            Else
                                .RmpRetireeCovCode_4 = VBStrToHPStr(Space(6), 6)
                            End If
                            ' RmpRetireeEffRp elements are six wide in this layout but four wide
                            ' in the sHPInt layout. A six-character value therefore fits here
                            ' exactly, but in the other branch it reaches VBStrToHPStr longer than
                            ' its width.
                            If Not RmpRetireeEffRp(0) Is Nothing Then
                                .RmpRetireeEffRp_1 = VBStrToHPStr(RmpRetireeEffRp(0).PadRight(6), 6)
                            Else
                                .RmpRetireeEffRp_1 = VBStrToHPStr(Space(6), 6)
                            End If
                            If Not RmpRetireeEffRp(1) Is Nothing Then
                                .RmpRetireeEffRp_2 = VBStrToHPStr(RmpRetireeEffRp(1).PadRight(6), 6)
                            Else
                                .RmpRetireeEffRp_2 = VBStrToHPStr(Space(6), 6)
                            End If
                            If Not RmpRetireeEffRp(2) Is Nothing Then
                                .RmpRetireeEffRp_3 = VBStrToHPStr(RmpRetireeEffRp(2).PadRight(6), 6)
                            Else
                                .RmpRetireeEffRp_3 = VBStrToHPStr(Space(6), 6)
                            End If
                            If Not RmpRetireeEffRp(3) Is Nothing Then
                                .RmpRetireeEffRp_4 = VBStrToHPStr(RmpRetireeEffRp(3).PadRight(6), 6)
                            Else
                                .RmpRetireeEffRp_4 = VBStrToHPStr(Space(6), 6)
                            End If
                            ' The twenty RmpMiscFlag elements, indexes 0 to 19, map to
                            ' RmpMiscFlag_1 through RmpMiscFlag_20, one character each. As with
                            ' the other arrays, the array must exist and hold at least twenty
                            ' elements, or the Catch is taken. Adding a flag means adding a block
                            ' here and a matching block in the sHPInt branch.
                            If Not RmpMiscFlag(0) Is Nothing Then
                                .RmpMiscFlag_1 = VBStrToHPStr(RmpMiscFlag(0).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_1 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(1) Is Nothing Then
                                .RmpMiscFlag_2 = VBStrToHPStr(RmpMiscFlag(1).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_2 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(2) Is Nothing Then
                                .RmpMiscFlag_3 = VBStrToHPStr(RmpMiscFlag(2).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_3 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(3) Is Nothing Then
                                .RmpMiscFlag_4 = VBStrToHPStr(RmpMiscFlag(3).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_4 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(4) Is Nothing Then
                                .RmpMiscFlag_5 = VBStrToHPStr(RmpMiscFlag(4).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_5 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(5) Is Nothing Then
                                .RmpMiscFlag_6 = VBStrToHPStr(RmpMiscFlag(5).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_6 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(6) Is Nothing Then
                                .RmpMiscFlag_7 = VBStrToHPStr(RmpMiscFlag(6).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_7 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(7) Is Nothing Then
                                .RmpMiscFlag_8 = VBStrToHPStr(RmpMiscFlag(7).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_8 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(8) Is Nothing Then
                                .RmpMiscFlag_9 = VBStrToHPStr(RmpMiscFlag(8).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_9 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(9) Is Nothing Then
                                .RmpMiscFlag_10 = VBStrToHPStr(RmpMiscFlag(9).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_10 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(10) Is Nothing Then
                                .RmpMiscFlag_11 = VBStrToHPStr(RmpMiscFlag(10).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_11 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(11) Is Nothing Then
                                .RmpMiscFlag_12 = VBStrToHPStr(RmpMiscFlag(11).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_12 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(12) Is Nothing Then
                                .RmpMiscFlag_13 = VBStrToHPStr(RmpMiscFlag(12).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_13 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(13) Is Nothing Then
                                .RmpMiscFlag_14 = VBStrToHPStr(RmpMiscFlag(13).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_14 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(14) Is Nothing Then
                                .RmpMiscFlag_15 = VBStrToHPStr(RmpMiscFlag(14).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_15 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(15) Is Nothing Then
                                .RmpMiscFlag_16 = VBStrToHPStr(RmpMiscFlag(15).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_16 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(16) Is Nothing Then
                                .RmpMiscFlag_17 = VBStrToHPStr(RmpMiscFlag(16).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_17 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(17) Is Nothing Then
                                .RmpMiscFlag_18 = VBStrToHPStr(RmpMiscFlag(17).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_18 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(18) Is Nothing Then
                                .RmpMiscFlag_19 = VBStrToHPStr(RmpMiscFlag(18).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_19 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(19) Is Nothing Then
                                .RmpMiscFlag_20 = VBStrToHPStr(RmpMiscFlag(19).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_20 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' RmpRfu is a fifty-wide text field with the same padding rule and the
                            ' same width in both layouts.
                            If Not RmpRfu Is Nothing Then
                                .RmpRfu = VBStrToHPStr(RmpRfu.PadRight(50), 50)
                            Else
                                .RmpRfu = VBStrToHPStr(Space(50), 50)
                            End If
                            ' RmpAuditId is eight wide in this layout and only four wide in the
                            ' sHPInt layout.
                            If Not RmpAuditId Is Nothing Then
                                .RmpAuditId = VBStrToHPStr(RmpAuditId.PadRight(8), 8)
                            Else
                                .RmpAuditId = VBStrToHPStr(Space(8), 8)
                            End If

                            ' The audit date and time are not padded as strings. RmpAuditDate goes
                            ' to VBDateToHPUnsignedNum, and RmpAuditTime goes to
                            ' VarToHPUnsignedNum with 8 and 0. Neither has a Nothing check here,
                            ' so any value these converters reject raises an exception into the
                            ' Catch.
                            .RmpAuditDate = VBDateToHPUnsignedNum(RmpAuditDate)
                            .RmpAuditTime = VarToHPUnsignedNum(RmpAuditTime, 8, 0)

                            ' Every field must be assigned before this call, because the text
                            ' comes from sQDBIInt's current contents through its own AsString. A
                            ' field left out above would be serialized with whatever sQDBIInt
                            ' already held.
                            ConvertedString = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The dialog is shown before the exception is thrown, so the caller
                        ' resumes only after the user dismisses it. Its text holds the structure
                        ' name, the original message and the stack trace.
                        MsgBox("Error in public AsString.  Class>RETSYS and structure>D_MASTER_PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The caught exception is not attached as the inner exception; only its
                        ' message and stack trace survive, as text inside the new message. A
                        ' caller that catches a specific exception type from the converters will
                        ' receive ApplicationException instead.
                        Throw New System.ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_MASTER_PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Else
                    ' Every format name other than "QDBI" lands here. It fills sHPInt with the
                    ' same padding rule but with this layout's widths and converters.
                    Try
                        With sHPInt
                            ' RmpSsn0 exists only in this layout. It is a one-character field
                            ' written before RmpSsn, and like other text fields it becomes a
                            ' single space when Nothing.
                            If Not RmpSsn0 Is Nothing Then
                                .RmpSsn0 = VBStrToHPStr(RmpSsn0.PadRight(1), 1)
                            Else
                                .RmpSsn0 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpSsn Is Nothing Then
                                .RmpSsn = VBStrToHPStr(RmpSsn.PadRight(9), 9)
                            Else
                                .RmpSsn = VBStrToHPStr(Space(9), 9)
                            End If
                            If Not RmpDiNo Is Nothing Then
                                ' RmpDiNo is two wide here and converted as plain text, with none
                                ' of the InflateString handling used for QDBI. A three-character
                                ' value is not shortened by PadRight(2).
                                .RmpDiNo = VBStrToHPStr(RmpDiNo.PadRight(2), 2)
                            Else
                                .RmpDiNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If Not RmpRepYear Is Nothing Then
                                ' Only two characters are reserved for RmpRepYear here. A
                                ' four-character year is passed at full length to VBStrToHPStr
                                ' with width 2, unlike the four-wide year converter used for QDBI.
                                .RmpRepYear = VBStrToHPStr(RmpRepYear.PadRight(2), 2)
                            Else
                                .RmpRepYear = VBStrToHPStr(Space(2), 2)
                            End If
                            If Not RmpRepMonth Is Nothing Then
                                .RmpRepMonth = VBStrToHPStr(RmpRepMonth.PadRight(2), 2)
                            Else
                                .RmpRepMonth = VBStrToHPStr(Space(2), 2)
                            End If
                            If Not RmpLastName Is Nothing Then
                                .RmpLastName = VBStrToHPStr(RmpLastName.PadRight(30), 30)
                            Else
                                .RmpLastName = VBStrToHPStr(Space(30), 30)
                            End If
                            If Not RmpFirstName Is Nothing Then
                                .RmpFirstName = VBStrToHPStr(RmpFirstName.PadRight(30), 30)
                            Else
                                .RmpFirstName = VBStrToHPStr(Space(30), 30)
                            End If
                            If Not RmpMid Is Nothing Then
                                .RmpMid = VBStrToHPStr(RmpMid.PadRight(30), 30)
                            Else
                                .RmpMid = VBStrToHPStr(Space(30), 30)
                            End If
                            If Not RmpRetireeFlag(0) Is Nothing Then
                                .RmpRetireeFlag_1 = VBStrToHPStr(RmpRetireeFlag(0).PadRight(1), 1)
                            Else
                                .RmpRetireeFlag_1 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpRetireeFlag(1) Is Nothing Then
                                .RmpRetireeFlag_2 = VBStrToHPStr(RmpRetireeFlag(1).PadRight(1), 1)
                            Else
                                .RmpRetireeFlag_2 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpRetireeFlag(2) Is Nothing Then
                                .RmpRetireeFlag_3 = VBStrToHPStr(RmpRetireeFlag(2).PadRight(1), 1)
                            Else
                                .RmpRetireeFlag_3 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpRetireeFlag(3) Is Nothing Then
                                .RmpRetireeFlag_4 = VBStrToHPStr(RmpRetireeFlag(3).PadRight(1), 1)
                            Else
                                .RmpRetireeFlag_4 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpRetireeCovCode(0) Is Nothing Then
                                .RmpRetireeCovCode_1 = VBStrToHPStr(RmpRetireeCovCode(0).PadRight(6), 6)
                            Else
                                .RmpRetireeCovCode_1 = VBStrToHPStr(Space(6), 6)
                            End If
                            If Not RmpRetireeCovCode(1) Is Nothing Then
                                .RmpRetireeCovCode_2 = VBStrToHPStr(RmpRetireeCovCode(1).PadRight(6), 6)
                            Else
                                .RmpRetireeCovCode_2 = VBStrToHPStr(Space(6), 6)
                            End If
                            If Not RmpRetireeCovCode(2) Is Nothing Then
                                .RmpRetireeCovCode_3 = VBStrToHPStr(RmpRetireeCovCode(2).PadRight(6), 6)
                            Else
                                .RmpRetireeCovCode_3 = VBStrToHPStr(Space(6), 6)
                            End If
                            If Not RmpRetireeCovCode(3) Is Nothing Then
                                .RmpRetireeCovCode_4 = VBStrToHPStr(RmpRetireeCovCode(3).PadRight(6), 6)
                            Else
                                .RmpRetireeCovCode_4 = VBStrToHPStr(Space(6), 6)
                            End If
                            If Not RmpRetireeEffRp(0) Is Nothing Then
                                ' RmpRetireeEffRp elements are four wide in this layout, against
                                ' six in the QDBI layout. The four element blocks must keep
                                ' matching widths.
                                .RmpRetireeEffRp_1 = VBStrToHPStr(RmpRetireeEffRp(0).PadRight(4), 4)
                            Else
                                .RmpRetireeEffRp_1 = VBStrToHPStr(Space(4), 4)
                            End If
                            If Not RmpRetireeEffRp(1) Is Nothing Then
                                .RmpRetireeEffRp_2 = VBStrToHPStr(RmpRetireeEffRp(1).PadRight(4), 4)
                            Else
                                .RmpRetireeEffRp_2 = VBStrToHPStr(Space(4), 4)
                            End If
                            If Not RmpRetireeEffRp(2) Is Nothing Then
                                .RmpRetireeEffRp_3 = VBStrToHPStr(RmpRetireeEffRp(2).PadRight(4), 4)
                            Else
                                .RmpRetireeEffRp_3 = VBStrToHPStr(Space(4), 4)
                            End If
                            If Not RmpRetireeEffRp(3) Is Nothing Then
                                .RmpRetireeEffRp_4 = VBStrToHPStr(RmpRetireeEffRp(3).PadRight(4), 4)
                            Else
                                .RmpRetireeEffRp_4 = VBStrToHPStr(Space(4), 4)
                            End If
                            If Not RmpMiscFlag(0) Is Nothing Then
                                .RmpMiscFlag_1 = VBStrToHPStr(RmpMiscFlag(0).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_1 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(1) Is Nothing Then
                                .RmpMiscFlag_2 = VBStrToHPStr(RmpMiscFlag(1).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_2 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(2) Is Nothing Then
                                .RmpMiscFlag_3 = VBStrToHPStr(RmpMiscFlag(2).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_3 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(3) Is Nothing Then
                                .RmpMiscFlag_4 = VBStrToHPStr(RmpMiscFlag(3).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_4 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(4) Is Nothing Then
                                .RmpMiscFlag_5 = VBStrToHPStr(RmpMiscFlag(4).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_5 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(5) Is Nothing Then
                                .RmpMiscFlag_6 = VBStrToHPStr(RmpMiscFlag(5).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_6 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(6) Is Nothing Then
                                .RmpMiscFlag_7 = VBStrToHPStr(RmpMiscFlag(6).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_7 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(7) Is Nothing Then
                                .RmpMiscFlag_8 = VBStrToHPStr(RmpMiscFlag(7).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_8 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(8) Is Nothing Then
                                .RmpMiscFlag_9 = VBStrToHPStr(RmpMiscFlag(8).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_9 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(9) Is Nothing Then
                                .RmpMiscFlag_10 = VBStrToHPStr(RmpMiscFlag(9).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_10 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(10) Is Nothing Then
                                .RmpMiscFlag_11 = VBStrToHPStr(RmpMiscFlag(10).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_11 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(11) Is Nothing Then
                                .RmpMiscFlag_12 = VBStrToHPStr(RmpMiscFlag(11).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_12 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(12) Is Nothing Then
                                .RmpMiscFlag_13 = VBStrToHPStr(RmpMiscFlag(12).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_13 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(13) Is Nothing Then
                                .RmpMiscFlag_14 = VBStrToHPStr(RmpMiscFlag(13).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_14 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(14) Is Nothing Then
                                .RmpMiscFlag_15 = VBStrToHPStr(RmpMiscFlag(14).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_15 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(15) Is Nothing Then
                                .RmpMiscFlag_16 = VBStrToHPStr(RmpMiscFlag(15).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_16 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(16) Is Nothing Then
                                .RmpMiscFlag_17 = VBStrToHPStr(RmpMiscFlag(16).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_17 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(17) Is Nothing Then
                                .RmpMiscFlag_18 = VBStrToHPStr(RmpMiscFlag(17).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_18 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(18) Is Nothing Then
                                .RmpMiscFlag_19 = VBStrToHPStr(RmpMiscFlag(18).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_19 = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RmpMiscFlag(19) Is Nothing Then
                                .RmpMiscFlag_20 = VBStrToHPStr(RmpMiscFlag(19).PadRight(1), 1)
                            Else
                                .RmpMiscFlag_20 = VBStrToHPStr(Space(1), 1)
                            End If
                            ' RmpRfu and the flag and code blocks above are identical to the QDBI
                            ' branch. A width change to any of them must be made in both branches,
                            ' or the two layouts drift apart.
                            If Not RmpRfu Is Nothing Then
                                .RmpRfu = VBStrToHPStr(RmpRfu.PadRight(50), 50)
                            Else
                                .RmpRfu = VBStrToHPStr(Space(50), 50)
                            End If
                            If Not RmpAuditId Is Nothing Then
                                ' Four wide here, against eight in the QDBI layout. An
                                ' eight-character id is not trimmed by PadRight(4).
                                .RmpAuditId = VBStrToHPStr(RmpAuditId.PadRight(4), 4)
                            Else
                                .RmpAuditId = VBStrToHPStr(Space(4), 4)
                            End If

                            ' Here the audit date and time go through VBDateToCOMP and VarToCOMP
                            ' instead of the unsigned-number converters used for QDBI, with the
                            ' same 8 and 0 arguments for the time.
                            .RmpAuditDate = VBDateToCOMP(RmpAuditDate)
                            .RmpAuditTime = VarToCOMP(RmpAuditTime, 8, 0)

                            ' Serializes sHPInt through its own AsString, so every field above
                            ' must be assigned before this line.
                            ConvertedString = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' Reports errors the same way as the QDBI branch. The message text does
                        ' not say which layout was being built, so both branches produce identical
                        ' error strings.
                        MsgBox("Error in public AsString.  Class>RETSYS and structure>D_MASTER_PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_MASTER_PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End If

                ' Reached only when the chosen branch finished without an exception. Returns that
                ' record's text unchanged.
                Return ConvertedString
            End Function
#End Region
    End Structure
#End Region


End Class
