' Converts one fixed-width text record to and from a structured value by letting the interop
' marshaller lay characters out field by field. The outer structure exposes the conversion through
' IMasterfileRetriever and passes each call to its own AsString or FromString with the format
' string. The nested HPStruct declares the record as consecutive fixed-length character fields.
' Its AsString marshals the structure into unmanaged memory and reads the bytes back as text, and
' its FromString copies text into unmanaged memory and lets the marshaller slice it into fields.
' ByteArrayToString also reads sHPInt.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    Partial Public Structure W2REC11
        Implements IMasterfileRetriever


        ''' <summary>
        ''' The obj argument is not read. The text comes from this instance through AsString with
        ''' the format string, so callers must invoke it on the record they want converted.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parsing is passed to FromString with the same text and format string, and the result is
        ''' returned as the interface type.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function


        ''' <summary>
        ''' Fields are laid out in declaration order, and each SizeConst fixes how many characters
        ''' the field occupies. DiNo takes positions 0-1, Filler 2, Ssn 3-11 and EmpType 12.
        ''' Inserting, removing or resizing a field shifts every later field's position in the
        ''' record text.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EmpType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ExtrefNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TaxYear() As Char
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
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ControlDi() As Char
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
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)> Friend FlagRfu() As Char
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
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_7() As Char
            ''' <summary>
            ''' This final 180-character field completes the layout: the earlier fields total 844
            ''' characters, so the record is 1024 characters long.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=180)> Friend Rfu() As Char

            ''' <summary>
            ''' Builds the record text by marshalling this structure into a block of exactly len
            ''' bytes, copying those bytes out, and turning each byte into one character. The
            ''' result's length therefore equals the layout size.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    ' len and the bytes array are measured the same way, so Marshal.Copy fills the
                    ' array completely with no leftover elements.
                    Dim len As Int32 = Marshal.SizeOf(Of W2REC11.HPStruct)(Me)

                    Dim bytes(Marshal.SizeOf(Of W2REC11.HPStruct)(Me) - 1) As Byte

                    'initialize unmanaged memory to hold the struct.
                    Dim i = Marshal.AllocHGlobal(len)

                    'copy the struct to unmanaged memory.
                    Try
                        ' True asks the marshaller to release whatever the destination already
                        ' holds before writing. The fields here are inline character arrays, so
                        ' the characters are written straight into the block in field order.
                        Marshal.StructureToPtr(Me, i, True)

                        'copy the struct to byte array.
                        Marshal.Copy(i, bytes, 0, len)

                        '	free unmanaged memory.
                    Finally
                        ' Freeing in Finally releases the block even when StructureToPtr or Copy
                        ' throws, before the outer Catch reports the error.
                        Marshal.FreeHGlobal(i)
                    End Try

                    Return ByteArrayToString(bytes)

                Catch ex As Exception
                    ' The message box blocks until it is dismissed. The failure is then rethrown
                    ' as an ApplicationException whose text carries the original message and stack
                    ' trace, not as an inner exception, so callers see only that wrapper type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses record text into a new HPStruct value. This instance is used only to measure
            ''' the layout and supply its type, and it is left unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try


                    ' i is the layout size, 1024 for these fields. Longer text is copied whole,
                    ' but PtrToStructure reads only the first i bytes, so any characters beyond
                    ' that are ignored.
                    Dim i = Marshal.SizeOf(Me)

                    ' The text is copied into unmanaged memory in the system ANSI code page, with
                    ' a terminating null. PtrToStructure then reads a full layout's worth of bytes
                    ' from this block, so a shorter input is first padded with spaces to the
                    ' length of the layout. The block is released with FreeHGlobal once the
                    ' structure has been copied out.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(i)))

                    ' PtrToStructure creates a fresh boxed HPStruct and fills each array from
                    ' consecutive bytes in declaration order. For example, a three-character input
                    ' padded to 1024 gives DiNo the first two characters, Filler the third, and
                    ' spaces in every later field.
                    Dim struct As Object = Marshal.PtrToStructure(ptr, Me.GetType)

                    Dim nStruct As HPStruct = CType(struct, HPStruct)

                    'Free unamanged memory.
                    Marshal.FreeHGlobal(ptr)

                    Return nStruct

                Catch ex As Exception
                    ' Errors are reported the same way as in AsString: a modal message, then an
                    ' ApplicationException carrying the original details as text.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each marshalled byte to exactly one character with Chr, so the string length
            ''' equals the byte count. For example, bytes 65, 32, 66 give "A B".
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' i is the marshaled size of sHPInt and is used only for the Nothing case
                    ' below.
                    Dim i As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        ' A missing array yields i spaces instead of an exception, because New
                        ' String repeats the single space character i times.
                        Return New String(Space(1), i)
                    End If

                    Dim str As String = ""
                    Dim bt As Byte
                    For Each bt In byteArray
                        ' Chr maps values 0-127 to the same ASCII characters and 128-255 through
                        ' the current ANSI code page. A zero byte becomes a null character rather
                        ' than ending the string.
                        str &= Chr(bt).ToString
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes text as UTF-16 little-endian with two bytes per character and no byte-order
            ''' mark, so "AB" gives 65, 0, 66, 0. A Nothing argument makes GetBytes throw, which is
            ''' reported and rethrown like the other helpers.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC11.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure   'HPStruct

    End Structure   'W2REC11

    End Class
