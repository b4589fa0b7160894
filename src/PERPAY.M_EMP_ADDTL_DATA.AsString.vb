' Serializes the M_EMP_ADDTL_DATA structure's members into one fixed-width record string for the
' format key the caller passes. A key of "QDBI" fills the sQDBIInt buffer; any other key fills the
' sHPInt buffer. The two layouts differ in the DiSsn width, in whether Ssn0 is written, in the
' AuditId width and in how the audit date and time are encoded. In both branches each string
' member is right-padded, or replaced by spaces when Nothing, and passed through a conversion
' helper with its field width; the filled buffer's own AsString then yields the result. Any
' exception raised while filling a buffer shows a message box and is then rethrown as an
' ApplicationException.
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY


    ''' <summary>	
    '''EMPLOYEE ADDITIONAL DATA	
    ''' </summary>	
    Partial Public Structure M_EMP_ADDTL_DATA
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Builds the record text by copying members into one of two layout buffers and asking that
        ''' buffer for its string form. The six-slot arrays Ea6x2, Ea6x4, Ea6x6, Ea6x8 and Ea6x10
        ''' are read at indexes 0 through 5, so each must hold at least six elements. A shorter
        ''' array, or one that is Nothing, raises an exception that is caught and rethrown below.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String _
   Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Set only at the end of each Try block, so the method either returns a filled string
            ' or throws; it never reaches the Return with this value unset.
            Dim strResults As String
            'must reflect what's defined as string in MPE intrinsic file.
            'This code must reside in the class/structure for which this routine is implemented.
            Dim strKey As String = Trim(UCase(DataFormatString))


            ' The key is trimmed and upper-cased before the test, so " qdbi " also selects this
            ' layout. Every other value, including unrecognised ones, falls through to the sHPInt
            ' layout rather than raising an error.
            If strKey = "QDBI" Then
                Try

                    ' sQDBIInt is not declared in this method. Every member written inside this
                    ' block is overwritten on each call, so values from an earlier call do not
                    ' carry into these members.
                    With sQDBIInt


                        ' DiSsn is three characters wide in this layout and two in the other. It
                        ' is the only member here that goes through InflateString, called with
                        ' width 3, fill character "0" and False. PadRight never shortens a string:
                        ' "AB" becomes "AB " but "ABCD" stays four characters. Any cutting to
                        ' width is therefore left to the helper.
                        If Not DiSsn Is Nothing Then
                            .DiSsn = InflateString(DiSsn.PadRight(3), 3, "0", False)
                        Else
                            ' A Nothing DiSsn is sent as three spaces, so the same InflateString
                            ' call runs on a blank value rather than skipping the field.
                            .DiSsn = InflateString(Space(3), 3, "0", False)
                        End If

                        ' Written as an unsigned number of 9 digits with 0 decimals. This layout
                        ' writes no Ssn0 member, unlike the branch below.
                        .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)

                        ' Each slot n of Ea6x2 goes to the member suffixed n+1, so index 0 fills
                        ' Ea6x2_1 and index 5 fills Ea6x2_6. A value "A" is padded to "A " before
                        ' conversion to width 2, and a Nothing slot becomes two spaces. Keeping
                        ' every slot filled keeps the later fields at fixed positions.
                        If Not Ea6x2(0) Is Nothing Then
                            .Ea6x2_1 = VBStrToHPStr(Ea6x2(0).PadRight(2), 2)
                        Else
                            .Ea6x2_1 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Ea6x2(1) Is Nothing Then
                            .Ea6x2_2 = VBStrToHPStr(Ea6x2(1).PadRight(2), 2)
                        Else
                            .Ea6x2_2 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Ea6x2(2) Is Nothing Then
                            .Ea6x2_3 = VBStrToHPStr(Ea6x2(2).PadRight(2), 2)
                        Else
                            .Ea6x2_3 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Ea6x2(3) Is Nothing Then
                            .Ea6x2_4 = VBStrToHPStr(Ea6x2(3).PadRight(2), 2)
                        Else
                            .Ea6x2_4 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Ea6x2(4) Is Nothing Then
                            .Ea6x2_5 = VBStrToHPStr(Ea6x2(4).PadRight(2), 2)
                        Else
                            .Ea6x2_5 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Ea6x2(5) Is Nothing Then
                            .Ea6x2_6 = VBStrToHPStr(Ea6x2(5).PadRight(2), 2)
                        Else
                            .Ea6x2_6 = VBStrToHPStr(Space(2), 2)
                        End If

                        ' Same slot-to-member pattern as the Ea6x2 group, with width 4: "X1"
                        ' becomes "X1  ".
                        If Not Ea6x4(0) Is Nothing Then
                            .Ea6x4_1 = VBStrToHPStr(Ea6x4(0).PadRight(4), 4)
                        Else
                            .Ea6x4_1 = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Ea6x4(1) Is Nothing Then
                            .Ea6x4_2 = VBStrToHPStr(Ea6x4(1).PadRight(4), 4)
                        Else
                            .Ea6x4_2 = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Ea6x4(2) Is Nothing Then
                            .Ea6x4_3 = VBStrToHPStr(Ea6x4(2).PadRight(4), 4)
                        Else
                            .Ea6x4_3 = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Ea6x4(3) Is Nothing Then
                            .Ea6x4_4 = VBStrToHPStr(Ea6x4(3).PadRight(4), 4)
                        Else
                            .Ea6x4_4 = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Ea6x4(4) Is Nothing Then
                            .Ea6x4_5 = VBStrToHPStr(Ea6x4(4).PadRight(4), 4)
                        Else
                            .Ea6x4_5 = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Ea6x4(5) Is Nothing Then
                            .Ea6x4_6 = VBStrToHPStr(Ea6x4(5).PadRight(4), 4)
                        Else
                            .Ea6x4_6 = VBStrToHPStr(Space(4), 4)
                        End If

                        ' Same pattern with width 6 for the six Ea6x6 slots.
                        If Not Ea6x6(0) Is Nothing Then
                            .Ea6x6_1 = VBStrToHPStr(Ea6x6(0).PadRight(6), 6)
                        Else
                            .Ea6x6_1 = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ea6x6(1) Is Nothing Then
                            .Ea6x6_2 = VBStrToHPStr(Ea6x6(1).PadRight(6), 6)
                        Else
                            .Ea6x6_2 = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ea6x6(2) Is Nothing Then
                            .Ea6x6_3 = VBStrToHPStr(Ea6x6(2).PadRight(6), 6)
                        Else
                            .Ea6x6_3 = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ea6x6(3) Is Nothing Then
                            .Ea6x6_4 = VBStrToHPStr(Ea6x6(3).PadRight(6), 6)
                        Else
                            .Ea6x6_4 = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ea6x6(4) Is Nothing Then
                            .Ea6x6_5 = VBStrToHPStr(Ea6x6(4).PadRight(6), 6)
                        Else
                            .Ea6x6_5 = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ea6x6(5) Is Nothing Then
                            .Ea6x6_6 = VBStrToHPStr(Ea6x6(5).PadRight(6), 6)
                        Else
                            .Ea6x6_6 = VBStrToHPStr(Space(6), 6)
                        End If

                        ' Same pattern with width 8 for the six Ea6x8 slots.
                        If Not Ea6x8(0) Is Nothing Then
                            .Ea6x8_1 = VBStrToHPStr(Ea6x8(0).PadRight(8), 8)
                        Else
                            .Ea6x8_1 = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Ea6x8(1) Is Nothing Then
                            .Ea6x8_2 = VBStrToHPStr(Ea6x8(1).PadRight(8), 8)
                        Else
                            .Ea6x8_2 = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Ea6x8(2) Is Nothing Then
                            .Ea6x8_3 = VBStrToHPStr(Ea6x8(2).PadRight(8), 8)
                        Else
                            .Ea6x8_3 = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Ea6x8(3) Is Nothing Then
                            .Ea6x8_4 = VBStrToHPStr(Ea6x8(3).PadRight(8), 8)
                        Else
                            .Ea6x8_4 = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Ea6x8(4) Is Nothing Then
                            .Ea6x8_5 = VBStrToHPStr(Ea6x8(4).PadRight(8), 8)
                        Else
                            .Ea6x8_5 = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Ea6x8(5) Is Nothing Then
                            .Ea6x8_6 = VBStrToHPStr(Ea6x8(5).PadRight(8), 8)
                        Else
                            .Ea6x8_6 = VBStrToHPStr(Space(8), 8)
                        End If

                        ' Same pattern with width 10 for the six Ea6x10 slots; index 5 fills
                        ' Ea6x10_6.
                        If Not Ea6x10(0) Is Nothing Then
                            .Ea6x10_1 = VBStrToHPStr(Ea6x10(0).PadRight(10), 10)
                        Else
                            .Ea6x10_1 = VBStrToHPStr(Space(10), 10)
                        End If
                        If Not Ea6x10(1) Is Nothing Then
                            .Ea6x10_2 = VBStrToHPStr(Ea6x10(1).PadRight(10), 10)
                        Else
                            .Ea6x10_2 = VBStrToHPStr(Space(10), 10)
                        End If
                        If Not Ea6x10(2) Is Nothing Then
                            .Ea6x10_3 = VBStrToHPStr(Ea6x10(2).PadRight(10), 10)
                        Else
                            .Ea6x10_3 = VBStrToHPStr(Space(10), 10)
                        End If
                        If Not Ea6x10(3) Is Nothing Then
                            .Ea6x10_4 = VBStrToHPStr(Ea6x10(3).PadRight(10), 10)
                        Else
                            .Ea6x10_4 = VBStrToHPStr(Space(10), 10)
                        End If
                        If Not Ea6x10(4) Is Nothing Then
                            .Ea6x10_5 = VBStrToHPStr(Ea6x10(4).PadRight(10), 10)
                        Else
                            .Ea6x10_5 = VBStrToHPStr(Space(10), 10)
                        End If
                        If Not Ea6x10(5) Is Nothing Then
                            .Ea6x10_6 = VBStrToHPStr(Ea6x10(5).PadRight(10), 10)
                        Else
                            .Ea6x10_6 = VBStrToHPStr(Space(10), 10)
                        End If

                        ' ParmAvailable is the widest text member at 50 characters in both
                        ' layouts. A Nothing value is written as 50 spaces.
                        If Not ParmAvailable Is Nothing Then
                            .ParmAvailable = VBStrToHPStr(ParmAvailable.PadRight(50), 50)
                        Else
                            .ParmAvailable = VBStrToHPStr(Space(50), 50)
                        End If

                        ' AuditId is 8 characters wide in this layout but 4 in the other. A value
                        ' such as "ABCDEF" therefore pads to "ABCDEF  " here.
                        If Not AuditId Is Nothing Then
                            .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = VBStrToHPStr(Space(8), 8)
                        End If

                        ' In this layout both audit values are encoded as unsigned numbers. The
                        ' other layout sends the same members through the COMP conversions
                        ' instead.
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                        ' The result comes from the buffer's own AsString, read only after every
                        ' member above has been assigned.
                        strResults = sQDBIInt.AsString
                    End With

                Catch ex As System.Exception
                    ' MsgBox opens a dialog, so the exception below is raised only once the user
                    ' dismisses it. The text names the class and structure and includes the
                    ' original message and stack trace.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_EMP_ADDTL_DATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The original exception is not attached as InnerException; only its message
                    ' and stack trace survive, embedded in the text. Callers therefore see only an
                    ' ApplicationException and cannot catch the original exception type.
                    Throw New Global.System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_EMP_ADDTL_DATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else
                Try

                    ' Fallback layout, used for every key other than "QDBI". It fills sHPInt,
                    ' which, like sQDBIInt, is not declared in this method.
                    With sHPInt


                        ' Here DiSsn is a plain two-character text field with no InflateString
                        ' step. "A" becomes "A ", and Nothing becomes two spaces.
                        If Not DiSsn Is Nothing Then
                            .DiSsn = VBStrToHPStr(DiSsn.PadRight(2), 2)
                        Else
                            .DiSsn = VBStrToHPStr(Space(2), 2)
                        End If

                        ' Ssn0 is a one-digit unsigned number written only in this layout, ahead
                        ' of the 9-digit Ssn.
                        .Ssn0 = VarToHPUnsignedNum(Ssn0, 1, 0)
                        .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)

                        ' The slot-to-member mapping for the six-slot arrays matches the QDBI
                        ' branch exactly, so a change to one branch's array handling usually needs
                        ' the same change here.
                        If Not Ea6x2(0) Is Nothing Then
                            .Ea6x2_1 = VBStrToHPStr(Ea6x2(0).PadRight(2), 2)
                        Else
                            .Ea6x2_1 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Ea6x2(1) Is Nothing Then
                            .Ea6x2_2 = VBStrToHPStr(Ea6x2(1).PadRight(2), 2)
                        Else
                            .Ea6x2_2 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Ea6x2(2) Is Nothing Then
                            .Ea6x2_3 = VBStrToHPStr(Ea6x2(2).PadRight(2), 2)
                        Else
                            .Ea6x2_3 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Ea6x2(3) Is Nothing Then
                            .Ea6x2_4 = VBStrToHPStr(Ea6x2(3).PadRight(2), 2)
                        Else
                            .Ea6x2_4 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Ea6x2(4) Is Nothing Then
                            .Ea6x2_5 = VBStrToHPStr(Ea6x2(4).PadRight(2), 2)
                        Else
                            .Ea6x2_5 = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Ea6x2(5) Is Nothing Then
                            .Ea6x2_6 = VBStrToHPStr(Ea6x2(5).PadRight(2), 2)
                        Else
                            .Ea6x2_6 = VBStrToHPStr(Space(2), 2)
                        End If

                        ' Width 4 for the Ea6x4 slots, matching the QDBI branch.
                        If Not Ea6x4(0) Is Nothing Then
                            .Ea6x4_1 = VBStrToHPStr(Ea6x4(0).PadRight(4), 4)
                        Else
                            .Ea6x4_1 = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Ea6x4(1) Is Nothing Then
                            .Ea6x4_2 = VBStrToHPStr(Ea6x4(1).PadRight(4), 4)
                        Else
                            .Ea6x4_2 = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Ea6x4(2) Is Nothing Then
                            .Ea6x4_3 = VBStrToHPStr(Ea6x4(2).PadRight(4), 4)
                        Else
                            .Ea6x4_3 = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Ea6x4(3) Is Nothing Then
                            .Ea6x4_4 = VBStrToHPStr(Ea6x4(3).PadRight(4), 4)
                        Else
                            .Ea6x4_4 = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Ea6x4(4) Is Nothing Then
                            .Ea6x4_5 = VBStrToHPStr(Ea6x4(4).PadRight(4), 4)
                        Else
                            .Ea6x4_5 = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Ea6x4(5) Is Nothing Then
                            .Ea6x4_6 = VBStrToHPStr(Ea6x4(5).PadRight(4), 4)
                        Else
                            .Ea6x4_6 = VBStrToHPStr(Space(4), 4)
                        End If

                        ' Width 6 for the Ea6x6 slots, matching the QDBI branch.
                        If Not Ea6x6(0) Is Nothing Then
                            .Ea6x6_1 = VBStrToHPStr(Ea6x6(0).PadRight(6), 6)
                        Else
                            .Ea6x6_1 = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ea6x6(1) Is Nothing Then
                            .Ea6x6_2 = VBStrToHPStr(Ea6x6(1).PadRight(6), 6)
                        Else
                            .Ea6x6_2 = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ea6x6(2) Is Nothing Then
                            .Ea6x6_3 = VBStrToHPStr(Ea6x6(2).PadRight(6), 6)
                        Else
                            .Ea6x6_3 = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ea6x6(3) Is Nothing Then
                            .Ea6x6_4 = VBStrToHPStr(Ea6x6(3).PadRight(6), 6)
                        Else
                            .Ea6x6_4 = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ea6x6(4) Is Nothing Then
                            .Ea6x6_5 = VBStrToHPStr(Ea6x6(4).PadRight(6), 6)
                        Else
                            .Ea6x6_5 = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not Ea6x6(5) Is Nothing Then
                            .Ea6x6_6 = VBStrToHPStr(Ea6x6(5).PadRight(6), 6)
                        Else
                            .Ea6x6_6 = VBStrToHPStr(Space(6), 6)
                        End If

                        ' Width 8 for the Ea6x8 slots, matching the QDBI branch.
                        If Not Ea6x8(0) Is Nothing Then
                            .Ea6x8_1 = VBStrToHPStr(Ea6x8(0).PadRight(8), 8)
                        Else
                            .Ea6x8_1 = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Ea6x8(1) Is Nothing Then
                            .Ea6x8_2 = VBStrToHPStr(Ea6x8(1).PadRight(8), 8)
                        Else
                            .Ea6x8_2 = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Ea6x8(2) Is Nothing Then
                            .Ea6x8_3 = VBStrToHPStr(Ea6x8(2).PadRight(8), 8)
                        Else
                            .Ea6x8_3 = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Ea6x8(3) Is Nothing Then
                            .Ea6x8_4 = VBStrToHPStr(Ea6x8(3).PadRight(8), 8)
                        Else
                            .Ea6x8_4 = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Ea6x8(4) Is Nothing Then
                            .Ea6x8_5 = VBStrToHPStr(Ea6x8(4).PadRight(8), 8)
                        Else
                            .Ea6x8_5 = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Ea6x8(5) Is Nothing Then
                            .Ea6x8_6 = VBStrToHPStr(Ea6x8(5).PadRight(8), 8)
                        Else
                            .Ea6x8_6 = VBStrToHPStr(Space(8), 8)
                        End If

                        ' Width 10 for the Ea6x10 slots, matching the QDBI branch.
                        If Not Ea6x10(0) Is Nothing Then
                            .Ea6x10_1 = VBStrToHPStr(Ea6x10(0).PadRight(10), 10)
                        Else
                            .Ea6x10_1 = VBStrToHPStr(Space(10), 10)
                        End If
                        If Not Ea6x10(1) Is Nothing Then
                            .Ea6x10_2 = VBStrToHPStr(Ea6x10(1).PadRight(10), 10)
                        Else
                            .Ea6x10_2 = VBStrToHPStr(Space(10), 10)
                        End If
                        If Not Ea6x10(2) Is Nothing Then
                            .Ea6x10_3 = VBStrToHPStr(Ea6x10(2).PadRight(10), 10)
                        Else
                            .Ea6x10_3 = VBStrToHPStr(Space(10), 10)
                        End If
                        If Not Ea6x10(3) Is Nothing Then
                            .Ea6x10_4 = VBStrToHPStr(Ea6x10(3).PadRight(10), 10)
                        Else
                            .Ea6x10_4 = VBStrToHPStr(Space(10), 10)
                        End If
                        If Not Ea6x10(4) Is Nothing Then
                            .Ea6x10_5 = VBStrToHPStr(Ea6x10(4).PadRight(10), 10)
                        Else
                            .Ea6x10_5 = VBStrToHPStr(Space(10), 10)
                        End If
                        If Not Ea6x10(5) Is Nothing Then
                            .Ea6x10_6 = VBStrToHPStr(Ea6x10(5).PadRight(10), 10)
                        Else
                            .Ea6x10_6 = VBStrToHPStr(Space(10), 10)
                        End If

                        ' ParmAvailable keeps its 50-character width in this layout too.
                        If Not ParmAvailable Is Nothing Then
                            .ParmAvailable = VBStrToHPStr(ParmAvailable.PadRight(50), 50)
                        Else
                            .ParmAvailable = VBStrToHPStr(Space(50), 50)
                        End If

                        ' In this layout AuditId is only 4 wide. PadRight(4) leaves a longer id
                        ' such as "ABCDEF" at six characters, so any cutting to width is left to
                        ' VBStrToHPStr.
                        If Not AuditId Is Nothing Then
                            .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = VBStrToHPStr(Space(4), 4)
                        End If

                        ' Date and time go through the COMP conversions here, not the
                        ' unsigned-number ones of the QDBI branch. The time keeps the same 8
                        ' digits and 0 decimals.
                        .AuditDate = VBDateToCOMP(AuditDate)
                        .AuditTime = VarToCOMP(AuditTime, 8, 0)
                        ' The string comes from sHPInt's AsString after all of its members above
                        ' have been written.
                        strResults = sHPInt.AsString
                    End With

                Catch ex As System.Exception
                    ' Same dialog-then-rethrow handling as the QDBI branch, with an identical
                    ' message. The text does not say which layout was being built.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_EMP_ADDTL_DATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New Global.System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_EMP_ADDTL_DATA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

            ' Reached only when the chosen branch finished without an exception, so strResults
            ' always holds the buffer's string at this point.
            Return strResults

        End Function

    End Structure


End Class
