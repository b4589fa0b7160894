Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetShared

Partial Public Class SYSCTL

    Partial Public Structure D_OP_PROFILE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds one fixed-width record text from the profile fields in either the QDBI or the HP
        ''' layout. It copies each field into that layout's value and returns the text from that
        ''' value's own AsString. Both branches write the same fields in the same order. Only the
        ''' audit id width and the encoders for the audit date and time differ, so a change to one
        ''' branch usually needs the same change in the other.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' Matching ignores case and surrounding spaces, so " qdbi " selects the QDBI layout.
            ' Every other value, including an empty one, gets the HP layout.
            Select Case Trim(UCase(DataFormatString))
                ' Only the exact text QDBI, once trimmed and upper-cased, reaches this branch.
                ' Values such as "QDB" or "QDBI2" fall through to Case Else.
                Case "QDBI"

                    ' Any exception raised while filling the fields or reading the text lands in
                    ' the Catch below. That Catch always throws, so this branch never returns a
                    ' partly built string.
                    Try
                        ' The fields are set on sQDBIInt itself and read back through
                        ' sQDBIInt.AsString after End With. Every field this block sets is written
                        ' again on each successful pass, so no flag or name carries over from an
                        ' earlier record.
                        With sQDBIInt
                            ' PadRight only lengthens a value. "ABC" becomes "ABC" plus 27 spaces,
                            ' but a value over 30 characters reaches VBStrToHPStr at full length.
                            ' Nothing becomes 30 spaces.
                            If OppUserId IsNot Nothing Then .OppUserId = VBStrToHPStr(OppUserId.PadRight(30), 30) Else .OppUserId = VBStrToHPStr(Space(30), 30)
                            ' The profile name follows the same rules as the user id: 30 wide,
                            ' padded but not cut by PadRight, and blank-filled when Nothing.
                            If OppProfileName IsNot Nothing Then .OppProfileName = VBStrToHPStr(OppProfileName.PadRight(30), 30) Else .OppProfileName = VBStrToHPStr(Space(30), 30)
                            ' The audit id is 8 wide here and 4 wide in the HP layout.
                            If OppAuditId IsNot Nothing Then .OppAuditId = VBStrToHPStr(OppAuditId.PadRight(8), 8) Else .OppAuditId = VBStrToHPStr(Space(8), 8)
                            ' The date and time are value types, so unset ones arrive as
                            ' Date.MinValue and 0, not as blanks. Only the string fields get blank
                            ' fill.
                            .OppAuditDate = VBDateToHPUnsignedNum(OppAuditDate)
                            ' The time is written as 8 digits with no decimals.
                            .OppAuditTime = VarToHPUnsignedNum(OppAuditTime, 8, 0)
                            ' Array element n goes to OppMiscFlag_(n+1). Nothing and an empty
                            ' string both give a single space.
                            If OppMiscFlag(0) IsNot Nothing Then .OppMiscFlag_1 = VBStrToHPStr(OppMiscFlag(0).PadRight(1), 1) Else .OppMiscFlag_1 = VBStrToHPStr(Space(1), 1)
                            ' The flags are read by index with no length check. If OppMiscFlag is
                            ' Nothing, the read of element 0 throws a NullReferenceException. If
                            ' the array has fewer than twenty slots, the first missing index
                            ' throws an IndexOutOfRangeException. Either way the Catch turns it
                            ' into an ApplicationException.
                            If OppMiscFlag(1) IsNot Nothing Then .OppMiscFlag_2 = VBStrToHPStr(OppMiscFlag(1).PadRight(1), 1) Else .OppMiscFlag_2 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(2) IsNot Nothing Then .OppMiscFlag_3 = VBStrToHPStr(OppMiscFlag(2).PadRight(1), 1) Else .OppMiscFlag_3 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(3) IsNot Nothing Then .OppMiscFlag_4 = VBStrToHPStr(OppMiscFlag(3).PadRight(1), 1) Else .OppMiscFlag_4 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(4) IsNot Nothing Then .OppMiscFlag_5 = VBStrToHPStr(OppMiscFlag(4).PadRight(1), 1) Else .OppMiscFlag_5 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(5) IsNot Nothing Then .OppMiscFlag_6 = VBStrToHPStr(OppMiscFlag(5).PadRight(1), 1) Else .OppMiscFlag_6 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(6) IsNot Nothing Then .OppMiscFlag_7 = VBStrToHPStr(OppMiscFlag(6).PadRight(1), 1) Else .OppMiscFlag_7 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(7) IsNot Nothing Then .OppMiscFlag_8 = VBStrToHPStr(OppMiscFlag(7).PadRight(1), 1) Else .OppMiscFlag_8 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(8) IsNot Nothing Then .OppMiscFlag_9 = VBStrToHPStr(OppMiscFlag(8).PadRight(1), 1) Else .OppMiscFlag_9 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(9) IsNot Nothing Then .OppMiscFlag_10 = VBStrToHPStr(OppMiscFlag(9).PadRight(1), 1) Else .OppMiscFlag_10 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(10) IsNot Nothing Then .OppMiscFlag_11 = VBStrToHPStr(OppMiscFlag(10).PadRight(1), 1) Else .OppMiscFlag_11 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(11) IsNot Nothing Then .OppMiscFlag_12 = VBStrToHPStr(OppMiscFlag(11).PadRight(1), 1) Else .OppMiscFlag_12 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(12) IsNot Nothing Then .OppMiscFlag_13 = VBStrToHPStr(OppMiscFlag(12).PadRight(1), 1) Else .OppMiscFlag_13 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(13) IsNot Nothing Then .OppMiscFlag_14 = VBStrToHPStr(OppMiscFlag(13).PadRight(1), 1) Else .OppMiscFlag_14 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(14) IsNot Nothing Then .OppMiscFlag_15 = VBStrToHPStr(OppMiscFlag(14).PadRight(1), 1) Else .OppMiscFlag_15 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(15) IsNot Nothing Then .OppMiscFlag_16 = VBStrToHPStr(OppMiscFlag(15).PadRight(1), 1) Else .OppMiscFlag_16 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(16) IsNot Nothing Then .OppMiscFlag_17 = VBStrToHPStr(OppMiscFlag(16).PadRight(1), 1) Else .OppMiscFlag_17 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(17) IsNot Nothing Then .OppMiscFlag_18 = VBStrToHPStr(OppMiscFlag(17).PadRight(1), 1) Else .OppMiscFlag_18 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(18) IsNot Nothing Then .OppMiscFlag_19 = VBStrToHPStr(OppMiscFlag(18).PadRight(1), 1) Else .OppMiscFlag_19 = VBStrToHPStr(Space(1), 1)
                            ' Index 19 is the last element read. Elements past it are ignored, so
                            ' an array longer than twenty slots is accepted without error.
                            If OppMiscFlag(19) IsNot Nothing Then .OppMiscFlag_20 = VBStrToHPStr(OppMiscFlag(19).PadRight(1), 1) Else .OppMiscFlag_20 = VBStrToHPStr(Space(1), 1)
                        End With
                        ' This read must stay after the With block. Moved above it, the method
                        ' would return whatever sQDBIInt held before this call's fields were
                        ' written.
                        AsString = sQDBIInt.AsString()

                    Catch ex As Exception
                        ' The message box waits for the user to close it before the exception is
                        ' raised. The new exception carries the original message and stack trace
                        ' as text only; the original is not attached as InnerException.
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        ' Whatever the original exception type was, the caller only ever receives
                        ' an ApplicationException. Code that catches NullReferenceException or
                        ' IndexOutOfRangeException around this call will not see those types.
                        Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try

                ' This branch takes the same steps as the QDBI one, but writes the date and time
                ' as COMP numbers and the audit id 4 wide.
                Case Else
                    ' This Try behaves like the QDBI one: any failure while filling sHPInt or
                    ' reading its text ends in the same message box and rethrow.
                    Try
                        ' sHPInt is written here and sQDBIInt is not, so a call in one layout
                        ' leaves the other layout's fields as they were.
                        With sHPInt
                            ' The user id is 30 wide in both layouts. A Nothing value gives 30
                            ' spaces, and a longer value is passed to VBStrToHPStr whole.
                            If OppUserId IsNot Nothing Then .OppUserId = VBStrToHPStr(OppUserId.PadRight(30), 30) Else .OppUserId = VBStrToHPStr(Space(30), 30)
                            ' The profile name is also 30 wide and is handled exactly as in the
                            ' QDBI branch.
                            If OppProfileName IsNot Nothing Then .OppProfileName = VBStrToHPStr(OppProfileName.PadRight(30), 30) Else .OppProfileName = VBStrToHPStr(Space(30), 30)
                            ' PadRight(4) does not cut a longer id. An 8-character id that fits
                            ' the QDBI layout still reaches VBStrToHPStr with all 8 characters.
                            If OppAuditId IsNot Nothing Then .OppAuditId = VBStrToHPStr(OppAuditId.PadRight(4), 4) Else .OppAuditId = VBStrToHPStr(Space(4), 4)
                            ' The same Date value that the QDBI branch gives to
                            ' VBDateToHPUnsignedNum goes to VBDateToCOMP here. An unset date is
                            ' therefore Date.MinValue in both layouts, but it is encoded by a
                            ' different function.
                            .OppAuditDate = VBDateToCOMP(OppAuditDate)
                            ' The 8 digits and 0 decimals match the QDBI branch's arguments. Only
                            ' the encoder changes, so a time such as 123045 is passed with the
                            ' same width and scale to VarToCOMP.
                            .OppAuditTime = VarToCOMP(OppAuditTime, 8, 0)
                            ' The flags map as in the QDBI branch: array element n goes to
                            ' OppMiscFlag_(n+1), so element 0 becomes OppMiscFlag_1. Nothing
                            ' becomes one space, and the same Nothing and short-array failures
                            ' apply.
                            If OppMiscFlag(0) IsNot Nothing Then .OppMiscFlag_1 = VBStrToHPStr(OppMiscFlag(0).PadRight(1), 1) Else .OppMiscFlag_1 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(1) IsNot Nothing Then .OppMiscFlag_2 = VBStrToHPStr(OppMiscFlag(1).PadRight(1), 1) Else .OppMiscFlag_2 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(2) IsNot Nothing Then .OppMiscFlag_3 = VBStrToHPStr(OppMiscFlag(2).PadRight(1), 1) Else .OppMiscFlag_3 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(3) IsNot Nothing Then .OppMiscFlag_4 = VBStrToHPStr(OppMiscFlag(3).PadRight(1), 1) Else .OppMiscFlag_4 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(4) IsNot Nothing Then .OppMiscFlag_5 = VBStrToHPStr(OppMiscFlag(4).PadRight(1), 1) Else .OppMiscFlag_5 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(5) IsNot Nothing Then .OppMiscFlag_6 = VBStrToHPStr(OppMiscFlag(5).PadRight(1), 1) Else .OppMiscFlag_6 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(6) IsNot Nothing Then .OppMiscFlag_7 = VBStrToHPStr(OppMiscFlag(6).PadRight(1), 1) Else .OppMiscFlag_7 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(7) IsNot Nothing Then .OppMiscFlag_8 = VBStrToHPStr(OppMiscFlag(7).PadRight(1), 1) Else .OppMiscFlag_8 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(8) IsNot Nothing Then .OppMiscFlag_9 = VBStrToHPStr(OppMiscFlag(8).PadRight(1), 1) Else .OppMiscFlag_9 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(9) IsNot Nothing Then .OppMiscFlag_10 = VBStrToHPStr(OppMiscFlag(9).PadRight(1), 1) Else .OppMiscFlag_10 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(10) IsNot Nothing Then .OppMiscFlag_11 = VBStrToHPStr(OppMiscFlag(10).PadRight(1), 1) Else .OppMiscFlag_11 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(11) IsNot Nothing Then .OppMiscFlag_12 = VBStrToHPStr(OppMiscFlag(11).PadRight(1), 1) Else .OppMiscFlag_12 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(12) IsNot Nothing Then .OppMiscFlag_13 = VBStrToHPStr(OppMiscFlag(12).PadRight(1), 1) Else .OppMiscFlag_13 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(13) IsNot Nothing Then .OppMiscFlag_14 = VBStrToHPStr(OppMiscFlag(13).PadRight(1), 1) Else .OppMiscFlag_14 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(14) IsNot Nothing Then .OppMiscFlag_15 = VBStrToHPStr(OppMiscFlag(14).PadRight(1), 1) Else .OppMiscFlag_15 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(15) IsNot Nothing Then .OppMiscFlag_16 = VBStrToHPStr(OppMiscFlag(15).PadRight(1), 1) Else .OppMiscFlag_16 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(16) IsNot Nothing Then .OppMiscFlag_17 = VBStrToHPStr(OppMiscFlag(16).PadRight(1), 1) Else .OppMiscFlag_17 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(17) IsNot Nothing Then .OppMiscFlag_18 = VBStrToHPStr(OppMiscFlag(17).PadRight(1), 1) Else .OppMiscFlag_18 = VBStrToHPStr(Space(1), 1)
                            If OppMiscFlag(18) IsNot Nothing Then .OppMiscFlag_19 = VBStrToHPStr(OppMiscFlag(18).PadRight(1), 1) Else .OppMiscFlag_19 = VBStrToHPStr(Space(1), 1)
                            ' This last flag reads index 19, the twentieth element. Any element
                            ' after it is not written to the HP layout.
                            If OppMiscFlag(19) IsNot Nothing Then .OppMiscFlag_20 = VBStrToHPStr(OppMiscFlag(19).PadRight(1), 1) Else .OppMiscFlag_20 = VBStrToHPStr(Space(1), 1)
                        End With
                        ' The read comes after all twenty flags and the five other fields have
                        ' been set on sHPInt.
                        AsString = sHPInt.AsString()

                    Catch ex As Exception
                        ' Reporting here matches the QDBI branch: the message box comes first,
                        ' then an ApplicationException that holds the text only.
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        ' The message text here is identical to the QDBI branch's, so the text
                        ' alone does not show which layout was being built when the failure
                        ' happened.
                        Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try

            End Select

        End Function

    End Structure
End Class
