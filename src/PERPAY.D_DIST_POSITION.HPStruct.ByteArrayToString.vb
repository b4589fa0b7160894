' Lays out a fixed-width record of character fields for marshaling to unmanaged memory, and
' converts between strings and byte arrays. QDBIStruct.AsString measures the record with
' Marshal.SizeOf, writes it into an unmanaged block with StructureToPtr, copies that block back
' into a managed byte array, frees the block, and passes the bytes to ByteArrayToString.
' ByteArrayToString makes one character per byte, or a run of spaces sized to sHPInt when given
' Nothing. StringToByteArray encodes as UTF-16, so it gives two bytes per character and does not
' undo ByteArrayToString. Each helper shows a message box on failure and then throws an
' ApplicationException that carries the original message and stack trace.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports TELTANOR.CP3Shared.TELTANORUtility.Utilities
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSNETShared


Partial Public Class PERPAY
    Partial Public Structure D_DIST_POSITION
        Implements IMasterfileRetriever


        Partial Private Structure HPStruct

            ''' <summary>
            ''' Builds the string by appending one character per input byte, so the result is as
            ''' long as the array. For example, bytes 65, 66, 32 give "AB ". Nothing gives a string
            ''' of spaces whose length is the marshaled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The size is measured on every call, but only the Nothing branch below uses
                    ' it.
                    Dim myStringLen As Integer = SizeOf(sHPInt)

                    ' A missing array still returns a string of the expected width, so callers get
                    ' a blank value of fixed length instead of an exception.
                    If IsNothing(byteArray) Then
                        ' Space(1) is a one-character string that converts to the Char overload's
                        ' single space, which is then repeated myStringLen times. If that size
                        ' were 10, the result would be ten spaces.
                        Return New String(Space(1), myStringLen)
                    End If

                    ' An empty, non-Nothing array skips the loop and returns this empty string,
                    ' not the padded blank.
                    Dim str As String = ""
                    For Each j As Byte In byteArray
                        ' Chr maps byte values 0 to 127 straight to ASCII. Values above 127 go
                        ' through the current ANSI code page, so the text for those bytes depends
                        ' on the machine's culture settings. Repeated concatenation copies the
                        ' growing string each time, which makes cost grow with the square of the
                        ' length.
                        str &= Chr(j).ToString
                    Next j

                    Return str
                Catch ex As Exception
                    ' The message box appears first and blocks until dismissed; only then does the
                    ' exception below propagate.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    ' The new exception holds the original message and stack trace only as text;
                    ' the caught exception is not attached as InnerException.
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Encodes the string as UTF-16 little-endian, with two bytes per character and no byte
            ''' order mark. For example, "AB" gives 65, 0, 66, 0. Passing that array to
            ''' ByteArrayToString would give four characters, so the two methods are not a round
            ''' trip.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    ' A Nothing string makes GetBytes throw ArgumentNullException, which the
                    ' handler below turns into a message box and an ApplicationException.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    ' Same report-then-throw pattern as ByteArrayToString: the message box blocks
                    ' first, and the exception keeps the original details only as text.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Each field is an inline array whose SizeConst fixes its width. Declaration order
            ''' sets the byte order of the marshaled record, so reordering, resizing or inserting
            ''' fields moves every later field. Each array must hold exactly its SizeConst length
            ''' when AsString marshals it, or StructureToPtr fails on the length mismatch.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDiFm() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYearFm() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend CodeFm() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SchedNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend StartDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BoardDate() As Char
            ''' <summary>
            ''' At 30 characters, this is the widest field before Comment; in declaration order it
            ''' sits at character offset 52.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Location() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Notice() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PayRate() As Char
            ''' <summary>
            ''' These two 12-character fields are the widest numeric-looking fields in the record.
            ''' Their contents are kept as characters, with no numeric formatting applied here.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend BudgetPay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend BudgetBenefits() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Rfu4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DaysWeek() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Shift() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PayType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend JobFte() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend JobCat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend JobCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SchedRange() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SchedStep() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CalcFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExperienceType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ApplOpenDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ApplCloseDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeniorityClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Bonus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BonusPct() As Char
            ''' <summary>
            ''' This width of 5 is the only odd size among the fields above; the running width
            ''' reaches 213 characters after it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend PerDiem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SplitFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Rfu2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SupPos() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Rfu3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ContractType() As Char
            ''' <summary>
            ''' The numbered groups that follow repeat fixed widths: three slots of 8 here, then
            ''' three of 4, three of 2, three of 4, three of 2, six of 4, three of 4, six of 4 and
            ''' six of 4. After the last test-score slot, the record has reached 371 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ReqCredential_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ReqCredential_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ReqCredential_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSkill_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSkill_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSkill_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqExperience_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqExperience_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqExperience_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqExpYears_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqExpYears_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqExpYears_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqDegree_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqDegree_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqDegree_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSubject_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSubject_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSubject_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSubject_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSubject_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSubject_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqProgGrad_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqProgGrad_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqProgGrad_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTest_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTest_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTest_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTest_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTest_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTest_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTestScore_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTestScore_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTestScore_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTestScore_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTestScore_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTestScore_6() As Char
            ''' <summary>
            ''' These 27 single-character fields pair with the numbered groups above: 3 each for the
            ''' first four groups, 6 for subjects, 3 for program slots and 6 for tests. Together
            ''' they add 27 characters, reaching 398.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqCr_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqCr_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqCr_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSk_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSk_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSk_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqEx_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqEx_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqEx_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqDt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqDt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqDt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSu_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSu_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSu_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSu_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSu_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSu_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqPg_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqPg_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqPg_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqTs_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqTs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqTs_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqTs_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqTs_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqTs_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqRf() As Char
            ''' <summary>
            ''' This 24-character block follows the single-character ReqRf. Together they bring the
            ''' running width to 423 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend ReqRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WorkCalendar() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PositionStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RolloverStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MonthsYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaysYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HoursDay() As Char
            ''' <summary>
            ''' These 32 consecutive single-character fields take one character each, adding 32 to
            ''' the record and reaching 485 characters at BenMaskX1_32.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_30() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_31() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_32() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FteMultiplier() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DisallowJobSharing() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UsePosForBens() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DontProjOpen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MaxOverlapDays() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Rfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            ''' <summary>
            ''' Comment is the widest field at 50 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Comment() As Char
            ''' <summary>
            ''' The declared widths total 577 characters, and this last field ends at that offset.
            ''' How many bytes SizeOf reports also depends on how each Char is marshaled.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AbtLoc() As Char

            ''' <summary>
            ''' Returns the marshaled record as a string. It copies the structure's unmanaged image
            ''' into managed bytes and hands them to ByteArrayToString, so field order and widths
            ''' map straight to string positions. Any failure is reported and rethrown as an
            ''' ApplicationException.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    ' SizeOf measures the unmanaged layout defined by the MarshalAs attributes,
                    ' not the managed arrays, so the buffer matches what StructureToPtr writes.
                    Dim myStringLen As Integer = SizeOf(Me)
                    ' VB array bounds are inclusive, so an upper bound of size minus one gives
                    ' exactly SizeOf(Me) elements.
                    Dim myByteArray(SizeOf(Me) - 1) As Byte
                    ' AllocHGlobal returns memory that is not managed by the garbage collector and
                    ' must be released by hand; the Finally block below does that.
                    Dim myIntPtr As IntPtr = AllocHGlobal(myStringLen)

                    Try
                        ' StructureToPtr writes each field at its marshaled offset. A field array
                        ' whose length differs from its SizeConst stops the copy here.
                        StructureToPtr(Me, myIntPtr, True)
                        ' Copies the whole unmanaged image, field by field in declaration order,
                        ' into the managed array starting at index 0.
                        Copy(myIntPtr, myByteArray, 0, myStringLen)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when marshaling or
                        ' copying throws, so the allocation does not leak.
                        FreeHGlobal(myIntPtr)
                    End Try
                    ' The byte array is never Nothing here, so the conversion builds the string
                    ' from the marshaled bytes instead of returning the blank-padding case.
                    Return ByteArrayToString(myByteArray)
                Catch ex As Exception
                    ' Errors from sizing, allocation, marshaling or conversion all end here. The
                    ' message box blocks before the ApplicationException is raised to the caller.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

    End Structure

End Class
