' Builds a fixed-width record string from this structure's fields, in one of two layouts chosen by
' the format argument. "QDBI" fills the sQDBIInt record and any other value fills the sHPInt
' record. Each string field is padded to the width of its slot, and a null field becomes spaces.
' Date and time fields go through QSSHPNET numeric converters. The chosen record's own AsString
' then produces the result. On any error the method shows a message box and throws an
' ApplicationException, so no string is returned.
Option Strict Off
Option Explicit On

Imports System
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure M_PAY_BATCH
        Implements IMasterfileRetriever
        '    Reference Code - Distribution
        Public Dim PbcRefDist As String
        '    Reference Code - Year
        Public Dim PbcRefYear As String
        '    Batch Control - Number
        Public Dim PbcNo As String
        '    Batch Control - Description
        Public Dim PbcDesc As String
        '    Batch Control - Payroll Schedule
        Public Dim PbcPaySched As String
        '    Batch Control - From Payroll
        Public Dim PbcPayrollBeg As String
        '    Batch Control - To Payroll
        Public Dim PbcPayrollEnd As String
        '    Batch Control - Status
        Public Dim PbcStatus As String
        '    Filler - End of record
        Public Dim PbcFiller As String


        '    Date - Opened
        '    Date - Closed
        '    Date - Released
        '    Date - Processed
        '    Date - Last Modification
        '    Time - Opened
        '    Time - Closed
        '    Time - Released
        '    Time - Processed
        '    Time - Last Modification
        '    User ID - Opened
        '    User ID - Closed
        '    User ID - Released
        '    User ID - Processed
        '    User ID - Last Modification

        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Holds the normalised layout selector, and is compared once to choose the branch.
            Dim sDFormat As String

            ' Trimming and upper-casing make the test ignore case and outer spaces. For example, "
            ' qdbi " becomes "QDBI" and selects the QDBI layout.
            sDFormat = Trim(UCase(DataFormatString))
            ' Only an exact "QDBI" after normalising takes this branch. Every other value,
            ' including blank or unknown names, falls through to the sHPInt layout below.
            If sDFormat = "QDBI" Then
                Try
                    ' Every field of sQDBIInt is assigned inside this With block before its
                    ' AsString is called at the end. A field added to the record but not set here
                    ' keeps whatever value the record already held.
                    With sQDBIInt
                        ' The distribution code uses a 3-character slot and goes through
                        ' InflateString with "0". The other layout uses a plain 2-character string
                        ' for it.
                        If Me.PbcRefDist IsNot Nothing Then .PbcRefDist = QSSHPNET.InflateString(Me.PbcRefDist.PadRight(3), 3, "0", False) Else .PbcRefDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        ' The year uses a 4-character slot converted with the "XXXX" pattern. The
                        ' other layout stores it as a plain 2-character string.
                        If Me.PbcRefYear IsNot Nothing Then .PbcRefYear = QSSHPNET.VBStrToQDBIYear(Me.PbcRefYear.PadRight(4), "XXXX") Else .PbcRefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        ' PadRight fills short values out to the slot width, so "12" becomes "12
                        ' ". A null field is replaced by spaces of the same width instead of
                        ' throwing. PadRight never shortens a value that is already longer than
                        ' the slot.
                        If Me.PbcNo IsNot Nothing Then .PbcNo = QSSHPNET.VBStrToHPStr(Me.PbcNo.PadRight(4), 4) Else .PbcNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Me.PbcDesc IsNot Nothing Then .PbcDesc = QSSHPNET.VBStrToHPStr(Me.PbcDesc.PadRight(30), 30) Else .PbcDesc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Me.PbcPaySched IsNot Nothing Then .PbcPaySched = QSSHPNET.VBStrToHPStr(Me.PbcPaySched.PadRight(6), 6) Else .PbcPaySched = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If Me.PbcPayrollBeg IsNot Nothing Then .PbcPayrollBeg = QSSHPNET.VBStrToHPStr(Me.PbcPayrollBeg.PadRight(2), 2) Else .PbcPayrollBeg = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Me.PbcPayrollEnd IsNot Nothing Then .PbcPayrollEnd = QSSHPNET.VBStrToHPStr(Me.PbcPayrollEnd.PadRight(2), 2) Else .PbcPayrollEnd = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Me.PbcStatus IsNot Nothing Then .PbcStatus = QSSHPNET.VBStrToHPStr(Me.PbcStatus.PadRight(1), 1) Else .PbcStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Me.PbcFiller IsNot Nothing Then .PbcFiller = QSSHPNET.VBStrToHPStr(Me.PbcFiller.PadRight(1), 1) Else .PbcFiller = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' Dates are passed straight to the unsigned-number converter with no null
                        ' check, unlike the string fields above.
                        .PbcDateOpen = QSSHPNET.VBDateToHPUnsignedNum(Me.PbcDateOpen)
                        .PbcDateClosed = QSSHPNET.VBDateToHPUnsignedNum(Me.PbcDateClosed)
                        .PbcDateReleased = QSSHPNET.VBDateToHPUnsignedNum(Me.PbcDateReleased)
                        .PbcDateProcessed = QSSHPNET.VBDateToHPUnsignedNum(Me.PbcDateProcessed)
                        .PbcDateMod = QSSHPNET.VBDateToHPUnsignedNum(Me.PbcDateMod)
                        ' All five time fields use the same 8, 0 arguments, so a change to their
                        ' format must be made on each line.
                        .PbcTimeOpen = QSSHPNET.VarToHPUnsignedNum(Me.PbcTimeOpen, 8, 0)
                        .PbcTimeClosed = QSSHPNET.VarToHPUnsignedNum(Me.PbcTimeClosed, 8, 0)
                        .PbcTimeReleased = QSSHPNET.VarToHPUnsignedNum(Me.PbcTimeReleased, 8, 0)
                        .PbcTimeProcessed = QSSHPNET.VarToHPUnsignedNum(Me.PbcTimeProcessed, 8, 0)
                        .PbcTimeMod = QSSHPNET.VarToHPUnsignedNum(Me.PbcTimeMod, 8, 0)
                        ' User IDs get 8-character slots in this layout but 4-character slots in
                        ' the other.
                        If Me.PbcIdOpen IsNot Nothing Then .PbcIdOpen = QSSHPNET.VBStrToHPStr(Me.PbcIdOpen.PadRight(8), 8) Else .PbcIdOpen = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Me.PbcIdClosed IsNot Nothing Then .PbcIdClosed = QSSHPNET.VBStrToHPStr(Me.PbcIdClosed.PadRight(8), 8) Else .PbcIdClosed = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Me.PbcIdReleased IsNot Nothing Then .PbcIdReleased = QSSHPNET.VBStrToHPStr(Me.PbcIdReleased.PadRight(8), 8) Else .PbcIdReleased = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Me.PbcIdProcessed IsNot Nothing Then .PbcIdProcessed = QSSHPNET.VBStrToHPStr(Me.PbcIdProcessed.PadRight(8), 8) Else .PbcIdProcessed = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Me.PbcIdMod IsNot Nothing Then .PbcIdMod = QSSHPNET.VBStrToHPStr(Me.PbcIdMod.PadRight(8), 8) Else .PbcIdMod = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' The QDBI branch returns only here, through the function-name assignment.
                        AsString = sQDBIInt.AsString()
                    End With
                Catch ex As Exception
                    ' The error is shown to the user before it is rethrown, so callers still
                    ' receive the exception after the dialog.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    ' The new exception copies the original message and stack trace into its text.
                    ' The original exception object is not attached.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' These fields are set in the same order as in the QDBI branch. A field added
                    ' to the record needs a line in both branches.
                    With sHPInt
                        ' Here both reference codes are 2-character plain strings, compared with 3
                        ' and 4 characters in the QDBI layout.
                        If Me.PbcRefDist IsNot Nothing Then .PbcRefDist = QSSHPNET.VBStrToHPStr(Me.PbcRefDist.PadRight(2), 2) Else .PbcRefDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Me.PbcRefYear IsNot Nothing Then .PbcRefYear = QSSHPNET.VBStrToHPStr(Me.PbcRefYear.PadRight(2), 2) Else .PbcRefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Me.PbcNo IsNot Nothing Then .PbcNo = QSSHPNET.VBStrToHPStr(Me.PbcNo.PadRight(4), 4) Else .PbcNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Me.PbcDesc IsNot Nothing Then .PbcDesc = QSSHPNET.VBStrToHPStr(Me.PbcDesc.PadRight(30), 30) Else .PbcDesc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If Me.PbcPaySched IsNot Nothing Then .PbcPaySched = QSSHPNET.VBStrToHPStr(Me.PbcPaySched.PadRight(6), 6) Else .PbcPaySched = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If Me.PbcPayrollBeg IsNot Nothing Then .PbcPayrollBeg = QSSHPNET.VBStrToHPStr(Me.PbcPayrollBeg.PadRight(2), 2) Else .PbcPayrollBeg = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Me.PbcPayrollEnd IsNot Nothing Then .PbcPayrollEnd = QSSHPNET.VBStrToHPStr(Me.PbcPayrollEnd.PadRight(2), 2) Else .PbcPayrollEnd = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Me.PbcStatus IsNot Nothing Then .PbcStatus = QSSHPNET.VBStrToHPStr(Me.PbcStatus.PadRight(1), 1) Else .PbcStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Me.PbcFiller IsNot Nothing Then .PbcFiller = QSSHPNET.VBStrToHPStr(Me.PbcFiller.PadRight(1), 1) Else .PbcFiller = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' Dates and times here use the COMP converters instead of the
                        ' unsigned-number ones, with the same 8, 0 arguments for times.
                        .PbcDateOpen = QSSHPNET.VBDateToCOMP(Me.PbcDateOpen)
                        .PbcDateClosed = QSSHPNET.VBDateToCOMP(Me.PbcDateClosed)
                        .PbcDateReleased = QSSHPNET.VBDateToCOMP(Me.PbcDateReleased)
                        .PbcDateProcessed = QSSHPNET.VBDateToCOMP(Me.PbcDateProcessed)
                        .PbcDateMod = QSSHPNET.VBDateToCOMP(Me.PbcDateMod)
                        .PbcTimeOpen = QSSHPNET.VarToCOMP(Me.PbcTimeOpen, 8, 0)
                        .PbcTimeClosed = QSSHPNET.VarToCOMP(Me.PbcTimeClosed, 8, 0)
                        .PbcTimeReleased = QSSHPNET.VarToCOMP(Me.PbcTimeReleased, 8, 0)
                        .PbcTimeProcessed = QSSHPNET.VarToCOMP(Me.PbcTimeProcessed, 8, 0)
                        .PbcTimeMod = QSSHPNET.VarToCOMP(Me.PbcTimeMod, 8, 0)
                        ' Each user ID is padded to 4 characters, so "AB" becomes "AB  ", and a
                        ' null ID becomes four spaces.
                        If Me.PbcIdOpen IsNot Nothing Then .PbcIdOpen = QSSHPNET.VBStrToHPStr(Me.PbcIdOpen.PadRight(4), 4) Else .PbcIdOpen = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Me.PbcIdClosed IsNot Nothing Then .PbcIdClosed = QSSHPNET.VBStrToHPStr(Me.PbcIdClosed.PadRight(4), 4) Else .PbcIdClosed = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Me.PbcIdReleased IsNot Nothing Then .PbcIdReleased = QSSHPNET.VBStrToHPStr(Me.PbcIdReleased.PadRight(4), 4) Else .PbcIdReleased = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Me.PbcIdProcessed IsNot Nothing Then .PbcIdProcessed = QSSHPNET.VBStrToHPStr(Me.PbcIdProcessed.PadRight(4), 4) Else .PbcIdProcessed = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Me.PbcIdMod IsNot Nothing Then .PbcIdMod = QSSHPNET.VBStrToHPStr(Me.PbcIdMod.PadRight(4), 4) Else .PbcIdMod = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' This result is the sHPInt record's serialised form, built from the
                        ' values set above.
                        AsString = sHPInt.AsString()
                    End With
                Catch ex As Exception
                    ' The message text matches the QDBI branch exactly, so it does not say which
                    ' layout failed.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAY_BATCH.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End If
        End Function

    End Structure

End Class
