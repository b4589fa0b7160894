' Converts a PER_PAY record to and from a fixed-width line of text, using a private nested
' structure whose fields are fixed-size character arrays. Going out, that structure is marshalled
' into unmanaged memory, copied to a byte array and turned into one character per byte. Coming in,
' the text is padded, copied to unmanaged memory as ANSI bytes and laid over the same structure by
' the marshaller. The field order and SizeConst widths define the record, so both directions
' depend on them together. Every helper shows a message box and then rethrows as
' ApplicationException.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure PER_PAY : Implements IMasterfileRetriever

        ''' <summary>
        ''' Fulfils IMasterfileRetriever by handing the format string to the AsString overload that
        ''' takes one, and returning that text unchanged.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Builds a value through the FromString overload that takes a format string and returns it
        ''' as the interface type. CType throws InvalidCastException at run time if that result does
        ''' not implement IMasterfileRetriever.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return CType(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

        ''' <summary>
        ''' Sequential layout puts the fields into memory in declaration order, each ByValArray
        ''' taking exactly SizeConst characters with nothing between them. The widths sum to 518.
        ''' For example, DiSsn covers offsets 0-1, Ssn0 offset 2 and Ssn offsets 3-11. Inserting,
        ''' removing or resizing any field shifts every later field, and existing text would then be
        ''' read into the wrong fields.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Appel() As Char
            ''' <summary>
            ''' Offsets 18-37; a shorter name is stored with whatever padding the incoming text
            ''' already holds, since nothing here trims or pads per field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend LastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend FirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MidInit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Street() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend City() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend State() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend ZipCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ZipRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend AreaCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend PhoneNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RestrictAddr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RestrictPhone() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend WorkAreaCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend WorkPhoneNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend WorkPhoneExt() As Char
            ''' <summary>
            ''' The two 60-character e-mail fields are the widest in the record, covering offsets
            ''' 150-269 between them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend InetEmailWork() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend InetEmailHome() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend InetPin() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend InetFlags() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Sex() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Bilingual() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Fringe() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Handicapped() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Veteran() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend LoyaltyOath() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend CsisStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Group() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PhoneType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend WorkPhoneType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend I9BStat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend I9CStat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend NoDependents() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Ethnic() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EmpType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WorkLoc1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WorkLoc2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RcNo() As Char
            ''' <summary>
            ''' Each date field from here to PrevSenDate is four characters wide, giving ten
            ''' consecutive dates at offsets 308-347.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BirthDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend HireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RehireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AnnBaseDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LongBaseDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EvalDueDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OrigHireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FingerprintDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SenDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PrevSenDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend JbNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend JcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BuNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ContractAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SalarySched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RangeOrClass() As Char
            ''' <summary>
            ''' Brackets are needed because Step is a Visual Basic keyword; the field is still two
            ''' characters at offsets 368-369.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend [Step]() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Fte() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WorkWeek() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend HoursPerDay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaysPerWeek() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MonthsPerYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaysPerYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeniorityInState() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeniorityOutState() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExpDistrict() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeniorityClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeniorityNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LeaveGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LeaveStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LeaveEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend LeaveFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Rfu1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HispanicLatino() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RaceEthnic() As Char
            ''' <summary>
            ''' Race_1 through Race_5 are five consecutive 3-character slots at offsets 425-439.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Race_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Race_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Race_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Race_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Race_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MiscDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PrefName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FingerprintFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SeidFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Seid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Rfu4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TermDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EligibleForRehire() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OkToPay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Soundex() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiEmp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EmpNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ApplSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend ApplSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            ''' <summary>
            ''' The last field, at offsets 514-517, ends the 518-character record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' Marshals this value into a freshly allocated unmanaged block of Marshal.SizeOf(Me)
            ''' bytes, copies that block into a managed array, and maps each byte to one character
            ''' through ByteArrayToString. The returned string is therefore as long as the record,
            ''' which is 518 characters at one byte per character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer
                    iSize = Marshal.SizeOf(Me)
                    Dim bytearray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim Ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    ' The Finally releases the unmanaged block even when StructureToPtr or Copy
                    ' throws, so a failure here does not leave the allocation behind.
                    Try
                        Marshal.StructureToPtr(Me, Ptr, True)
                        Marshal.Copy(Ptr, bytearray, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(Ptr)
                    End Try
                    Return ByteArrayToString(bytearray)
                Catch e As Exception
                    ' The user sees a dialog first; the rethrown ApplicationException carries the
                    ' original message and stack trace only as text, not as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Me supplies only the record size and its runtime type; the marshaller builds a new
            ''' HPStruct from the bytes and leaves Me unchanged. Text longer than the record is
            ''' copied whole, but only the first Marshal.SizeOf(Me) bytes are read, so anything past
            ''' them is ignored. An 18-character string fills DiSsn through Appel, and every later
            ''' field reads as spaces after padding.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Dim retHPStruct As HPStruct

                Try
                    Dim iSize As Integer
                    'set aside memory
                    iSize = Marshal.SizeOf(Me)
                    ' The text is converted to one ANSI byte per character, the same encoding
                    ' AsString reads back. A character that needs more than one byte in the system
                    ' code page would push later fields out of place. PtrToStructure reads the
                    ' full record width from here, so a shorter str is first padded with spaces to
                    ' that many characters.
                    Dim stringPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' PtrToStructure returns a boxed object, which CType unboxes into the HPStruct
                    ' copy that is returned.
                    retHPStruct = CType(Marshal.PtrToStructure(stringPtr, Me.GetType), HPStruct)
                    ' The marshaller has already copied the bytes into new managed arrays, so the
                    ' unmanaged string can be freed before the value is returned.
                    Marshal.FreeHGlobal(stringPtr)
                    Return retHPStruct
                Catch e As Exception
                    ' Same reporting pattern as AsString: a dialog, then an ApplicationException
                    ' with the message and stack trace as text.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

#Region "Private Shared Methods"
            ''' <summary>
            ''' Turns each byte into the character Chr gives for that code, so bytes 0x41 and 0x20
            ''' become "A" and a space. Codes above 127 go through Chr's code-page conversion.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iSize As Integer
                    iSize = Marshal.SizeOf(sHPInt)
                    ' With no array, the result is a run of spaces whose length is
                    ' Marshal.SizeOf(sHPInt), so callers still get a fixed-width string.
                    If IsNothing(byteArray) Then
                        Return New String(CChar(Space(1)), iSize)
                    Else
                        Dim c As String = ""
                        ' b is inferred as Byte. Each pass appends exactly one character, so the
                        ' output length equals the array length: 518 bytes in gives 518 characters
                        ' out.
                        For Each b In byteArray
                            c = c & Chr(b).ToString
                        Next
                        Return c
                    End If
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character, so "AB" gives the four
            ''' bytes 41 00 42 00. That is twice the one byte per character the record layout and
            ''' ByteArrayToString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' A Nothing str makes GetBytes throw ArgumentNullException, which lands in the
                    ' Catch below and is reported like any other failure.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch e As Exception
                    ' Reports through a dialog, then rethrows as ApplicationException with the
                    ' original message and stack trace folded into its text.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PER_PAY.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

#End Region

        End Structure

    End Structure
End Class
