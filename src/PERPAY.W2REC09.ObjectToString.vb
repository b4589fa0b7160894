Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetShared.TELTANORNetSharedFunctions
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetShared.TELTANORNetSharedIOFunctions
Imports LorroZo.TELTANORNetBase.TELTANORNetBaseFunctions

Partial Public Class PERPAY
    Partial Public Structure W2REC09
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Meets the interface's formatting contract by passing the format string to this
        ''' structure's AsString overload and returning that text unchanged.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Meets the interface's parsing contract by passing both the text and the format string to
        ''' FromString, and returning the result typed as the interface.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fixed-width record layout where every field is a Char array marshaled by value with an
        ''' exact SizeConst, in declaration order. A field's zero-based position in the record text
        ''' is therefore the sum of the sizes declared above it. The sizes add up to 1024 character
        ''' positions. Resizing, inserting or reordering any field shifts every later field and
        ''' breaks text produced with the old layout.
        ''' </summary>
        Private Structure HPStruct
            ' PERMANENT EMPLOYMENT INFO.

            ' PERMANENT W2 LAYOUT
            ' LOC NO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            ''' <summary>
            ''' One-character gap at position 2, between the two-character DiNo (positions 0 to 1)
            ''' and Ssn.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
            ''' <summary>
            ''' Occupies positions 3 through 11, so the nine characters run from 3 to 3+9-1.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EmpType() As Char
            ' EXTERNAL EMP CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ExtrefNo() As Char
            ' TAX YR CCYY
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TaxYear() As Char
            ' DATE LAST CHANGED.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChanged() As Char
            ' LAST NAME.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend LastName() As Char
            ' FIRST NAME.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend FirstName() As Char
            ' MIDDLE INITIAL.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Mi() As Char
            'SUFFIX
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Suffix() As Char
            ' MAILING STREET NUM/NAME.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Street() As Char
            ' MAILING CITY.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend City() As Char
            ' MAILING STATE.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend State() As Char
            ' MAILING ZIP CODE.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ZipCode() As Char
            ' OPTIONAL DASH.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ZipDash() As Char
            ' OPTIONAL EXPANDED.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ZipExt() As Char
            ' PAYROLL CODE.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo() As Char
            ' RETSYSTEM CODE.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetSystem() As Char
            ' PAY LOCATION CODE.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc() As Char
            ''' <summary>
            ''' Follows PayLoc directly, so the two four-character codes take positions 133 to 136
            ''' and 137 to 140.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc2() As Char
            ' EMPLYEE BIRTHDATE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BirthYear() As Char
            ''' <summary>
            ''' Two characters at positions 145 to 146, just after the four-character BirthYear. The
            ''' 36-character EmpInfoRfu then runs to position 182.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExemSit() As Char
            '' FILLER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend EmpInfoRfu() As Char
            '' FOR CONTROL DISTRIBUTION NO.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ControlDi() As Char
            ' FOR W2 SEQ NO.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ControlSeq() As Char
            ' MAILING STATE CODE.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StateCode() As Char
            ' FLAG TO INDICATE HAND ENTERED ADDRESS.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HandEnteredFlag() As Char
            ' FLAG TO INDICATE RETIREMENT PLAN.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetFlag() As Char
            ' FLAG TO INDICATE SSN CERTIFIED.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnFlag() As Char
            ' FLAG TO INDICATE W2-3PERCENT SHAREHOLDER.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend W23pSlFlag() As Char
            ''' <summary>
            ''' Kept separate from RetFlag at position 193. This flag sits at position 196 after
            ''' SsnFlag and W23pSlFlag, so swapping the two would exchange their values in every
            ''' record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetplanFlag() As Char
            ' FLAG TO INDICATE STATUTORY EMPLOYEE.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StatEmployee() As Char
            ' FLAG TO INDICATE BOUGHT FORWARD OR DATA ENTRY RECORD
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RecordSource() As Char
            ''' <summary>
            ''' Each one-character flag from HandEnteredFlag at 192 to SuffixIsValid at 200 takes
            ''' exactly one position, so this one sits at 199.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StateGrossIsValid() As Char
            ''' <summary>
            ''' Position 200, the last single flag before the FlagRfu block.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SuffixIsValid() As Char
            ''' <summary>
            ''' Eleven characters at positions 201 to 211 close the flag area, so the first money
            ''' field, FedGross, starts at 212.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)> Friend FlagRfu() As Char
            '' MONEY TOTALS
            ' GROSS WAGES FOR FEDERAL.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FedGross() As Char
            ' GROSS WAGES FOR FICA/OASDI/MEDI.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FicaGross() As Char
            ' FICA.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fica() As Char
            ' MEDICARE GROSS FOR MEDICARE.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend MedicareGross() As Char
            ' MEDICARE.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Medicare() As Char
            ' FIT.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fit() As Char
            ' SIT.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sit() As Char
            ' SDI.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sdi() As Char
            ' EIC.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eic() As Char
            ' CAR AMOUNT.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CarAmount() As Char
            ' OTHER FRINGE BENEFIT.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FringeOther() As Char
            ' NO-TAX-GROSS.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NtxGross() As Char
            ' GROUP LIFE.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Gli() As Char
            ' SUI.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sui() As Char
            ' NQP NON-457.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NqpNon457() As Char
            ' NQP 457.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Nqp457() As Char
            ' EME.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eme() As Char
            ''' <summary>
            ''' Money fields are ten characters each, held as text rather than numbers. After the
            ''' seventeen commented totals from 212 to 381, StateGross takes positions 382 to 391.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateGross() As Char
            ''' <summary>
            ''' Positions 392 to 401.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RetAddBack() As Char
            ''' <summary>
            ''' Positions 402 to 411.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DepCare() As Char
            ''' <summary>
            ''' The two local gross and tax pairs alternate gross then tax, taking positions 412 to
            ''' 451.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax2() As Char
            ' STATE/LOCAL TABLE CODES
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode1() As Char
            ''' <summary>
            ''' The two-character codes take positions 452 to 455, between the local amounts and
            ''' DcCode at 456.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode2() As Char
            ' DEPENDENT CARE CODE.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DcCode() As Char
            ' DC EMPLOYEE AMOUNT.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpe() As Char
            ' DC EMPLOYER AMOUNT.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpr() As Char
            ' BOX 14 ADDITIONAL DC CODE.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode1() As Char
            ' BOX 14 DC EMPLOYEE AMOUNT.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe1() As Char
            ' BOX 14 DC EMPLOYER AMOUNT.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr1() As Char
            ''' <summary>
            ''' Each additional dependent care group is one code character followed by two
            ''' ten-character amounts, 21 positions in all. Group 1 starts at 477, group 2 at 498
            ''' and group 3 at 519.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr3() As Char
            ''' <summary>
            ''' Begins at position 540, right after AddDcEmpr3 (530 to 539).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SickPay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret1Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret2Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret3Ts() As Char
            ''' <summary>
            ''' Positions 580 to 589, the fifth of the eight ten-character amounts that start at
            ''' 540.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Section125() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend OtherNtx() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollOasdi() As Char
            ''' <summary>
            ''' Ends at position 619, the last of the eight amounts that started at SickPay.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollMedi() As Char
            ''' <summary>
            ''' The two city codes precede their amounts, taking positions 620 to 623, unlike the
            ''' local block where codes follow the amounts.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode2() As Char
            ''' <summary>
            ''' City gross and tax amounts alternate from 624 to 663, in the order gross 1, tax 1,
            ''' gross 2, tax 2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax2() As Char
            ''' <summary>
            ''' First of eight ten-character amounts from 664 to 743, ending with AdoptionBen.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FitAddbackGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHsa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SitAddbackGross() As Char
            ''' <summary>
            ''' Positions 694 to 703.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth401k() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth403b() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerMsa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Seber() As Char
            ''' <summary>
            ''' Positions 734 to 743, the last named money total.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AdoptionBen() As Char
            '' MORE MONEY TOTALS, YEAR2004 AND BEYOND
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_1() As Char
            ''' <summary>
            ''' RfuAmt_1 starts at 744, so RfuAmt_n starts at 744 + 10*(n-1). For RfuAmt_2 that is
            ''' 754.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_9() As Char
            ''' <summary>
            ''' Positions 834 to 843. The 180-character Rfu then fills 844 to 1023, bringing the
            ''' record to 1024.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_10() As Char
            ' FILLER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=180)> Friend Rfu() As Char

            ''' <summary>
            ''' Produces the record text in two steps. The marshaler writes the fields into
            ''' unmanaged memory in declaration order, then each byte is turned into one character.
            ''' Under the structure's default ANSI character marshaling each Char takes one byte, so
            ''' the string length equals the marshaled size.
            ''' </summary>
            Friend Function AsString() As String

                ' Move the structure information from memory into the ByteArray, then
                ' cast this byte array into a character array.  (or back into a string).
                ' (The ByteArrayToString()  function does this all for you, but we may
                ' want to move ints or doubles to a char variable before moving the final
                ' result out of the structure.
                Try
                    ' Marshal.SizeOf boxes Me and measures the marshaled layout, not the managed
                    ' arrays. Both the buffer and the managed copy target use this size.
                    Dim ArraySize As Integer = Marshal.SizeOf(Me)
                    ' Let make space for both the INPUT data AND the OUTPUT data.
                    ' NOTE:  SizeOf func is FAR more efficient than using Len func for non-strings.
                    Dim ByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged block holds the flattened record only long enough to be copied
                    ' out. The Finally below releases it even when marshaling throws.
                    Dim pTeltaNorRecord As System.IntPtr = Marshal.AllocHGlobal(ArraySize)
                    Try
                        ' Each Char array is written at its declared offset with its SizeConst
                        ' length, so the block mirrors the field positions given in the layout.
                        Marshal.StructureToPtr(Me, pTeltaNorRecord, True)
                        ' Copies exactly ArraySize bytes, filling the managed array from index 0.
                        Marshal.Copy(pTeltaNorRecord, ByteArray, 0, ArraySize)
                    Finally
                        Marshal.FreeHGlobal(pTeltaNorRecord)
                    End Try
                    ' Byte n of the buffer becomes character n of the result, so the field offsets
                    ' hold in the returned string.
                    Return ByteArrayToString(ByteArray)
                Catch ex As Exception
                    ' The message box blocks until the user dismisses it. Only then is the
                    ' exception below raised.
                    MsgBox("Error in Internal AsString.  Class>PERPAY" &
                           " and structure>W2REC09.  message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    ' The caller receives an ApplicationException whose text carries the original
                    ' message and stack trace. The original exception object itself is not
                    ' attached.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY" &
                                                   " and structure>W2REC09.  message>" & ex.Message.ToString() &
                                                   "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ' This function copies a string into the structure.
            Friend Function FromString(ByVal str As String) As HPStruct
                ' Copy data from the string into a structure.
                ' We first obtain the size of the structure.
                ' Then we copy the string into an unmanaged block of memory and
                ' finally copy this block of memory into a structure.
                Try
                    ' The string must cover the whole marshaled size, because PtrToStructure reads
                    ' that many bytes from the block.
                    Dim ArraySize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one ANSI byte per character plus a terminating
                    ' null. PadRight fills short input with spaces. A 300-character string becomes
                    ' 1024 characters, so fields past position 299 read as blanks. Longer input is
                    ' not cut here, and only its first ArraySize bytes are read.
                    Dim pTeltaNorRecord As System.IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(ArraySize)))
                    ' Builds a new HPStruct from the block by splitting the bytes into fields at
                    ' their declared offsets. LastName, for example, comes from positions 31 to
                    ' 50. Me is left unchanged.
                    Dim S As HPStruct = DirectCast(Marshal.PtrToStructure(pTeltaNorRecord, [GetType]()), HPStruct)
                    ' The block is released only after PtrToStructure has copied its contents into
                    ' managed arrays.
                    Marshal.FreeHGlobal(pTeltaNorRecord)
                    Return S
                Catch ex As Exception
                    ' Same report-then-rethrow pattern as AsString: a blocking message box, then
                    ' an ApplicationException carrying the failure text.
                    MsgBox("Error in Internal FromString.  Class>PERPAY" &
                           " and structure>W2REC09.  message>" & ex.Message.ToString() & "<stacktrace>" &
                           ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY" &
                                                   " and structure>W2REC09.  message>" & ex.Message.ToString() &
                                                   "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Converts a marshaled byte buffer back into text, one character per byte, in array
            ''' order.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                ' Calculate and make way for the size of the unmanaged memory block.
                ' This is more efficient than calculating a lot of times in a loop.
                Try
                    ' This size is used only for the Nothing case, where the result is that many
                    ' spaces instead of record data.
                    Dim nLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), nLen)
                        Return ByteArrayToString
                    End If

                    ' Builds the result by repeated concatenation, so the string grows one
                    ' character per byte. A 1024-byte record yields a 1024-character string.
                    Dim s As String = ""
                    For Each b As Byte In byteArray
                        ' Chr maps each byte value from 0 to 255 to a character through the system
                        ' ANSI code page. This mirrors the one-byte-per-character packing
                        ' FromString relies on.
                        s = s & Chr(CInt(b)).ToString
                    Next b
                    Return s
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY" &
                           " and structure>W2REC09.  message>" & ex.Message.ToString() & "<stacktrace>" &
                           ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY" &
                                                   " and structure>W2REC09.  message>" & ex.Message.ToString() &
                                                   "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Encodes text as UTF-16 little-endian with two bytes per character and no byte-order
            ''' mark. "AB" becomes four bytes: 41 00 42 00.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim aEnc As New System.Text.UnicodeEncoding()
                    ' Raises an exception for Nothing input, which the Catch below reports and
                    ' rethrows.
                    Return aEnc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY" &
                           " and structure>W2REC09.  message>" & ex.Message.ToString() & "<stacktrace>" &
                           ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY" &
                                                   " and structure>W2REC09.  message>" & ex.Message.ToString() &
                                                   "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure
    End Structure
End Class
