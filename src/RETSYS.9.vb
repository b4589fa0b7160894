' Turns the values held in a D_PERS_APPT structure into one fixed-width record string, picking one
' of two record layouts from the format string given to AsString. When the trimmed, upper-cased
' format is QDBI, QSSHPNET helpers convert each field into a member of sQDBIInt, and that object's
' AsString supplies the result. Any other format fills sHPInt the same way and returns its
' AsString. The two layouts share most field widths but differ for RpaDiNo, the year fields,
' RpaAuditId, the dates and the numeric encodings, and only the second layout carries RpaSsn0. A
' failure during conversion is shown in a message box and then rethrown as an
' ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class RETSYS

    Partial Public Structure D_PERS_APPT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        '''<docstring>
        '''Given a DataStructure Struct and a DataFormat string, format the
        '''data structure according to the format string and return it as a string
        '''</docstring>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' ThisOne is assigned only as the last step inside each Try block, and each Catch
            ' rethrows, so the Return at the end runs only after one of those assignments.
            Dim ThisOne As String
            Dim UCaseDFS As String
            ' Upper-casing and trimming spaces means inputs such as "qdbi" or " QDBI " pick the
            ' QDBI layout; the comparison is otherwise exact, so "QDBI2" or any other text takes
            ' the second layout.
            UCaseDFS = Trim(UCase(DataFormatString))
            ' This is the only format name that is checked; an unrecognized format raises no error
            ' and simply produces the other layout.
            If UCaseDFS = "QDBI" Then
                Try
                    ' The converted values are written into sQDBIInt, a member of this structure,
                    ' and they stay there after the call; a later call to AsString replaces them.
                    With sQDBIInt
                        ' Each string field follows the same pattern. A Nothing value is replaced
                        ' by spaces of the field's width. A value that is set is right-padded with
                        ' PadRight to that width before conversion, so the converter always gets
                        ' at least that many characters. PadRight never shortens a longer value,
                        ' so any limit on overlong input comes from the converter, which is also
                        ' given the width.
                        If RpaSsn Is Nothing Then
                            .RpaSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                        Else
                            ' For example, an RpaSsn of "12345" becomes "12345    ", five
                            ' characters plus four spaces, before VBStrToHPStr receives it with
                            ' width 9.
                            .RpaSsn = QSSHPNET.VBStrToHPStr(RpaSsn.PadRight(9), 9)
                        End If

                        ' In this layout RpaDiNo is 3 characters wide and goes through
                        ' InflateString with "0" and False rather than VBStrToHPStr; the other
                        ' layout treats it as 2-character text. A value "7" is first padded to "7
                        ' " before InflateString sees it.
                        If RpaDiNo Is Nothing Then
                            .RpaDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        Else
                            .RpaDiNo = QSSHPNET.InflateString(RpaDiNo.PadRight(3), 3, "0", False)
                        End If

                        ' Date fields are passed with no Nothing check, unlike the string fields.
                        ' This layout converts them with VBDateToHPUnsignedNum, and the other
                        ' layout uses VBDateToCOMP for the same value.
                        .RpaApptEffDate = QSSHPNET.VBDateToHPUnsignedNum(RpaApptEffDate)

                        If RpaApptId Is Nothing Then
                            .RpaApptId = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        Else
                            .RpaApptId = QSSHPNET.VBStrToHPStr(RpaApptId.PadRight(10), 10)
                        End If

                        ' RpaRetBase is converted as a signed number with arguments 9 and 2. The
                        ' other layout passes the same pair to VarToCOMP3, so both layouts use the
                        ' same sizing arguments with different encoders.
                        .RpaRetBase = QSSHPNET.VarToQDBISignedNum(RpaRetBase, 9, 2)

                        If RpaCoverageCode Is Nothing Then
                            .RpaCoverageCode = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        Else
                            .RpaCoverageCode = QSSHPNET.VBStrToHPStr(RpaCoverageCode.PadRight(6), 6)
                        End If

                        ' RpaMiscFlag is read by index 0 through 19 and stored in RpaMiscFlag_1
                        ' through RpaMiscFlag_20, so index n lands in the member numbered n+1. If
                        ' RpaMiscFlag is an array with fewer than 20 elements, reading a missing
                        ' index throws, and the Catch block below reports and rethrows that
                        ' exception. Each flag is one character wide, so a Nothing entry becomes a
                        ' single space.
                        If RpaMiscFlag(0) Is Nothing Then
                            .RpaMiscFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_1 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(0).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(1) Is Nothing Then
                            .RpaMiscFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_2 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(1).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(2) Is Nothing Then
                            .RpaMiscFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_3 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(2).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(3) Is Nothing Then
                            .RpaMiscFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_4 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(3).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(4) Is Nothing Then
                            .RpaMiscFlag_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_5 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(4).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(5) Is Nothing Then
                            .RpaMiscFlag_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_6 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(5).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(6) Is Nothing Then
                            .RpaMiscFlag_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_7 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(6).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(7) Is Nothing Then
                            .RpaMiscFlag_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_8 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(7).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(8) Is Nothing Then
                            .RpaMiscFlag_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_9 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(8).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(9) Is Nothing Then
                            .RpaMiscFlag_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_10 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(9).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(10) Is Nothing Then
                            .RpaMiscFlag_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_11 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(10).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(11) Is Nothing Then
                            .RpaMiscFlag_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_12 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(11).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(12) Is Nothing Then
                            .RpaMiscFlag_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_13 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(12).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(13) Is Nothing Then
                            .RpaMiscFlag_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_14 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(13).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(14) Is Nothing Then
                            .RpaMiscFlag_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_15 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(14).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(15) Is Nothing Then
                            .RpaMiscFlag_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_16 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(15).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(16) Is Nothing Then
                            .RpaMiscFlag_17 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_17 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(16).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(17) Is Nothing Then
                            .RpaMiscFlag_18 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_18 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(17).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(18) Is Nothing Then
                            .RpaMiscFlag_19 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_19 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(18).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(19) Is Nothing Then
                            .RpaMiscFlag_20 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_20 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(19).PadRight(1), 1)
                        End If

                        ' In this layout the year fields are 4 characters wide and use
                        ' VBStrToQDBIYear with the pattern "XXXX", while the other layout stores
                        ' them as plain 2-character text. A Nothing year reaches the converter as
                        ' four spaces.
                        If RpaEffYyB Is Nothing Then
                            .RpaEffYyB = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        Else
                            .RpaEffYyB = QSSHPNET.VBStrToQDBIYear(RpaEffYyB.PadRight(4), "XXXX")
                        End If

                        ' Month fields are 2-character text in both layouts, so "3" is sent as "3
                        ' " with a trailing space, not with a leading zero.
                        If RpaEffMmB Is Nothing Then
                            .RpaEffMmB = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RpaEffMmB = QSSHPNET.VBStrToHPStr(RpaEffMmB.PadRight(2), 2)
                        End If

                        If RpaEffYyE Is Nothing Then
                            .RpaEffYyE = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        Else
                            .RpaEffYyE = QSSHPNET.VBStrToQDBIYear(RpaEffYyE.PadRight(4), "XXXX")
                        End If

                        If RpaEffMmE Is Nothing Then
                            .RpaEffMmE = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RpaEffMmE = QSSHPNET.VBStrToHPStr(RpaEffMmE.PadRight(2), 2)
                        End If

                        ' In this layout RpaLastDateOfService uses the same unsigned-number date
                        ' conversion as RpaApptEffDate and RpaAuditDate. The other layout instead
                        ' writes it as an 8-wide string through VBDateToHPStr.
                        .RpaLastDateOfService = QSSHPNET.VBDateToHPUnsignedNum(RpaLastDateOfService)

                        If RpaRfu Is Nothing Then
                            .RpaRfu = QSSHPNET.VBStrToHPStr(Space(14), 14)
                        Else
                            .RpaRfu = QSSHPNET.VBStrToHPStr(RpaRfu.PadRight(14), 14)
                        End If

                        ' RpaAuditId is 8 characters wide here and 4 in the other layout, so the
                        ' same source value is padded to, and passed with, a different width
                        ' depending on the chosen format.
                        If RpaAuditId Is Nothing Then
                            .RpaAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        Else
                            .RpaAuditId = QSSHPNET.VBStrToHPStr(RpaAuditId.PadRight(8), 8)
                        End If

                        .RpaAuditDate = QSSHPNET.VBDateToHPUnsignedNum(RpaAuditDate)

                        ' RpaAuditTime is passed with arguments 8 and 0, the same arguments the
                        ' other layout gives VarToCOMP for it.
                        .RpaAuditTime = QSSHPNET.VarToHPUnsignedNum(RpaAuditTime, 8, 0)

                        ' This call runs only after every field above has been assigned, so the
                        ' returned string reflects the values of this call.
                        ThisOne = sQDBIInt.AsString
                    End With

                Catch e As Exception
                    ' The message box is shown before the exception is raised, so the caller sees
                    ' the failure only after the dialog is closed. Its text names the class and
                    ' structure and includes the original message and stack trace.
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    ' The new ApplicationException holds the original message and stack trace only
                    ' as text in its own message. The original exception is not passed as its
                    ' inner exception, so the exception's stack trace starts here.
                    Throw New System.ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                End Try
            Else

                ' Every format string other than QDBI, after trimming and upper-casing, fills
                ' sHPInt in this block.
                Try
                    With sHPInt
                        ' Only this layout writes RpaSsn0, as a one-character field ahead of
                        ' RpaSsn; the QDBI branch never reads it.
                        If RpaSsn0 Is Nothing Then
                            .RpaSsn0 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaSsn0 = QSSHPNET.VBStrToHPStr(RpaSsn0.PadRight(1), 1)
                        End If

                        If RpaSsn Is Nothing Then
                            .RpaSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                        Else
                            .RpaSsn = QSSHPNET.VBStrToHPStr(RpaSsn.PadRight(9), 9)
                        End If

                        ' In this layout RpaDiNo is plain 2-character text, so "12" passes
                        ' unchanged and "7" becomes "7 " with a trailing space. A 3-character
                        ' value is handed over unshortened, with width 2.
                        If RpaDiNo Is Nothing Then
                            .RpaDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RpaDiNo = QSSHPNET.VBStrToHPStr(RpaDiNo.PadRight(2), 2)
                        End If

                        ' For RpaApptEffDate and RpaAuditDate, this branch uses VBDateToCOMP where
                        ' the QDBI branch uses unsigned-number conversions.
                        .RpaApptEffDate = QSSHPNET.VBDateToCOMP(RpaApptEffDate)

                        If RpaApptId Is Nothing Then
                            .RpaApptId = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        Else
                            .RpaApptId = QSSHPNET.VBStrToHPStr(RpaApptId.PadRight(10), 10)
                        End If

                        ' VarToCOMP3 gets the same 9 and 2 arguments that the QDBI branch gives
                        ' its signed-number conversion of RpaRetBase.
                        .RpaRetBase = QSSHPNET.VarToCOMP3(RpaRetBase, 9, 2)

                        If RpaCoverageCode Is Nothing Then
                            .RpaCoverageCode = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        Else
                            .RpaCoverageCode = QSSHPNET.VBStrToHPStr(RpaCoverageCode.PadRight(6), 6)
                        End If

                        If RpaMiscFlag(0) Is Nothing Then
                            .RpaMiscFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_1 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(0).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(1) Is Nothing Then
                            .RpaMiscFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_2 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(1).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(2) Is Nothing Then
                            .RpaMiscFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_3 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(2).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(3) Is Nothing Then
                            .RpaMiscFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_4 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(3).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(4) Is Nothing Then
                            .RpaMiscFlag_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_5 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(4).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(5) Is Nothing Then
                            .RpaMiscFlag_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_6 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(5).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(6) Is Nothing Then
                            .RpaMiscFlag_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_7 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(6).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(7) Is Nothing Then
                            .RpaMiscFlag_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_8 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(7).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(8) Is Nothing Then
                            .RpaMiscFlag_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_9 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(8).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(9) Is Nothing Then
                            .RpaMiscFlag_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_10 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(9).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(10) Is Nothing Then
                            .RpaMiscFlag_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_11 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(10).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(11) Is Nothing Then
                            .RpaMiscFlag_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_12 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(11).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(12) Is Nothing Then
                            .RpaMiscFlag_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_13 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(12).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(13) Is Nothing Then
                            .RpaMiscFlag_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_14 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(13).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(14) Is Nothing Then
                            .RpaMiscFlag_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_15 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(14).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(15) Is Nothing Then
                            .RpaMiscFlag_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_16 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(15).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(16) Is Nothing Then
                            .RpaMiscFlag_17 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_17 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(16).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(17) Is Nothing Then
                            .RpaMiscFlag_18 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_18 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(17).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(18) Is Nothing Then
                            .RpaMiscFlag_19 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_19 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(18).PadRight(1), 1)
                        End If

                        If RpaMiscFlag(19) Is Nothing Then
                            .RpaMiscFlag_20 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RpaMiscFlag_20 = QSSHPNET.VBStrToHPStr(RpaMiscFlag(19).PadRight(1), 1)
                        End If

                        ' Years here are 2-character text with no "XXXX" pattern, so a
                        ' four-character year string is passed unshortened with width 2, while a
                        ' Nothing year becomes two spaces.
                        If RpaEffYyB Is Nothing Then
                            .RpaEffYyB = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RpaEffYyB = QSSHPNET.VBStrToHPStr(RpaEffYyB.PadRight(2), 2)
                        End If

                        If RpaEffMmB Is Nothing Then
                            .RpaEffMmB = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RpaEffMmB = QSSHPNET.VBStrToHPStr(RpaEffMmB.PadRight(2), 2)
                        End If

                        If RpaEffYyE Is Nothing Then
                            .RpaEffYyE = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RpaEffYyE = QSSHPNET.VBStrToHPStr(RpaEffYyE.PadRight(2), 2)
                        End If

                        If RpaEffMmE Is Nothing Then
                            .RpaEffMmE = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RpaEffMmE = QSSHPNET.VBStrToHPStr(RpaEffMmE.PadRight(2), 2)
                        End If

                        ' RpaLastDateOfService is the only date in this branch that becomes a
                        ' string, 8 wide, through VBDateToHPStr; the other dates here go through
                        ' VBDateToCOMP.
                        .RpaLastDateOfService = QSSHPNET.VBDateToHPStr(RpaLastDateOfService, 8)

                        If RpaRfu Is Nothing Then
                            .RpaRfu = QSSHPNET.VBStrToHPStr(Space(14), 14)
                        Else
                            .RpaRfu = QSSHPNET.VBStrToHPStr(RpaRfu.PadRight(14), 14)
                        End If

                        ' RpaAuditId is four characters wide here, against eight in the QDBI
                        ' layout, so longer audit ids depend on the converter's handling of the
                        ' width 4.
                        If RpaAuditId Is Nothing Then
                            .RpaAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        Else
                            .RpaAuditId = QSSHPNET.VBStrToHPStr(RpaAuditId.PadRight(4), 4)
                        End If

                        .RpaAuditDate = QSSHPNET.VBDateToCOMP(RpaAuditDate)

                        ' VarToCOMP gets the same 8 and 0 arguments that the QDBI branch passes to
                        ' VarToHPUnsignedNum for RpaAuditTime.
                        .RpaAuditTime = QSSHPNET.VarToCOMP(RpaAuditTime, 8, 0)

                        ' The result is sHPInt.AsString, taken only after every field in this
                        ' branch has been assigned.
                        ThisOne = sHPInt.AsString
                    End With

                Catch e As Exception
                    ' This branch handles errors the same way as the QDBI branch: first a message
                    ' box, then an ApplicationException with the original message and stack trace
                    ' embedded as text.
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                End Try
            End If

            ' This line is reached only when no exception occurred, so ThisOne holds the string
            ' from whichever layout the format selected.
            Return ThisOne
        End Function

    End Structure

End Class
