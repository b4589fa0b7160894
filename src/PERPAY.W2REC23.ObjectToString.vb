' Converts a fixed-width record between text and a structure of fixed-size character fields.
' W2REC23 meets the IMasterfileRetriever contract by passing ObjectToString and StringToObject on
' to AsString and FromString, along with the caller's format string. Inside it, HPStruct lays out
' the record: every field is a Char array marshaled inline with a fixed SizeConst, so the order of
' declaration fixes each field's character position. HPStruct.AsString marshals the structure into
' unmanaged memory and reads each byte back as one character. HPStruct.FromString pads the text,
' copies it to unmanaged memory as ANSI bytes and marshals it into a new HPStruct. On any failure,
' these helpers show a message box and then throw an ApplicationException.
Partial Public Class PERPAY
    'Creation Date:
    '4/15/2021

    'Revision History:
    '4/15/2021 added code for pay year.
    '
    'W2 Record. Version date: 3/1/2021

    Partial Public Structure W2REC23
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "methods to implement IMasterfileRetriever"
        ''' <summary>
        ''' The obj argument is never read. The text always comes from this instance, through
        ''' AsString with the given format string, so passing a different record as obj has no
        ''' effect on the result.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Builds the result from str alone, through FromString with the same format string. The
        ''' result is returned typed as the interface, so a caller must cast it back before reaching
        ''' any record field.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
