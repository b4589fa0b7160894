' Describes the D_PC_ASN_DETAIL record as a structure of public fields plus a dirty flag. It also
' reports how many bytes one record takes in either of two binary layouts: a format string picks
' HPStruct or QDBIStruct, and Marshal.SizeOf measures it. Only the constructor sets up usable
' reference fields, because the structure's default value leaves them as Nothing. D_PC_ASN_BONUS
' adds a private helper on its QDBIStruct that turns text into UTF-16 bytes. GetSize and
' StringToByteArray each show any failure in a message box and then rethrow it as an
' ApplicationException that carries the original message and stack trace as text.
Partial Public Class PERPAY

    Partial Public Structure D_PC_ASN_DETAIL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        'IsDirty is used to determine if the structure is modified, therefore should be rewritten to the master file

        Public EodDistNo As String
        Public EodSsn0 As Integer
        Public EodSsn As Integer
        Public EodYearNo As String
        Public EodDiSsn As String
        Public EodSsn20 As Integer
        Public EodSsn2 As Integer
        Public EodYear As String
        Public EodSeqNo As String
        Public EodAuditDate As DateTime
        Public EodAuditTime As Integer
        Public EodAuditId As String
        Public EodDetSeqNo As String
        Public EodDateStart As DateTime
        Public EodDateEnd As DateTime
        Public EodMonthsYear As Double
        Public EodDaysYear As Double
        Public EodHoursDay As Double
        Public EodWorkWeek As Integer
        Public EodAllowOverrideFlag As String
        Public EodPercent As Double
        Public EodShiftWorked As String
        Public EodRateHr As Double
        Public EodRateDa As Double
        Public EodPayRate As Double
        Public EodPayAnnBonus As Double
        Public EodPayAnnBase As Double
        Public EodPaySchedule As String
        Public EodEffDate As DateTime
        Public EodUploadPayDate As DateTime
        Public EodProjBase As Double
        Public EodProjBonus As Double
        Public EodPaidDaysBa As Double
        Public EodPaidDaysAa As Double
        Public EodPaidDaysTot As Double

        <ArraySize(6)> Public EodHdHoursDay() As Double
        Public EodUseHrsDayFlag As String
        Public EodFlagRfu As String
        Public EodPayrollEnd As String
        Public EodPayrollEndUpdDate As DateTime
        Public EodOverlapDays As Integer
        Public EodRfu As String

        ''' <summary>
        ''' One shared instance of each layout type serves only as the argument to Marshal.SizeOf in
        ''' GetSize, and its field values do not change the measured size.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' The dummy argument is ignored. A structure's default value skips this constructor, so
        ''' Tag, ExtraData and EodHdHoursDay stay Nothing unless the record is built with New
        ''' D_PC_ASN_DETAIL(anything).
        ''' </summary>
        Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' VB array bounds are upper indices, so this allocates 7 elements, indexes 0 through
            ' 6, all starting at zero.
            EodHdHoursDay = New Double(6) {}
        End Sub
        ''' <summary>
        ''' The format is trimmed and upper-cased before the check. Any other value, including
        ''' Nothing, measures HPStruct. The size comes from the layout structure, not from the
        ''' fields declared here.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' For example " qdbi " becomes "QDBI" and measures QDBIStruct, while "QDB" does not
            ' match and measures HPStruct.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch e As Exception
                    ' The user sees the error first, and then the caller gets a new
                    ' ApplicationException. The original exception is not attached as
                    ' InnerException; only its message and stack trace text survive.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PC_ASN_DETAIL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure

    Partial Public Structure D_PC_ASN_BONUS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
#Disable Warning IDE1006 ' Naming Styles
            ''' <summary>
            ''' UnicodeEncoding with default settings writes little-endian UTF-16 with no byte order
            ''' mark from GetBytes, two bytes per character for basic-plane text, so "AB" gives 4
            ''' bytes. A Nothing argument makes GetBytes throw, and the catch below handles that.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
#Enable Warning IDE1006 ' Naming Styles
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
End Class
