' Converts a fixed-width payroll record between one line of text and a structure of named
' character fields, and offers that conversion through the masterfile retriever interface that
' W2REC12 implements. The two interface methods pass their work to W2REC12's AsString and
' FromString overloads that take a format string. Inside, the private HPStruct describes the
' record as consecutive fixed-size char arrays totalling 1024 bytes under the default
' one-byte-per-char ANSI marshalling. Text is made by marshalling an HPStruct into unmanaged
' memory and turning each byte into one char. Text is parsed by copying an ANSI form of the string
' into unmanaged memory and marshalling that back into a new HPStruct.
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure W2REC12
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The obj argument is never read. The text comes from this instance through the W2REC12
        ''' AsString overload that takes the format string, so callers get this record whatever they
        ''' pass as obj.
        ''' </summary>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns whatever the W2REC12 FromString overload builds from str and the format string.
        ''' This method checks neither the length nor the content of str first.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' No layout attribute is given, so the structure gets the VB defaults of sequential layout
        ''' and ANSI char marshalling. Each array therefore occupies exactly its SizeConst in bytes,
        ''' and the offsets follow declaration order. Resizing, reordering or inserting a field
        ''' moves every later offset and changes the text that AsString writes and FromString reads.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Offsets start at 0. DiNo is bytes 0 to 1, Filler is byte 2, and Ssn is bytes 3 to
            ''' 11.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo() As Char                               '2       '_colNameOriginal < DINO >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Filler() As Char                             '1       '_colNameOriginal <  >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend Ssn() As Char                                '9       '_colNameOriginal < SSN >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend EmpType() As Char                            '1       '_colNameOriginal < EMP-TYPE >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend ExtrefNo() As Char                           '6       '_colNameOriginal < EXTREF-NO >
            ''' <summary>
            ''' TaxYear starts at offset 19, after the 2+1+9+1+6 bytes of the fields above, and
            ''' DateChanged follows at 23.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TaxYear() As Char                            '4       '_colNameOriginal < TAX-YEAR >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateChanged() As Char                        '8       '_colNameOriginal < DATE-CHANGED >
            ''' <summary>
            ''' LastName begins at offset 31, and FirstName begins at 51.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
            Friend LastName() As Char                           '20      '_colNameOriginal < LAST-NAME >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend FirstName() As Char                          '12      '_colNameOriginal < FIRST-NAME >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Mi() As Char                                 '2       '_colNameOriginal < MI >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Suffix() As Char                             '4       '_colNameOriginal < SUFFIX >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Street() As Char                             '30      '_colNameOriginal < STREET >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)>
            Friend City() As Char                               '18      '_colNameOriginal < CITY >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend State() As Char                              '2       '_colNameOriginal < STATE >
            ''' <summary>
            ''' ZipCode, ZipDash and ZipExt sit back to back in bytes 119 to 128, a 5+1+4 = 10 char
            ''' span, with ZipDash alone at 124.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend ZipCode() As Char                            '5       '_colNameOriginal < ZIP-CODE >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend ZipDash() As Char                            '1       '_colNameOriginal < ZIP- >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend ZipExt() As Char                             '4       '_colNameOriginal < ZIP-EXT >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PcNo() As Char                               '2       '_colNameOriginal < PC-NO >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RetSystem() As Char                          '2       '_colNameOriginal < RET-SYSTEM >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PayLoc() As Char                             '4       '_colNameOriginal < PAY-LOC >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PayLoc2() As Char                            '4       '_colNameOriginal < PAY-LOC2 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BirthYear() As Char                          '4       '_colNameOriginal < BIRTH-YEAR >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend ExemSit() As Char                            '2       '_colNameOriginal < EXEM-SIT >
            ''' <summary>
            ''' EmpInfoRfu fills bytes 147 to 182. ControlDi, ControlSeq and StateCode then take 183
            ''' to 191.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)>
            Friend EmpInfoRfu() As Char                         '36      '_colNameOriginal < EMP-INFO-RFU >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend ControlDi() As Char                          '2       '_colNameOriginal < CONTROL-DI >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend ControlSeq() As Char                         '5       '_colNameOriginal < CONTROL-SEQ >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend StateCode() As Char                          '2       '_colNameOriginal < STATE-CODE >
            ''' <summary>
            ''' HandEnteredFlag through SuppressW2Print are ten one-char fields at offsets 192 to
            ''' 201. The ten-char FlagRfu follows at 202.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend HandEnteredFlag() As Char                    '1       '_colNameOriginal < HAND-ENTERED-FLAG >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RetFlag() As Char                            '1       '_colNameOriginal < RET-FLAG >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SsnFlag() As Char                            '1       '_colNameOriginal < SSN-FLAG >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend W23pSlFlag() As Char                         '1       '_colNameOriginal < W2-3P-SL-FLAG >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RetplanFlag() As Char                        '1       '_colNameOriginal < RETPLAN-FLAG >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend StatEmployee() As Char                       '1       '_colNameOriginal < STAT-EMPLOYEE >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RecordSource() As Char                       '1       '_colNameOriginal < RECORD-SOURCE >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend StateGrossIsValid() As Char                  '1       '_colNameOriginal < STATE-GROSS-IS-VALID >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SuffixIsValid() As Char                      '1       '_colNameOriginal < SUFFIX-IS-VALID >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SuppressW2Print() As Char                    '1       '_colNameOriginal < SUPPRESS-W2-PRINT >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FlagRfu() As Char                            '10      '_colNameOriginal < FLAG-RFU >
            ''' <summary>
            ''' Every amount is held as ten chars of text, and nothing in this structure parses it
            ''' or checks it as a number. FedGross starts at offset 212, and each later amount in
            ''' this run sits 10 further on, so FicaGross is at 222 and LocalTax2 ends at 451.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FedGross() As Char                           '10      '_colNameOriginal < FED-GROSS >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FicaGross() As Char                          '10      '_colNameOriginal < FICA-GROSS >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Fica() As Char                               '10      '_colNameOriginal < FICA >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend MedicareGross() As Char                      '10      '_colNameOriginal < MEDICARE-GROSS >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Medicare() As Char                           '10      '_colNameOriginal < MEDICARE >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Fit() As Char                                '10      '_colNameOriginal < FIT >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Sit() As Char                                '10      '_colNameOriginal < SIT >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Sdi() As Char                                '10      '_colNameOriginal < SDI >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Eic() As Char                                '10      '_colNameOriginal < EIC >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CarAmount() As Char                          '10      '_colNameOriginal < CAR-AMOUNT >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FringeOther() As Char                        '10      '_colNameOriginal < FRINGE-OTHER >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend NtxGross() As Char                           '10      '_colNameOriginal < NTX-GROSS >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Gli() As Char                                '10      '_colNameOriginal < GLI >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Sui() As Char                                '10      '_colNameOriginal < SUI >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend NqpNon457() As Char                          '10      '_colNameOriginal < NQP-NON-457 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Nqp457() As Char                             '10      '_colNameOriginal < NQP-457 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Eme() As Char                                '10      '_colNameOriginal < EME >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend StateGross() As Char                         '10      '_colNameOriginal < STATE-GROSS >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RetAddBack() As Char                         '10      '_colNameOriginal < RET-ADD-BACK >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DepCare() As Char                            '10      '_colNameOriginal < DEP-CARE >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LocalGross1() As Char                        '10      '_colNameOriginal < LOCAL-GROSS-1 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LocalTax1() As Char                          '10      '_colNameOriginal < LOCAL-TAX-1 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LocalGross2() As Char                        '10      '_colNameOriginal < LOCAL-GROSS-2 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LocalTax2() As Char                          '10      '_colNameOriginal < LOCAL-TAX-2 >
            ''' <summary>
            ''' LocalCode1 and LocalCode2 take offsets 452 to 455. They come after the 24 ten-char
            ''' amounts that began at 212.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LocalCode1() As Char                         '2       '_colNameOriginal < LOCAL-CODE-1 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LocalCode2() As Char                         '2       '_colNameOriginal < LOCAL-CODE-2 >
            ''' <summary>
            ''' DcCode and the three AddDc groups each pair one code char with two ten-char amounts,
            ''' a 21-byte group. The first group starts at offset 456, and the fourth ends at 539.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DcCode() As Char                             '1       '_colNameOriginal < DC-CODE >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DcEmpe() As Char                             '10      '_colNameOriginal < DC-EMPE >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DcEmpr() As Char                             '10      '_colNameOriginal < DC-EMPR >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AddDcCode1() As Char                         '1       '_colNameOriginal < ADD-DC-CODE-1 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpe1() As Char                         '10      '_colNameOriginal < ADD-DC-EMPE-1 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpr1() As Char                         '10      '_colNameOriginal < ADD-DC-EMPR-1 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AddDcCode2() As Char                         '1       '_colNameOriginal < ADD-DC-CODE-2 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpe2() As Char                         '10      '_colNameOriginal < ADD-DC-EMPE-2 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpr2() As Char                         '10      '_colNameOriginal < ADD-DC-EMPR-2 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AddDcCode3() As Char                         '1       '_colNameOriginal < ADD-DC-CODE-3 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpe3() As Char                         '10      '_colNameOriginal < ADD-DC-EMPE-3 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpr3() As Char                         '10      '_colNameOriginal < ADD-DC-EMPR-3 >
            ''' <summary>
            ''' SickPay starts at offset 540, and the eight ten-char amounts through UncollMedi run
            ''' to 619.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend SickPay() As Char                            '10      '_colNameOriginal < SICK-PAY >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ret1Ts() As Char                             '10      '_colNameOriginal < RET1-TS >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ret2Ts() As Char                             '10      '_colNameOriginal < RET2-TS >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ret3Ts() As Char                             '10      '_colNameOriginal < RET3-TS >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Section125() As Char                         '10      '_colNameOriginal < SECTION125 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend OtherNtx() As Char                           '10      '_colNameOriginal < OTHER-NTX >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend UncollOasdi() As Char                        '10      '_colNameOriginal < UNCOLL-OASDI >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend UncollMedi() As Char                         '10      '_colNameOriginal < UNCOLL-MEDI >
            ''' <summary>
            ''' CityCode1 and CityCode2 take offsets 620 to 623. The sixteen ten-char amounts from
            ''' CityGross1 to EmployerHealthAdj then run from 624 to 783.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CityCode1() As Char                          '2       '_colNameOriginal < CITY-CODE-1 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CityCode2() As Char                          '2       '_colNameOriginal < CITY-CODE-2 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CityGross1() As Char                         '10      '_colNameOriginal < CITY-GROSS-1 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CityTax1() As Char                           '10      '_colNameOriginal < CITY-TAX-1 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CityGross2() As Char                         '10      '_colNameOriginal < CITY-GROSS-2 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CityTax2() As Char                           '10      '_colNameOriginal < CITY-TAX-2 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FitAddbackGross() As Char                    '10      '_colNameOriginal < FIT-ADDBACK-GROSS >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend EmployerHsa() As Char                        '10      '_colNameOriginal < EMPLOYER-HSA >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend SitAddbackGross() As Char                    '10      '_colNameOriginal < SIT-ADDBACK-GROSS >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Roth401k() As Char                           '10      '_colNameOriginal < ROTH-401-K >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Roth403b() As Char                           '10      '_colNameOriginal < ROTH-403-B >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend EmployerMsa() As Char                        '10      '_colNameOriginal < EMPLOYER-MSA >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Seber() As Char                              '10      '_colNameOriginal < SEBER >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AdoptionBen() As Char                        '10      '_colNameOriginal < ADOPTION-BEN >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend HireExemWages() As Char                      '10      '_colNameOriginal < HIRE-EXEM-WAGES >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend EmployerHealth() As Char                     '10      '_colNameOriginal < EMPLOYER-HEALTH >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Roth457b() As Char                           '10      '_colNameOriginal < ROTH-457-B >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend EmployerHealthAdj() As Char                  '10      '_colNameOriginal < EMPLOYER-HEALTH-ADJ >
            ''' <summary>
            ''' RfuAmt_1 starts at offset 784, and the six reserved amounts end at 843.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_1() As Char                           '10      '_colNameOriginal < RFU-AMT-1 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_2() As Char                           '10      '_colNameOriginal < RFU-AMT-2 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_3() As Char                           '10      '_colNameOriginal < RFU-AMT-3 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_4() As Char                           '10      '_colNameOriginal < RFU-AMT-4 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_5() As Char                           '10      '_colNameOriginal < RFU-AMT-5 >
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_6() As Char                           '10      '_colNameOriginal < RFU-AMT-6 >
            ''' <summary>
            ''' Rfu covers bytes 844 to 1023 and brings the record to 1024 bytes, the size that
            ''' SizeOf reports and that FromString pads to.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=180)>
            Friend Rfu() As Char                                '180     '_colNameOriginal < RFU >

            ''' <summary>
            ''' Builds the fixed-width text by marshalling the structure into an unmanaged block of
            ''' SizeOf bytes, 1024 here. Those bytes are copied into a managed array, and
            ''' ByteArrayToString turns the array into one char per byte. Each field lands at its
            ''' own offset, so every column keeps its position in the output.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    ' A VB array bound is inclusive, so an upper bound of SizeOf minus 1 gives
                    ' exactly iLen elements, indices 0 to 1023, which matches the number of bytes
                    ' Copy reads.
                    Dim arr(Marshal.SizeOf(Me) - 1) As [Byte]
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iLen)
                    Try
                        ' StructureToPtr writes each char array as ANSI bytes at its field's
                        ' offset. The managed structure itself is not touched.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, iLen)
                    Finally
                        ' The Finally frees the block even when StructureToPtr or Copy throws, so
                        ' a failed conversion does not keep the allocation.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The conversion runs after the block is freed, which works because arr is a
                    ' managed copy of the bytes.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' MsgBox shows a modal dialog and blocks until it is dismissed. The same text,
                    ' stack trace included, is then thrown as an ApplicationException. The
                    ' original exception is not attached as the inner exception, so callers get
                    ' its message and trace only as text.
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "W2REC12" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "W2REC12" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A shorter str is padded with spaces to the full record length. PtrToStructure reads
            ''' Marshal.SizeOf bytes from the buffer, whatever the string's length.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                ' Uses Me only for its size and type. The parsed values go into a new HPStruct
                ' that is returned and Me is left unchanged, so callers must take the return
                ' value.
                Try
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts through the system ANSI code page, giving one
                    ' byte per char on a single-byte code page and so matching the field layout.
                    ' For example, a 500 char string gains 524 spaces, and every byte from offset
                    ' 500 reads as blank, which starts partway into AddDcEmpe2. A Nothing str is
                    ' passed on unpadded.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    ' PtrToStructure builds each char array from its own slice of the block, for
                    ' example Ssn from bytes 3 to 11. It returns a boxed value, which the next
                    ' line unboxes.
                    Dim y As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim x As HPStruct = CType(y, HPStruct)
                    ' The block is freed only after PtrToStructure has copied every field out of
                    ' it into managed arrays.
                    Marshal.FreeHGlobal(ptr)
                    Return x
                Catch ex As Exception
                    ' Failures are reported in the same way as in AsString: a blocking dialog
                    ' first, then an ApplicationException whose message carries the original
                    ' message and stack trace.
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "W2REC12" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "W2REC12" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into one char with Chr, so the string is exactly as long as the
            ''' array and the columns stay aligned. Chr maps bytes above 127 through the current
            ''' culture's ANSI code page, so non-ASCII text depends on that setting.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The marshalled size of sHPInt is worked out on every call but is used only
                    ' when byteArray is Nothing.
                    Dim iLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is a one-char string that VB converts to the space char. This
                        ' therefore returns iLen spaces, a blank string of that width, instead of
                        ' failing on a Nothing array.
                        Return New String(Space(1), iLen)
                    End If
                    Dim strByte As String = ""
                    For Each b As Byte In byteArray
                        ' The characters are appended in array order, so byte 0 becomes the first
                        ' char. Zero bytes also become chars, which keeps the string the same
                        ' length as the array.
                        strByte = strByte + Chr(b).ToString
                    Next
                    Return strByte
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "W2REC12" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "W2REC12" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding gives UTF-16 little-endian with two bytes per char and no byte order
            ''' mark, so a 1024 char string becomes 2048 bytes. Its output therefore does not follow
            ''' the one-byte-per-char layout that AsString and ByteArrayToString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    ' A Nothing str makes GetBytes throw. The Catch below turns that into the
                    ' usual dialog followed by an ApplicationException.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "W2REC12" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "W2REC12" & "." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

End Class
