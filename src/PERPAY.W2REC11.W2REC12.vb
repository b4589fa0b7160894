' Converts between a fixed-width text record and typed fields within the PERPAY class. W2REC11
' holds a private QDBIStruct whose fields are fixed-size character arrays, so the whole record
' maps to one flat string. AsString turns the struct into that string by copying it through
' unmanaged memory into bytes and then characters. FromString goes the other way, reading a padded
' ANSI string into a new struct. W2REC12 holds the same kind of data as typed public fields, and
' its GetSize reports the record length for a named data format from shared layout instances. Each
' helper shows a message box on failure and then throws an ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSNETShared

Partial Public Class PERPAY

#Region "Structure Declarations"

    Partial Public Structure W2REC11
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Field order and each SizeConst fix where every field sits in the flat record. DiNo takes
        ''' the first 3 characters, Ssn the next 9, EmpType the next 1, and so on. Inserting,
        ''' removing, reordering or resizing any field shifts every later field and changes the
        ''' record length that AsString, FromString and GetSize all depend on.
        ''' </summary>
        Private Structure QDBIStruct

            '2008 Update
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo As Char()
            ''' <summary>
            ''' Nine characters of text, whereas W2REC12 holds Ssn as an Integer; text here can keep
            ''' leading zeros.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EmpType As Char()
            ''' <summary>
            ''' Six characters here, held as an Integer in W2REC12.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ExtrefNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TaxYear As Char()
            ''' <summary>
            ''' Eight characters of text; W2REC12 holds the same field as a Date.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChanged As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend LastName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend FirstName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Mi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Suffix As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Street As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend City As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend State As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ZipCode As Char()
            ''' <summary>
            ''' A separate one-character field between ZipCode and ZipExt, so the full postal code
            ''' spans 10 consecutive characters of the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ZipDash As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ZipExt As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetSystem As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BirthYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExemSit As Char()
            ''' <summary>
            ''' Reserved space inside the employee-information block, keeping ControlDi and later
            ''' fields at fixed positions.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend EmpInfoRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend ControlDi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ControlSeq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StateCode As Char()
            ''' <summary>
            ''' Each flag from here to SuffixIsValid is a single character. W2REC12 also has a
            ''' SuppressW2Print flag, which has no counterpart in this layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HandEnteredFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend W23pSlFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetplanFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StatEmployee As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RecordSource As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StateGrossIsValid As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SuffixIsValid As Char()
            ''' <summary>
            ''' Reserved flag space that pads the flag block to a fixed width before the amounts
            ''' begin.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)> Friend FlagRfu As Char()
            ''' <summary>
            ''' Every amount from here on is a 10-character text field, unlike the Double fields of
            ''' W2REC12.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FedGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FicaGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fica As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend MedicareGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Medicare As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fit As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sit As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sdi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eic As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CarAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FringeOther As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NtxGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Gli As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sui As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NqpNon457 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Nqp457 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eme As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RetAddBack As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DepCare As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax2 As Char()
            ''' <summary>
            ''' Two-character codes paired with LocalGross1/LocalTax1 and LocalGross2/LocalTax2
            ''' above.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode2 As Char()
            ''' <summary>
            ''' Each one-character code here and at AddDcCode1 to AddDcCode3 comes before its
            ''' employee and employer amount pair.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DcCode As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpe As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpr As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SickPay As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret1Ts As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret2Ts As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret3Ts As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Section125 As Char()
            '2008 Updates for W2Print Options
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend OtherNtx As Char()
            ''' <summary>
            ''' Amounts added under the 2008 update sit after Section125, so records written before
            ''' them keep all earlier offsets.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollOasdi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollMedi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax2 As Char()
            '2013 All new fields for W-2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FitAddbackGross As Char()
            ''' <summary>
            ''' Fields added in 2013 continue the same 10-character amount width after CityTax2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHsa As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SitAddbackGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth401k As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth403b As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerMsa As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Seber As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AdoptionBen As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend HireExemWages As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealth As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth457b As Char()

            ''' <summary>
            ''' Seven reserved 10-character amounts. W2REC12 keeps its reserved amounts in one
            ''' RfuAmt array instead of separate fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_7 As Char()

            ''' <summary>
            ''' Trailing reserved block of 179 characters that fills out the end of the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=179)> Friend Rfu As Char()

            ''' <summary>
            ''' Returns the record as one string with one character per marshaled byte. The struct
            ''' is marshaled into a block of unmanaged memory, copied into a byte array of the same
            ''' size, and then converted by ByteArrayToString. The string length therefore equals
            ''' Marshal.SizeOf of this struct.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The unmanaged size of the struct, which comes from the SizeConst of each
                    ' array rather than from the managed array lengths.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    ' The block is allocated before the inner Try, so the Finally below frees it
                    ' whether StructureToPtr or Copy succeeds or throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

                    ' Copy object byte-to-byte to unmanaged memory, 
                    ' making a shallow copy of any object references
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)

                        ' Copy data from unmanaged memory to managed buffer
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' Freeing here, before the conversion, means the unmanaged block never
                        ' outlives this method; the byte array already holds a full copy.
                        Marshal.FreeHGlobal(ptr)
                    End Try


                    ' Assigning to the function name sets the return value; the Catch below runs
                    ' only if marshaling, copying or conversion threw.
                    AsString = ByteArrayToString(arr)
                Catch e As Exception
                    ' The message box blocks until dismissed. The exception thrown next carries
                    ' the original message and stack trace only as text, with no InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC11.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC11.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Builds and returns a new QDBIStruct from a record string and leaves this instance
            ''' unchanged, so callers must use the result. The string is copied to unmanaged memory
            ''' as ANSI bytes, and PtrToStructure then reads exactly one record's length from it.
            ''' For a 10-character input, padding adds spaces up to typesize, so the fields past the
            ''' tenth character come back as spaces. A longer input is not cut, but only its first
            ''' typesize bytes are read.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct

                Try
                    ' The record length in bytes, used both as the pad width and, through
                    ' PtrToStructure, as the number of bytes read.
                    Dim typesize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character plus a terminating zero.
                    ' PtrToStructure then reads a full record's worth of bytes, so a shorter str is
                    ' first padded with spaces to the record length.
                    Dim newptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(typesize)))
                    Dim newbyte As QDBIStruct
                    ' PtrToStructure allocates fresh char arrays for every field of the returned
                    ' struct, filled from consecutive slices of the unmanaged buffer in
                    ' declaration order.
                    newbyte = CType(Marshal.PtrToStructure(newptr, Me.GetType()), QDBIStruct)
                    ' The buffer is freed only once the struct has been built from it, because
                    ' PtrToStructure reads directly from that memory.
                    Marshal.FreeHGlobal(newptr)
                    FromString = newbyte
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC11.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC11.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Converts marshaled bytes into a string, one character per byte, in byte order. A
            ''' Nothing array yields a blank record instead: a string of spaces as long as the
            ''' marshaled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' Evaluated on every call, but used only for the blank record returned when
                    ' byteArray is Nothing.
                    Dim len As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' Space(1) gives a one-space string whose character is repeated len times,
                        ' so the result has the same length as a full record.
                        ByteArrayToString = New String(Space(1), len)
                    Else
                        Dim byte_String As [String] = ""
                        ' Each byte becomes one character through Chr, so a 3-byte array gives a
                        ' 3-character string. Values above 127 map through the current ANSI code
                        ' page.
                        For Each b As Byte In byteArray
                            byte_String += Chr(b).ToString()
                        Next
                        ByteArrayToString = byte_String
                    End If
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC11.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC11.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Encodes the string as UTF-16 through UnicodeEncoding, giving two bytes per
            ''' character. It is therefore not the inverse of ByteArrayToString, which maps one byte
            ''' to one character.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    StringToByteArray = New UnicodeEncoding().GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC11.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC11.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure W2REC12
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Set to a new Object only by the dummy-argument constructor, so code can compare it to
        ''' Nothing to tell constructed instances from default ones.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Extra named values kept outside the fixed fields. It is Nothing on a default instance,
        ''' so it must be created before use.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' A change marker on the record; nothing in these members sets or reads it.
        ''' </summary>
        Public IsDirty As Boolean

        ''' <summary>
        ''' The typed counterparts of the QDBIStruct fields begin here, using the same names where
        ''' both layouts have the field.
        ''' </summary>
        Public DiNo As String
        ''' <summary>
        ''' An Integer with no counterpart in QDBIStruct, where DiNo is followed directly by Ssn.
        ''' </summary>
        Public Filler As Integer
        ''' <summary>
        ''' A 9-digit value such as 999999999 fits within the Integer maximum of 2147483647. Leading
        ''' zeros are not kept in an Integer.
        ''' </summary>
        Public Ssn As Integer
        Public EmpType As String
        Public ExtrefNo As Integer
        Public TaxYear As String
        ''' <summary>
        ''' A Date, where QDBIStruct holds the same field as 8 characters of text.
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
        Public ControlDi As String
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
        ''' <summary>
        ''' Has no matching field in QDBIStruct, whose flag block goes from SuffixIsValid straight
        ''' to FlagRfu.
        ''' </summary>
        Public SuppressW2Print As String
        Public FlagRfu As String
        ''' <summary>
        ''' Amounts from here on are Double values, where QDBIStruct holds each one as 10 characters
        ''' of text.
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
        '2008 Updates for W2Print Options
        Public OtherNtx As Double
        Public UncollOasdi As Double
        Public UncollMedi As Double
        Public CityCode1 As String
        Public CityCode2 As String
        Public CityGross1 As Double
        Public CityTax1 As Double
        Public CityGross2 As Double
        Public CityTax2 As Double
        '2013 All new fields for W-2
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
        '2014 All completely new fields for W-2
        Public EmployerHealthAdj As Double
        ''' <summary>
        ''' It is Nothing on a default instance; the dummy-argument constructor allocates it.
        ''' </summary>
        <ArraySize(5)> Public RfuAmt() As Double
        ''' <summary>
        ''' A single string for reserved text, matching the trailing reserved block of QDBIStruct by
        ''' name.
        ''' </summary>
        Public Rfu As String


