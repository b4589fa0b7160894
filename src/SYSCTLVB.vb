' Turns the fields of the D_USER structure into one fixed-width string, in one of two layouts
' picked by a format name passed to AsString. The "QDBI" layout fills the sQDBIInt buffer and
' every other name fills sHPInt. Each branch copies D_USER's fields one by one into the buffer's
' members, converting each through QSSHPNET, and then returns the buffer's own AsString result.
' The two layouts list almost the same fields but differ in some widths, in how dates and numbers
' are encoded, and in one field only the second has. Option Explicit On makes every variable need
' a declaration, so a misspelt local name is a compile error.
Option Explicit On
Imports LorroZo.TELTANORNetBase

Partial Public Class SYSCTL

    Partial Public Structure D_USER
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Callers reach this through IMasterfileRetriever, so the text passed in is the only thing
        ''' that picks the output layout. Every path either returns the buffer's string or throws an
        ''' ApplicationException. Field order and widths here must match the buffer members they are
        ''' written into.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Both Try blocks either assign this from the buffer or throw, so whatever is returned
            ' comes from one of the two buffers.
            Dim lcString As String = ""

            ' The name is upper-cased and trimmed before the match, so "qdbi", " QDBI " and "Qdbi"
            ' all pick the first branch. Any other text, including an empty or unknown name, falls
            ' to Case Else and gets the second layout instead of an error.
            Select Case Trim(UCase(DataFormatString))
                ' The QDBI layout uses wider slots for a few fields than the other layout: 32
                ' instead of 8 for UsUserUser, 60 instead of 30 for Password, 8 instead of 4 for
                ' AuditId, and 16 instead of 8 for the salt and both keys. It also encodes dates
                ' and numbers with the HP unsigned-number converters rather than the COMP ones.
                Case "QDBI"
                    ' Any exception thrown while filling the buffer or building its string is
                    ' caught by the handler below, whatever field caused it.
                    Try
                        ' Inside this With block each leading-dot name is a member of sQDBIInt.
                        ' Every member assigned here is overwritten on each call, so the result
                        ' for these fields depends only on D_USER's current values.
                        With sQDBIInt
                            ' Each string field follows the same pattern. A value that is set is
                            ' right-padded with spaces to the slot width and converted at that
                            ' width, while Nothing becomes that many spaces. For example, UserId
                            ' "ADMIN" becomes "ADMIN" plus 25 spaces, 30 characters in all, and a
                            ' Nothing UserId becomes 30 spaces. PadRight does not shorten a longer
                            ' string, so a value wider than its slot reaches the converter at its
                            ' full length.
                            If Me.UserId IsNot Nothing Then .UserId = QSSHPNET.VBStrToHPStr(Me.UserId.PadRight(30), 30) Else .UserId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            ' This slot is 32 wide here but only 8 in the other layout, so the
                            ' same UsUserUser value can fit one layout and overflow the other.
                            If Me.UsUserUser IsNot Nothing Then .UsUserUser = QSSHPNET.VBStrToHPStr(Me.UsUserUser.PadRight(32), 32) Else .UsUserUser = QSSHPNET.VBStrToHPStr(Space(32), 32)
                            ' The password slot is 60 wide in this layout, twice the 30 used in
                            ' the Case Else branch.
                            If Me.Password IsNot Nothing Then .Password = QSSHPNET.VBStrToHPStr(Me.Password.PadRight(60), 60) Else .Password = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            If Me.ServerId IsNot Nothing Then .ServerId = QSSHPNET.VBStrToHPStr(Me.ServerId.PadRight(30), 30) Else .ServerId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            ' AuditId gets 8 characters here against 4 in the other layout. A
                            ' five-to-eight-character value therefore fits only this layout.
                            If Me.AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(8), 8) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' Dates go through VBDateToHPUnsignedNum in this branch. The other
                            ' branch uses VBDateToCOMP for the same fields, so the two layouts
                            ' store the same date in different encodings.
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate)
                            ' Time values are converted with a precision of 8 and a scale of 0,
                            ' the same two arguments used below for the other times and for the
                            ' login counters.
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8, 0)
                            If Me.EnabledFlag IsNot Nothing Then .EnabledFlag = QSSHPNET.VBStrToHPStr(Me.EnabledFlag.PadRight(1), 1) Else .EnabledFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.LockedFlag IsNot Nothing Then .LockedFlag = QSSHPNET.VBStrToHPStr(Me.LockedFlag.PadRight(1), 1) Else .LockedFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.AccessFlag IsNot Nothing Then .AccessFlag = QSSHPNET.VBStrToHPStr(Me.AccessFlag.PadRight(1), 1) Else .AccessFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.EncryptFlag IsNot Nothing Then .EncryptFlag = QSSHPNET.VBStrToHPStr(Me.EncryptFlag.PadRight(1), 1) Else .EncryptFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.Pic IsNot Nothing Then .Pic = QSSHPNET.VBStrToHPStr(Me.Pic.PadRight(16), 16) Else .Pic = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            If Me.CtlParms IsNot Nothing Then .CtlParms = QSSHPNET.VBStrToHPStr(Me.CtlParms.PadRight(80), 80) Else .CtlParms = QSSHPNET.VBStrToHPStr(Space(80), 80)
                            If Me.CtlParmsRfu IsNot Nothing Then .CtlParmsRfu = QSSHPNET.VBStrToHPStr(Me.CtlParmsRfu.PadRight(80), 80) Else .CtlParmsRfu = QSSHPNET.VBStrToHPStr(Space(80), 80)
                            If Me.PrintDirectory IsNot Nothing Then .PrintDirectory = QSSHPNET.VBStrToHPStr(Me.PrintDirectory.PadRight(60), 60) Else .PrintDirectory = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            .LastPassChgDate = QSSHPNET.VBDateToHPUnsignedNum(Me.LastPassChgDate)
                            .NextPassChgDate = QSSHPNET.VBDateToHPUnsignedNum(Me.NextPassChgDate)
                            .LastLoginDate = QSSHPNET.VBDateToHPUnsignedNum(Me.LastLoginDate)
                            .LastLoginTime = QSSHPNET.VarToHPUnsignedNum(Me.LastLoginTime, 8, 0)
                            .StartLoginDate = QSSHPNET.VBDateToHPUnsignedNum(Me.StartLoginDate)
                            .StartLoginTime = QSSHPNET.VarToHPUnsignedNum(Me.StartLoginTime, 8, 0)
                            .EndLoginDate = QSSHPNET.VBDateToHPUnsignedNum(Me.EndLoginDate)
                            .EndLoginTime = QSSHPNET.VarToHPUnsignedNum(Me.EndLoginTime, 8, 0)
                            ' The three lists are read at fixed indexes 0 through 9 and written to
                            ' members numbered 1 through 10. AllowedDi, AllowedYr and AllowedSite
                            ' must each be a non-null array with at least ten elements. Otherwise
                            ' the indexing throws and ends in the ApplicationException from the
                            ' handler. A Nothing element is allowed and becomes four spaces.
                            If Me.AllowedDi(0) IsNot Nothing Then .AllowedDi_1 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(0).PadRight(4), 4) Else .AllowedDi_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(1) IsNot Nothing Then .AllowedDi_2 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(1).PadRight(4), 4) Else .AllowedDi_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(2) IsNot Nothing Then .AllowedDi_3 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(2).PadRight(4), 4) Else .AllowedDi_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(3) IsNot Nothing Then .AllowedDi_4 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(3).PadRight(4), 4) Else .AllowedDi_4 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(4) IsNot Nothing Then .AllowedDi_5 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(4).PadRight(4), 4) Else .AllowedDi_5 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(5) IsNot Nothing Then .AllowedDi_6 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(5).PadRight(4), 4) Else .AllowedDi_6 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(6) IsNot Nothing Then .AllowedDi_7 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(6).PadRight(4), 4) Else .AllowedDi_7 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(7) IsNot Nothing Then .AllowedDi_8 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(7).PadRight(4), 4) Else .AllowedDi_8 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(8) IsNot Nothing Then .AllowedDi_9 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(8).PadRight(4), 4) Else .AllowedDi_9 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(9) IsNot Nothing Then .AllowedDi_10 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(9).PadRight(4), 4) Else .AllowedDi_10 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' This is the same ten-slot, four-character pattern as AllowedDi, so
                            ' AllowedYr(3) lands in AllowedYr_4.
                            If Me.AllowedYr(0) IsNot Nothing Then .AllowedYr_1 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(0).PadRight(4), 4) Else .AllowedYr_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(1) IsNot Nothing Then .AllowedYr_2 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(1).PadRight(4), 4) Else .AllowedYr_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(2) IsNot Nothing Then .AllowedYr_3 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(2).PadRight(4), 4) Else .AllowedYr_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(3) IsNot Nothing Then .AllowedYr_4 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(3).PadRight(4), 4) Else .AllowedYr_4 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(4) IsNot Nothing Then .AllowedYr_5 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(4).PadRight(4), 4) Else .AllowedYr_5 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(5) IsNot Nothing Then .AllowedYr_6 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(5).PadRight(4), 4) Else .AllowedYr_6 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(6) IsNot Nothing Then .AllowedYr_7 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(6).PadRight(4), 4) Else .AllowedYr_7 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(7) IsNot Nothing Then .AllowedYr_8 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(7).PadRight(4), 4) Else .AllowedYr_8 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(8) IsNot Nothing Then .AllowedYr_9 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(8).PadRight(4), 4) Else .AllowedYr_9 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(9) IsNot Nothing Then .AllowedYr_10 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(9).PadRight(4), 4) Else .AllowedYr_10 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' This is the third ten-slot list with the same width and the same
                            ' index shift. Entries beyond index 9 are never written.
                            If Me.AllowedSite(0) IsNot Nothing Then .AllowedSite_1 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(0).PadRight(4), 4) Else .AllowedSite_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(1) IsNot Nothing Then .AllowedSite_2 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(1).PadRight(4), 4) Else .AllowedSite_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(2) IsNot Nothing Then .AllowedSite_3 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(2).PadRight(4), 4) Else .AllowedSite_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(3) IsNot Nothing Then .AllowedSite_4 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(3).PadRight(4), 4) Else .AllowedSite_4 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(4) IsNot Nothing Then .AllowedSite_5 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(4).PadRight(4), 4) Else .AllowedSite_5 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(5) IsNot Nothing Then .AllowedSite_6 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(5).PadRight(4), 4) Else .AllowedSite_6 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(6) IsNot Nothing Then .AllowedSite_7 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(6).PadRight(4), 4) Else .AllowedSite_7 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(7) IsNot Nothing Then .AllowedSite_8 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(7).PadRight(4), 4) Else .AllowedSite_8 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(8) IsNot Nothing Then .AllowedSite_9 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(8).PadRight(4), 4) Else .AllowedSite_9 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(9) IsNot Nothing Then .AllowedSite_10 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(9).PadRight(4), 4) Else .AllowedSite_10 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' The login counters use the same precision of 8 and scale of 0 as the
                            ' time fields above.
                            .LoginCount = QSSHPNET.VarToHPUnsignedNum(Me.LoginCount, 8, 0)
                            .LoginError = QSSHPNET.VarToHPUnsignedNum(Me.LoginError, 8, 0)
                            ' The salt and the two keys each get 16 characters here and 8 in the
                            ' other layout. Values longer than 8 therefore fit only the QDBI
                            ' slots.
                            If Me.PasswordSalt IsNot Nothing Then .PasswordSalt = QSSHPNET.VBStrToHPStr(Me.PasswordSalt.PadRight(16), 16) Else .PasswordSalt = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            If Me.PasswordKey1 IsNot Nothing Then .PasswordKey1 = QSSHPNET.VBStrToHPStr(Me.PasswordKey1.PadRight(16), 16) Else .PasswordKey1 = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            If Me.PasswordKey2 IsNot Nothing Then .PasswordKey2 = QSSHPNET.VBStrToHPStr(Me.PasswordKey2.PadRight(16), 16) Else .PasswordKey2 = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            ' EmpNo is converted with a precision of 6, and it is the one numeric
                            ' field that uses VarToHPUnsignedNum in both branches.
                            .EmpNo = QSSHPNET.VarToHPUnsignedNum(Me.EmpNo, 6, 0)
                            If Me.Rfu1 IsNot Nothing Then .Rfu1 = QSSHPNET.VBStrToHPStr(Me.Rfu1.PadRight(10), 10) Else .Rfu1 = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            If Me.UserDescription IsNot Nothing Then .UserDescription = QSSHPNET.VBStrToHPStr(Me.UserDescription.PadRight(60), 60) Else .UserDescription = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            If Me.Email IsNot Nothing Then .Email = QSSHPNET.VBStrToHPStr(Me.Email.PadRight(80), 80) Else .Email = QSSHPNET.VBStrToHPStr(Space(80), 80)
                            If Me.JobDescription IsNot Nothing Then .JobDescription = QSSHPNET.VBStrToHPStr(Me.JobDescription.PadRight(60), 60) Else .JobDescription = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            If Me.Phone IsNot Nothing Then .Phone = QSSHPNET.VBStrToHPStr(Me.Phone.PadRight(20), 20) Else .Phone = QSSHPNET.VBStrToHPStr(Space(20), 20)
                            ' Once every member is set, the buffer produces the final fixed-width
                            ' text, and that text becomes the method's result.
                            lcString = sQDBIInt.AsString()
                        End With

                    Catch ex As Exception
                        ' A modal message box shows the error text before the exception is raised,
                        ' so the call does not return or throw until someone dismisses it. Code
                        ' that runs without a user will stop here.
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The new exception carries the original message and stack trace only as
                        ' text inside its own message, not as an InnerException. Handlers further
                        ' up see an ApplicationException whatever the original exception type was.
                        Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                ' Every format name other than "QDBI" ends up here, so this branch is also the
                ' fallback for unexpected or misspelt names.
                Case Else
                    Try
                        ' The members assigned below belong to sHPInt, a different buffer from the
                        ' one the QDBI branch fills. Its string is built from its own field list
                        ' and widths.
                        With sHPInt
                            If Me.UserId IsNot Nothing Then .UserId = QSSHPNET.VBStrToHPStr(Me.UserId.PadRight(30), 30) Else .UserId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            ' UsUserUser is only 8 wide in this layout. A value that used more
                            ' than 8 of its 32 QDBI characters is wider than this slot.
                            If Me.UsUserUser IsNot Nothing Then .UsUserUser = QSSHPNET.VBStrToHPStr(Me.UsUserUser.PadRight(8), 8) Else .UsUserUser = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' UsUserAcct is written only in this branch. The QDBI layout has no
                            ' slot for it, so its value has no effect on QDBI output.
                            If Me.UsUserAcct IsNot Nothing Then .UsUserAcct = QSSHPNET.VBStrToHPStr(Me.UsUserAcct.PadRight(8), 8) Else .UsUserAcct = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' The password gets 30 characters here, half its QDBI width.
                            If Me.Password IsNot Nothing Then .Password = QSSHPNET.VBStrToHPStr(Me.Password.PadRight(30), 30) Else .Password = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If Me.ServerId IsNot Nothing Then .ServerId = QSSHPNET.VBStrToHPStr(Me.ServerId.PadRight(30), 30) Else .ServerId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            ' AuditId has 4 characters in this layout, compared with 8 in QDBI.
                            If Me.AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(4), 4) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' Dates in this layout go through VBDateToCOMP, unlike the
                            ' unsigned-number encoding used in the QDBI branch.
                            .AuditDate = QSSHPNET.VBDateToCOMP(Me.AuditDate)
                            ' Times and counters here use VarToCOMP with the same precision of 8
                            ' and scale of 0 that the QDBI branch passes to its converter.
                            .AuditTime = QSSHPNET.VarToCOMP(Me.AuditTime, 8, 0)
                            If Me.EnabledFlag IsNot Nothing Then .EnabledFlag = QSSHPNET.VBStrToHPStr(Me.EnabledFlag.PadRight(1), 1) Else .EnabledFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.LockedFlag IsNot Nothing Then .LockedFlag = QSSHPNET.VBStrToHPStr(Me.LockedFlag.PadRight(1), 1) Else .LockedFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.AccessFlag IsNot Nothing Then .AccessFlag = QSSHPNET.VBStrToHPStr(Me.AccessFlag.PadRight(1), 1) Else .AccessFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.EncryptFlag IsNot Nothing Then .EncryptFlag = QSSHPNET.VBStrToHPStr(Me.EncryptFlag.PadRight(1), 1) Else .EncryptFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Me.Pic IsNot Nothing Then .Pic = QSSHPNET.VBStrToHPStr(Me.Pic.PadRight(16), 16) Else .Pic = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            If Me.CtlParms IsNot Nothing Then .CtlParms = QSSHPNET.VBStrToHPStr(Me.CtlParms.PadRight(80), 80) Else .CtlParms = QSSHPNET.VBStrToHPStr(Space(80), 80)
                            If Me.CtlParmsRfu IsNot Nothing Then .CtlParmsRfu = QSSHPNET.VBStrToHPStr(Me.CtlParmsRfu.PadRight(80), 80) Else .CtlParmsRfu = QSSHPNET.VBStrToHPStr(Space(80), 80)
                            If Me.PrintDirectory IsNot Nothing Then .PrintDirectory = QSSHPNET.VBStrToHPStr(Me.PrintDirectory.PadRight(60), 60) Else .PrintDirectory = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            .LastPassChgDate = QSSHPNET.VBDateToCOMP(Me.LastPassChgDate)
                            .NextPassChgDate = QSSHPNET.VBDateToCOMP(Me.NextPassChgDate)
                            .LastLoginDate = QSSHPNET.VBDateToCOMP(Me.LastLoginDate)
                            .LastLoginTime = QSSHPNET.VarToCOMP(Me.LastLoginTime, 8, 0)
                            .StartLoginDate = QSSHPNET.VBDateToCOMP(Me.StartLoginDate)
                            .StartLoginTime = QSSHPNET.VarToCOMP(Me.StartLoginTime, 8, 0)
                            .EndLoginDate = QSSHPNET.VBDateToCOMP(Me.EndLoginDate)
                            .EndLoginTime = QSSHPNET.VarToCOMP(Me.EndLoginTime, 8, 0)
                            ' This layout has the same ten-element requirement on AllowedDi,
                            ' AllowedYr and AllowedSite, and the same mapping from index 0 to
                            ' member _1, as the QDBI branch.
                            If Me.AllowedDi(0) IsNot Nothing Then .AllowedDi_1 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(0).PadRight(4), 4) Else .AllowedDi_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(1) IsNot Nothing Then .AllowedDi_2 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(1).PadRight(4), 4) Else .AllowedDi_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(2) IsNot Nothing Then .AllowedDi_3 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(2).PadRight(4), 4) Else .AllowedDi_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(3) IsNot Nothing Then .AllowedDi_4 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(3).PadRight(4), 4) Else .AllowedDi_4 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(4) IsNot Nothing Then .AllowedDi_5 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(4).PadRight(4), 4) Else .AllowedDi_5 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(5) IsNot Nothing Then .AllowedDi_6 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(5).PadRight(4), 4) Else .AllowedDi_6 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(6) IsNot Nothing Then .AllowedDi_7 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(6).PadRight(4), 4) Else .AllowedDi_7 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(7) IsNot Nothing Then .AllowedDi_8 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(7).PadRight(4), 4) Else .AllowedDi_8 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(8) IsNot Nothing Then .AllowedDi_9 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(8).PadRight(4), 4) Else .AllowedDi_9 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedDi(9) IsNot Nothing Then .AllowedDi_10 = QSSHPNET.VBStrToHPStr(Me.AllowedDi(9).PadRight(4), 4) Else .AllowedDi_10 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(0) IsNot Nothing Then .AllowedYr_1 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(0).PadRight(4), 4) Else .AllowedYr_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(1) IsNot Nothing Then .AllowedYr_2 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(1).PadRight(4), 4) Else .AllowedYr_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(2) IsNot Nothing Then .AllowedYr_3 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(2).PadRight(4), 4) Else .AllowedYr_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(3) IsNot Nothing Then .AllowedYr_4 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(3).PadRight(4), 4) Else .AllowedYr_4 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(4) IsNot Nothing Then .AllowedYr_5 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(4).PadRight(4), 4) Else .AllowedYr_5 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(5) IsNot Nothing Then .AllowedYr_6 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(5).PadRight(4), 4) Else .AllowedYr_6 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(6) IsNot Nothing Then .AllowedYr_7 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(6).PadRight(4), 4) Else .AllowedYr_7 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(7) IsNot Nothing Then .AllowedYr_8 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(7).PadRight(4), 4) Else .AllowedYr_8 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(8) IsNot Nothing Then .AllowedYr_9 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(8).PadRight(4), 4) Else .AllowedYr_9 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedYr(9) IsNot Nothing Then .AllowedYr_10 = QSSHPNET.VBStrToHPStr(Me.AllowedYr(9).PadRight(4), 4) Else .AllowedYr_10 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(0) IsNot Nothing Then .AllowedSite_1 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(0).PadRight(4), 4) Else .AllowedSite_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(1) IsNot Nothing Then .AllowedSite_2 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(1).PadRight(4), 4) Else .AllowedSite_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(2) IsNot Nothing Then .AllowedSite_3 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(2).PadRight(4), 4) Else .AllowedSite_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(3) IsNot Nothing Then .AllowedSite_4 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(3).PadRight(4), 4) Else .AllowedSite_4 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(4) IsNot Nothing Then .AllowedSite_5 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(4).PadRight(4), 4) Else .AllowedSite_5 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(5) IsNot Nothing Then .AllowedSite_6 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(5).PadRight(4), 4) Else .AllowedSite_6 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(6) IsNot Nothing Then .AllowedSite_7 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(6).PadRight(4), 4) Else .AllowedSite_7 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(7) IsNot Nothing Then .AllowedSite_8 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(7).PadRight(4), 4) Else .AllowedSite_8 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(8) IsNot Nothing Then .AllowedSite_9 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(8).PadRight(4), 4) Else .AllowedSite_9 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Me.AllowedSite(9) IsNot Nothing Then .AllowedSite_10 = QSSHPNET.VBStrToHPStr(Me.AllowedSite(9).PadRight(4), 4) Else .AllowedSite_10 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' The login counters switch to VarToCOMP here, matching the other
                            ' numeric fields of this layout.
                            .LoginCount = QSSHPNET.VarToCOMP(Me.LoginCount, 8, 0)
                            .LoginError = QSSHPNET.VarToCOMP(Me.LoginError, 8, 0)
                            ' The salt and both keys are 8 characters wide in this layout.
                            If Me.PasswordSalt IsNot Nothing Then .PasswordSalt = QSSHPNET.VBStrToHPStr(Me.PasswordSalt.PadRight(8), 8) Else .PasswordSalt = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Me.PasswordKey1 IsNot Nothing Then .PasswordKey1 = QSSHPNET.VBStrToHPStr(Me.PasswordKey1.PadRight(8), 8) Else .PasswordKey1 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Me.PasswordKey2 IsNot Nothing Then .PasswordKey2 = QSSHPNET.VBStrToHPStr(Me.PasswordKey2.PadRight(8), 8) Else .PasswordKey2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' This line keeps VarToHPUnsignedNum with a precision of 6 even though
                            ' the other numeric fields in this branch use COMP. EmpNo is therefore
                            ' encoded the same way in both layouts.
                            .EmpNo = QSSHPNET.VarToHPUnsignedNum(Me.EmpNo, 6, 0)
                            ' The remaining text fields, Rfu1, UserDescription, Email,
                            ' JobDescription and Phone, have the same widths in both layouts: 10,
                            ' 60, 80, 60 and 20.
                            If Me.Rfu1 IsNot Nothing Then .Rfu1 = QSSHPNET.VBStrToHPStr(Me.Rfu1.PadRight(10), 10) Else .Rfu1 = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            If Me.UserDescription IsNot Nothing Then .UserDescription = QSSHPNET.VBStrToHPStr(Me.UserDescription.PadRight(60), 60) Else .UserDescription = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            If Me.Email IsNot Nothing Then .Email = QSSHPNET.VBStrToHPStr(Me.Email.PadRight(80), 80) Else .Email = QSSHPNET.VBStrToHPStr(Space(80), 80)
                            If Me.JobDescription IsNot Nothing Then .JobDescription = QSSHPNET.VBStrToHPStr(Me.JobDescription.PadRight(60), 60) Else .JobDescription = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            If Me.Phone IsNot Nothing Then .Phone = QSSHPNET.VBStrToHPStr(Me.Phone.PadRight(20), 20) Else .Phone = QSSHPNET.VBStrToHPStr(Space(20), 20)
                            ' The fixed-width string comes from this buffer's own AsString, just
                            ' as the QDBI branch does with sQDBIInt.
                            lcString = sHPInt.AsString()
                        End With

                    Catch ex As Exception
                        ' This handler is the same as the QDBI one: it blocks on a message box and
                        ' then rethrows with identical text. The message does not say which layout
                        ' was being built.
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

            End Select

            ' Only reached after one of the two branches has assigned lcString without throwing.
            Return lcString
        End Function

    End Structure

End Class
