Option Strict Off
Option Explicit On

Imports System.Text
Imports System.IO
Imports System.Runtime.InteropServices
Imports TELTANOR.CPData.DBAccess
Imports TELTANOR.CPTrans.CPUtilities
Imports TELTANOR.CPData
Imports TELTANOR.DB.VBPDUtilities
Imports TELTANOR.CPTrans
Imports TELTANOR.CIDS.BPSP


Partial Public Class PERPAY

    ''' <summary>
    '''Payroll change log temporary file.
    ''' </summary>
    Partial Public Structure D_PI_CHANGE_LOG
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "QDBI-Structure"
        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Returns the record's marshaled bytes packed one byte per character, so the string
            ''' length equals Marshal.SizeOf of this structure.
            ''' </summary>
            Friend Function AsString() As String
                'Returns the structure as a string, for use when storing in a database.
                Dim ByteArray() As Byte
                ' Holds the unmanaged record size used both to allocate the buffer and to bound
                ' the copy.
                Dim StrSize As Integer            '   variable for record       '230895
                '                                       size value             '230895

                Try
                    ' Marshal.SizeOf measures the marshaled layout, not the managed size, so the
                    ' string keeps the fixed-width record length.
                    StrSize = Marshal.SizeOf(Me)
                    ' ReDim takes an upper bound, so a 10-byte record needs ReDim(9) to get 10
                    ' elements.
                    ReDim ByteArray(Marshal.SizeOf(Me) - 1)
                    ' This buffer is owned here and released with FreeHGlobal once the bytes are
                    ' copied out.
                    Dim pBuff As IntPtr = Marshal.AllocHGlobal(StrSize)
                    Try
                        Marshal.StructureToPtr(Me, pBuff, True)
                        ' Copies exactly StrSize bytes, filling the whole array, so no trailing
                        ' element stays unset.
                        Marshal.Copy(pBuff, ByteArray, 0, StrSize)
                    Finally
                        Marshal.FreeHGlobal(pBuff)
                    End Try

                    ' Each byte becomes one character, keeping positions in the string equal to
                    ' byte offsets in the record.
                    AsString = ByteArrayToString(ByteArray)


                Catch ex As Exception
                    ' Shows a modal message first and then throws; the new exception carries the
                    ' message and stack as text, not as an InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Me supplies only the size and type; the result is a new structure read from the
            ''' string.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                'Returns the a structure retrieved from a string.
                Dim StrSize As Integer            '   variable for record       '230895
                '                                       size value             '230895

                Try
                    ' StrSize is the record length the string is expected to match.
                    StrSize = Marshal.SizeOf(Me)

                    ' Converts each character to one ANSI byte and adds a terminating null; the
                    ' buffer belongs to this method.
                    Dim pBuff As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(StrSize)))

                    ' PtrToStructure reads the structure's marshaled size from the buffer and
                    ' copies it into a managed value, so the buffer can be freed afterwards.
                    FromString = CType(Marshal.PtrToStructure(pBuff, Me.GetType), QDBIStruct)
                    ' Freed only on success; on an exception the flow goes straight to the
                    ' handler.
                    Marshal.FreeHGlobal(pBuff)

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character so the result has one character per record byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As [String]
                'Util routine to convert a Byte array to string.
                'Do a bytewise copy to convert.  A character array
                'requires twice as much space as byte array.
                Dim strLen As Integer        ' Variable for string size value

                ' strLen is used only for the Nothing case below.
                Try
                    ' Marshal.SizeOf on a default structure value measures its type's layout, so
                    ' the field values do not matter.
                    strLen = Marshal.SizeOf(sQDBIInt)

                    ' Check special case of null byte array
                    If byteArray Is Nothing Then
                        ' A missing array yields a blank string of the full record length rather
                        ' than Nothing or an empty string.
                        ByteArrayToString = New [String](Space(1), strLen)
                    Else
                        Dim sHold As New System.Text.StringBuilder()
                        For Each ub As Byte In byteArray
                            ' Chr maps a byte above 127 through the ANSI code page, so every byte
                            ' still gives exactly one character.
                            sHold.Append(Chr(ub))
                        Next ub

                        ' The string has the same length as the byte array.
                        ByteArrayToString = sHold.ToString
                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try


            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so the result is twice the string
            ''' length and is not the reverse of ByteArrayToString's one-byte mapping.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' A new encoder per call; UnicodeEncoding with no arguments is little-endian
                    ' UTF-16 without a byte-order mark in GetBytes.
                    Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PI_CHANGE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
#End Region

    End Structure

    ''' <summary>
    '''Employment status detail record.
    ''' </summary>
    Partial Public Structure D_PI_EMP_DETAIL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty have no position in the record layout below; they are
        ''' in-memory state only.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary><b>1 byte</b></summary>
        ''' <remarks>SSN Qualifier</remarks>
        ''' <remarks> Position:2, Length:1 </remarks>
        Public DpdDiSsn As String

        ''' <summary><b>5 bytes</b></summary>
        ''' <remarks>Academic Year</remarks>
        ''' <remarks> Position:3, Length:5 </remarks>
        Public DpdYear As String

        ''' <summary><b>2 bytes</b></summary>
        ''' <remarks>Payroll Period</remarks>
        ''' <remarks> Position:8, Length:2 </remarks>
        Public DpdTerm As Integer

        ''' <summary><b>2 bytes</b></summary>
        ''' <remarks>Leave Type Code</remarks>
        ''' <remarks> Position:10, Length:2 </remarks>
        Public DpdSubTerm As Integer

        ''' <summary><b>4 bytes</b></summary>
        ''' <remarks>Employee Ssn</remarks>
        ''' <remarks> Position:12, Length:4 </remarks>
        Public DpdSsn0 As Integer

        ''' <summary><b>4 bytes</b></summary>
        ''' <remarks>Employee Ssn</remarks>
        ''' <remarks> Position:16, Length:4 </remarks>
        Public DpdSsn As Integer

        ''' <summary><b>1 byte</b></summary>
        ''' <remarks>SSN Qualifier</remarks>
        ''' <remarks> Position:20, Length:1 </remarks>
        Public DpdDiNo As String

        ''' <summary><b>5 bytes</b></summary>
        ''' <remarks>Academic Year</remarks>
        ''' <remarks> Position:21, Length:5 </remarks>
        Public DpdYearNo As String

        ''' <summary><b>2 bytes</b></summary>
        ''' <remarks>Payroll Period</remarks>
        ''' <remarks> Position:26, Length:2 </remarks>
        Public DpdTerm2 As Integer

        ''' <summary><b>2 bytes</b></summary>
        ''' <remarks>Leave Type Code</remarks>
        ''' <remarks> Position:28, Length:2 </remarks>
        Public DpdSubTerm2 As Integer

        ''' <summary><b>1 byte</b></summary>
        ''' <remarks>SSN Qualifier</remarks>
        ''' <remarks> Position:30, Length:1 </remarks>
        Public DpdDiSsn2 As String

        ''' <summary><b>4 bytes</b></summary>
        ''' <remarks>Employee Ssn</remarks>
        ''' <remarks> Position:31, Length:4 </remarks>
        Public DpdSsn02 As Integer

        ''' <summary><b>4 bytes</b></summary>
        ''' <remarks>Employee Ssn</remarks>
        ''' <remarks> Position:35, Length:4 </remarks>
        Public DpdSsn2 As Integer

        ''' <summary><b>4 bytes</b></summary>
        ''' <remarks>Sequence Number</remarks>
        ''' <remarks> Position:39, Length:4 </remarks>
        Public DpdRecordId As Integer

        ''' <summary><b>2 bytes</b></summary>
        ''' <remarks>Division Code</remarks>
        ''' <remarks> Position:43, Length:2 </remarks>
        Public DpdDivisionCode As String

        ''' <summary><b>4 bytes</b></summary>
        ''' <remarks>Department Code</remarks>
        ''' <remarks> Position:45, Length:4 </remarks>
        Public DpdDeptCode As String

        ''' <summary><b>4 bytes</b></summary>
        ''' <remarks>Section</remarks>
        ''' <remarks> Position:49, Length:4 </remarks>
        Public DpdSection As String

        ''' <summary><b>11 bytes</b></summary>
        ''' <remarks>Course Display Code</remarks>
        ''' <remarks> Position:53, Length:11 </remarks>
        Public DpdCourse As String

        ''' <summary><b>5 bytes</b></summary>
        ''' <remarks>Course View Code</remarks>
        ''' <remarks> Position:64, Length:5 </remarks>
        Public DpdCourseDesc As String

        ''' <summary><b>1 byte</b></summary>
        ''' <remarks>Instruction Method</remarks>
        ''' <remarks> Position:69, Length:1 </remarks>
        Public DpdInstrMethod As String

        ''' <summary><b>2 bytes</b></summary>
        ''' <remarks>Status Code</remarks>
        ''' <remarks> Position:70, Length:2 </remarks>
        Public DpdStatus As String

        ''' <summary><b>1 byte</b></summary>
        ''' <remarks>Organizational Reference Code</remarks>
        ''' <remarks> Position:72, Length:1 </remarks>
        Public DpdSrsPayType As String

        ''' <summary><b>1 byte</b></summary>
        ''' <remarks>Organizational Reference Code</remarks>
        ''' <remarks> Position:73, Length:1 </remarks>
        Public DpdIrregDaysHrs As String

        ''' <summary><b>34 bytes</b></summary>
        ''' <remarks>Job Code</remarks>
        ''' <remarks> Position:74, Length:34 </remarks>
        Public DpdHrsNeContact As String

        ''' <summary><b>1 byte</b></summary>
        ''' <remarks>Calendar Flag</remarks>
        ''' <remarks> Position:108, Length:1 </remarks>
        Public DpdSplitRetro As String

        ''' <summary><b>1 byte</b></summary>
        ''' <remarks>Reserved</remarks>
        ''' <remarks> Position:109, Length:1 </remarks>
        Public Filler As String

        ''' <summary><b>7 bytes</b></summary>
        ''' <remarks>Days Worked</remarks>
        ''' <remarks> Position:110, Length:7 </remarks>
        Public DpdDays As String

        ''' <summary><b>4 bytes</b></summary>
        ''' <remarks>Time Began</remarks>
        ''' <remarks> Position:117, Length:4 </remarks>
        Public DpdTimeBegin As String

        ''' <summary><b>4 bytes</b></summary>
        ''' <remarks>Ending time</remarks>
        ''' <remarks> Position:121, Length:4 </remarks>
        Public DpdTimeEnd As String

        ''' <summary><b>4 bytes, ChronZero = 0.00</b></summary>
        ''' <remarks>Beginning Date</remarks>
        ''' <remarks> Position:125, Length:4 </remarks>
        Public DpdDateStart As Date

        ''' <summary><b>4 bytes, ChronZero = 0.00</b></summary>
        ''' <remarks>Ending date</remarks>
        ''' <remarks> Position:129, Length:4 </remarks>
        Public DpdDateEnd As Date

        ''' <summary><b>2 bytes</b></summary>
        ''' <remarks>Number of Weeks</remarks>
        ''' <remarks> Position:133, Length:2 </remarks>
        Public DpdWeeks As Integer

        ''' <summary><b>1 byte</b></summary>
        ''' <remarks>General Position Class Code</remarks>
        ''' <remarks> Position:135, Length:1 </remarks>
        Public DpdConcurrentId As String

        ''' <summary><b>6 bytes, dec=1</b></summary>
        ''' <remarks>Full Time Scheduled Hours</remarks>
        ''' <remarks> Position:136, Length:5 </remarks>
        Public DpdWeeklyLoadHrs As Double

        ''' <summary><b>2 bytes</b></summary>
        ''' <remarks>Number of days/hours per calendar</remarks>
        ''' <remarks> Position:141, Length:2 </remarks>
        Public DpdTotalDays As Integer

        ''' <summary><b>7 bytes, dec=2</b></summary>
        ''' <remarks>Time Adjustment</remarks>
        ''' <remarks> Position:143, Length:6 </remarks>
        Public DpdFinalsAdj As Double

        ''' <summary><b>7 bytes, dec=2</b></summary>
        ''' <remarks>Total Hours</remarks>
        ''' <remarks> Position:149, Length:6 </remarks>
        Public DpdTotalHours As Double

        ''' <summary><b>8 bytes</b></summary>
        ''' <remarks>Room</remarks>
        ''' <remarks> Position:155, Length:8 </remarks>
        Public DpdRoom As String

        ''' <summary><b>7 bytes, dec=3</b></summary>
        ''' <remarks>Units</remarks>
        ''' <remarks> Position:163, Length:8 </remarks>
        Public DpdUnits As Double

        ''' <summary><b>8 bytes</b></summary>
        ''' <remarks>Cost Center</remarks>
        ''' <remarks> Position:171, Length:8 </remarks>
        Public DpdAcctclassExt As String

        ''' <summary><b>2 bytes</b></summary>
        ''' <remarks>Salary Schedule</remarks>
        ''' <remarks> Position:179, Length:2 </remarks>
        Public DpdSalarySched As Integer

        ''' <summary><b>2 bytes</b></summary>
        ''' <remarks>Pay Range</remarks>
        ''' <remarks> Position:181, Length:2 </remarks>
        Public DpdRangeOrClass As String

        ''' <summary><b>2 bytes</b></summary>
        ''' <remarks>Step</remarks>
        ''' <remarks> Position:183, Length:2 </remarks>
        Public DpdStep As Integer

        ''' <summary><b>5 bytes</b></summary>
        ''' <remarks>Retirement Account Number</remarks>
        ''' <remarks> Position:185, Length:5 </remarks>
        Public DpdRetAc As String

        ''' <summary><b>3 bytes</b></summary>
        ''' <remarks>Retirement Plan Code</remarks>
        ''' <remarks> Position:190, Length:3 </remarks>
        Public DpdRetPc As String

        ''' <summary><b>3 bytes</b></summary>
        ''' <remarks>Retirement Calendar Code</remarks>
        ''' <remarks> Position:193, Length:3 </remarks>
        Public DpdRetCc As String

        ''' <summary><b>1 byte</b></summary>
        ''' <remarks>Pay Type</remarks>
        ''' <remarks> Position:196, Length:1 </remarks>
        Public DpdPayType As String

        ''' <summary><b>1 byte</b></summary>
        ''' <remarks>Pay Schedule</remarks>
        ''' <remarks> Position:197, Length:1 </remarks>
        Public DpdPaySched As String

        ''' <summary><b>1 byte</b></summary>
        ''' <remarks>Deduction Profile</remarks>
        ''' <remarks> Position:198, Length:1 </remarks>
        Public DpdStaDedProfile As String

        ''' <summary><b>7 bytes, dec=2</b></summary>
        ''' <remarks>Old Pay Rate</remarks>
        ''' <remarks> Position:199, Length:6 </remarks>
        Public DpdOldRate As Double

        ''' <summary><b>7 bytes, dec=2</b></summary>
        ''' <remarks>Old Pay Rate</remarks>
        ''' <remarks> Position:205, Length:6 </remarks>
        Public DpdOldPayment As Double

        ''' <summary><b>2 bytes</b></summary>
        ''' <remarks>Payroll Period Beginning Date</remarks>
        ''' <remarks> Position:211, Length:2 </remarks>
        Public DpdPayrollBeg As String

        ''' <summary><b>2 bytes</b></summary>
        ''' <remarks>Payroll Period Ending Date</remarks>
        ''' <remarks> Position:213, Length:2 </remarks>
        Public DpdPayrollEnd As String

        ''' <summary><b>4 bytes, ChronZero = 860101</b></summary>
        ''' <remarks>Date Posted</remarks>
        ''' <remarks> Position:215, Length:4 </remarks>
        Public DpdDatePosted As Date

        ''' <summary><b>56 bytes</b></summary>
        ''' <remarks>Reserved for Future Use</remarks>
        ''' <remarks> Position:219, Length:56 </remarks>
        Public Rfu As String

        ''' <summary><b>4 bytes</b></summary>
        ''' <remarks>Audit ID</remarks>
        ''' <remarks> Position:275, Length:4 </remarks>
        Public DpdAuditId As String

        ''' <summary><b>4 bytes, ChronZero = 860101</b></summary>
        ''' <remarks>Last Audit Date</remarks>
        ''' <remarks> Position:279, Length:4 </remarks>
        Public DpdAuditDate As Date

        ''' <summary><b>4 bytes</b></summary>
        ''' <remarks>Last Audit Time</remarks>
        ''' <remarks> Position:283, Length:4 </remarks>
        Public DpdAuditTime As Integer

        ''' <summary>
        ''' Shared default values kept only so Marshal.SizeOf can measure each storage layout.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' The parameter exists only to allow a constructor that runs this setup; its value is
        ''' never read.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' A structure made without this constructor leaves Tag and ExtraData as Nothing, so
            ' callers relying on them must use it.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Only "QDBI", after trimming and upper-casing, selects the SQL layout; any other value,
        ''' including Nothing or an empty string, gets the Hyper layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            If Trim(UCase(DataFormatString)) = "QDBI" Then

                'For SQL Implementation
                Try
                    ' Size in bytes of the QDBI marshaled layout, which is the length of the
                    ' stored string.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try


            Else

                'For Hyper Implementation 
                Try
                    ' Size in bytes of the Hyper marshaled layout, which can differ from the QDBI
                    ' size.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PI_EMP_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
End Class
