' Holds a fixed-width text record as a nested structure of Char arrays and converts it to and from
' a string through unmanaged memory. Turning it into text marshals the structure into an unmanaged
' block, copies those bytes into a managed array and maps each byte to one character. Reading text
' pads the input to the record width, copies it as single-byte ANSI text into unmanaged memory and
' marshals it back into a new structure. The W2REC20 interface methods hand both directions to
' AsString and FromString overloads that take a format string. Every helper reports a failure in a
' message box and then throws an ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text
Imports TELTANORDbObjects.TELTANORCommonObjects
Imports TELTANORDbObjects.Utilities
Imports TELTANORNet.NetOps

Partial Public Class PERPAY

    Partial Public Structure W2REC20
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The text comes from this instance's AsString overload that takes the format string, and
        ''' it is returned unchanged.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The value built by FromString is converted with CType, so a result that does not
        ''' implement IMasterfileRetriever raises InvalidCastException here.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return CType(FromString(str, DataFormatString), TELTANORNetBase.IMasterfileRetriever)
        End Function

        ''' <summary>
        ''' Fields are laid out in declaration order with no StructLayout attribute, so the Visual
        ''' Basic defaults apply: sequential layout with the Ansi character set. Under those
        ''' defaults each Char array marked ByValArray takes exactly SizeConst bytes, and a field's
        ''' offset is the sum of all the sizes before it. The sizes add up to a 1024-byte record.
        ''' Changing any size, or the order of the fields, moves every later field and changes how
        ''' existing record text is split into fields.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Worked offsets, counted from zero: DiNo covers 0–1, Filler 2, Ssn 3–11, EmpType 12,
            ''' ExtrefNo 13–18, TaxYear 19–22, DateChanged 23–30 and LastName 31–50.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend EmpType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend ExtrefNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TaxYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateChanged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
            Friend LastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend FirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Mi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Suffix() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Street() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)>
            Friend City() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend State() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend ZipCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend ZipDash() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend ZipExt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PayLoc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PayLoc2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BirthYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend ExemSit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)>
            Friend EmpInfoRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend ControlDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend ControlSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend StateCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend HandEnteredFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RetFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SsnFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend W23pSlFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RetplanFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend StatEmployee() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RecordSource() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend StateGrossIsValid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SuffixIsValid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SuppressW2Print() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SsnChgFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend FlagRfu() As Char
            ''' <summary>
            ''' FedGross starts at offset 213, which is the sum of every size above, and covers
            ''' 213–222. It begins a run of twenty ten-character fields through DepCare that ends at
            ''' offset 412.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FedGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FicaGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Fica() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend MedicareGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Medicare() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Fit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Sit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Sdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Eic() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CarAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FringeOther() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend NtxGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Gli() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Sui() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend NqpNon457() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Nqp457() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Eme() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend StateGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RetAddBack() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DepCare() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LocalGross1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LocalTax1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LocalGross2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LocalTax2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LocalCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LocalCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DcCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DcEmpe() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DcEmpr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AddDcCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpe1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpr1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AddDcCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpe2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpr2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AddDcCode3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpe3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpr3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend SickPay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ret1Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ret2Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ret3Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Section125() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend OtherNtx() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend UncollOasdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend UncollMedi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CityCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CityCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CityGross1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CityTax1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CityGross2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CityTax2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FitAddbackGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend EmployerHsa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend SitAddbackGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Roth401k() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Roth403b() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend EmployerMsa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Seber() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AdoptionBen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend HireExemWages() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend EmployerHealth() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Roth457b() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend EmployerHealthAdj() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend StateNtxGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend StateOtherNtx() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_4() As Char
            ''' <summary>
            ''' SsnChgDiSsn begins at offset 845, after the eighteen ten-character fields from
            ''' FitAddbackGross through RfuAmt_4, which end at 844.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend SsnChgDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend ActualSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FaUseFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=23)>
            Friend FaStateProvince() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)>
            Friend FaPostalCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend FaCountryCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=34)>
            Friend FaCountryName() As Char
            ''' <summary>
            ''' Rfu covers offsets 941–1023, and its 83 characters bring the record to exactly 1024.
            ''' A new field that should keep that width has to take its size out of this one.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=83)>
            Friend Rfu() As Char

            ''' <summary>
            ''' Function Returns the Fields as a String
            ''' </summary>
            ''' <returns>String</returns>
            Friend Function AsString() As String
                'Write Base Code for Multiple Structures
                Dim lAns As String
                ' Any failure during marshalling or conversion falls through to the Catch block
                ' below, so callers never receive a partial string.
                Try

                    ' Marshal.SizeOf measures the marshalled layout, which is 1024 bytes. This is
                    ' not the managed size of the structure, which holds only array references.
                    Dim lWorkSize As Integer = Marshal.SizeOf(Me)
                    ' In Visual Basic the upper bound is size minus one, so destbuff has exactly
                    ' lWorkSize elements and the copy below fills it completely.
                    Dim destbuff(Marshal.SizeOf(Me) - 1) As Byte
                    ' AllocHGlobal returns uninitialised unmanaged memory that the garbage
                    ' collector does not track. For that reason it is released in the Finally
                    ' block.
                    Dim srcbuff As IntPtr = Marshal.AllocHGlobal(lWorkSize)
                    Try
                        ' Each Char array is written into the block at its sequential offset as
                        ' single-byte ANSI characters.
                        Marshal.StructureToPtr(Me, srcbuff, True) ' Transfer to buffer
                        ' This copies the whole marshalled image, all 1024 bytes, into managed
                        ' memory so that it can outlive the unmanaged block.
                        Marshal.Copy(srcbuff, destbuff, 0, lWorkSize)
                        ' Freed after Marshal.Copy has copied the bytes into destbuff, because the
                        ' copy reads from this block, or when either call throws.
                    Finally
                        Marshal.FreeHGlobal(srcbuff)
                    End Try
                    'Ok.  Convert to a String.
                    lAns = ByteArrayToString(destbuff)


                Catch ex As Exception
                    ' MsgBox blocks until the user dismisses it. Only after that does the throw
                    ' below run.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new exception carries the original message and stack trace as text, but
                    ' not the original exception as InnerException.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                ' lAns is set only on the success path. Every failure leaves the method by the
                ' throw above.
                Return lAns
            End Function

            ''' <summary>
            ''' Function Returns the Fields as an HPStruct
            ''' </summary>
            ''' <param name="str">String - Input String</param>
            ''' <returns>HPStruct</returns>
            Friend Function FromString(ByVal str As String) As HPStruct
                'Write Base Code for Multiple Structures
                Dim lAns As HPStruct
                Try

                    ' This width is used as the pad length, so a short input fills one whole
                    ' record.
                    Dim lWorkSize As Integer = Marshal.SizeOf(Me)
                    ' A Nothing input is passed through without PadRight, which would otherwise
                    ' raise NullReferenceException on it. StringToHGlobalAnsi writes each
                    ' character as one byte in the system ANSI code page and adds a terminating
                    ' null. For example, "AB" becomes 'A', 'B', then 1022 spaces.
                    Dim srcbuff As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lWorkSize)))
                    ' PtrToStructure reads the full marshalled size (1024 bytes) from the buffer,
                    ' so a shorter input string is first padded with spaces to one whole record.
                    ' Text past that length is not read.
                    Dim boxedRecord As Object = Marshal.PtrToStructure(srcbuff, Me.GetType)

                    ' PtrToStructure returns a boxed copy, and this unboxes it into the value
                    ' returned to the caller.
                    lAns = CType(boxedRecord, HPStruct)

                    ' The block is freed only after PtrToStructure has copied every field into new
                    ' managed arrays. The returned structure therefore does not point into this
                    ' memory.
                    Marshal.FreeHGlobal(srcbuff)
                Catch ex As Exception
                    ' The user is shown the failure first, and then the wrapped exception is
                    ' raised for the caller.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                ' The structure is returned by value, so later changes to it do not affect this
                ' instance.
                Return lAns
            End Function

            ''' <summary>
            ''' Function Returns the Bytes as a String
            ''' </summary>
            ''' <param name="byteArray">Byte() as Input String</param>
            ''' <returns>String</returns>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                ' returnString is assigned only in the non-Nothing branch. The Nothing branch
                ' returns directly.
                Dim returnString As String

                Try
                    ' iAns is used only for a Nothing input, which yields a blank string as long
                    ' as the marshalled size of sHPInt.
                    Dim iAns As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array produces spaces rather than an empty string, so the
                        ' caller still gets text of a fixed width.
                        Return New String(" "c, iAns)
                    Else
                        ' Starting from an empty string means an empty array returns "" rather
                        ' than a blank record.
                        returnString = ""
                        For Each indivByte As Byte In byteArray
                            ' Each byte becomes exactly one character, so the output length equals
                            ' the byte count: 1024 bytes give 1024 characters. Chr(65) gives "A".
                            ' Values from 128 to 255 are mapped through the current thread's ANSI
                            ' code page.
                            returnString &= Chr(indivByte).ToString
                        Next
                    End If
                Catch ex As Exception
                    ' This matches the other helpers: a message box first, then an
                    ' ApplicationException that holds the original message and stack trace as
                    ' text.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return returnString
            End Function

            ''' <summary>
            ''' UnicodeEncoding without arguments is UTF-16 little-endian, and GetBytes emits no
            ''' byte-order mark. Every character therefore yields two bytes: "AB" gives 4 bytes,
            ''' with the low byte of each character first. This is unlike the one-byte-per-character
            ''' record layout used by AsString and FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' A Nothing input makes GetBytes throw ArgumentNullException, which the Catch
                    ' below reports and wraps.
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' As in the other helpers, only the message and stack trace text of the
                    ' original exception survive in the ApplicationException.
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure


    End Structure
End Class