#End Region

        ''' <summary>
        ''' Describes the record byte for byte for marshaling. Each field is a ByValArray of Char,
        ''' and under the default ANSI character set each Char marshals as one byte. The fields
        ''' therefore lie back to back in declaration order, with no gaps, and their SizeConst
        ''' values add up to 1024. Inserting, removing or resizing a field shifts every later
        ''' field's place in the text. The positions given in the field comments below count from 1
        ''' in the marshaled string and follow from this layout.
        ''' </summary>
        Private Structure HPStruct
            'Format as below
            '0000000  1    11-12 	
            '0000000  2    21-23 	
            '0000000  3    36-44 	
            '0000000  4    53-53 	
            '0000000  5    67-72 	
            '0000000  6    82-85 	
            '0000000  7    89-92 	
            '0000000  8   111-118	
            '0000000  9   119-138	
            '0000000 10   141-152	
            '0000000 11   155-156	
            '0000000 12   159-162	
            '0000000 13   165-194	
            '0000000 14   197-214	
            '0000000 15   215-216	
            '0000000 16   219-223	
            '0000000 17   225-225	
            '0000000 18   226-229	
            '0000000 19   231-216	
            '0000000 20   239-240	
            '0000000 21   367-370	
            '0000000 22   371-372	
            '0000000 23   379-414	
            '0000000 24   498-500	
            '0000000 25   506-510	
            '0000000 26   624-625	added to end of old FODO 11-27-2015
            '0000000 27   633-642	
            '0000000 28   651-660	
            '0000000 29   839-848	
            '0000000 30   849-858	
            '0000000 31   859-868	
            '0000000 32   869-878	
            '0000000 33   879-888	
            '0000000 34   889-898	
            '0000000 35   899-908	
            '0000000 36   909-918	
            '0000000 37   919-928	
            '0000000 38   929-938	
            '0000000 39   939-948	
            '0000000 40   949-958	
            '0000000 41   959-968	
            '0000000 42   969-978	
            '0000000 43   979-988	
            '0000000 44   989-998	
            '0000000 45   999-1008	
            '0000000 46  1009-1018	
            '0000000 47  1019-1028	
            '0000000 48  1029-1038	
            '0000000 49  1039-1048	
            '0000000 50  1049-1058	
            '0000000 51  1059-1068	
            '0000000 52  1069-1078	
            '0000000 53  1079-1088	
            '0000000 54  1089-1098	
            '0000000 55  1099-1108	
            '0000000 56  1109-1118	
            '0000000 57  1119-1128	
            '0000000 58  1129-1138	
            '0000000 59  1139-1140	
            '0000000 60  1145-1154	
            '0000000 61  1155-1164	
            '0000000 62  1169-1178	
            '0000000 63  1179-1188	
            '0000000 64  1189-1198	
            '0000000 65  1199-1208	
            '0000000 66  1209-1210	
            '0000000 67  1211-1220	
            '0000000 68  1221-1230	
            '0000000 69  1239-1248	
            '0000000 70  1249-1258	
            '0000000 71  1259-1268	
            '0000000 72  1269-1278	
            '0000000 73  1279-1288	
            '0000000 74  1289-1298	
            '0000000 75  1299-1308	
            '0000000 76  1309-1318	
            '0000000 77  1319-1328	
            '0000000 78  1329-1330	
            '0000000 79  1331-1332	
            '0000000 80  1337-1346	
            '0000000 81  1347-1356	
            '0000000 82  1357-1366	
            '0000000 83  1367-1376	
            '0000000 84  1377-1386	
            '0000000 85  1387-1396	
            '0000000 86  1407-1416	
            '0000000 87  1417-1426	
            '0000000 88  1429-1432	
            '0000000 89  1433-1435	
            '0000000 90  1436-1440	
            '0000000 91  1441-1457	
            '0000000 92  1514-1557	
            '0000000 93  1558-1565	
            '0000000 94  1566-1566	
            '0000000 95  1568-1571	
            '0000000 96  1573-1593	
            '0000000 97  1595-1595	
            '0000000 98  1596-1620	

            '*7/27/05 Added Code Below For New W2s. */
            'Begin Added For New W2s
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char           ' RECTYPE     '11-12
            ''' <summary>
            ''' Follows DiNo, which fills characters 1–2 of the marshaled string, so this single
            ''' filler is character 3.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char        'FILLER OF 1 	'20-20	
            ''' <summary>
            ''' Nine characters, at positions 4–12 of the marshaled string. In byte terms it starts
            ''' at offset 3.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char           'EMP-SSN OF 9 	'21-29	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend EmpType() As Char       'EMP-TYPE OF 1 	'36-36	
            ''' <summary>
            ''' Six characters, at positions 14–19, directly after the one-character EmpType at 13.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend ExtrefNo() As Char      'EXTERNAL-REF-NO OF 6 	'37-42	
            ''' <summary>
            ''' Four characters, at positions 20–23.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TaxYear() As Char      'YEAR OF 4 	'53-56	
            ''' <summary>
            ''' Eight characters, at positions 24–31.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChanged() As Char  'CHANGE DATE OF 8'79-86
            ''' <summary>
            ''' Twenty characters, at positions 32–51. FromString splits text purely by position, so
            ''' a shorter name must already be padded in the source text, or the following fields
            ''' shift.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend LastName() As Char
            ''' <summary>
            ''' Twelve characters, at positions 52–63. Mi follows at 64–65 and Suffix at 66–69.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend FirstName() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Mi() As Char             'MIDDLE-INIT OF 2 	'177-178	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Suffix() As Char         'NAME-SUFFIX OF 4 	'179-182	
            ''' <summary>
            ''' Thirty characters, at positions 70–99.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Street() As Char        '' 30-char	4/30/21 this line changed from 278-277, 0 long to 183-212, 30 long
            ''' <summary>
            ''' Eighteen characters, at positions 100–117. State follows at 118–119 and ZipCode at
            ''' 120–124.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=18)> Friend City() As Char           'CITY OF 18 	'243-260	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend State() As Char          'STATE OF 2 	'261-262	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend ZipCode() As Char        'ZIP-CODE OF 5 	'263-267	
            ''' <summary>
            ''' One character, at position 125, between ZipCode and ZipExt. ZipExt then takes
            ''' 126–129.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend ZipDash() As Char      'ZIP+4-DASH OF 1 	'268-268	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend ZipExt() As Char       'ZIP+4-EXT OF 4 	'269-272	
            ''' <summary>
            ''' Two characters, at positions 130–131. RetSystem follows at 132–133.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo() As Char          '' 2-char " 4/30/21 this line had a problem and has been replaced with " PC-No OF 2 	273	-274	
            'End Added for new W2s
            '4/30/21 I only need data starting in 183.
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RetSystem() As Char    '' 2-char
            '5/28/20 pc w2 modifications required for new ret area.
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc() As Char         '' 4-char " 4/30/21 this line changed from 283-286, 4 long to 286-289, 4 long
            ''' <summary>
            ''' Four characters, at positions 138–141. PayLoc just before it takes 134–137.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc2() As Char        '' 4-char " 4/30/21 this line changed from 289-292, 4 long to 290-293, 4 long
            ''' <summary>
            ''' Four characters, at positions 142–145. ExemSit follows at 146–147.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BirthYear() As Char      'BIRTH-YEAR OF 4 	'531-534	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ExemSit() As Char        'EXEM-SIT OF 2 	'611-612	
            ''' <summary>
            ''' Thirty-six characters, at positions 148–183. Changing this SizeConst moves every
            ''' field after it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=36)> Friend EmpInfoRfu() As Char      'EMP-INFO-RFU OF 36 	'613-624	,changed 4/15/2021 for pay year
            ''' <summary>
            ''' Three characters, at positions 184–186. ControlSeq then takes 187–191 and StateCode
            ''' 192–193.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend ControlDi() As Char      'CONTROL-DI-NO OF 3 	'625-627	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend ControlSeq() As Char     'CONTROL-SEQ-NO OF 5 	'628-632	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend StateCode() As Char      'STATE-CODE OF 2 	'643-644	
            ''' <summary>
            ''' Starts a run of one-character flags. HandEnteredFlag is character 194, and each flag
            ''' after it moves one position further, through SsnChgFlag at 204.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend HandEnteredFlag() As Char  'HAND-ENTERED-FLAG OF 1 	'667-667
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend RetFlag() As Char         'RET-FLAG OF 1 	'668-668	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnFlag() As Char         'EMP-SSN-FLAG OF 1 	'669-669	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend W23pSlFlag() As Char      'W-2-3P-SL-FLAG OF 1 	'670-670	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend RetplanFlag() As Char    'RETPLAN-FLAG OF 1 	'671-671	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend StatEmployee() As Char   'STAT-EMPLOYEE OF 1 	'672-672	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend RecordSource() As Char  'RECORD-SOURCE OF 1 	'673-673	
            ''' <summary>
            ''' Character 201. SuffixIsValid is 202 and SuppressW2Print is 203.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend StateGrossIsValid() As Char   'STATE-GROSS-IS-VALID PIC X(1). 	4/30/2021 added this line
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend SuffixIsValid() As Char   'SUFFIX-IS-VALID PIC X(1). 	4/30/2021 added this line
            'End 4/30/21
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend SuppressW2Print() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnChgFlag() As Char      'SSN-CHG-FLAG OF 1 	'674-674	
            ''' <summary>
            ''' Nine characters, at positions 205–213. It closes the flag area before the amounts
            ''' begin.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend FlagRfu() As Char         'FLAG-RFU OF 9 	'675-683	
            ''' <summary>
            ''' Starts a run of ten-character amount fields. FedGross is 214–223 and each following
            ''' amount sits ten further on. For example, FicaGross is 224–233 and Sui, the
            ''' fourteenth, ends at 353.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend FedGross() As Char       'FED-GROSS OF 10 	'684-693	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend FicaGross() As Char      'FICA-GROSS OF 10 	'694-703	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Fica() As Char           'FICA OF 10 	'704-713	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend MedicareGross() As Char  'MEDICARE-GROSS OF 10 	'714-723	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Medicare() As Char      'MEDICARE OF 10 	'724-733	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Fit() As Char           'FIT OF 10 	'734-743	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Sit() As Char           'SIT OF 10 	'744-753	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Sdi() As Char           'SDI OF 10 	'754-763	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Eic() As Char           'EIC OF 10 	'764-773	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend CarAmount() As Char     'CAR-AMOUNT OF 10 	'774-783	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend FringeOther() As Char   'FRINGE-OTHER OF 10 	'784-793	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend NtxGross() As Char      'NTX-GROSS OF 10 	'794-803	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Gli() As Char           'GLI OF 10 	'804-813	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Sui() As Char           'SUI OF 10 	'814-823	
            ''' <summary>
            ''' Ten characters, at positions 354–363. This begins a second run of ten amounts, which
            ''' ends with LocalTax2 at 444–453.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend NqpNon457() As Char    'NQP-NON-457 OF 10 	'1314-1323	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Nqp457() As Char        'NQP-457 OF 10 	'1324-1333	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Eme() As Char           'EME OF 10 	'1334-1343	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend StateGross() As Char    'STATE-GROSS OF 10 	'1344-1353	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend RetAddBack() As Char    'RET-ADD-BACK OF 10 	'1354-1363	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend DepCare() As Char       'DEP-CARE OF 10 	'1364-1373	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross1() As Char   'LOCAL-GROSS-1 OF 10 	'1374-1383	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax1() As Char    'LOCAL-TAX-1 OF 10 	'1384-1393	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross2() As Char   'LOCAL-GROSS-2 OF 10 	'1404-1413	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax2() As Char    'LOCAL-TAX-2 OF 10 	'1414-1423	
            ''' <summary>
            ''' Two characters, at positions 454–455. LocalCode2 follows at 456–457.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode1() As Char    'LOCAL-CODE-1 OF 2 	'1426-1427	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode2() As Char    'LOCAL-CODE-2 OF 2 	'1428-1429	
            ''' <summary>
            ''' One character, at position 458. DcEmpe then takes 459–468 and DcEmpr 469–478.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DcCode() As Char        'DC-CODE OF 1 	'1430-1430	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpe() As Char       'DC-EMPE OF 10 	'1431-1440	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpr() As Char       'DC-EMPR OF 10 	'1441-1450	
            ''' <summary>
            ''' Each AddDc group is one code character plus two ten-character amounts, 21 characters
            ''' in all. The first group covers 479–499, the second 500–520 and the third 521–541.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode1() As Char    'ADD-DC-CODE-1 OF 1 	'1451-1451	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe1() As Char   'ADD-DC-EMPE-1 OF 10 	'1452-1461	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr1() As Char   'ADD-DC-EMPR-1 OF 10 	'1462-1471	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode2() As Char    'ADD-DC-CODE-2 OF 1 	'1472-1472	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe2() As Char   'ADD-DC-EMPE-2 OF 10 	'1473-1482	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr2() As Char   'ADD-DC-EMPR-2 OF 10 	'1483-1492	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode3() As Char    'ADD-DC-CODE-3 OF 1 	'1493-1493	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe3() As Char   'ADD-DC-EMPE-3 OF 10 	'1494-1503	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr3() As Char   'ADD-DC-EMPR-3 OF 10 	'1504-1513	
            ''' <summary>
            ''' Ten characters, at positions 542–551. This begins eight consecutive amounts, ending
            ''' with UncollMedi at 612–621.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend SickPay() As Char      'SICK-PAY-3402 OF 10 	'1558-1567	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret1Ts() As Char       'RET-1-TS OF 10 	'1568-1577	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret2Ts() As Char       'RET-2-TS OF 10 	'1578-1587	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret3Ts() As Char       'RET-3-TS OF 10 	'1588-1597	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Section125() As Char   'SECTION-125 OF 10 	'1598-1607	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend OtherNtx() As Char     'OTHER-NTX-DED-AMT OF 10 	'1608-1617	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollOasdi() As Char  'UNCOLL-OASDI-TIP OF 10 	'1618-1627	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollMedi() As Char   'UNCOLL-MEDI-TIP OF 10 	'1628-1642	
            ''' <summary>
            ''' Two characters, at positions 622–623. CityCode2 follows at 624–625.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode1() As Char   'CITY-CODE-1 OF 2 	'2124-2125	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode2() As Char   'CITY-CODE-2 OF 2 	'2127-2128	
            ''' <summary>
            ''' Ten characters, at positions 626–635. This begins 22 consecutive ten-character
            ''' amounts that run through RfuAmt_4. EmployerHealthAdj, the sixteenth, falls at
            ''' 776–785.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross1() As Char  'CITY-GROSS-1 OF 10 	'2129-2138	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax1() As Char   'CITY-TAX-1 OF 10 	'2139-2148	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross2() As Char  'CITY-GROSS-2 OF 10 	'2149-2159	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax2() As Char   'CITY-TAX-2 OF 10 	'2159-2168	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend FitAddbackGross() As Char  'FIT-ADDBACK-GROSS OF 10 	'2174-2183	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHsa() As Char     'EMPLOYER-HSA OF 10 	'2184-2193	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend SitAddbackGross() As Char  'SIT-ADDBACK-GROSS OF 10 	'2194-2203	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth401k() As Char   'ROTH-401K OF 10 	'2204-2213	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth403b() As Char   'ROTH-403B OF 10 	'2224-2233	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerMsa() As Char  'EMPLOYER-MSA OF 10 	'2234-2243	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Seber() As Char       'SEBER OF 10 	'2244-2253	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend AdoptionBen() As Char  'ADOPTION-BEN OF 10 	'2254-2263	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend HireExemWages() As Char  'HIRE-EXEM-WAGES OF 10 	'2264-2273	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealth() As Char   'EMPLOYER-HEALTH OF 10 	'2279-2288	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth457b() As Char    'ROTH-457B OF 10 	'2289-2298	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealthAdj() As Char  'EMPLOYER-HEALTH-ADJ OF 10 	'4449-4458	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend StateNtxGross() As Char  'STATE-NTX-GROSS OF 10 	'4459-4468	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend StateOtherNtx() As Char  'STATE-OTHER-NTX OF 10 	'4469-4478	
            ''' <summary>
            ''' Ten characters, at positions 806–815. RfuAmt_4 ends at 845.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_1() As Char     'RFU-AMT(1) OF 10 		
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_2() As Char     'RFU-AMT(2) OF 10 		
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_3() As Char     'RFU-AMT(3) OF 10 		
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_4() As Char     'RFU-AMT(4) OF 10 		
            ''' <summary>
            ''' Twelve characters, at positions 846–857.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend SsnChgDiSsn() As Char   'SSN-CHG-DI-SSN OF 12 	'4519-4530	
            ''' <summary>
            ''' Nine characters, at positions 858–866. FaUseFlag follows at 867.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend ActualSsn() As Char     'ACTUAL-SSN OF 9 	'4531-4539	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend FaUseFlag() As Char     'FA-USE-FLAG OF 1 	'4540-4540	
            ''' <summary>
            ''' Twenty-three characters, at positions 868–890. FaPostalCode then takes 891–905 and
            ''' FaCountryCode 906–907.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=23)> Friend FaStateProvince() As Char   'FOREIGN-ADRS.  STATE-PROVINCE OF 23 	'4541-4563	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=15)> Friend FaPostalCode() As Char   'FOREIGN-ADRS.  POSTAL-CODE OF 15 	'4564-4578	
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend FaCountryCode() As Char   'FOREIGN-ADRS.  COUNTRY-CODE OF 2 	'4579-4580	
            ''' <summary>
            ''' Thirty-four characters, at positions 908–941.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=34)> Friend FaCountryName() As Char   'FOREIGN-ADRS.  COUNTRY-NAME OF 34 	'4581-4614	
            ''' <summary>
            ''' The last field, 83 characters at positions 942–1024. It brings the total record
            ''' length to 1024.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=83)> Friend Rfu() As Char            'RFU OF 83 	'4535-4617	


            ''' <summary>
            ''' Produces the text form of the structure, one character per marshaled byte, so the
            ''' result is 1024 characters long. SizeOf(Me) sizes both the byte buffer and the
            ''' unmanaged block, so the copy reads exactly the bytes that StructureToPtr wrote.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim bSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    ' The inner Try/Finally frees this block whether or not marshaling succeeds.
                    ' This happens before the outer Catch reports any error.
                    Dim pTemp As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(bSize)
                    Try
                        ' Writes each Char array as one byte per element, in declaration order,
                        ' into the block.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, pTemp, True)
                        System.Runtime.InteropServices.Marshal.Copy(pTemp, byteArray, 0, bSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(pTemp)
                    End Try
                    ' Byte offset n becomes string index n. For example, the first byte of Ssn,
                    ' offset 3, is the fourth character of the returned text.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' Reports a failure two ways: a message box for an interactive user, and an
                    ' ApplicationException carrying the original message and stack trace for the
                    ' caller.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC23.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC23.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function  'asString
            ''' <summary>
            ''' Fills a new HPStruct from fixed-width text. The first character maps to DiNo, and
            ''' fields follow in declaration order. PtrToStructure reads SizeOf(Me) bytes, 1024, so
            ''' a shorter str is first padded with spaces to that length. Characters past that
            ''' length are not read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim bSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A Nothing str is passed through without padding. Any other str becomes ANSI
                    ' bytes, one per character, in a newly allocated block.
                    Dim pTemp As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(bSize)))


                    ' PtrToStructure copies each byte range into a new Char array of its SizeConst
                    ' length. The result therefore holds its own data, which is why the block can
                    ' be freed right after. For example, text starting "12" followed by one filler
                    ' character and nine digits gives DiNo {"1","2"} and an Ssn holding those nine
                    ' digits.
                    Dim structObject As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(pTemp, Me.GetType)
                    ' When PtrToStructure yields Nothing, as for the zero pointer produced from a
                    ' Nothing str, this falls back to a default HPStruct. In that default every
                    ' array field is Nothing.
                    Dim resultStruct As HPStruct = If(structObject Is Nothing, New HPStruct, CType(structObject, HPStruct))

                    ' Freed only after the structure holds its own copies of the bytes.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pTemp)
                    Return resultStruct
                Catch ex As Exception
                    ' Shows the same message box and wrapped exception pattern as AsString, naming
                    ' FromString instead.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC23.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC23.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into the character Chr gives for it, so the string has the same
            ''' length as the array. Bytes 0–127 keep their code, so bytes 49 and 50 become "12".
            ''' Higher bytes are mapped through the current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' MyCntr is the marshaled size of sHPInt and is used only on the Nothing path.
                    ' There the method returns that many spaces instead of failing.
                    Dim MyCntr As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), MyCntr)
                    Else
                        Dim sAns As String = ""
                        ' Walks the bytes in order, so character positions in the result match
                        ' byte offsets in the marshaled record.
                        For Each byteValue As Byte In byteArray
                            sAns &= Chr(byteValue).ToString
                        Next
                        Return sAns
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC23.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC23.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding gives UTF-16 little-endian without a byte order mark, two bytes per
            ''' character. For example, "AB" becomes 65 0 66 0, twice the length of the
            ''' one-byte-per-character form the marshaled record uses. A Nothing str makes GetBytes
            ''' throw, which lands in the Catch below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    ' Same reporting pattern as the other helpers: a message box, then an
                    ' ApplicationException with the original message and stack trace.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC23.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC23.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

End Class
