' Converts a fixed-layout record of character fields to and from a single string with one
' character per byte. AsString marshals the structure into unmanaged memory, copies those bytes
' out and turns each byte into a character through ByteArrayToString. FromString goes the other
' way: it encodes the string as ANSI bytes and marshals them into a new QDBIStruct. Marshal.SizeOf
' sets every buffer length, so the order of the fields and their SizeConst values define both the
' record layout and its length. On failure, each method shows a message box and then raises an
' ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text
Imports TELTANOR.Utilities.StringManipulator
Imports TELTANOR.Utilities
Imports LorroZo.TELTANORNetBase



Partial Public Class PERPAY

#Region "PER_PAY Structure and BlankStructure"
    Partial Public Structure PER_PAY

#Region "PER_PAY QDBI Structure"

        ''' <summary>
        ''' The fields are laid out in declaration order. Under default ANSI marshalling each Char
        ''' takes one byte, so no padding is needed and the record is the sum of the SizeConst
        ''' values: 645 bytes. Reordering fields or changing any SizeConst moves every later field
        ''' and changes the length that AsString and FromString both use.
        ''' </summary>
        Private Structure QDBIStruct

            'QDBI Structure
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiSsn() As Char
            ''' <summary>
            ''' Ssn follows the 3-byte DiSsn, so it spans bytes 3 through 11. Any field's offset is
            ''' the running sum of the SizeConst values declared above it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Appel() As Char
            ''' <summary>
            ''' LastName starts at byte 16 (3 + 9 + 4) and spans 20 bytes, ending at byte 35.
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
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend InetEmailWork() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend InetEmailHome() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend InetPin() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend InetFlags() As Char
            ''' <summary>
            ''' The twelve single-character fields from Sex through I9CStat take bytes 282 through
            ''' 293. NoDependents then starts at byte 294.
            ''' </summary>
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
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WorkLoc1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WorkLoc2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RcNo() As Char
            ''' <summary>
            ''' The ten 8-character fields from BirthDate through PrevSenDate take bytes 310 through
            ''' 389.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BirthDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RehireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AnnBaseDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LongBaseDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EvalDueDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OrigHireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FingerprintDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SenDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PrevSenDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend JbNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend JcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BuNo() As Char
            ''' <summary>
            ''' ContractAmount is held as 12 characters of text, and nothing in this structure
            ''' converts it to a number.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend ContractAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SalarySched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RangeOrClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend [Step]() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fte() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WorkWeek() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HoursPerDay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaysPerWeek() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MonthsPerYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaysPerYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CollegeUnits() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend InserviceUnits() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeniorityInState() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeniorityOutState() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExpDistrict() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeniorityClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SeniorityNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LeaveGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LeaveStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LeaveEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend LeaveFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Rfu1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HispanicLatino() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RaceEthnic() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Race_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Race_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Race_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Race_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Race_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MiscDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PrefName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FingerprintFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SeidFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Seid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Rfu4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TermDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EligibleForRehire() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OkToPay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Soundex() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EmpNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend ApplSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            ''' <summary>
            ''' PrefLastName is the last field and spans bytes 625 through 644, closing the 645-byte
            ''' record. A field appended after it lengthens the record without moving any existing
            ''' offset.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend PrefLastName() As Char

            'No matter what happens, All structures must overload the AsString And FromString methods in Internal Module Structure Conversions
            'AsString is used to write a DBI Structure to disk with QDBI calls
            'FromString is used to convert a QDBI Structure read to a DBI Structure from disk with QDBI calls
            '============================================================================================================

            'Warning !!! 
            'GetSizeQDBI Structure will be used as a global variable to set the size of the structure read from Disk
            'Should never be used inside the Structure!!!
            'Only the PER_PAY.Structures define the size of the structure read from disk
            '============================================================================================================

            Friend Function AsString() As String

                Try
                    ' SizeOf boxes the current instance and returns its marshalled size, 645, not
                    ' its managed size. The byte array and the unmanaged block below are both that
                    ' long.
                    Dim bufferSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim localbuffer(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged block is released in the Finally clause, so it is freed even
                    ' when StructureToPtr or Copy throws.
                    Dim mybuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(bufferSize)
                    Try
                        ' StructureToPtr writes each char array as ANSI bytes at its fixed offset,
                        ' producing the on-disk byte image of the record.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, mybuffer, True)
                        Runtime.InteropServices.Marshal.Copy(mybuffer, localbuffer, 0, bufferSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(mybuffer)
                    End Try
                    ' Each byte becomes exactly one character, so the returned string's length
                    ' equals the marshalled size, which keeps it aligned with the padding length
                    ' FromString uses.
                    Return ByteArrayToString(localbuffer)
                Catch ex As Exception
                    ' The caller receives an ApplicationException only after the user dismisses a
                    ' modal box. The original message and stack trace are embedded as text, and
                    ' the original exception is not attached as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PER_PAY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PER_PAY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' None of Me's field values are read. Me only supplies the type and the marshalled
            ''' size, so this can be called on a blank instance and always returns a newly built
            ''' structure.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try
                    Dim localbuffer(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The string is converted to ANSI, one byte per character, which mirrors the
                    ' byte-per-character form AsString produces. A shorter str is first padded
                    ' with spaces to the marshalled size, because PtrToStructure reads that many
                    ' bytes from this buffer.
                    Dim mybuffer As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(System.Runtime.InteropServices.Marshal.SizeOf(Me))))
                    Dim the_array As QDBIStruct
                    ' PtrToStructure reads exactly the marshalled size from the buffer, so
                    ' characters past position 645 in a longer string are ignored. Each char array
                    ' in the result is newly allocated from those bytes.
                    Dim qdbiStructObject As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(mybuffer, Me.GetType)
                    ' A Nothing result is replaced by a default QDBIStruct, so the function
                    ' returns a value rather than Nothing.
                    the_array = If(qdbiStructObject IsNot Nothing, CType(qdbiStructObject, QDBIStruct), New QDBIStruct)
                    ' The block can be freed here because PtrToStructure has already copied every
                    ' field into managed arrays held by the_array.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(mybuffer)
                    Return the_array

                Catch ex As Exception
                    ' This uses the same report-then-rethrow pattern as AsString, with the message
                    ' naming FromString.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PER_PAY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PER_PAY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Given Nothing, this returns a string of spaces as long as sQDBIInt's marshalled
            ''' size. Otherwise it returns one character per byte, in order, so a 645-byte buffer
            ''' yields a 645-character string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    Dim intStructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        Return New String((Space(1)), intStructSize)
                    End If

                    Dim resultString As String = ""
                    For Each value As Byte In byteArray
                        ' Each concatenation creates a new string, so a 645-byte record builds 645
                        ' intermediate strings before the result is returned.
                        resultString &= Chr(value).ToString
                    Next
                    Return resultString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PER_PAY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PER_PAY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function
            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian output at two bytes per character;
            ''' "AB", for example, becomes 4 bytes. This is not the one-byte-per-character form that
            ''' AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    ' This follows the same message-box-then-ApplicationException pattern as the
                    ' other methods in this structure.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PER_PAY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PER_PAY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

        End Structure

#End Region

    End Structure

#End Region

End Class
