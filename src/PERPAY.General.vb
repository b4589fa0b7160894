Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure D_DIST_POSITION
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData stay Nothing unless the record is made with New(dummy), and so does
        ''' every array below. A structure declared with Dim or with New D_DIST_POSITION() gets none
        ''' of that initialization.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean 'Default is ok, not dirty until edited

        ''' <summary>
        ''' These fields carry no MarshalAs attributes, so the byte widths in the trailing comments
        ''' are not enforced by this declaration. For example, a Name longer than 30 characters is
        ''' kept whole in this structure.
        ''' </summary>
        Public RefDi As String                         '3 bytes
        Public RefYear As String                       '2 bytes
        Public Code As Integer                         '4 bytes
        Public RefDiFm As String                       '3 bytes
        Public RefYearFm As String                     '2 bytes
        Public CodeFm As Integer                       '4 bytes
        Public Dist As Integer                         '2 bytes
        Public Year As Integer                         '2 bytes
        Public SchedDi As String                       '3 bytes
        Public SchedYr As String                       '2 bytes
        Public SchedNo As String                       '3 bytes
        Public StartDate As Date                       '10 bytes
        Public EndDate As Date                         '10 bytes
        Public BoardDate As Date                       '10 bytes
        Public Name As String                          '30 bytes
        Public NameAbbr As String                      '15 bytes
        Public Location As Integer                     '10 bytes
        Public Notice As String                        '4 bytes
        Public PayRate As Double                       '10 bytes
        Public BudgetPay As Double                     '10 bytes
        Public BudgetBenefits As Double                '10 bytes
        Public Rfu4 As String                          '4 bytes
        Public DaysWeek As String                      '2 bytes removed
        '''<remark>Not Used Anymore</remark>
        Public Shift As String                         '1 bytes
        Public PayType As String                       '1 bytes
        Public JobFte As Double                        '10 bytes
        '''<remark>Not Used Anymore</remark>
        Public JobCat As Integer                       '2 bytes
        Public JobCode As Integer                      '4 bytes
        Public SchedRange As String                    '2 bytes
        Public SchedStep As String                     '1 bytes
        Public CalcFlag As String                      '1 bytes
        Public ExperienceType As String                '1 bytes
        '''<remark>Not Used Anymore</remark>
        Public ApplOpenDate As Date                    '3 bytes
        '''<remark>Not Used Anymore</remark>
        Public ApplCloseDate As Date                   '3 bytes
        Public SeniorityClass As String                '1 bytes
        Public Bonus As Double                         '10 bytes
        Public BonusPct As Double                      '10 bytes removed
        Public PerDiem As Double                       '10 bytes
        Public SplitFlag As String                     '1 bytes
        Public Rfu2 As String                          '1 bytes removed
        Public SupDiNo As String                       '3 bytes
        Public SupPos As Integer                       '4 bytes
        Public Rfu3 As String                          '1 bytes
        Public ContractType As String                  '1 bytes
        '''<remark>Not Used Anymore</remark>
        <ArraySize(2)> Public ReqCredential() As String      '7 bytes
        '''<remark>Not Used Anymore</remark>
        <ArraySize(2)> Public ReqSkill() As String           '5 bytes
        '''<remark>Not Used Anymore</remark>
        <ArraySize(2)> Public ReqExperience() As String      '3 bytes
        '''<remark>Not Used Anymore</remark>
        <ArraySize(2)> Public ReqExpYears() As Integer       '8 bytes
        '''<remark>Not Used Anymore</remark>
        <ArraySize(2)> Public ReqDegree() As String          '5 bytes
        '''<remark>Not Used Anymore</remark>
        <ArraySize(5)> Public ReqSubject() As Integer        '20 bytes
        '''<remark>Not Used Anymore</remark>
        <ArraySize(2)> Public ReqProgGrad() As Integer       '8 bytes removed
        '''<remark>Not Used Anymore</remark>
        <ArraySize(5)> Public ReqTest() As String            '20 bytes
        <ArraySize(5)> Public ReqTestScore() As Integer      '20 bytes
        '''<remark>Not Used Anymore</remark>
        <ArraySize(2)> Public ReqCr() As String              '7 bytes
        '''<remark>Not Used Anymore</remark>
        <ArraySize(2)> Public ReqSk() As String              '5 bytes
        '''<remark>Not Used Anymore</remark>
        <ArraySize(2)> Public ReqEx() As String              '3 bytes
        '''<remark>Not Used Anymore</remark>
        <ArraySize(2)> Public ReqDt() As String              '5 bytes
        '''<remark>Not Used Anymore</remark>
        <ArraySize(5)> Public ReqSu() As String              '20 bytes
        '''<remark>Not Used Anymore</remark>
        <ArraySize(2)> Public ReqPg() As String              '10 bytes
        '''<remark>Not Used Anymore</remark>
        <ArraySize(5)> Public ReqTs() As String              '20 bytes
        '''<remark>Not Used Anymore</remark>
        Public ReqRf As String                        '2 bytes
        Public ReqRfu As String                        '1 bytes
        Public WorkCalendar As Integer                 '2 bytes
        Public PositionStatus As String                '2 bytes
        Public RolloverStatus As String                '1 bytes
        Public MonthsYear As Double                    '10 bytes
        Public DaysYear As Double                      '10 bytes
        Public HoursDay As Double                      '10 bytes
        ''' <summary>
        ''' With an upper bound of 31 the array has 32 elements, indices 0 to 31.
        ''' </summary>
        <ArraySize(31)> Public BenMaskX1() As String        '31 bytes

        Public FteMultiplier As Double                 '10 bytes
        Public DisallowJobSharing As String            '1 bytes
        Public UsePosForBens As String                 '1 bytes
        Public DontProjOpen As String                  '1 bytes
        Public MaxOverlapDays As Integer               '2 bytes
        Public Rfu As String                           '155 bytes removed
        Public AuditId As String                       '8 bytes
        Public AuditDate As Date                       '3 bytes
        Public AuditTime As Integer                    '2 bytes
        Public Comment As String                       '30 bytes

        Public AbtLoc As Integer 'It used to be Byte(2) RefDiFm, in QDBI it is char


        ''' <summary>
        ''' GetSize measures these shared instances, so no record has to be built just to learn a
        ''' layout size.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct


        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so the argument
        ''' exists only to reach this initialization. Its value is never read.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)

            ' ReDim takes the upper bound, matching the ArraySize value. ReqCredential(2) has
            ' three elements (0 to 2) and ReqSubject(5) has six. String elements start as Nothing
            ' and Integer elements start as 0.
            ReDim Me.ReqCredential(2)
            ReDim Me.ReqSkill(2)
            ReDim Me.ReqExperience(2)
            ReDim Me.ReqExpYears(2)
            ReDim Me.ReqDegree(2)
            ReDim Me.ReqSubject(5)
            ReDim Me.ReqProgGrad(2)
            ReDim Me.ReqTest(5)
            ReDim Me.ReqTestScore(5)
            ReDim Me.ReqCr(2)
            ReDim Me.ReqSk(2)
            ReDim Me.ReqEx(2)
            ReDim Me.ReqDt(2)
            ReDim Me.ReqSu(5)
            ReDim Me.ReqPg(2)
            ReDim Me.ReqTs(5)
            ReDim Me.BenMaskX1(31)
        End Sub

        ''' <summary>
        ''' Only "QDBI", after Trim and UCase, selects the QDBI layout. Any other value,
        ''' including Nothing or an empty string, returns the HPStruct size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on an instance gives its marshaled size, not the size of the
                    ' managed object.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The two branches are told apart in the message by the names GetSizeQDBI and
                    ' GetSizeMPE. The caller gets an ApplicationException without the original as
                    ' InnerException.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
