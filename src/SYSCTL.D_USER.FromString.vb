' Builds a D_USER from a client string by first parsing it into one of two intermediate layouts,
' picked by the format name, then converting each field into the structure's own types. A QDBI
' format fills sQDBIInt, and any other format fills sHPInt. Both are assigned on the instance
' FromString is called on, while the result is a separate new D_USER. The two interface methods
' route IMasterfileRetriever calls to AsString and FromString. Any failure is shown in a message
' box and then rethrown as an ApplicationException, so callers still see the error.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices

Partial Public Class SYSCTL

    Partial Public Structure D_USER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        '   Function to convert from a client calling string to the structure

        Public Function FromString(str As String, DataFormatString As String) As SYSCTL.D_USER
            ' Every parse and conversion below is inside this block, so a bad field in either
            ' layout ends in the same report-and-rethrow path rather than returning a half-filled
            ' structure.
            Try

                ' The result starts from the Nothing-argument constructor, and each branch
                ' overwrites only the fields its layout carries. Fields a branch never touches
                ' keep their constructed values. For example, UsUserAcct is set only in the
                ' non-QDBI branch. The AllowedDi, AllowedYr and AllowedSite assignments index
                ' slots 0 through 9, so those arrays must already hold at least ten elements or an
                ' IndexOutOfRangeException reaches the Catch.
                Dim RetVal As New SYSCTL.D_USER(Nothing)

                ' Upper-casing and trimming make the match ignore case and surrounding spaces, so
                ' " qdbi " selects the QDBI branch. Any other name falls through to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed QDBI record is kept in sQDBIInt on this instance, and every
                        ' RetVal field below reads from it. In this branch, dates and numbers go
                        ' through the HPUnsignedNum converters, where the other branch mostly uses
                        ' COMP converters.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' From QDBI Structure

                        RetVal.UserId = HPStrToVBStr(sQDBIInt.UserId)

                        ' The QDBI layout has no UsUserAcct field, so RetVal.UsUserAcct keeps its
                        ' constructed value here.
                        RetVal.UsUserUser = HPStrToVBStr(sQDBIInt.UsUserUser)

                        RetVal.Password = HPStrToVBStr(sQDBIInt.Password)

                        RetVal.ServerId = HPStrToVBStr(sQDBIInt.ServerId)

                        RetVal.AuditId = HPStrToVBStr(sQDBIInt.AuditId)

                        ' Date fields use HPUnsignedNumToVBDate and time fields use
                        ' HPUnsignedNumToVar, each with a second argument of 0. The same pairing
                        ' repeats for the password-change and login date and time fields.
                        RetVal.AuditDate = HPUnsignedNumToVBDate(sQDBIInt.AuditDate)

                        RetVal.AuditTime = HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)

                        RetVal.EnabledFlag = HPStrToVBStr(sQDBIInt.EnabledFlag)

                        RetVal.LockedFlag = HPStrToVBStr(sQDBIInt.LockedFlag)

                        RetVal.AccessFlag = HPStrToVBStr(sQDBIInt.AccessFlag)

                        RetVal.EncryptFlag = HPStrToVBStr(sQDBIInt.EncryptFlag)

                        RetVal.Pic = HPStrToVBStr(sQDBIInt.Pic)

                        RetVal.CtlParms = HPStrToVBStr(sQDBIInt.CtlParms)

                        RetVal.CtlParmsRfu = HPStrToVBStr(sQDBIInt.CtlParmsRfu)

                        RetVal.PrintDirectory = HPStrToVBStr(sQDBIInt.PrintDirectory)

                        RetVal.LastPassChgDate = HPUnsignedNumToVBDate(sQDBIInt.LastPassChgDate)

                        RetVal.NextPassChgDate = HPUnsignedNumToVBDate(sQDBIInt.NextPassChgDate)

                        RetVal.LastLoginDate = HPUnsignedNumToVBDate(sQDBIInt.LastLoginDate)

                        RetVal.LastLoginTime = HPUnsignedNumToVar(sQDBIInt.LastLoginTime, 0)

                        RetVal.StartLoginDate = HPUnsignedNumToVBDate(sQDBIInt.StartLoginDate)

                        RetVal.StartLoginTime = HPUnsignedNumToVar(sQDBIInt.StartLoginTime, 0)

                        RetVal.EndLoginDate = HPUnsignedNumToVBDate(sQDBIInt.EndLoginDate)

                        RetVal.EndLoginTime = HPUnsignedNumToVar(sQDBIInt.EndLoginTime, 0)

                        ' The source fields are numbered from 1 and the target array from 0.
                        ' AllowedDi_1 lands in slot 0 and AllowedDi_10 in slot 9, and AllowedYr
                        ' and AllowedSite follow the same shift.
                        RetVal.AllowedDi(0) = HPStrToVBStr(sQDBIInt.AllowedDi_1)

                        RetVal.AllowedDi(1) = HPStrToVBStr(sQDBIInt.AllowedDi_2)

                        RetVal.AllowedDi(2) = HPStrToVBStr(sQDBIInt.AllowedDi_3)

                        RetVal.AllowedDi(3) = HPStrToVBStr(sQDBIInt.AllowedDi_4)

                        RetVal.AllowedDi(4) = HPStrToVBStr(sQDBIInt.AllowedDi_5)

                        RetVal.AllowedDi(5) = HPStrToVBStr(sQDBIInt.AllowedDi_6)

                        RetVal.AllowedDi(6) = HPStrToVBStr(sQDBIInt.AllowedDi_7)

                        RetVal.AllowedDi(7) = HPStrToVBStr(sQDBIInt.AllowedDi_8)

                        RetVal.AllowedDi(8) = HPStrToVBStr(sQDBIInt.AllowedDi_9)

                        RetVal.AllowedDi(9) = HPStrToVBStr(sQDBIInt.AllowedDi_10)

                        RetVal.AllowedYr(0) = HPStrToVBStr(sQDBIInt.AllowedYr_1)

                        RetVal.AllowedYr(1) = HPStrToVBStr(sQDBIInt.AllowedYr_2)

                        RetVal.AllowedYr(2) = HPStrToVBStr(sQDBIInt.AllowedYr_3)

                        RetVal.AllowedYr(3) = HPStrToVBStr(sQDBIInt.AllowedYr_4)

                        RetVal.AllowedYr(4) = HPStrToVBStr(sQDBIInt.AllowedYr_5)

                        RetVal.AllowedYr(5) = HPStrToVBStr(sQDBIInt.AllowedYr_6)

                        RetVal.AllowedYr(6) = HPStrToVBStr(sQDBIInt.AllowedYr_7)

                        RetVal.AllowedYr(7) = HPStrToVBStr(sQDBIInt.AllowedYr_8)

                        RetVal.AllowedYr(8) = HPStrToVBStr(sQDBIInt.AllowedYr_9)

                        RetVal.AllowedYr(9) = HPStrToVBStr(sQDBIInt.AllowedYr_10)

                        RetVal.AllowedSite(0) = HPStrToVBStr(sQDBIInt.AllowedSite_1)

                        RetVal.AllowedSite(1) = HPStrToVBStr(sQDBIInt.AllowedSite_2)

                        RetVal.AllowedSite(2) = HPStrToVBStr(sQDBIInt.AllowedSite_3)

                        RetVal.AllowedSite(3) = HPStrToVBStr(sQDBIInt.AllowedSite_4)

                        RetVal.AllowedSite(4) = HPStrToVBStr(sQDBIInt.AllowedSite_5)

                        RetVal.AllowedSite(5) = HPStrToVBStr(sQDBIInt.AllowedSite_6)

                        RetVal.AllowedSite(6) = HPStrToVBStr(sQDBIInt.AllowedSite_7)

                        RetVal.AllowedSite(7) = HPStrToVBStr(sQDBIInt.AllowedSite_8)

                        RetVal.AllowedSite(8) = HPStrToVBStr(sQDBIInt.AllowedSite_9)

                        RetVal.AllowedSite(9) = HPStrToVBStr(sQDBIInt.AllowedSite_10)

                        ' LoginCount and LoginError are read as unsigned numbers in this layout,
                        ' matching the other numeric fields of the QDBI branch.
                        RetVal.LoginCount = HPUnsignedNumToVar(sQDBIInt.LoginCount, 0)

                        RetVal.LoginError = HPUnsignedNumToVar(sQDBIInt.LoginError, 0)

                        RetVal.PasswordSalt = HPStrToVBStr(sQDBIInt.PasswordSalt)

                        RetVal.PasswordKey1 = HPStrToVBStr(sQDBIInt.PasswordKey1)

                        RetVal.PasswordKey2 = HPStrToVBStr(sQDBIInt.PasswordKey2)

                        ' EmpNo uses HPUnsignedNumToVar here and also in the other branch, which
                        ' makes it the one numeric field read the same way in both layouts.
                        RetVal.EmpNo = HPUnsignedNumToVar(sQDBIInt.EmpNo, 0)

                        RetVal.Rfu1 = HPStrToVBStr(sQDBIInt.Rfu1)

                        RetVal.UserDescription = HPStrToVBStr(sQDBIInt.UserDescription)

                        RetVal.Email = HPStrToVBStr(sQDBIInt.Email)

                        RetVal.JobDescription = HPStrToVBStr(sQDBIInt.JobDescription)

                        RetVal.Phone = HPStrToVBStr(sQDBIInt.Phone)

                    ' Every format name other than QDBI, including unknown ones, is parsed with
                    ' the sHPInt layout. A wrong name therefore gives a parse of the wrong shape,
                    ' not an error from the Select.
                    Case Else
                        ' The parsed record replaces sHPInt on this instance, and the rest of this
                        ' branch copies from it.
                        sHPInt = sHPInt.FromString(str)

                        RetVal.UserId = HPStrToVBStr(sHPInt.UserId)

                        RetVal.UsUserUser = HPStrToVBStr(sHPInt.UsUserUser)

                        ' Only this layout supplies UsUserAcct, so it is the one field this branch
                        ' sets that the QDBI branch leaves alone.
                        RetVal.UsUserAcct = HPStrToVBStr(sHPInt.UsUserAcct)

                        RetVal.Password = HPStrToVBStr(sHPInt.Password)

                        RetVal.ServerId = HPStrToVBStr(sHPInt.ServerId)

                        RetVal.AuditId = HPStrToVBStr(sHPInt.AuditId)

                        ' In this layout, dates go through COMPToVBDate and times through
                        ' COMPToVar with 0, where QDBI uses the unsigned-number converters for the
                        ' same fields.
                        RetVal.AuditDate = COMPToVBDate(sHPInt.AuditDate)

                        RetVal.AuditTime = COMPToVar(sHPInt.AuditTime, 0)

                        RetVal.EnabledFlag = HPStrToVBStr(sHPInt.EnabledFlag)

                        RetVal.LockedFlag = HPStrToVBStr(sHPInt.LockedFlag)

                        RetVal.AccessFlag = HPStrToVBStr(sHPInt.AccessFlag)

                        RetVal.EncryptFlag = HPStrToVBStr(sHPInt.EncryptFlag)

                        RetVal.Pic = HPStrToVBStr(sHPInt.Pic)

                        RetVal.CtlParms = HPStrToVBStr(sHPInt.CtlParms)

                        RetVal.CtlParmsRfu = HPStrToVBStr(sHPInt.CtlParmsRfu)

                        RetVal.PrintDirectory = HPStrToVBStr(sHPInt.PrintDirectory)

                        RetVal.LastPassChgDate = COMPToVBDate(sHPInt.LastPassChgDate)

                        RetVal.NextPassChgDate = COMPToVBDate(sHPInt.NextPassChgDate)

                        RetVal.LastLoginDate = COMPToVBDate(sHPInt.LastLoginDate)

                        RetVal.LastLoginTime = COMPToVar(sHPInt.LastLoginTime, 0)

                        RetVal.StartLoginDate = COMPToVBDate(sHPInt.StartLoginDate)

                        RetVal.StartLoginTime = COMPToVar(sHPInt.StartLoginTime, 0)

                        RetVal.EndLoginDate = COMPToVBDate(sHPInt.EndLoginDate)

                        RetVal.EndLoginTime = COMPToVar(sHPInt.EndLoginTime, 0)

                        ' Same one-based to zero-based shift as the QDBI branch: AllowedDi_1 goes
                        ' to index 0 through AllowedDi_10 at index 9, then the same for AllowedYr
                        ' and AllowedSite.
                        RetVal.AllowedDi(0) = HPStrToVBStr(sHPInt.AllowedDi_1)

                        RetVal.AllowedDi(1) = HPStrToVBStr(sHPInt.AllowedDi_2)

                        RetVal.AllowedDi(2) = HPStrToVBStr(sHPInt.AllowedDi_3)

                        RetVal.AllowedDi(3) = HPStrToVBStr(sHPInt.AllowedDi_4)

                        RetVal.AllowedDi(4) = HPStrToVBStr(sHPInt.AllowedDi_5)

                        RetVal.AllowedDi(5) = HPStrToVBStr(sHPInt.AllowedDi_6)

                        RetVal.AllowedDi(6) = HPStrToVBStr(sHPInt.AllowedDi_7)

                        RetVal.AllowedDi(7) = HPStrToVBStr(sHPInt.AllowedDi_8)

                        RetVal.AllowedDi(8) = HPStrToVBStr(sHPInt.AllowedDi_9)

                        RetVal.AllowedDi(9) = HPStrToVBStr(sHPInt.AllowedDi_10)

                        RetVal.AllowedYr(0) = HPStrToVBStr(sHPInt.AllowedYr_1)

                        RetVal.AllowedYr(1) = HPStrToVBStr(sHPInt.AllowedYr_2)

                        RetVal.AllowedYr(2) = HPStrToVBStr(sHPInt.AllowedYr_3)

                        RetVal.AllowedYr(3) = HPStrToVBStr(sHPInt.AllowedYr_4)

                        RetVal.AllowedYr(4) = HPStrToVBStr(sHPInt.AllowedYr_5)

                        RetVal.AllowedYr(5) = HPStrToVBStr(sHPInt.AllowedYr_6)

                        RetVal.AllowedYr(6) = HPStrToVBStr(sHPInt.AllowedYr_7)

                        RetVal.AllowedYr(7) = HPStrToVBStr(sHPInt.AllowedYr_8)

                        RetVal.AllowedYr(8) = HPStrToVBStr(sHPInt.AllowedYr_9)

                        RetVal.AllowedYr(9) = HPStrToVBStr(sHPInt.AllowedYr_10)

                        RetVal.AllowedSite(0) = HPStrToVBStr(sHPInt.AllowedSite_1)

                        RetVal.AllowedSite(1) = HPStrToVBStr(sHPInt.AllowedSite_2)

                        RetVal.AllowedSite(2) = HPStrToVBStr(sHPInt.AllowedSite_3)

                        RetVal.AllowedSite(3) = HPStrToVBStr(sHPInt.AllowedSite_4)

                        RetVal.AllowedSite(4) = HPStrToVBStr(sHPInt.AllowedSite_5)

                        RetVal.AllowedSite(5) = HPStrToVBStr(sHPInt.AllowedSite_6)

                        RetVal.AllowedSite(6) = HPStrToVBStr(sHPInt.AllowedSite_7)

                        RetVal.AllowedSite(7) = HPStrToVBStr(sHPInt.AllowedSite_8)

                        RetVal.AllowedSite(8) = HPStrToVBStr(sHPInt.AllowedSite_9)

                        RetVal.AllowedSite(9) = HPStrToVBStr(sHPInt.AllowedSite_10)

                        ' Login counters are COMP values in this layout, unlike EmpNo two fields
                        ' later, which is read with the unsigned-number converter.
                        RetVal.LoginCount = COMPToVar(sHPInt.LoginCount, 0)

                        RetVal.LoginError = COMPToVar(sHPInt.LoginError, 0)

                        RetVal.PasswordSalt = HPStrToVBStr(sHPInt.PasswordSalt)

                        RetVal.PasswordKey1 = HPStrToVBStr(sHPInt.PasswordKey1)

                        RetVal.PasswordKey2 = HPStrToVBStr(sHPInt.PasswordKey2)

                        RetVal.EmpNo = HPUnsignedNumToVar(sHPInt.EmpNo, 0)

                        RetVal.Rfu1 = HPStrToVBStr(sHPInt.Rfu1)

                        RetVal.UserDescription = HPStrToVBStr(sHPInt.UserDescription)

                        RetVal.Email = HPStrToVBStr(sHPInt.Email)

                        RetVal.JobDescription = HPStrToVBStr(sHPInt.JobDescription)

                        RetVal.Phone = HPStrToVBStr(sHPInt.Phone)

                End Select

                ' The new structure is returned by value, so later changes to it do not affect
                ' this instance. Only sQDBIInt or sHPInt on this instance were changed by the
                ' call.
                Return RetVal

            Catch ex As System.Exception
                ' MsgBox shows a modal dialog and waits for it to be dismissed before the rethrow,
                ' so a caller with no user to click it stays blocked at this point.
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_USER." &
                               "  message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
                ' The new exception carries the original message and stack trace only as text,
                ' with no inner exception attached. Callers catching it see an
                ' ApplicationException, not the original exception type.
                Throw New ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_USER." &
                               "  message>" & ex.Message.ToString &
                               "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        '   Interface Functions

        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' The obj argument is ignored, so the string always comes from the instance this
            ' method is called on, serialized by AsString in the requested format.
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Goes through FromString, so it shares its format matching, its update of this instance's
        ''' sQDBIInt or sHPInt, and its error handling.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' The returned D_USER is boxed to the interface type, so the caller gets a copy
            ' separate from this instance.
            Return FromString(str, DataFormatString)
        End Function
    End Structure

End Class
