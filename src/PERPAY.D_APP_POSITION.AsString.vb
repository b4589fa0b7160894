' Turns one position-application record into a fixed-width string in one of two record layouts:
' the QDBI layout when asked for it, and the HP layout for every other format string. AsString
' picks the layout, then copies each public field into a matching interface structure, sQDBIInt or
' sHPInt. String fields are padded to their slot width, and numbers and dates go through the
' QSSHPNET conversion helpers. The result is that interface structure's own AsString output. Both
' interface structures are reached through the type name rather than through this value, so each
' call fills them and reads them back within the same call. Any failure during the copy is shown
' in a message box and then rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY
#Region "Master file declarations for the retrieval of complete masterfile records."
    ''' <remarks>
    ''' Structure for Workfile D_APP_POSITION
    ''' </remarks>
    Partial Public Structure D_APP_POSITION
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Written as a plain 2-character string in the HP layout. In the QDBI layout it is padded
        ''' to 3 characters and passed through InflateString with "0".
        ''' </summary>
        Public DiSsn As String
        ''' <summary>
        ''' Only the HP layout writes this field, as a 1-digit unsigned number. The QDBI layout has
        ''' no slot for it.
        ''' </summary>
        Public Ssn0 As Integer
        Public Ssn As Integer
        ''' <summary>
        ''' Only the HP layout writes DiNo, as a 2-character string. IntDiNo and PkDist are likewise
        ''' written only in the HP layout.
        ''' </summary>
        Public DiNo As String
        Public Position As Integer
        ''' <summary>
        ''' Converted as an unsigned number in the QDBI layout but with VarToCOMP in the HP layout.
        ''' Rating and AuditTime follow the same split.
        ''' </summary>
        Public JobCode As Integer
        ''' <summary>
        ''' Every Date field goes through VBDateToHPUnsignedNum for QDBI and through VBDateToCOMP
        ''' for HP. An unassigned Date is still converted, since Date cannot be Nothing.
        ''' </summary>
        Public DateApplied As Date
        Public DateExpires As Date
        Public IntDiNo As String
        ''' <summary>
        ''' Like Ssn0, this is written only in the HP layout, as 1 digit.
        ''' </summary>
        Public IntSsn0 As Integer
        Public IntSsn As Integer
        Public IntDate As Date
        Public Rating As Integer
        Public Status As String
        Public FutureCons As String
        Public RefusalCode As String
        Public OfferDate As Date
        Public ReserveFlag As String
        Public ReserveSite As String
        Public ReserveStartDate As Date
        Public ReserveEndDate As Date
        Public LetterSentDate As Date
        Public LetterFile As String
        Public Notice As String
        Public PaperworkDate As Date
        ''' <summary>
        ''' Both branches of AsString read indexes 0 through 5, which is six elements. A shorter
        ''' array, or a Nothing array, raises an exception that the Catch blocks turn into an
        ''' ApplicationException.
        ''' </summary>
        <ArraySize(5)>
        Public PaperworkStatus() As String '(6)
        ''' <summary>
        ''' Gets an 8-character slot in the QDBI layout but only a 4-character slot in the HP
        ''' layout.
        ''' </summary>
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
        ''' <summary>
        ''' Has no counterpart in the QDBI branch, so it affects only HP output.
        ''' </summary>
        Public PkDist As String
        Public PkPosting As String
        Public Comment As String

        ''' <summary>
        ''' Returns a string representation of this structure.
        ''' </summary>
        ''' <param name="DataFormatString">
        '''  QSSHP = Format the structure for TELTANOR HP record layout. (Default)
        '''  QDBI = Format for the structure for QDBI record layout.
        ''' Defaults to QSSHP when an invalid data format string is provided. 
        ''' </param>
        ''' <returns>
        ''' The structure as a string
        ''' </returns>
        ''' <remarks>
        ''' Uses optional parameter to specify how the structure should be formatted.
        ''' Defaults to QSSHP data format if invalid data format is given.
        ''' </remarks>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format string is upper-cased and trimmed before matching, so " qdbi " selects
            ' QDBI. An empty, absent or unknown value falls through to the HP branch.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With PERPAY.D_APP_POSITION.sQDBIInt
                            If Not DiSsn Is Nothing Then
                                ' PadRight only lengthens a value and never shortens it. For
                                ' example, "7" becomes "7  ", while a 4-character value is passed
                                ' on whole with width 3.
                                .DiSsn = QSSHPNET.InflateString(DiSsn.PadRight(3), 3, "0", False)
                            Else
                                ' A Nothing value is replaced by three spaces, so the slot is
                                ' still built from 3 characters.
                                .DiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            ' The width arguments vary by field: 9 here and for IntSsn, 6 for
                            ' Position and JobCode, 4 for Rating and 8 for AuditTime, each with 0
                            ' as the third argument.
                            .Ssn = QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0)
                            .Position = QSSHPNET.VarToHPUnsignedNum(Position, 6, 0)
                            .JobCode = QSSHPNET.VarToHPUnsignedNum(JobCode, 6, 0)
                            ' QDBI dates use the unsigned-number form, whereas the HP branch uses
                            ' the COMP form for the same fields.
                            .DateApplied = QSSHPNET.VBDateToHPUnsignedNum(DateApplied)
                            .DateExpires = QSSHPNET.VBDateToHPUnsignedNum(DateExpires)
                            ' The QDBI branch writes IntSsn but not IntSsn0 or IntDiNo.
                            .IntSsn = QSSHPNET.VarToHPUnsignedNum(IntSsn, 9, 0)
                            .IntDate = QSSHPNET.VBDateToHPUnsignedNum(IntDate)
                            .Rating = QSSHPNET.VarToHPUnsignedNum(Rating, 4, 0)
                            ' Each string field follows the same pattern: a value is padded to the
                            ' slot width n, and Nothing becomes Space(n). For example, an empty
                            ' Status becomes " " and a Nothing Status also becomes " ". In both
                            ' cases VBStrToHPStr receives the width 1.
                            If Not Status Is Nothing Then
                                .Status = QSSHPNET.VBStrToHPStr(Status.PadRight(1), 1)
                            Else
                                .Status = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not FutureCons Is Nothing Then
                                .FutureCons = QSSHPNET.VBStrToHPStr(FutureCons.PadRight(1), 1)
                            Else
                                .FutureCons = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RefusalCode Is Nothing Then
                                ' A 1-character code such as "A" is padded to "A " to fill the
                                ' 2-character slot.
                                .RefusalCode = QSSHPNET.VBStrToHPStr(RefusalCode.PadRight(2), 2)
                            Else
                                .RefusalCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .OfferDate = QSSHPNET.VBDateToHPUnsignedNum(OfferDate)
                            If Not ReserveFlag Is Nothing Then
                                .ReserveFlag = QSSHPNET.VBStrToHPStr(ReserveFlag.PadRight(2), 2)
                            Else
                                .ReserveFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not ReserveSite Is Nothing Then
                                ' A value longer than 4 characters, such as "ABCDE", is passed
                                ' unshortened with width 4. Any cutting is left to VBStrToHPStr.
                                .ReserveSite = QSSHPNET.VBStrToHPStr(ReserveSite.PadRight(4), 4)
                            Else
                                .ReserveSite = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            .ReserveStartDate = QSSHPNET.VBDateToHPUnsignedNum(ReserveStartDate)
                            .ReserveEndDate = QSSHPNET.VBDateToHPUnsignedNum(ReserveEndDate)
                            .LetterSentDate = QSSHPNET.VBDateToHPUnsignedNum(LetterSentDate)
                            If Not LetterFile Is Nothing Then
                                ' LetterFile and Notice both use 8-character slots in both
                                ' layouts.
                                .LetterFile = QSSHPNET.VBStrToHPStr(LetterFile.PadRight(8), 8)
                            Else
                                .LetterFile = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Not Notice Is Nothing Then
                                .Notice = QSSHPNET.VBStrToHPStr(Notice.PadRight(8), 8)
                            Else
                                .Notice = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .PaperworkDate = QSSHPNET.VBDateToHPUnsignedNum(PaperworkDate)
                            ' Array index i maps to interface field PaperworkStatus_(i+1), so
                            ' index 0 fills PaperworkStatus_1 and index 5 fills PaperworkStatus_6.
                            ' Each element is checked for Nothing separately.
                            If Not PaperworkStatus(0) Is Nothing Then
                                .PaperworkStatus_1 = QSSHPNET.VBStrToHPStr(PaperworkStatus(0).PadRight(1), 1)
                            Else
                                .PaperworkStatus_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not PaperworkStatus(1) Is Nothing Then
                                .PaperworkStatus_2 = QSSHPNET.VBStrToHPStr(PaperworkStatus(1).PadRight(1), 1)
                            Else
                                .PaperworkStatus_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not PaperworkStatus(2) Is Nothing Then
                                .PaperworkStatus_3 = QSSHPNET.VBStrToHPStr(PaperworkStatus(2).PadRight(1), 1)
                            Else
                                .PaperworkStatus_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not PaperworkStatus(3) Is Nothing Then
                                .PaperworkStatus_4 = QSSHPNET.VBStrToHPStr(PaperworkStatus(3).PadRight(1), 1)
                            Else
                                .PaperworkStatus_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not PaperworkStatus(4) Is Nothing Then
                                .PaperworkStatus_5 = QSSHPNET.VBStrToHPStr(PaperworkStatus(4).PadRight(1), 1)
                            Else
                                .PaperworkStatus_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not PaperworkStatus(5) Is Nothing Then
                                .PaperworkStatus_6 = QSSHPNET.VBStrToHPStr(PaperworkStatus(5).PadRight(1), 1)
                            Else
                                .PaperworkStatus_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not AuditId Is Nothing Then
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                            ' The QDBI layout stores AuditTime as an 8-digit unsigned number,
                            ' while the HP layout uses VarToCOMP with the same width.
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                            If Not PkPosting Is Nothing Then
                                ' The 20-character PkPosting and the 60-character Comment have the
                                ' same widths in both layouts.
                                .PkPosting = QSSHPNET.VBStrToHPStr(PkPosting.PadRight(20), 20)
                            Else
                                .PkPosting = QSSHPNET.VBStrToHPStr(Space(20), 20)
                            End If
                            If Not Comment Is Nothing Then
                                .Comment = QSSHPNET.VBStrToHPStr(Comment.PadRight(60), 60)
                            Else
                                .Comment = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If
                            ' The returned string is built by the interface structure from the
                            ' values just assigned, so it reflects this call's field values.
                            Return (PERPAY.D_APP_POSITION.sQDBIInt.AsString())
                        End With
                    Catch ex As Exception
                        ' The modal message box appears before the rethrow, so the caller receives
                        ' the exception only after the dialog is closed. The new exception carries
                        ' the original message and stack trace as text, not as an InnerException.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_APP_POSITION.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_APP_POSITION.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' This branch covers "QSSHP" and every other value, making the HP layout the
                ' default.
                Case Else
                    Try
                        ' The HP interface structure is filled in the same way as the QDBI one,
                        ' but with different widths, converters and extra fields.
                        With PERPAY.D_APP_POSITION.sHPInt
                            If Not DiSsn Is Nothing Then
                                ' Unlike the QDBI branch, DiSsn here is a plain 2-character string
                                ' with no InflateString step. For example, "7" becomes "7 ".
                                .DiSsn = QSSHPNET.VBStrToHPStr(DiSsn.PadRight(2), 2)
                            Else
                                .DiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Ssn0 takes a single digit, and the 9-digit Ssn follows it as a
                            ' separate slot.
                            .Ssn0 = QSSHPNET.VarToHPUnsignedNum(Ssn0, 1, 0)
                            .Ssn = QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0)
                            If Not DiNo Is Nothing Then
                                .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                            Else
                                .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .Position = QSSHPNET.VarToHPUnsignedNum(Position, 6, 0)
                            ' JobCode uses the COMP converter here. Position, just above, keeps
                            ' the unsigned-number form in both layouts.
                            .JobCode = QSSHPNET.VarToCOMP(JobCode, 6, 0)
                            ' VBDateToCOMP is used for every date in this branch, including
                            ' IntDate, OfferDate, the reserve dates, LetterSentDate, PaperworkDate
                            ' and AuditDate.
                            .DateApplied = QSSHPNET.VBDateToCOMP(DateApplied)
                            .DateExpires = QSSHPNET.VBDateToCOMP(DateExpires)
                            If Not IntDiNo Is Nothing Then
                                .IntDiNo = QSSHPNET.VBStrToHPStr(IntDiNo.PadRight(2), 2)
                            Else
                                .IntDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' IntSsn0 and IntSsn mirror the Ssn0 and Ssn pair with widths 1 and 9.
                            .IntSsn0 = QSSHPNET.VarToHPUnsignedNum(IntSsn0, 1, 0)
                            .IntSsn = QSSHPNET.VarToHPUnsignedNum(IntSsn, 9, 0)
                            .IntDate = QSSHPNET.VBDateToCOMP(IntDate)
                            ' Rating has 4 digits in both layouts, but uses COMP here instead of
                            ' the unsigned form.
                            .Rating = QSSHPNET.VarToCOMP(Rating, 4, 0)
                            If Not Status Is Nothing Then
                                .Status = QSSHPNET.VBStrToHPStr(Status.PadRight(1), 1)
                            Else
                                .Status = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not FutureCons Is Nothing Then
                                .FutureCons = QSSHPNET.VBStrToHPStr(FutureCons.PadRight(1), 1)
                            Else
                                .FutureCons = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not RefusalCode Is Nothing Then
                                .RefusalCode = QSSHPNET.VBStrToHPStr(RefusalCode.PadRight(2), 2)
                            Else
                                .RefusalCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .OfferDate = QSSHPNET.VBDateToCOMP(OfferDate)
                            If Not ReserveFlag Is Nothing Then
                                .ReserveFlag = QSSHPNET.VBStrToHPStr(ReserveFlag.PadRight(2), 2)
                            Else
                                .ReserveFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not ReserveSite Is Nothing Then
                                .ReserveSite = QSSHPNET.VBStrToHPStr(ReserveSite.PadRight(4), 4)
                            Else
                                .ReserveSite = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            .ReserveStartDate = QSSHPNET.VBDateToCOMP(ReserveStartDate)
                            .ReserveEndDate = QSSHPNET.VBDateToCOMP(ReserveEndDate)
                            .LetterSentDate = QSSHPNET.VBDateToCOMP(LetterSentDate)
                            If Not LetterFile Is Nothing Then
                                .LetterFile = QSSHPNET.VBStrToHPStr(LetterFile.PadRight(8), 8)
                            Else
                                .LetterFile = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Not Notice Is Nothing Then
                                .Notice = QSSHPNET.VBStrToHPStr(Notice.PadRight(8), 8)
                            Else
                                .Notice = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .PaperworkDate = QSSHPNET.VBDateToCOMP(PaperworkDate)
                            ' The same six-element mapping as in the QDBI branch applies, so
                            ' PaperworkStatus must again hold at least six elements.
                            If Not PaperworkStatus(0) Is Nothing Then
                                .PaperworkStatus_1 = QSSHPNET.VBStrToHPStr(PaperworkStatus(0).PadRight(1), 1)
                            Else
                                .PaperworkStatus_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not PaperworkStatus(1) Is Nothing Then
                                .PaperworkStatus_2 = QSSHPNET.VBStrToHPStr(PaperworkStatus(1).PadRight(1), 1)
                            Else
                                .PaperworkStatus_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not PaperworkStatus(2) Is Nothing Then
                                .PaperworkStatus_3 = QSSHPNET.VBStrToHPStr(PaperworkStatus(2).PadRight(1), 1)
                            Else
                                .PaperworkStatus_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not PaperworkStatus(3) Is Nothing Then
                                .PaperworkStatus_4 = QSSHPNET.VBStrToHPStr(PaperworkStatus(3).PadRight(1), 1)
                            Else
                                .PaperworkStatus_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not PaperworkStatus(4) Is Nothing Then
                                .PaperworkStatus_5 = QSSHPNET.VBStrToHPStr(PaperworkStatus(4).PadRight(1), 1)
                            Else
                                .PaperworkStatus_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not PaperworkStatus(5) Is Nothing Then
                                .PaperworkStatus_6 = QSSHPNET.VBStrToHPStr(PaperworkStatus(5).PadRight(1), 1)
                            Else
                                .PaperworkStatus_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not AuditId Is Nothing Then
                                ' Only 4 characters here, so an 8-character ID such as "ABCDEFGH"
                                ' stays 8 long after PadRight and is passed with width 4.
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                            ' AuditTime uses COMP with 8 digits, matching the width used in the
                            ' QDBI branch.
                            .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                            ' PkDist is written only in this branch. Nothing becomes two spaces.
                            If Not PkDist Is Nothing Then
                                .PkDist = QSSHPNET.VBStrToHPStr(PkDist.PadRight(2), 2)
                            Else
                                .PkDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not PkPosting Is Nothing Then
                                .PkPosting = QSSHPNET.VBStrToHPStr(PkPosting.PadRight(20), 20)
                            Else
                                .PkPosting = QSSHPNET.VBStrToHPStr(Space(20), 20)
                            End If
                            If Not Comment Is Nothing Then
                                .Comment = QSSHPNET.VBStrToHPStr(Comment.PadRight(60), 60)
                            Else
                                .Comment = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If
                            ' Returns the HP interface structure's string, built from the values
                            ' assigned above.
                            Return (PERPAY.D_APP_POSITION.sHPInt.AsString())
                        End With
                    Catch ex As Exception
                        ' Error handling matches the QDBI branch: a dialog first, then an
                        ' ApplicationException whose text holds the original message and stack
                        ' trace.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_APP_POSITION.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_APP_POSITION.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
    End Structure
#End Region
End Class
