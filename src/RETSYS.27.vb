' Converts one retirement-control record between its typed .NET fields and a fixed-layout string,
' in either a QDBI layout or a default HP/COBOL-style layout. AsString runs each field through a
' QSSHPNET converter into a staging record (sQDBIInt or sHPInt) and returns that record's string.
' FromString runs the same path in reverse, parsing the string into the staging record and
' decoding each field into a fresh structure. Both methods pick the layout from the same
' format-string test, so a string must be read back with the format it was written in.
' ObjectToString and StringToObject expose the pair through IMasterfileRetriever.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORDateRoutines
Imports LorroZo.TELTANORNetFileBase

Partial Public Class RETSYS

    Partial Public Structure D_RCA_CONTROL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public RcmDiSsn As String
        ''' <summary>
        ''' Only the HP layout writes this field; the QDBI branch of AsString does not touch it.
        ''' </summary>
        Public RcmSsn0 As String
        Public RcmSsn As String
        Public RcmYrNo As String
        ''' <summary>
        ''' Only the HP layout writes this field; the QDBI branch of AsString does not touch it.
        ''' </summary>
        Public RcmSsn02 As String
        ''' <summary>
        ''' AsString writes this only in the HP layout, but FromString fills it in both layouts.
        ''' </summary>
        Public RcmSsn2 As String
        Public RcmRetSystem As String
        ''' <summary>
        ''' A Double on this side, but stored as a fixed-width signed or packed number whose 5, 2
        ''' arguments must match between writer and reader.
        ''' </summary>
        Public RcmStrsControlHours As Double
        Public RcmPersControlHours As Double
        Public RcmOverrideFlag As String
        Public RcmMr87Flag As String
        Public RcmPaybacks As Integer
        Public RcmPaybackAmount As Double
        Public RcmPaybackStartDate As Date
        Public RcmPaybackEndDate As Date
        Public RcmLeaveAbsenceStartDate As Date
        Public RcmLeaveAbsenceEndDate As Date
        Public RcmMemberDate As Date
        Public RcmRetireDate As Date
        Public RcmAuditId As String
        Public RcmAuditDate As Date
        Public RcmAuditTime As Integer
        ''' <summary>
        ''' Present only in the HP layout, as a 36-character block of text.
        ''' </summary>
        Public RcmRfu As String

        ''' <summary>
        ''' Returns this record in the chosen layout. A converter that fails raises an
        ''' ApplicationException after a message box, so the caller never gets a partial string.
        ''' </summary>
        Public Overloads Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Dim AsStringRet As String

            ' The match is blind to case and surrounding spaces: " qdbi " becomes "QDBI" and takes
            ' the QDBI branch. Any other value, including an empty string, selects the HP layout.
            Dim DataType As String = Trim(UCase(DataFormatString))

            If DataType = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each Nothing string is replaced by spaces of the field width, so a
                        ' converter never receives Nothing. In the QDBI layout this field is
                        ' padded to 3 and filled out to 3 with "0".
                        If RcmDiSsn IsNot Nothing Then
                            .RcmDiSsn = QSSHPNET.InflateString(RcmDiSsn.PadRight(3), 3, "0", False)
                        Else
                            .RcmDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If RcmSsn IsNot Nothing Then
                            ' PadRight only lengthens. "12345" becomes "12345    " (9 characters),
                            ' but a value longer than 9 is passed through at its full length.
                            .RcmSsn = QSSHPNET.VBStrToHPStr(RcmSsn.PadRight(9), 9)
                        Else
                            .RcmSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                        End If
                        If RcmYrNo IsNot Nothing Then
                            ' The year goes through a year converter with a "XXXX" pattern, unlike
                            ' the plain 2-character text used by the HP layout.
                            .RcmYrNo = QSSHPNET.VBStrToQDBIYear(RcmYrNo.PadRight(4), "XXXX")
                        Else
                            .RcmYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If RcmRetSystem IsNot Nothing Then
                            .RcmRetSystem = QSSHPNET.VBStrToHPStr(RcmRetSystem.PadRight(2), 2)
                        Else
                            .RcmRetSystem = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' The 5, 2 arguments are repeated when FromString decodes with
                        ' QDBISignedNumToVar(..., 2), so a change to the scale must be made in
                        ' both places.
                        .RcmStrsControlHours = QSSHPNET.VarToQDBISignedNum(RcmStrsControlHours, 5, 2)
                        .RcmPersControlHours = QSSHPNET.VarToQDBISignedNum(RcmPersControlHours, 5, 2)
                        If RcmOverrideFlag IsNot Nothing Then
                            .RcmOverrideFlag = QSSHPNET.VBStrToHPStr(RcmOverrideFlag.PadRight(1), 1)
                        Else
                            .RcmOverrideFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If RcmMr87Flag IsNot Nothing Then
                            .RcmMr87Flag = QSSHPNET.VBStrToHPStr(RcmMr87Flag.PadRight(1), 1)
                        Else
                            .RcmMr87Flag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' In this layout the count and the audit time are written as unsigned
                        ' numbers, so their sign is not carried.
                        .RcmPaybacks = QSSHPNET.VarToHPUnsignedNum(RcmPaybacks, 4, 0)
                        .RcmPaybackAmount = QSSHPNET.VarToQDBISignedNum(RcmPaybackAmount, 5, 2)
                        ' Each Date field becomes an unsigned number, and FromString turns it back
                        ' with HPUnsignedNumToVBDate.
                        .RcmPaybackStartDate = QSSHPNET.VBDateToHPUnsignedNum(RcmPaybackStartDate)
                        .RcmPaybackEndDate = QSSHPNET.VBDateToHPUnsignedNum(RcmPaybackEndDate)
                        .RcmLeaveAbsenceStartDate = QSSHPNET.VBDateToHPUnsignedNum(RcmLeaveAbsenceStartDate)
                        .RcmLeaveAbsenceEndDate = QSSHPNET.VBDateToHPUnsignedNum(RcmLeaveAbsenceEndDate)
                        .RcmMemberDate = QSSHPNET.VBDateToHPUnsignedNum(RcmMemberDate)
                        .RcmRetireDate = QSSHPNET.VBDateToHPUnsignedNum(RcmRetireDate)
                        ' The audit id is 8 characters wide here but only 4 in the HP layout.
                        If RcmAuditId IsNot Nothing Then
                            .RcmAuditId = QSSHPNET.VBStrToHPStr(RcmAuditId.PadRight(8), 8)
                        Else
                            .RcmAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        .RcmAuditDate = QSSHPNET.VBDateToHPUnsignedNum(RcmAuditDate)
                        .RcmAuditTime = QSSHPNET.VarToHPUnsignedNum(RcmAuditTime, 8, 0)
                        ' Only after every field is set does the staging record produce the output
                        ' string, so all of its fields come from this call.
                        AsStringRet = sQDBIInt.AsString
                    End With
                Catch e As Exception
                    ' The original exception is not attached as InnerException. Its message and
                    ' stack trace survive only as text inside the new exception's message.
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                ' The HP layout carries the three extra SSN parts and RcmRfu, and stores numbers
                ' as COMP-3 or COMP.
                Try
                    With sHPInt
                        ' RcmDiSsn is 2 characters wide here, against 3 in the QDBI layout.
                        If RcmDiSsn IsNot Nothing Then
                            .RcmDiSsn = QSSHPNET.VBStrToHPStr(RcmDiSsn.PadRight(2), 2)
                        Else
                            .RcmDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If RcmSsn0 IsNot Nothing Then
                            .RcmSsn0 = QSSHPNET.VBStrToHPStr(RcmSsn0.PadRight(1), 1)
                        Else
                            .RcmSsn0 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If RcmSsn IsNot Nothing Then
                            .RcmSsn = QSSHPNET.VBStrToHPStr(RcmSsn.PadRight(9), 9)
                        Else
                            .RcmSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                        End If
                        If RcmYrNo IsNot Nothing Then
                            ' The year is 2 characters of plain text here, with no year
                            ' conversion.
                            .RcmYrNo = QSSHPNET.VBStrToHPStr(RcmYrNo.PadRight(2), 2)
                        Else
                            .RcmYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If RcmSsn02 IsNot Nothing Then
                            .RcmSsn02 = QSSHPNET.VBStrToHPStr(RcmSsn02.PadRight(1), 1)
                        Else
                            .RcmSsn02 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If RcmSsn2 IsNot Nothing Then
                            .RcmSsn2 = QSSHPNET.VBStrToHPStr(RcmSsn2.PadRight(9), 9)
                        Else
                            .RcmSsn2 = QSSHPNET.VBStrToHPStr(Space(9), 9)
                        End If
                        If RcmRetSystem IsNot Nothing Then
                            .RcmRetSystem = QSSHPNET.VBStrToHPStr(RcmRetSystem.PadRight(2), 2)
                        Else
                            .RcmRetSystem = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Packed-decimal (COMP-3) with 5, 2. FromString must decode it with
                        ' COMP3ToVar using the same 5, 2.
                        .RcmStrsControlHours = QSSHPNET.VarToCOMP3(RcmStrsControlHours, 5, 2)
                        .RcmPersControlHours = QSSHPNET.VarToCOMP3(RcmPersControlHours, 5, 2)
                        If RcmOverrideFlag IsNot Nothing Then
                            .RcmOverrideFlag = QSSHPNET.VBStrToHPStr(RcmOverrideFlag.PadRight(1), 1)
                        Else
                            .RcmOverrideFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If RcmMr87Flag IsNot Nothing Then
                            .RcmMr87Flag = QSSHPNET.VBStrToHPStr(RcmMr87Flag.PadRight(1), 1)
                        Else
                            .RcmMr87Flag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' The payback count and the audit time go out as binary COMP, with 4, 0
                        ' and 8, 0 here and scale 0 on the way back in.
                        .RcmPaybacks = QSSHPNET.VarToCOMP(RcmPaybacks, 4, 0)
                        .RcmPaybackAmount = QSSHPNET.VarToCOMP3(RcmPaybackAmount, 5, 2)
                        ' Dates are written as COMP values and read back with COMPToVBDate.
                        .RcmPaybackStartDate = QSSHPNET.VBDateToCOMP(RcmPaybackStartDate)
                        .RcmPaybackEndDate = QSSHPNET.VBDateToCOMP(RcmPaybackEndDate)
                        .RcmLeaveAbsenceStartDate = QSSHPNET.VBDateToCOMP(RcmLeaveAbsenceStartDate)
                        .RcmLeaveAbsenceEndDate = QSSHPNET.VBDateToCOMP(RcmLeaveAbsenceEndDate)
                        .RcmMemberDate = QSSHPNET.VBDateToCOMP(RcmMemberDate)
                        .RcmRetireDate = QSSHPNET.VBDateToCOMP(RcmRetireDate)
                        If RcmAuditId IsNot Nothing Then
                            ' With width 4, "AB" becomes "AB  "; an id longer than 4 characters is
                            ' not cut by PadRight.
                            .RcmAuditId = QSSHPNET.VBStrToHPStr(RcmAuditId.PadRight(4), 4)
                        Else
                            .RcmAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .RcmAuditDate = QSSHPNET.VBDateToCOMP(RcmAuditDate)
                        .RcmAuditTime = QSSHPNET.VarToCOMP(RcmAuditTime, 8, 0)
                        ' Nothing becomes 36 spaces, so the reserved block always takes up its
                        ' full width.
                        If RcmRfu IsNot Nothing Then
                            .RcmRfu = QSSHPNET.VBStrToHPStr(RcmRfu.PadRight(36), 36)
                        Else
                            .RcmRfu = QSSHPNET.VBStrToHPStr(Space(36), 36)
                        End If
                        ' The string is taken only after the last field is set.
                        AsStringRet = sHPInt.AsString
                    End With
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If

            ' Reached only on success, since either catch block rethrows.
            Return AsStringRet

        End Function

        ''' <summary>
        ''' Builds a new structure from str and leaves this instance's fields unchanged. It uses the
        ''' same layout test as AsString.
        ''' </summary>
        Public Overloads Function FromString(ByVal str As String, ByVal DataFormatString As String) As RETSYS.D_RCA_CONTROL

            Try
                ' The result starts from this constructor. A field that the chosen branch does not
                ' assign keeps whatever the constructor left, such as RcmSsn0, RcmSsn02 and RcmRfu
                ' in the QDBI branch.
                Dim struct As New RETSYS.D_RCA_CONTROL(Nothing)

                Dim DataType As String = Trim(UCase(DataFormatString))
                If DataType = "QDBI" Then

                    ' The staging record is overwritten with the parsed string, so its earlier
                    ' contents from AsString are lost.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ' The QDBI value is deflated to width 2, while AsString inflated it to 3 with
                    ' "0".
                    struct.RcmDiSsn = QSSHPNET.DeflateString(sQDBIInt.RcmDiSsn, 2, "0", True)
                    struct.RcmSsn = QSSHPNET.HPStrToVBStr(sQDBIInt.RcmSsn)
                    ' Turns the stored year back into text with a 2-character "XX" pattern,
                    ' against the "XXXX" used when writing.
                    struct.RcmYrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.RcmYrNo, "XX")
                    struct.RcmSsn2 = QSSHPNET.HPStrToVBStr(sQDBIInt.RcmSsn)
                    struct.RcmRetSystem = QSSHPNET.HPStrToVBStr(sQDBIInt.RcmRetSystem)
                    struct.RcmStrsControlHours = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.RcmStrsControlHours, 2))
                    struct.RcmPersControlHours = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.RcmPersControlHours, 2))
                    struct.RcmOverrideFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.RcmOverrideFlag)
                    struct.RcmMr87Flag = QSSHPNET.HPStrToVBStr(sQDBIInt.RcmMr87Flag)
                    ' With Option Strict Off, the decoded value is narrowed to Integer on
                    ' assignment without a cast.
                    struct.RcmPaybacks = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.RcmPaybacks, 0)
                    struct.RcmPaybackAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.RcmPaybackAmount, 2))
                    struct.RcmPaybackStartDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.RcmPaybackStartDate)
                    struct.RcmPaybackEndDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.RcmPaybackEndDate)
                    struct.RcmLeaveAbsenceStartDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.RcmLeaveAbsenceStartDate)
                    struct.RcmLeaveAbsenceEndDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.RcmLeaveAbsenceEndDate)
                    struct.RcmMemberDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.RcmMemberDate)
                    struct.RcmRetireDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.RcmRetireDate)
                    struct.RcmAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.RcmAuditId)
                    struct.RcmAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.RcmAuditDate)
                    struct.RcmAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.RcmAuditTime, 0)

                Else

                    ' The HP branch parses into sHPInt and then reads every HP field, including
                    ' the three SSN parts and RcmRfu.
                    sHPInt = sHPInt.FromString(str)

                    struct.RcmDiSsn = QSSHPNET.HPStrToVBStr(sHPInt.RcmDiSsn)
                    struct.RcmSsn0 = QSSHPNET.HPStrToVBStr(sHPInt.RcmSsn0)
                    struct.RcmSsn = QSSHPNET.HPStrToVBStr(sHPInt.RcmSsn)
                    struct.RcmYrNo = QSSHPNET.HPStrToVBStr(sHPInt.RcmYrNo)
                    struct.RcmSsn02 = QSSHPNET.HPStrToVBStr(sHPInt.RcmSsn02)
                    struct.RcmSsn2 = QSSHPNET.HPStrToVBStr(sHPInt.RcmSsn2)
                    struct.RcmRetSystem = QSSHPNET.HPStrToVBStr(sHPInt.RcmRetSystem)
                    ' COMP3ToVar takes the same 5, 2 as VarToCOMP3 in AsString, so the decimal
                    ' places come back in the same spot.
                    struct.RcmStrsControlHours = QSSHPNET.COMP3ToVar(sHPInt.RcmStrsControlHours, 5, 2)
                    struct.RcmPersControlHours = QSSHPNET.COMP3ToVar(sHPInt.RcmPersControlHours, 5, 2)
                    struct.RcmOverrideFlag = QSSHPNET.HPStrToVBStr(sHPInt.RcmOverrideFlag)
                    struct.RcmMr87Flag = QSSHPNET.HPStrToVBStr(sHPInt.RcmMr87Flag)
                    ' Decoded with scale 0 and assigned to Integer through late-bound conversion.
                    struct.RcmPaybacks = QSSHPNET.COMPToVar(sHPInt.RcmPaybacks, 0)
                    struct.RcmPaybackAmount = QSSHPNET.COMP3ToVar(sHPInt.RcmPaybackAmount, 5, 2)
                    struct.RcmPaybackStartDate = QSSHPNET.COMPToVBDate(sHPInt.RcmPaybackStartDate)
                    struct.RcmPaybackEndDate = QSSHPNET.COMPToVBDate(sHPInt.RcmPaybackEndDate)
                    struct.RcmLeaveAbsenceStartDate = QSSHPNET.COMPToVBDate(sHPInt.RcmLeaveAbsenceStartDate)
                    struct.RcmLeaveAbsenceEndDate = QSSHPNET.COMPToVBDate(sHPInt.RcmLeaveAbsenceEndDate)
                    struct.RcmMemberDate = QSSHPNET.COMPToVBDate(sHPInt.RcmMemberDate)
                    struct.RcmRetireDate = QSSHPNET.COMPToVBDate(sHPInt.RcmRetireDate)
                    struct.RcmAuditId = QSSHPNET.HPStrToVBStr(sHPInt.RcmAuditId)
                    struct.RcmAuditDate = QSSHPNET.COMPToVBDate(sHPInt.RcmAuditDate)
                    struct.RcmAuditTime = QSSHPNET.COMPToVar(sHPInt.RcmAuditTime, 0)
                    ' The reserved text is copied back as decoded and is not trimmed here.
                    struct.RcmRfu = QSSHPNET.HPStrToVBStr(sHPInt.RcmRfu)

                End If

                ' Returned by value: the caller gets a copy of the structure.
                Return struct

            Catch e As Exception
                ' Every parse or convert failure is shown and then rethrown as an
                ' ApplicationException. The original exception survives only as text in the
                ' message.
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try


        End Function

        ''' <summary>
        ''' Calls AsString on this instance with the format string it was given.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed structure through the interface type, which boxes the value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