#Region "QDBI File Specific Constants and Declarations"

        ' Overloaded constructor initializes the Tag to allow comparisons to Nothing in code,
        ' and also initialize a Dictionary object:
        Public Sub New(ByVal dummy As String)
            ' The dummy argument is ignored. The constructor only sets up the reference-type
            ' members that a default instance leaves as Nothing.
            Me.Tag = New Object()
            Me.ExtraData = New Dictionary(Of String, Object)
            ' An upper bound of 5 gives six elements, indices 0 through 5.
            ReDim Me.RfuAmt(5)
        End Sub

        ' Use this to create a QDBI file in code:
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' After trimming and upper-casing, only "QDBI" selects the QDBI layout. Any other
            ' value, including Nothing, falls through to the HPStruct size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' For example, " qdbi " becomes "QDBI" after trimming and upper-casing and
                    ' takes this branch. It returns the marshaled length of the shared sQDBIInt
                    ' layout, which is the same value AsString and FromString use as their record
                    ' length.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC12.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC12.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            Else
                Try
                    ' Any other format name, such as "MPE", returns the marshaled length of the
                    ' shared sHPInt instance instead.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC12.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC12.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            End If
        End Function

        ''' <summary>
        ''' Shared instances exist only so Marshal.SizeOf can be given a value of each layout type.
        ''' Their field contents are never read here.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        ''' <summary>
        ''' Also read by ByteArrayToString to size the blank record it returns for a Nothing array.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct

#End Region 'QDBI File Specific Constants and Declarations

#Region "QDBI Structures and helpers"


#End Region 'QDBI structures and helper methods

    End Structure

#End Region 'Structure definitions

End Class
