' Converts a fixed-width ANSI record to and from a .NET string through unmanaged memory, and keeps
' a typed counterpart of the same fields. QDBIStruct, nested in W2REC16, fixes the byte layout.
' AsString marshals the structure into an unmanaged buffer, copies it out and turns each byte into
' one character. FromString pads a string to the record size, copies it to unmanaged ANSI memory
' and marshals it back into a new structure. W2REC17 holds the fields as integers, strings, dates
' and doubles, and its GetSize reports the byte size of either QDBIStruct or HPStruct depending on
' a format name. Each conversion and sizing method shows a failure in a message box and then
' rethrows it as an ApplicationException.
Option Strict Off
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports TELTANORNetShared.TELTANORNetShared
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
#Region "Structures"
#Region "W2REC16 Structures"
    Partial Public Structure W2REC16
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Sequential layout with an Ansi charset marshals each Char as one byte with no padding,
        ''' so every field's offset is the running sum of the SizeConst values before it. For
        ''' example, DiNo covers bytes 0 to 2, Ssn covers 3 to 11 and EmpType is byte 12. The counts
        ''' add up to a 1024-byte record, and inserting, removing or resizing any field shifts every
        ''' later offset.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, charset:=CharSet.Ansi)> _
        Private Structure QDBIStruct
            ''' <summary>
            ''' Every field is a fixed-length character slot, including numbers and dates. Content
            ''' is exchanged as text only, and nothing here parses it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EmpType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ExtrefNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TaxYear() As Char
            ''' <summary>
            ''' Eight characters at offset 23. W2REC17 keeps the same field as a Date.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChanged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend LastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend FirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Mi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Suffix() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Street() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend City() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend State() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ZipCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ZipDash() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ZipExt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BirthYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExemSit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend EmpInfoRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend ControlDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ControlSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StateCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HandEnteredFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend W23pSlFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetplanFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StatEmployee() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RecordSource() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StateGrossIsValid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SuffixIsValid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SuppressW2Print() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnChgFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend FlagRfu() As Char
            ''' <summary>
            ''' The amount block starts at offset 213, after the 9-character FlagRfu. Each amount is
            ''' a 10-character text slot, and this layout does not fix how the number is written
            ''' inside it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FedGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FicaGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fica() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend MedicareGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Medicare() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eic() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CarAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FringeOther() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NtxGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Gli() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sui() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NqpNon457() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Nqp457() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eme() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RetAddBack() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DepCare() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DcCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpe() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SickPay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret1Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret2Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret3Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Section125() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend OtherNtx() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollOasdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollMedi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FitAddbackGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHsa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SitAddbackGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth401k() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth403b() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerMsa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Seber() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AdoptionBen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend HireExemWages() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealth() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth457b() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealthAdj() As Char
            ''' <summary>
            ''' Six separate 10-character reserve amounts sit at offsets 785 to 844. W2REC17 instead
            ''' holds its reserve amounts as one RfuAmt array.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend SsnChgDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend ActualSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FaUseFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=23)> Friend FaStateProvince() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Friend FaPostalCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FaCountryCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=34)> Friend FaCountryName() As Char
            ''' <summary>
            ''' Starts at offset 941, so its 83 characters bring the record to exactly 1024 bytes.
            ''' Growing an earlier field means shrinking this one if the total must stay fixed.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=83)> Friend Rfu() As Char
            ''' <summary>
            ''' Returns the record as a string with one character per marshalled byte. For the
            ''' 1024-byte layout, the result is 1024 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The managed buffer and the unmanaged block have the same size, so
                    ' Marshal.Copy below transfers the whole record and nothing more.
                    Dim arr() As Byte = New [Byte](Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        ' Writes the fields into the unmanaged block in layout order, converting
                        ' each Char to a single ANSI byte.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                        ' Freed after the copy into arr, because arr then holds the only managed
                        ' copy of the bytes. The Finally also frees it when marshalling throws.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Runs after the unmanaged block has been freed and only uses the managed copy
                    ' in arr.
                    AsString = ByteArrayToString(arr)
                Catch e As Exception
                    ' The message box appears before the rethrow, so the caller still gets an
                    ' exception after the user dismisses it. The new ApplicationException carries
                    ' only the text of the original message and stack trace, not the original
                    ' exception as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC16.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC16.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses a record string into a new QDBIStruct and leaves the instance it is called on
            ''' unchanged. Characters are converted to bytes with the system's default ANSI code
            ''' page.
            ''' </summary>
            Friend Shadows Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' Converts the string to ANSI bytes with a terminating null. PtrToStructure
                    ' reads the full record size from this buffer, so a shorter str is first padded
                    ' with spaces to one full record of characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Me.GetType only selects the target type. None of the current instance's
                    ' field values are read.
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    ' The buffer can be released here because PtrToStructure has already copied
                    ' every field into result.
                    Marshal.FreeHGlobal(ptr)
                    Return result

                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC16.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC16.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                End Try
            End Function
            ''' <summary>
            ''' Turns raw record bytes into a string with one character per byte, so the string's
            ''' length always equals the array's length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The fallback length comes from the shared sQDBIInt, which makes it the
                    ' QDBIStruct record size whatever array would have been passed.
                    Dim structSize As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A Nothing array yields a blank record of spaces instead of an empty string,
                    ' for example 1024 spaces for this layout. With Option Strict Off, the
                    ' one-character string from Space(1) converts to the Char that the String
                    ' constructor expects.
                    If byteArray Is Nothing Then Return New String(Space(1), structSize)
                    Dim str As String = ""
                    ' Chr maps bytes 0 to 127 to the same character code. Bytes 128 to 255 are
                    ' interpreted through the current ANSI code page, which is the same family of
                    ' encoding that FromString uses to turn characters back into bytes.
                    For Each b As Byte In byteArray
                        str += Chr(b).ToString
                    Next
                    Return str
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC16.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC16.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, so its output is not the record's ANSI
            ''' byte form. For example, a 1024-character record string becomes 2048 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC16.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC16.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
#End Region

#Region "W2REC17 Structures"
    Partial Public Structure W2REC17
        Implements IMasterfileRetriever
        ''' <summary>
        ''' General-purpose slots with no role in the size or conversion code shown here. Tag and
        ''' ExtraData stay Nothing unless the String constructor below is used.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' A plain flag that nothing in this structure sets or clears. Any caller relying on it
        ''' must maintain it.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' Held as an Integer, while the fixed-width layout stores it as 3 characters. Conversion
        ''' between the two has to produce and accept that width.
        ''' </summary>
        Public DiNo As Integer
        ''' <summary>
        ''' Has no counterpart among QDBIStruct's fields.
        ''' </summary>
        Public Filler As Integer
        ''' <summary>
        ''' Integer form of the 9-character Ssn slot.
        ''' </summary>
        Public Ssn As Integer
        Public EmpType As String
        Public ExtrefNo As Integer
        Public TaxYear As String
        ''' <summary>
        ''' Typed form of the 8-character DateChanged slot.
        ''' </summary>
        Public DateChanged As Date
        Public LastName As String
        Public FirstName As String
        Public Mi As String
        Public Suffix As String
        Public Street As String
        Public City As String
        Public State As String
        Public ZipCode As String
        Public ZipDash As String
        Public ZipExt As String
        Public PcNo As String
        Public RetSystem As String
        Public PayLoc As String
        Public PayLoc2 As String
        Public BirthYear As String
        Public ExemSit As String
        Public EmpInfoRfu As String
        ''' <summary>
        ''' Integer here, while ControlSeq next to it stays a String, matching neither or both of
        ''' their 3- and 5-character slots only as far as the conversion code decides.
        ''' </summary>
        Public ControlDi As Integer
        Public ControlSeq As String
        Public StateCode As String
        Public HandEnteredFlag As String
        Public RetFlag As String
        Public SsnFlag As String
        Public W23pSlFlag As String
        Public RetplanFlag As String
        Public StatEmployee As String
        Public RecordSource As String
        Public StateGrossIsValid As String
        Public SuffixIsValid As String
        Public SuppressW2Print As String
        Public SsnChgFlag As String
        Public FlagRfu As String
        ''' <summary>
        ''' The money and wage amounts are Doubles here, while each one is a 10-character text slot
        ''' in the fixed-width layout.
        ''' </summary>
        Public FedGross As Double
        Public FicaGross As Double
        Public Fica As Double
        Public MedicareGross As Double
        Public Medicare As Double
        Public Fit As Double
        Public Sit As Double
        Public Sdi As Double
        Public Eic As Double
        Public CarAmount As Double
        Public FringeOther As Double
        Public NtxGross As Double
        Public Gli As Double
        Public Sui As Double
        Public NqpNon457 As Double
        Public Nqp457 As Double
        Public Eme As Double
        Public StateGross As Double
        Public RetAddBack As Double
        Public DepCare As Double
        Public LocalGross1 As Double
        Public LocalTax1 As Double
        Public LocalGross2 As Double
        Public LocalTax2 As Double
        Public LocalCode1 As String
        Public LocalCode2 As String
        Public DcCode As String
        Public DcEmpe As Double
        Public DcEmpr As Double
        Public AddDcCode1 As String
        Public AddDcEmpe1 As Double
        Public AddDcEmpr1 As Double
        Public AddDcCode2 As String
        Public AddDcEmpe2 As Double
        Public AddDcEmpr2 As Double
        Public AddDcCode3 As String
        Public AddDcEmpe3 As Double
        Public AddDcEmpr3 As Double
        Public SickPay As Double
        Public Ret1Ts As Double
        Public Ret2Ts As Double
        Public Ret3Ts As Double
        Public Section125 As Double
        Public OtherNtx As Double
        Public UncollOasdi As Double
        Public UncollMedi As Double
        Public CityCode1 As String
        Public CityCode2 As String
        Public CityGross1 As Double
        Public CityTax1 As Double
        Public CityGross2 As Double
        Public CityTax2 As Double
        Public FitAddbackGross As Double
        Public EmployerHsa As Double
        Public SitAddbackGross As Double
        Public Roth401k As Double
        Public Roth403b As Double
        Public EmployerMsa As Double
        Public Seber As Double
        Public AdoptionBen As Double
        Public HireExemWages As Double
        Public EmployerHealth As Double
        Public Roth457b As Double
        Public EmployerHealthAdj As Double
        ''' <summary>
        ''' StateNtxGross and StateOtherNtx exist only in this typed form. QDBIStruct has no fields
        ''' with these names.
        ''' </summary>
        Public StateNtxGross As Double
        Public StateOtherNtx As Double
        ''' <summary>
        ''' One array stands in for the reserve amounts that QDBIStruct holds as six separate
        ''' RfuAmt_ fields.
        ''' </summary>
        <ArraySize(3)> Public RfuAmt() As Double
        Public SsnChgDiSsn As String
        ''' <summary>
        ''' Integer form of the 9-character ActualSsn slot.
        ''' </summary>
        Public ActualSsn As Integer
        Public FaUseFlag As String
        Public FaStateProvince As String
        Public FaPostalCode As String
        Public FaCountryCode As String
        Public FaCountryName As String
        Public Rfu As String

        ''' <summary>
        ''' Shared default instances that serve only as arguments to Marshal.SizeOf. The size
        ''' depends on the type's layout, not on field values, so these instances never need to be
        ''' filled.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' A structure's default initialisation leaves Tag, ExtraData and RfuAmt as Nothing, so
        ''' this constructor exists to allocate them. The string argument is never read.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with an upper bound of 3 creates four elements, indices 0 to 3, all
            ' initialised to 0.
            ReDim RfuAmt(3)
        End Sub

        ''' <summary>
        ''' Returns the record's byte size for a named data format. For example, " qdbi " becomes
        ''' "QDBI" after UCase and Trim, and selects the 1024-byte QDBIStruct layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Only a value equal to "QDBI" after Trim and UCase selects that layout. Any other
            ' value, including Nothing, returns the HPStruct size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf measures the unmanaged layout, so the result counts each Ansi
                    ' Char as one byte rather than the two bytes a managed Char takes.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC17.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC17.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Every name other than QDBI falls through to HPStruct, so a misspelled format
                    ' name silently gets this size instead of an error.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC17.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC17.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure

#End Region

#End Region

End Class
