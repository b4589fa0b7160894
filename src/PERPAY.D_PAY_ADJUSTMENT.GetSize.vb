' Turns a pay-adjustment value into fixed-layout record text in one of two layouts, chosen by a
' format string that is trimmed and upper-cased. "QDBI" selects the sQDBIInt record, and any other
' value, empty or null included, selects sHPInt. AsString copies each field into the chosen record
' through a converter suited to its type, then returns that record's own AsString. GetSize returns
' Marshal.SizeOf of the same record. GetSize is Shared and still reaches both records without an
' instance, so they are shared state that every AsString call overwrites in place.
Imports System.Math
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Partial Public Class PERPAY
    Partial Public Structure D_PAY_ADJUSTMENT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' The result depends only on the format string and never on any field value, which is why
        ''' this can be Shared.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            Dim vRetval As Integer
            ' This comparison trims and upper-cases, like the one in AsString. Passing "qdbi" or
            ' " QDBI" here returns the QDBI size, matching the QDBI record AsString would build.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf gives the unmanaged marshalled size of the record's layout,
                    ' which need not match its managed size; if the type cannot be marshalled it
                    ' throws into the Catch below.
                    vRetval = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The modal message box comes first, and the exception is raised only after it
                    ' is dismissed; the wrapper carries the original message and stack trace as
                    ' text, not as an inner exception.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_ADJUSTMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_ADJUSTMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                ' Every format other than QDBI takes this branch, and the messages below label it
                ' MPE.
                Try
                    vRetval = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_ADJUSTMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_ADJUSTMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
            Return vRetval
        End Function
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format is normalized once, so "qdbi " and "QDBI" choose the same layout; a null
            ' argument compares unequal to "QDBI" under VB string rules and falls to the second
            ' layout.
            Dim vDataFormatString As String = Trim(UCase(DataFormatString))
            Dim vRetval As String
            If vDataFormatString = "QDBI" Then
                Try
                    ' The shared record is written in place, so after this call it holds these
                    ' values until the next AsString call overwrites them.
                    With sQDBIInt
                        ' Each text field follows one rule. A null becomes blanks of the field
                        ' width. Otherwise PadRight widens the value to that width, but it never
                        ' cuts longer text, which reaches the converter at full length. Here the
                        ' width is 3 and InflateString also gets "0" and False; "12" becomes "12 "
                        ' before that call.
                        If Not PpjDiSsn Is Nothing Then
                            .PpjDiSsn = InflateString(PpjDiSsn.PadRight(3), 3, "0", False)
                        Else
                            .PpjDiSsn = InflateString(Space(3), 3, "0", False)
                        End If
                        ' Numeric and date fields go to their converters as they are, with no null
                        ' check here, so the converters alone decide how empty values are handled.
                        .PpjSsn = VarToHPUnsignedNum(PpjSsn, 9, 0)
                        If Not PpjYrNo Is Nothing Then
                            ' The year gets four characters here, against two in the other layout.
                            ' It goes through VBStrToQDBIYear with "XXXX" rather than
                            ' VBStrToHPStr.
                            .PpjYrNo = VBStrToQDBIYear(PpjYrNo.PadRight(4), "XXXX")
                        Else
                            .PpjYrNo = VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        .PpjSeqNo = VarToHPUnsignedNum(PpjSeqNo, 2, 0)
                        .PpjAdjSeqNo = VarToHPUnsignedNum(PpjAdjSeqNo, 2, 0)
                        .PpjAuditDate = VBDateToHPUnsignedNum(PpjAuditDate)
                        .PpjAuditTime = VarToHPUnsignedNum(PpjAuditTime, 8, 0)
                        If Not PpjAuditId Is Nothing Then
                            ' The audit id is eight characters wide here but four in the other
                            ' layout.
                            .PpjAuditId = VBStrToHPStr(PpjAuditId.PadRight(8), 8)
                        Else
                            .PpjAuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        .PpjPosition = VarToHPUnsignedNum(PpjPosition, 6, 0)
                        .PpjJobCode = VarToHPUnsignedNum(PpjJobCode, 6, 0)
                        ' Rate, units and RetBase use VarToQDBISignedNum here. The other layout
                        ' passes the same argument pairs (5, 2 and 9, 2) to VarToCOMP3.
                        .PpjRate = VarToQDBISignedNum(PpjRate, 5, 2)
                        .PpjUnits = VarToQDBISignedNum(PpjUnits, 5, 2)
                        If Not PpjRateType Is Nothing Then
                            .PpjRateType = VBStrToHPStr(PpjRateType.PadRight(1), 1)
                        Else
                            .PpjRateType = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpjUnitType Is Nothing Then
                            .PpjUnitType = VBStrToHPStr(PpjUnitType.PadRight(1), 1)
                        Else
                            .PpjUnitType = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpjPayType Is Nothing Then
                            ' A pay type of "AB" is padded to "AB  " before conversion, and a null
                            ' becomes four blanks.
                            .PpjPayType = VBStrToHPStr(PpjPayType.PadRight(4), 4)
                        Else
                            .PpjPayType = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not PpjStaDedProfile Is Nothing Then
                            .PpjStaDedProfile = VBStrToHPStr(PpjStaDedProfile.PadRight(6), 6)
                        Else
                            .PpjStaDedProfile = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not PpjPaySchedule Is Nothing Then
                            .PpjPaySchedule = VBStrToHPStr(PpjPaySchedule.PadRight(6), 6)
                        Else
                            .PpjPaySchedule = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not PpjPayrollBeg Is Nothing Then
                            .PpjPayrollBeg = VBStrToHPStr(PpjPayrollBeg.PadRight(2), 2)
                        Else
                            .PpjPayrollBeg = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PpjPayrollEnd Is Nothing Then
                            .PpjPayrollEnd = VBStrToHPStr(PpjPayrollEnd.PadRight(2), 2)
                        Else
                            .PpjPayrollEnd = VBStrToHPStr(Space(2), 2)
                        End If
                        .PpjRetBase = VarToQDBISignedNum(PpjRetBase, 9, 2)
                        If Not PpjRetCodes Is Nothing Then
                            .PpjRetCodes = VBStrToHPStr(PpjRetCodes.PadRight(8), 8)
                        Else
                            .PpjRetCodes = VBStrToHPStr(Space(8), 8)
                        End If
                        .PpjDateBegin = VBDateToHPUnsignedNum(PpjDateBegin)
                        .PpjDateEnd = VBDateToHPUnsignedNum(PpjDateEnd)
                        If Not PpjActive Is Nothing Then
                            .PpjActive = VBStrToHPStr(PpjActive.PadRight(1), 1)
                        Else
                            .PpjActive = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpjDisposition Is Nothing Then
                            .PpjDisposition = VBStrToHPStr(PpjDisposition.PadRight(1), 1)
                        Else
                            .PpjDisposition = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpjMf Is Nothing Then
                            .PpjMf = VBStrToHPStr(PpjMf.PadRight(8), 8)
                        Else
                            .PpjMf = VBStrToHPStr(Space(8), 8)
                        End If
                        ' The returned text comes from the record's own AsString, which is read
                        ' only after every field above has been set.
                        vRetval = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' Both branches use identical message text, so the text alone does not show
                    ' which layout failed.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_ADJUSTMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_ADJUSTMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If Not PpjDiSsn Is Nothing Then
                            ' This layout keeps DiSsn at two characters through VBStrToHPStr, with
                            ' no zero fill. It also sets PpjSsn0, a one-digit field that the QDBI
                            ' branch never sets.
                            .PpjDiSsn = VBStrToHPStr(PpjDiSsn.PadRight(2), 2)
                        Else
                            .PpjDiSsn = VBStrToHPStr(Space(2), 2)
                        End If
                        .PpjSsn0 = VarToHPUnsignedNum(PpjSsn0, 1, 0)
                        .PpjSsn = VarToHPUnsignedNum(PpjSsn, 9, 0)
                        If Not PpjYrNo Is Nothing Then
                            ' Only two characters of the year are kept here, padded the same way;
                            ' "2024" would reach VBStrToHPStr at full length, because PadRight
                            ' does not shorten it.
                            .PpjYrNo = VBStrToHPStr(PpjYrNo.PadRight(2), 2)
                        Else
                            .PpjYrNo = VBStrToHPStr(Space(2), 2)
                        End If
                        .PpjSeqNo = VarToHPUnsignedNum(PpjSeqNo, 2, 0)
                        .PpjAdjSeqNo = VarToHPUnsignedNum(PpjAdjSeqNo, 2, 0)
                        ' Audit date and time go through VBDateToCOMP and VarToCOMP here, where
                        ' the QDBI branch uses the unsigned-number converters; the begin and end
                        ' dates below follow the same split.
                        .PpjAuditDate = VBDateToCOMP(PpjAuditDate)
                        .PpjAuditTime = VarToCOMP(PpjAuditTime, 8, 0)
                        If Not PpjAuditId Is Nothing Then
                            ' With a width of 4, "AB" becomes "AB  " and a null becomes four
                            ' blanks.
                            .PpjAuditId = VBStrToHPStr(PpjAuditId.PadRight(4), 4)
                        Else
                            .PpjAuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        .PpjPosition = VarToHPUnsignedNum(PpjPosition, 6, 0)
                        .PpjJobCode = VarToHPUnsignedNum(PpjJobCode, 6, 0)
                        ' The rate and units arguments 5, 2 match those given to
                        ' VarToQDBISignedNum in the first branch, so only the converter differs
                        ' between the layouts.
                        .PpjRate = VarToCOMP3(PpjRate, 5, 2)
                        .PpjUnits = VarToCOMP3(PpjUnits, 5, 2)
                        If Not PpjRateType Is Nothing Then
                            .PpjRateType = VBStrToHPStr(PpjRateType.PadRight(1), 1)
                        Else
                            .PpjRateType = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpjUnitType Is Nothing Then
                            .PpjUnitType = VBStrToHPStr(PpjUnitType.PadRight(1), 1)
                        Else
                            .PpjUnitType = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpjPayType Is Nothing Then
                            .PpjPayType = VBStrToHPStr(PpjPayType.PadRight(4), 4)
                        Else
                            .PpjPayType = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not PpjStaDedProfile Is Nothing Then
                            .PpjStaDedProfile = VBStrToHPStr(PpjStaDedProfile.PadRight(6), 6)
                        Else
                            .PpjStaDedProfile = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not PpjPaySchedule Is Nothing Then
                            .PpjPaySchedule = VBStrToHPStr(PpjPaySchedule.PadRight(6), 6)
                        Else
                            .PpjPaySchedule = VBStrToHPStr(Space(6), 6)
                        End If
                        If Not PpjPayrollBeg Is Nothing Then
                            .PpjPayrollBeg = VBStrToHPStr(PpjPayrollBeg.PadRight(2), 2)
                        Else
                            .PpjPayrollBeg = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not PpjPayrollEnd Is Nothing Then
                            .PpjPayrollEnd = VBStrToHPStr(PpjPayrollEnd.PadRight(2), 2)
                        Else
                            .PpjPayrollEnd = VBStrToHPStr(Space(2), 2)
                        End If
                        ' RetBase keeps the wider 9, 2 arguments in both layouts.
                        .PpjRetBase = VarToCOMP3(PpjRetBase, 9, 2)
                        If Not PpjRetCodes Is Nothing Then
                            .PpjRetCodes = VBStrToHPStr(PpjRetCodes.PadRight(8), 8)
                        Else
                            .PpjRetCodes = VBStrToHPStr(Space(8), 8)
                        End If
                        .PpjDateBegin = VBDateToCOMP(PpjDateBegin)
                        .PpjDateEnd = VBDateToCOMP(PpjDateEnd)
                        If Not PpjActive Is Nothing Then
                            .PpjActive = VBStrToHPStr(PpjActive.PadRight(1), 1)
                        Else
                            .PpjActive = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpjDisposition Is Nothing Then
                            .PpjDisposition = VBStrToHPStr(PpjDisposition.PadRight(1), 1)
                        Else
                            .PpjDisposition = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not PpjMf Is Nothing Then
                            ' PpjMf is eight characters wide in both layouts.
                            .PpjMf = VBStrToHPStr(PpjMf.PadRight(8), 8)
                        Else
                            .PpjMf = VBStrToHPStr(Space(8), 8)
                        End If
                        ' This branch's text likewise comes from its record, read after every
                        ' field above has been assigned.
                        vRetval = sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_ADJUSTMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_ADJUSTMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
            ' vRetval is set on every path that does not throw, so a normal return always carries
            ' the chosen record's text.
            Return vRetval
        End Function
    End Structure
End Class
