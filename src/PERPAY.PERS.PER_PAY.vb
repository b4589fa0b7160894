Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSNETShared

Partial Public Class PERPAY

    Partial Public Structure PERS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Me supplies only the type, and the parsed record is returned rather than written
            ''' into Me.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim MyStructSize As Integer = Marshal.SizeOf(Me)
                    ' As with QDBIStruct, PtrToStructure reads Marshal.SizeOf(Me) bytes from this
                    ' ANSI copy, so a shorter string is first padded with spaces to that length.
                    Dim iPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(MyStructSize))) 'Allocate memory for string.
                    Dim structPtr As Object = Marshal.PtrToStructure(iPtr, Me.GetType()) 'Create structure object.
                    Dim iStruct As HPStruct = CType(structPtr, HPStruct) 'Cast the structure object to this structure.
                    Marshal.FreeHGlobal(iPtr) 'Free allocated memory.
                    Return iStruct
                Catch e As Exception
                    ' The user sees the error first. The caller then gets an
                    ' ApplicationException that carries only the text of the original message
                    ' and stack trace.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim iMyStructSize As Integer
                Try
                    'Create a stringbuilder object from the byte array.
                    iMyStructSize = Marshal.SizeOf(PERS.sHPInt)
                    ' A Nothing array yields spaces as wide as the structure. An empty array
                    ' returns an empty string.
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), iMyStructSize) 'return a blank string of the structure size.
                    'Read each byte from the byte array into a character, 
                    'concatenating the character onto the stringbuilder object,
                    'then convert the stringbuilder object into a string.
                    Dim myStringBuilder As New System.Text.StringBuilder()
                    For Each myByte As Byte In byteArray
                        myStringBuilder.Append(Chr(myByte))
                    Next
                    Return myStringBuilder.ToString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' This gives two bytes per character, which is twice the width of the ANSI form
            ''' read by FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    'Use Unicode encoding.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    'Convert the string to a byte array and return the byte array.
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure

        Private Structure QDBIStruct
            ''' <summary>
            ''' Each Char array is marshaled as one ANSI byte per element with no padding
            ''' between fields, so SizeConst is the field width and declaration order fixes the
            ''' record offsets. Ssn takes bytes 0-8, DiNo 9-11 and SeqNo 12-15, and the whole
            ''' record is 104 bytes. Reordering or resizing a field moves every field after it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char '  As String * 9   ' Employee's social security number (9 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char '  As String * 3   ' Department/Division No. (3 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SeqNo() As Char '  As String * 4   ' Load Sequence No. (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetAcctCode() As Char '  As String * 2   ' Retirement Tax Acct Code (2 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ServMonth() As Char '  As String * 2   ' Service Month (2 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ServYear() As Char '  As String * 2   ' Service Year (2 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetPayCode() As Char '  As String * 2   ' Retirement Payroll Code (2 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RetBaseSalary() As Char '  As String * 8   ' Base Salary Rate (8 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RetGross() As Char '  As String * 8   ' Gross Pay Rate (8 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RetRate() As Char '  As String * 8   ' Tax Rate (5.2 format as whole no. too) (8 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetContCode() As Char '  As String * 2   ' Contribution Calendar Code (2 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RetContAmt() As Char '  As String * 8   'Retirement Contribution Amount (8 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SurvBen() As Char '  As String * 8   '  (4.2) Survivor Benefit (8 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BoContCode() As Char '  As String * 2   ' Board Standing Contribution Code (2 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BoContAmt() As Char '  As String * 8   ' Board Standing Contribution Amount (4.2 format 8 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WorkSched() As Char '  As String * 4   ' Employee Work Schedule (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char '  As String * 8   ' Audit ID (8 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char '  As String * 8   ' Audit Date (8 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char '  As String * 8   ' Audit Time (8 bytes)

            Friend Function AsString() As String
                Try
                    Dim myStructSize As Integer = Marshal.SizeOf(Me)
                    ' The array is sized from the same SizeOf as the allocation, so
                    ' Marshal.Copy moves the whole record and nothing more.
                    Dim myBuiltByteArray(Marshal.SizeOf(Me) - 1) As Byte 'The byte array will be the length of our structure.
                    Dim iPtr As IntPtr = Marshal.AllocHGlobal(myStructSize) 'Allocate memory for the data.
                    Try
                        Marshal.StructureToPtr(Me, iPtr, True) 'Call this function to copy the data into the allocated memory in unmanaged code.
                        Marshal.Copy(iPtr, myBuiltByteArray, 0, myStructSize) 'Copy the data into a byte array.
                    Finally
                        Marshal.FreeHGlobal(iPtr) 'Free allocated memory.
                    End Try
                    ' The result has one character per structure byte, which is 104 for this
                    ' layout.
                    Return ByteArrayToString(myBuiltByteArray) 'Convert the byte array into a string and return.
                Catch e As Exception
                    ' As elsewhere in this file, the error is shown and then raised again as
                    ' an ApplicationException, so callers must still handle it.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Me supplies only the size and type. Its own fields are left unchanged, so
            ''' callers must use the returned structure.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim MyStructSize As Integer = Marshal.SizeOf(Me)
                    ' The string is copied as ANSI bytes with a trailing null. PtrToStructure
                    ' then reads the structure's full size from that copy, so a shorter string is
                    ' first padded with spaces to 104 characters.
                    Dim iPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(MyStructSize))) 'Allocate memory for string.
                    ' Each Char array is filled from consecutive bytes of the copy. For
                    ' example, SeqNo comes from bytes 12 through 15.
                    Dim structPtr As Object = Marshal.PtrToStructure(iPtr, Me.GetType()) 'Create structure object.
                    Dim iStruct As QDBIStruct = CType(structPtr, QDBIStruct) 'Cast the structure object to this structure.
                    ' The memory is released only after PtrToStructure has copied the bytes
                    ' into the new structure's arrays, because the structure is built from
                    ' that memory.
                    Marshal.FreeHGlobal(iPtr) 'Free allocated memory.
                    Return iStruct
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim iMyStructSize As Integer
                Try
                    'Create a stringbuilder object from the byte array.
                    iMyStructSize = Marshal.SizeOf(PERS.sQDBIInt)
                    ' A Nothing array yields a string of spaces as wide as the structure, so
                    ' callers still get a full-width blank record. An empty array is not
                    ' caught here and returns an empty string.
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), iMyStructSize) 'return a blank string of the structure size.
                    'Read each byte from the byte array into a character, 
                    'concatenating the character onto the stringbuilder object,
                    'then convert the stringbuilder object into a string.
                    Dim myStringBuilder As New System.Text.StringBuilder()
                    For Each myByte As Byte In byteArray
                        ' Chr maps each byte through the current ANSI code page, so bytes
                        ' above 127 depend on the machine's settings. Zero bytes become Chr(0)
                        ' characters and are kept, so the length is unchanged.
                        myStringBuilder.Append(Chr(myByte))
                    Next
                    Return myStringBuilder.ToString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character in little-endian order, so a
            ''' 104-character record becomes 208 bytes. This differs from the one-byte ANSI form
            ''' that FromString and AsString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    'Use Unicode encoding.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    'Convert the string to a byte array and return the byte array.
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    '''  <summary>
    '''  PERSONNEL PAYROLL FILE
    '''  </summary>
    Partial Public Structure PER_PAY
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object

        ''' <summary>
        ''' This stays Nothing unless the String constructor has run, so code that adds entries
        ''' must check for that first.
        ''' </summary>
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean

        Public DiSsn As String
        Public Ssn0 As Integer '	PERMANENT FIELD -  keep first
        Public Ssn As Integer '	PERMANENT FIELD -  keep with base key
        Public DiNo As String
        Public Appel As String '	EXPANDABLE TO LISTING
        Public LastName As String
        Public FirstName As String
        Public MidInit As String
        Public Street As String '	ADDRESSES
        Public City As String
        Public State As String
        Public ZipCode As String
        Public ZipRfu As String
        Public AreaCode As Integer '	PHONE NO
        Public PhoneNo As Integer
        Public RestrictAddr As String '	RESTRICT LIST OF ADDR
        Public RestrictPhone As String '	RESTRICT LIST OF PHONE
        Public WorkAreaCode As Integer '	WORK PHONE NO
        Public WorkPhoneNo As Integer
        Public WorkPhoneExt As String
        Public InetEmailWork As String '		INTERNET EMAIL AND PIN
        Public InetEmailHome As String
        Public InetPin As String
        Public InetFlags As String
        Public Sex As String '	MISC CODE FIELDS
        Public Bilingual As String
        Public Fringe As String
        Public Handicapped As String
        Public Veteran As String
        Public LoyaltyOath As String
        Public CsisStatus As String
        Public Group As String
        Public PhoneType As String
        Public WorkPhoneType As String
        Public I9BStat As String
        Public I9CStat As String
        Public NoDependents As String
        Public Ethnic As String
        Public EmpType As String
        Public WorkLoc1 As Integer '	Work Location - 2 bytes
        Public WorkLoc2 As Integer '	Work Location - 2 bytes
        Public RcNo As String '	RECORD CODE NO (INTERNAL USE)
        Public BirthDate As Date '	MISC DATES
        Public HireDate As Date
        Public RehireDate As Date '	date 1st rehired thru date of data in edp (Input only field)
        Public AnnBaseDate As Date '	Annual Increment Date (YYYYMMDD)
        Public LongBaseDate As Date
        Public EvalDueDate As Date '	Evaluation Due Date (YYYYMMDD)
        Public OrigHireDate As Date
        Public FingerprintDate As Date
        Public SenDate As Date
        Public PrevSenDate As Date
        Public JbNo As Integer '	JOB NO
        Public JcNo As Integer '	JOB COMPONENT NO
        Public BuNo As String '	BUDGET NUMBER

        Public ContractAmount As Double '   Contract Amount Full-year (4.2) 8 bytes

        Public SalarySched As String '	SALARY SCHED
        Public RangeOrClass As String '	SCHED RANGE OR CLASS
        Public [Step] As String
        Public Fte As Double '	FTE (5.2) 8 bytes
        Public WorkWeek As String '	WORK - week 24FREE MASTERFILE FIELD.8 byte
        Public HoursPerDay As Double '	WORK - hours per day 25FREE MASTERFILE FIELD.8
        Public DaysPerWeek As Double '	WORK - day per week 26FREE MASTERFILE FIELD.8
        Public MonthsPerYear As Double '	WORK - Months per Year 27FREE MASTERFILE FIELD (2.2)
        Public DaysPerYear As Double '	WORK - day per year 28FREE MASTERFILE FIELD.8
        Public CollegeUnits As Double '	COLLEGE - tech. education units
        Public InserviceUnits As Double '	COLLEGE - inservice education unitsCOLLEGE - military 33PERMANENT FIELD (2.2).8 byte
        Public SeniorityInState As Integer '	COLLEGE - bachelors equivalency units 34PERMANENT FIELD.8 bytes
        Public SeniorityOutState As Integer '	PERMANENT FIELD.8 bytes
        Public ExpDistrict As String '	PERMANENT FIELD.8 bytes
        Public SeniorityClass As String '	PERMANENT FIELD.8 bytes
        Public SeniorityNo As Integer '	SENIORITY NO
        Public LeaveGroup As String '	LEAVE GROUP
        Public LeaveStart As Integer '	Start(yyyymm)4bytes   0 = LEAVE DATES
        Public LeaveEnd As Integer '	END(yyyymm)4BYTES 0
        Public LeaveFlag As String '	EOM ACCRUAL FLAG
        Public Rfu1 As String '	LEAV FINAL PROCESS OVER
        Public HispanicLatino As String '	HISPANIC/LATINO
        Public RaceEthnic As String '	RACE - IPEDS
        <ArraySize(4)>
        Public Race() As String '	RACE LIST
        Public MiscDate As Date '	MISC DATE 1
        Public PrefName As String '	PREFERRED NAME
        Public FingerprintFlag As String '	FINGERPRINTED FLAG
        Public SeidFlag As String '	SEID FLAG
        Public Seid As String '	SEID
        Public Rfu4 As String '	RFU - 2 BYTES
        Public TermDate As Date '	TERMINATION DATE
        Public TrNo As String '	TYPE OF RESIGNATION
        Public EligibleForRehire As String '	ELIGIBLE FOR REHIRING
        Public OkToPay As String '	EMPLOYEE FLAGS
        Public Soundex As String '	SOUND - Soundex on Last Name
        Public DiEmp As String '	DI OF EMP ID TO (NEXT FIELD)
        Public EmpNo As Integer '	EMP NO WHICH EMP NO THIS EMP HAS BEEN CHANGED TO
        Public ApplSsn0 As Integer '	4 bytes application SSN            ' 4 bytes
        Public ApplSsn As Integer '	application SSN
        Public AuditId As String '	AUDIT ID
        Public AuditDate As Date '	AUDIT DATE
        Public AuditTime As Integer '	AUDIT TIME
        Public PrefLastName As String '	PREFERRED LAST NAME

        ''' <summary>
        ''' These shared instances exist only to be measured. Marshal.SizeOf depends on the
        ''' type's layout, not on field contents, so their unset arrays do not affect the
        ''' result.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The value returned is the full marshaled size of the chosen layout. "QDBI" selects
        ''' QDBIStruct (104 bytes), and every other value, including Nothing or an empty string,
        ''' selects HPStruct.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            'uses only to construct key objects. So only returns the SortKey length
            Dim iSize As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    iSize = Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    iSize = Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
            Return iSize
        End Function

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless Sub New, so the unused
        ''' argument is the way to get a record with Tag, ExtraData and Race created. A PER_PAY
        ''' made with the default constructor has all three set to Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
            ' ReDim Race(4) gives indexes 0 through 4, which is five elements.
            ReDim Race(4)
        End Sub

    End Structure
End Class
