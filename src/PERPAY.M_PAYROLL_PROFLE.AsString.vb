' Builds a fixed-width text image of one payroll profile record, in one of two layouts picked by
' the format name passed to AsString. The name "QDBI" fills the sQDBIInt member field by field,
' and any other name fills sHPInt. In both layouts each string field is right-padded to its width,
' or replaced by that many blanks when it is Nothing, and then goes through a QSSHPNET conversion
' call. The filled member's own AsString produces the returned text, so the widths passed here
' must agree with that member's layout. Option Strict Off lets numeric and date values reach these
' calls without explicit casts.
Option Strict Off
Option Explicit On

Imports System.Math
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
	
	
    Partial Structure M_PAYROLL_PROFLE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Callers holding an IMasterfileRetriever reach this method through the interface. The
        ''' result depends only on this structure's current field values, which are copied into the
        ''' chosen layout member on every call. An error in either branch is shown in a message box
        ''' and then rethrown as a new ApplicationException.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is trimmed and upper-cased before matching, so "qdbi" and " QDBI "
            ' both pick the first layout. Any other text, including an empty string, falls into
            ' Case Else and gets the second layout. A misspelt name therefore selects that layout
            ' silently rather than failing.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' Writes go into this structure's sQDBIInt member, and the AsString call
                        ' at the end reads the same member back.
                        With sQDBIInt
                            ' The Nothing check is needed because PadRight on Nothing would throw.
                            ' The Else path sends three blanks instead, so an empty field still
                            ' keeps its width.
                            If MppDiNo IsNot Nothing Then
                                ' In this layout the field is three characters wide and goes
                                ' through InflateString with "0" and False, unlike the
                                ' two-character VBStrToHPStr call in Case Else. PadRight only
                                ' lengthens: "7" becomes "7" plus two spaces. A value longer than
                                ' three characters reaches InflateString unshortened, so that
                                ' routine decides what happens to the excess.
                                .MppDiNo = QSSHPNET.InflateString(MppDiNo.PadRight(3), 3, "0", False).ToCharArray
                            Else
                                .MppDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                            End If

                            ' This is the pattern for every string field below: pad to the field
                            ' width, or use that many blanks when the value is Nothing. For
                            ' example, "ABC" becomes "ABC" plus five spaces, eight characters in
                            ' all, before VBStrToHPStr receives it with width 8.
                            If MppUser IsNot Nothing Then
                                .MppUser = QSSHPNET.VBStrToHPStr(MppUser.PadRight(8), 8).ToCharArray
                            Else
                                .MppUser = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If


                            ' Here the padded text goes to VarToHPUnsignedNum with the arguments 4
                            ' and 0, whereas Case Else stores this field with VBStrToHPStr. The
                            ' four blanks from the Else path also reach the numeric routine, so
                            ' that routine's handling of spaces decides the output.
                            If MppJbNo IsNot Nothing Then
                                .MppJbNo = QSSHPNET.VarToHPUnsignedNum(MppJbNo.PadRight(4), 4, 0).ToCharArray
                            Else
                                .MppJbNo = QSSHPNET.VarToHPUnsignedNum(Space(4), 4, 0).ToCharArray
                            End If


                            If MppPcNo IsNot Nothing Then
                                .MppPcNo = QSSHPNET.VBStrToHPStr(MppPcNo.PadRight(2), 2).ToCharArray
                            Else
                                .MppPcNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If


                            ' MppRetSystem is two characters wide and MppRetCoding eight, the same
                            ' in both layouts.
                            If MppRetSystem IsNot Nothing Then
                                .MppRetSystem = QSSHPNET.VBStrToHPStr(MppRetSystem.PadRight(2), 2).ToCharArray
                            Else
                                .MppRetSystem = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If


                            If MppRetCoding IsNot Nothing Then
                                .MppRetCoding = QSSHPNET.VBStrToHPStr(MppRetCoding.PadRight(8), 8).ToCharArray
                            Else
                                .MppRetCoding = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If

                            ' MppSui and MppFica have no Nothing check and are passed straight to
                            ' VarToHPUnsignedNum with the arguments 1 and 0. Any conversion of
                            ' their values happens implicitly at the call.
                            .MppSui = QSSHPNET.VarToHPUnsignedNum(MppSui, 1, 0).ToCharArray
                            .MppFica = QSSHPNET.VarToHPUnsignedNum(MppFica, 1, 0).ToCharArray

                            ' The pay schedule and profile fields are six characters wide each.
                            If MppPaySched IsNot Nothing Then
                                .MppPaySched = QSSHPNET.VBStrToHPStr(MppPaySched.PadRight(6), 6).ToCharArray
                            Else
                                .MppPaySched = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                            End If


                            If MppProfile IsNot Nothing Then
                                .MppProfile = QSSHPNET.VBStrToHPStr(MppProfile.PadRight(6), 6).ToCharArray
                            Else
                                .MppProfile = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                            End If


                            ' Indexes 0 and 1 of MppDeduction land in the _1 and _2 fields. The
                            ' array needs at least two elements, otherwise the index error goes to
                            ' the handler below. A Nothing array raises a NullReferenceException
                            ' that takes the same path.
                            .MppDeduction_1 = QSSHPNET.VarToHPUnsignedNum(MppDeduction(0), 4, 0).ToCharArray
                            .MppDeduction_2 = QSSHPNET.VarToHPUnsignedNum(MppDeduction(1), 4, 0).ToCharArray

                            ' In this layout the overtime rates use VarToQDBISignedNum with the
                            ' arguments 3 and 4. Case Else passes the same arguments to VarToCOMP3
                            ' instead, so the two layouts encode these values through different
                            ' routines.
                            .MppOtRate_1 = QSSHPNET.VarToQDBISignedNum(MppOtRate(0), 3, 4).ToCharArray
                            .MppOtRate_2 = QSSHPNET.VarToQDBISignedNum(MppOtRate(1), 3, 4).ToCharArray


                            ' The two pay default fields are one character wide. PadRight(1)
                            ' therefore changes only an empty string, which becomes a single
                            ' space.
                            If MppPayDefaultD IsNot Nothing Then
                                .MppPayDefaultD = QSSHPNET.VBStrToHPStr(MppPayDefaultD.PadRight(1), 1).ToCharArray
                            Else
                                .MppPayDefaultD = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If


                            If MppPayDefaultU IsNot Nothing Then
                                .MppPayDefaultU = QSSHPNET.VBStrToHPStr(MppPayDefaultU.PadRight(1), 1).ToCharArray
                            Else
                                .MppPayDefaultU = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If


                            ' The six group codes map index 0 through 5 to fields _1 through _6,
                            ' each four characters wide. MppGroup needs at least six elements. The
                            ' same holds for MppGroupStart and MppGroupEnd below.
                            If MppGroup(0) IsNot Nothing Then
                                .MppGroup_1 = QSSHPNET.VBStrToHPStr(MppGroup(0).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroup_1 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroup(1) IsNot Nothing Then
                                .MppGroup_2 = QSSHPNET.VBStrToHPStr(MppGroup(1).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroup_2 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroup(2) IsNot Nothing Then
                                .MppGroup_3 = QSSHPNET.VBStrToHPStr(MppGroup(2).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroup_3 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroup(3) IsNot Nothing Then
                                .MppGroup_4 = QSSHPNET.VBStrToHPStr(MppGroup(3).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroup_4 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroup(4) IsNot Nothing Then
                                .MppGroup_5 = QSSHPNET.VBStrToHPStr(MppGroup(4).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroup_5 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroup(5) IsNot Nothing Then
                                .MppGroup_6 = QSSHPNET.VBStrToHPStr(MppGroup(5).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroup_6 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            ' Start values are handled as four-character text, not numbers, so
                            ' "12" is stored as "12" plus two spaces.
                            If MppGroupStart(0) IsNot Nothing Then
                                .MppGroupStart_1 = QSSHPNET.VBStrToHPStr(MppGroupStart(0).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupStart_1 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupStart(1) IsNot Nothing Then
                                .MppGroupStart_2 = QSSHPNET.VBStrToHPStr(MppGroupStart(1).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupStart_2 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupStart(2) IsNot Nothing Then
                                .MppGroupStart_3 = QSSHPNET.VBStrToHPStr(MppGroupStart(2).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupStart_3 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupStart(3) IsNot Nothing Then
                                .MppGroupStart_4 = QSSHPNET.VBStrToHPStr(MppGroupStart(3).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupStart_4 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupStart(4) IsNot Nothing Then
                                .MppGroupStart_5 = QSSHPNET.VBStrToHPStr(MppGroupStart(4).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupStart_5 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupStart(5) IsNot Nothing Then
                                .MppGroupStart_6 = QSSHPNET.VBStrToHPStr(MppGroupStart(5).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupStart_6 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            ' End values match the start values index for index, so a group's
                            ' code, start and end share the same suffix number.
                            If MppGroupEnd(0) IsNot Nothing Then
                                .MppGroupEnd_1 = QSSHPNET.VBStrToHPStr(MppGroupEnd(0).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupEnd_1 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupEnd(1) IsNot Nothing Then
                                .MppGroupEnd_2 = QSSHPNET.VBStrToHPStr(MppGroupEnd(1).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupEnd_2 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupEnd(2) IsNot Nothing Then
                                .MppGroupEnd_3 = QSSHPNET.VBStrToHPStr(MppGroupEnd(2).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupEnd_3 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupEnd(3) IsNot Nothing Then
                                .MppGroupEnd_4 = QSSHPNET.VBStrToHPStr(MppGroupEnd(3).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupEnd_4 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupEnd(4) IsNot Nothing Then
                                .MppGroupEnd_5 = QSSHPNET.VBStrToHPStr(MppGroupEnd(4).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupEnd_5 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupEnd(5) IsNot Nothing Then
                                .MppGroupEnd_6 = QSSHPNET.VBStrToHPStr(MppGroupEnd(5).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupEnd_6 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            ' The audit id is eight characters wide in this layout but four in
                            ' Case Else. PadRight does not shorten a longer value.
                            If MppAuditId IsNot Nothing Then
                                .MppAuditId = QSSHPNET.VBStrToHPStr(MppAuditId.PadRight(8), 8).ToCharArray
                            Else
                                .MppAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If

                            ' The audit date goes through VBDateToHPUnsignedNum and the audit time
                            ' through VarToHPUnsignedNum with the arguments 8 and 0. Neither value
                            ' is checked for Nothing here.
                            .MppAuditDate = QSSHPNET.VBDateToHPUnsignedNum(MppAuditDate).ToCharArray
                            .MppAuditTime = QSSHPNET.VarToHPUnsignedNum(MppAuditTime, 8, 0).ToCharArray
                            ' The text comes from sQDBIInt only after every assignment above has
                            ' run. A failure in any assignment skips this line and goes to the
                            ' handler.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' MsgBox is modal, so the calling thread waits until the dialog closes
                        ' before the exception is rethrown. The new ApplicationException carries
                        ' the original message and stack trace only as text, not as
                        ' InnerException. Callers therefore cannot catch by the original exception
                        ' type.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Every format name other than QDBI lands here and fills sHPInt. The field order
                ' matches the QDBI branch, but several fields use different routines or widths, as
                ' noted at each one.
                Case Else
                    Try
                        With sHPInt
                            ' In this layout the first field is two characters wide and handled as
                            ' plain text, with no InflateString call.
                            If MppDiNo IsNot Nothing Then
                                .MppDiNo = QSSHPNET.VBStrToHPStr(MppDiNo.PadRight(2), 2).ToCharArray
                            Else
                                .MppDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If

                            If MppUser IsNot Nothing Then
                                .MppUser = QSSHPNET.VBStrToHPStr(MppUser.PadRight(8), 8).ToCharArray
                            Else
                                .MppUser = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If


                            ' This layout keeps MppJbNo as four characters of text through
                            ' VBStrToHPStr rather than a numeric routine.
                            If MppJbNo IsNot Nothing Then
                                .MppJbNo = QSSHPNET.VBStrToHPStr(MppJbNo.PadRight(4), 4).ToCharArray
                            Else
                                .MppJbNo = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppPcNo IsNot Nothing Then
                                .MppPcNo = QSSHPNET.VBStrToHPStr(MppPcNo.PadRight(2), 2).ToCharArray
                            Else
                                .MppPcNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If


                            If MppRetSystem IsNot Nothing Then
                                .MppRetSystem = QSSHPNET.VBStrToHPStr(MppRetSystem.PadRight(2), 2).ToCharArray
                            Else
                                .MppRetSystem = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            End If


                            If MppRetCoding IsNot Nothing Then
                                .MppRetCoding = QSSHPNET.VBStrToHPStr(MppRetCoding.PadRight(8), 8).ToCharArray
                            Else
                                .MppRetCoding = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            End If

                            ' MppSui and MppFica use the same calls and arguments as in the QDBI
                            ' branch.
                            .MppSui = QSSHPNET.VarToHPUnsignedNum(MppSui, 1, 0).ToCharArray
                            .MppFica = QSSHPNET.VarToHPUnsignedNum(MppFica, 1, 0).ToCharArray

                            If MppPaySched IsNot Nothing Then
                                .MppPaySched = QSSHPNET.VBStrToHPStr(MppPaySched.PadRight(6), 6).ToCharArray
                            Else
                                .MppPaySched = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                            End If


                            If MppProfile IsNot Nothing Then
                                .MppProfile = QSSHPNET.VBStrToHPStr(MppProfile.PadRight(6), 6).ToCharArray
                            Else
                                .MppProfile = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                            End If


                            ' The deductions use VarToHPUnsignedNum with the arguments 4 and 0, as
                            ' in the QDBI branch. The array still needs at least two elements.
                            .MppDeduction_1 = QSSHPNET.VarToHPUnsignedNum(MppDeduction(0), 4, 0).ToCharArray
                            .MppDeduction_2 = QSSHPNET.VarToHPUnsignedNum(MppDeduction(1), 4, 0).ToCharArray

                            ' In this layout the overtime rates go through VarToCOMP3 with the
                            ' arguments 3 and 4 instead of VarToQDBISignedNum.
                            .MppOtRate_1 = QSSHPNET.VarToCOMP3(MppOtRate(0), 3, 4).ToCharArray
                            .MppOtRate_2 = QSSHPNET.VarToCOMP3(MppOtRate(1), 3, 4).ToCharArray


                            If MppPayDefaultD IsNot Nothing Then
                                .MppPayDefaultD = QSSHPNET.VBStrToHPStr(MppPayDefaultD.PadRight(1), 1).ToCharArray
                            Else
                                .MppPayDefaultD = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If


                            If MppPayDefaultU IsNot Nothing Then
                                .MppPayDefaultU = QSSHPNET.VBStrToHPStr(MppPayDefaultU.PadRight(1), 1).ToCharArray
                            Else
                                .MppPayDefaultU = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            End If


                            ' The group, start and end arrays are read at index 0 through 5
                            ' exactly as in the QDBI branch, with the same four-character widths.
                            If MppGroup(0) IsNot Nothing Then
                                .MppGroup_1 = QSSHPNET.VBStrToHPStr(MppGroup(0).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroup_1 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroup(1) IsNot Nothing Then
                                .MppGroup_2 = QSSHPNET.VBStrToHPStr(MppGroup(1).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroup_2 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroup(2) IsNot Nothing Then
                                .MppGroup_3 = QSSHPNET.VBStrToHPStr(MppGroup(2).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroup_3 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroup(3) IsNot Nothing Then
                                .MppGroup_4 = QSSHPNET.VBStrToHPStr(MppGroup(3).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroup_4 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroup(4) IsNot Nothing Then
                                .MppGroup_5 = QSSHPNET.VBStrToHPStr(MppGroup(4).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroup_5 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroup(5) IsNot Nothing Then
                                .MppGroup_6 = QSSHPNET.VBStrToHPStr(MppGroup(5).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroup_6 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupStart(0) IsNot Nothing Then
                                .MppGroupStart_1 = QSSHPNET.VBStrToHPStr(MppGroupStart(0).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupStart_1 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupStart(1) IsNot Nothing Then
                                .MppGroupStart_2 = QSSHPNET.VBStrToHPStr(MppGroupStart(1).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupStart_2 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupStart(2) IsNot Nothing Then
                                .MppGroupStart_3 = QSSHPNET.VBStrToHPStr(MppGroupStart(2).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupStart_3 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupStart(3) IsNot Nothing Then
                                .MppGroupStart_4 = QSSHPNET.VBStrToHPStr(MppGroupStart(3).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupStart_4 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupStart(4) IsNot Nothing Then
                                .MppGroupStart_5 = QSSHPNET.VBStrToHPStr(MppGroupStart(4).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupStart_5 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupStart(5) IsNot Nothing Then
                                .MppGroupStart_6 = QSSHPNET.VBStrToHPStr(MppGroupStart(5).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupStart_6 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupEnd(0) IsNot Nothing Then
                                .MppGroupEnd_1 = QSSHPNET.VBStrToHPStr(MppGroupEnd(0).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupEnd_1 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupEnd(1) IsNot Nothing Then
                                .MppGroupEnd_2 = QSSHPNET.VBStrToHPStr(MppGroupEnd(1).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupEnd_2 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupEnd(2) IsNot Nothing Then
                                .MppGroupEnd_3 = QSSHPNET.VBStrToHPStr(MppGroupEnd(2).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupEnd_3 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupEnd(3) IsNot Nothing Then
                                .MppGroupEnd_4 = QSSHPNET.VBStrToHPStr(MppGroupEnd(3).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupEnd_4 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupEnd(4) IsNot Nothing Then
                                .MppGroupEnd_5 = QSSHPNET.VBStrToHPStr(MppGroupEnd(4).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupEnd_5 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            If MppGroupEnd(5) IsNot Nothing Then
                                .MppGroupEnd_6 = QSSHPNET.VBStrToHPStr(MppGroupEnd(5).PadRight(4), 4).ToCharArray
                            Else
                                .MppGroupEnd_6 = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If


                            ' The audit id is four characters wide in this layout, so PadRight(4)
                            ' pads "AB" to "AB" plus two spaces. Longer values reach VBStrToHPStr
                            ' unshortened.
                            If MppAuditId IsNot Nothing Then
                                .MppAuditId = QSSHPNET.VBStrToHPStr(MppAuditId.PadRight(4), 4).ToCharArray
                            Else
                                .MppAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                            End If

                            ' The audit date uses VBDateToCOMP and the audit time uses VarToCOMP
                            ' with the arguments 8 and 0, in place of the HP unsigned routines of
                            ' the QDBI branch.
                            .MppAuditDate = QSSHPNET.VBDateToCOMP(MppAuditDate).ToCharArray
                            .MppAuditTime = QSSHPNET.VarToCOMP(MppAuditTime, 8, 0).ToCharArray
                            ' The returned text is built by sHPInt's own AsString from the fields
                            ' just assigned.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' This handler shows the same dialog and throws the same kind of exception
                        ' as the QDBI branch, so callers cannot tell from the message which layout
                        ' was being built.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAYROLL_PROFLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

    End Structure

End Class
