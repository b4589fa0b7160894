' Holds record-layout code for the PERPAY class: a private QDBIStruct nested in PHST_D_FORMAT with
' helpers that turn a byte buffer into a string and a string into bytes, and the PHST_D_JOB_HIST
' record whose public fields carry one job-history entry. The PHST_D_JOB_HIST constructor
' allocates its array fields. Its shared GetSize reports the unmanaged byte size of either the
' QDBI or the HP layout by passing a shared instance of that layout to Marshal.SizeOf. Every error
' path shows a message box and then throws an ApplicationException carrying the original message
' and stack trace, so a failure both interrupts the user and reaches the caller.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports VB = Microsoft.VisualBasic
Imports QSSRET.QRET
Imports System.Text
Imports Str = Microsoft.VisualBasic.Strings

Partial Public Class PERPAY

    Partial Public Structure PHST_D_FORMAT
        Implements TELTANORNetBase.IMasterfileRetriever

#Region " **START** Structure QDBIStruct **START** "
        Partial Private Structure QDBIStruct
            'Declare variables FIRST, as "Name As type",
            '    with a comma except for last variable
            ' do NOT use Initialize() in declaration of variables in Structure.

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The size is computed before the null check, so it is taken on every call; it
                    ' sets the width of the blank string returned for a missing buffer.
                    Dim RSize As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A Nothing buffer yields a string of spaces as long as the QDBI layout is in
                    ' bytes rather than an empty string; a 40-byte layout, for example, gives 40
                    ' spaces.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), RSize)
                    End If
                    Dim sResult As String = ""
                    ' Each byte becomes one character through Chr, so the result has exactly one
                    ' character per byte; bytes {72, 105} give "Hi". Chr maps codes above 127
                    ' through the current ANSI code page.
                    For Each bt As Byte In byteArray
                        sResult &= Chr(bt).ToString
                    Next
                    Return sResult
                Catch ex As Exception
                    ' Any failure is shown to the user and then rethrown as an
                    ' ApplicationException, so the caller still receives the error.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes UTF-16 little-endian with no byte order mark, two
                    ' bytes per character, so "Hi" becomes {72, 0, 105, 0}. A Nothing string makes
                    ' GetBytes throw, which ends in the ApplicationException below.
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PHST_D_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region

    End Structure

    Partial Public Structure PHST_D_JOB_HIST
        Implements TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public SsnDiNo As String
        Public Ssn0 As Integer
        Public Ssn As Integer
        Public PosDiNo As String
        Public Position As Integer
        Public DiNo As String
        Public YearNo As String
        Public LastName As String
        Public FirstName As String
        Public MidInit As String
        Public EmpType As String
        Public BargUnitNo As String
        Public ReportCode As String
        Public ReportCodeName As String
        Public ReportCodeNameAbbr As String
        Public ContractType As String
        Public PosName As String
        Public PosNameAbbr As String
        Public PosStartDate As System.DateTime
        Public PosEndDate As System.DateTime
        Public PosComment As String
        Public JobCat As Integer
        Public JobCatName As String
        Public JobCatNameAbbr As String
        Public JobCode As Integer
        Public JobCodeName As String
        Public JobCodeNameAbbr As String
        Public Location As Integer
        Public LocationName As String
        Public LocationNameAbbr As String
        Public Fte As Double
        Public FteMultiplier As Double
        Public FteStartDate As System.DateTime
        Public EmpPosStartDate As System.DateTime
        Public EmpPosEndDate As System.DateTime
        Public EmpPosComment As String
        Public PercentOfPos As Double
        Public HoursDay As Double
        ''' <summary>
        ''' The ArraySize values on this and the other array fields match the numbers the
        ''' constructor uses as each array's VB upper bound.
        ''' </summary>
        <ArraySize(6)>
        Public HoursDayWeek As Double()
        Public DaysYear As Double
        Public MonthsYear As Double
        Public WorkCalDays As Double
        Public SalarySched As String
        Public RangeOrClass As String
        Public [Step] As String
        Public CellAmount As Double
        Public AdvDate As System.DateTime
        Public AdvSalarySched As String
        Public AdvRangeOrClass As String
        Public AdvStep As String
        Public AdvCellAmount As Double
        Public Seniority As String
        Public SeniorityName As String
        Public SeniorityNameAbbr As String
        Public SeniorityHours As Double
        Public PerDiemDays As Double
        Public PayRateEo As Double
        Public PayRatePpp As Double
        Public AnnualBase As Double
        Public AddtlPay As Double
        Public DegreePay As Double
        Public PercentBonus As Double
        Public PerDiemBonus As Double
        Public LongBonus As Double
        Public OtherBonus As Double
        Public PafDate As System.DateTime
        Public PafId As String
        Public PafName As String
        Public PafNameAbbr As String
        Public HireDate As System.DateTime
        Public TermDate As System.DateTime
        Public TermNo As String
        Public TermName As String
        Public TermNameAbbr As String
        Public EffectiveDate As System.DateTime
        <ArraySize(4)>
        Public UserField As String()
        Public AdjStartDate As System.DateTime
        Public EffDate As System.DateTime
        Public EoFte As Double
        Public MaGroup As String
        Public W4ControlGroup As String
        Public PayHourlyRate As Double
        Public PayBaseRet As Double
        Public Rfu As String
        <ArraySize(19)>
        Public Flag As String()
        Public RecordId1 As String
        Public RecordId2 As String
        Public AuditAddId As String
        Public AuditAddDate As System.DateTime
        Public AuditAddTime As Integer
        Public AuditChangeId As String
        Public AuditChangeDate As System.DateTime
        Public AuditChangeTime As Integer

        ''' <summary>
        ''' These shared instances are used only as arguments to Marshal.SizeOf in GetSize, where
        ''' their layout type, not their field values, fixes the reported size.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' VB structures cannot declare a parameterless Sub New, so the argument only makes this
        ''' constructor possible and is never read. A PHST_D_JOB_HIST created without calling it has
        ''' Nothing in Tag, ExtraData and all three arrays.
        ''' </summary>
        Public Sub New(ByVal dummy As String)

            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' VB array sizes are upper bounds, so these lines give 7, 5 and 20 elements, indexed
            ' from 0.
            HoursDayWeek = New Double(6) {}
            UserField = New String(4) {}
            Flag = New String(19) {}
        End Sub


#Region " Code to get the size of this structure "

        ''' <summary>
        ''' IMPORTANT!!! must be here for IMasterfileRetriever.
        ''' </summary>
        ''' <param name="DataFormatString"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            'DataFormatString = qdbi, qdbe, mpe, whatever

            Dim RSize As Integer

            ' The match is made after Trim and UCase. Any other value, including Nothing or
            ' an empty string, falls through to the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf returns the unmanaged size of the instance's layout type, so
                    ' the result is the width of one QDBI record.
                    RSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else
                Try
                    ' Every value other than QDBI lands here; "qdbe", "MPE" and Nothing all return
                    ' the HP layout size.
                    RSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

            ' RSize is returned only after one branch has assigned it, because each failure throws
            ' instead of falling through with 0.
            Return RSize

        End Function

#End Region

    End Structure

End Class
