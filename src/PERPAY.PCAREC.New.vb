Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase
Imports System.Collections.Generic

Partial Public Class PERPAY
    'Master record for all things paperless no particular employment type (PERSTUPD)     
    Partial Public Structure PCAREC
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever    ' This interface implementation is necessary to allow passing through WCF

        'It is not 'necessary' to set all the variables in the structure properties but this avoids having goofy things like uninitialized dates and doubles. 
        'There is significant code written in VB6 that expects certain variable values (especially booleans) to be set to values other than the default that .NET sets to 
        'Process: Add the structure, implements IMasterfileRetriever, constructor:  then correct all the defaults that are incorrect using the debugger via data set/get. 
        Public Sub New(ByVal dummy As String)

            ' A structure cannot declare a parameterless Sub New, so the unused dummy argument is
            ' what lets this constructor exist. A PCAREC made with New PCAREC() or taken as a
            ' default value skips all of this, and every array, Tag and ExtraData stays Nothing.
            Tag = New Object

            ExtraData = New Dictionary(Of String, Object)

            ' The number in New Double(9) is the upper index, so it makes ten elements, the same
            ' count as <ArraySize(9)> on the field. Resize the array and the attribute together.
            Me.PcaLeaveBal = New Double(9) {}

            ' The String array elements start as Nothing, not as empty strings, until something
            ' assigns them.
            Me.PcaLeaveActive = New String(9) {}

            Me.PcaMStat = New String(4) {}

            ' Integer and Double arrays start with every element at 0.
            Me.PcaExem = New Integer(4) {}

            Me.PcaExemA = New Integer(4) {}

            Me.PcaTaxCc = New String(4) {}

            Me.PcaExempt = New String(4) {}

            Me.PcaSpecRule = New String(4) {}

            Me.PcaSpecAmt = New Double(4) {}

            Me.PcaAtaxAmt = New Double(4) {}

            Me.PcaAtaxDs = New String(4) {}

            Me.PcaUserDefined = New String(4) {}

            Me.PcaCtdImputedGross = New Double(4) {}

            Me.PcaCtdTaiGross = New Double(4) {}

            Me.PcaCtdTsa = New Double(4) {}

            Me.PcaCtdNtxGross = New Double(4) {}

            Me.PcaCtdTaiTax = New Double(4) {}

            ' An upper bound of 2 gives three elements, the same as <ArraySize(2)> on these
            ' retirement fields. Most other tax and total arrays use a bound of 4, which gives
            ' five elements.
            Me.PcaCtdRetSPaid = New Double(2) {}

            Me.PcaCtdRetSTs = New Double(2) {}

            Me.PcaCtdRetSEmpr = New Double(2) {}

            Me.PcaCtdRfu = New Double(4) {}

            Me.PcaImputedGross = New Double(4) {}

            Me.PcaTaiGross = New Double(4) {}

            Me.PcaTsa = New Double(4) {}

            Me.PcaNtxGross = New Double(4) {}

            Me.PcaTaiTax = New Double(4) {}

            Me.PcaAtax = New Double(4) {}

            Me.PcaRetSPaid = New Double(2) {}

            Me.PcaRetSTs = New Double(2) {}

            Me.PcaRetSEmpr = New Double(2) {}

            Me.PcaRetSEmprEmpr = New Double(2) {}

            Me.PcaRetSSubj = New Double(2) {}

            Me.PcaComputedRfu = New Double(4) {}

            Me.PcaAddRetSPaid = New Double(2) {}

            Me.PcaAddRetSTs = New Double(2) {}

            Me.PcaAddRetSEmpr = New Double(2) {}


            Me.PcaAddRfu = New Double(4) {}

            Me.PcaMiscRfu = New Double(4) {}

            ' Ten entries, the same count as PcaLeaveBal and PcaLeaveActive.
            Me.PcaLeaveOverrideFlag = New String(9) {}

        End Sub

        ''' <summary>
        ''' This is Shared, so it needs no record instance. It returns the unmanaged size of one of
        ''' two fixed layouts and does not depend on any field value of PCAREC.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased, and then only "QDBI" picks the QDBI layout.
            ' Nothing, an empty string or any other value gets the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf measures the marshalled layout of the shared sample instance.
                    ' Because the layout is fixed, every call returns the same number.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch myexc As Exception
                    ' The message box appears before the throw, so the caller receives the
                    ' exception only after the box is dismissed.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY" & " and structure>PCAREC.  message>" & myexc.Message.ToString & "<stacktrace>" & myexc.StackTrace.ToString)
                    ' The original message and stack trace go into the new exception as plain
                    ' text.
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY" & " and structure>PCAREC.  message>" & myexc.Message.ToString & "<stacktrace>" & myexc.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any format string other than "QDBI" uses the HP layout.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch myexc As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY" & " and structure>PCAREC.  message>" & myexc.Message.ToString & "<stacktrace>" & myexc.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY" & " and structure>PCAREC.  message>" & myexc.Message.ToString & "<stacktrace>" & myexc.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' The constructor sets this to a new Object, so it is never Nothing on a record built
        ''' through Sub New.
        ''' </summary>
        Public Tag As Object

        ''' <summary>
        ''' The constructor creates an empty dictionary, so callers can add keys without a null
        ''' check. A default-valued PCAREC has Nothing here instead.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean
        'Master record for all things paperless no particular employment type (PERSTUPD)                                              
        Public PcaDiNo As Integer 'X(2) .  91-99
        ''' <summary>
        ''' S9(9) holds at most 999,999,999, which fits in an Integer, whose maximum is
        ''' 2,147,483,647.
        ''' </summary>
        Public PcaSsn As Integer 'S9(9).  92-100
        Public PcaYrNo As String 'X(2) .  101-102
        Public PcaWrNoPrefix As Integer 'S9(2).  102-103A
        Public PcaWrNo As Integer '.  103B    B000103
        ''' <summary>
        ''' The constructor sets no Date field. Each one keeps Date.MinValue until it is assigned.
        ''' </summary>
        Public PcaDatePaid As Date 'x(23) , DATE-PAID . 103G-103M
        Public PcaDatePerStart As Date 'DATE-PER-START . 103U-103Y
        Public PcaDatePerEnd As Date 'DATE-PER-END .  103Z-104E
        Public PcaLastName As String 'X(15).  104F-104U
        Public PcaFirstName As String 'X(10).  104V-105E
        Public PcaMidInit As String 'X(1) . 105F  
        Public PcaStreet As String 'X(15). 105G-105S
        Public PcaCity As String 'X(10). 105T-106C
        Public PcaState As String 'X(2). 106D-106E
        Public PcaZipCode As String 'X(8). 106F-106M
        Public PcaSex As String 'X(1). 106N  
        Public PcaEthnic As String 'X(1) .. 106O
        Public PcaEmpType As String 'X(1).  (VERSA).107A
        Public PcaBuNo As String 'X(2) . 107B-107C
        'LEAVE BALANCE FIELDS 
        <ArraySize(9)> Public PcaLeaveBal() As Double 'SEEIST-LEAVE-BALANCE  Occurs  10.  S9999V9(4), 993D-1016
        Public PcaLeaveUnitType As String 'X(1) .   1017
        <ArraySize(9)> Public PcaLeaveActive() As String 'EHSINT-LEV-CODE-ACTIVE  Occurs  10 .  X(1) 1025-1034 
        'TAX FIELDS   
        <ArraySize(4)> Public PcaMStat() As String 'X(1) Occurs  5.  MARITAL STATUS X(1) 1059-1063
        <ArraySize(4)> Public PcaExem() As Integer 'S9(2)  Occurs  5.  EXEMPTIONS 166-185  9(2) Occurs 10
        <ArraySize(4)> Public PcaExemA() As Integer 'S9(2)  Occurs  5.  ADD'L EXEMPTIONS 186-205  9(2) Occurs 10
        <ArraySize(4)> Public PcaTaxCc() As String   'X(4) Occurs  5. TAX CONTROL CODE 206-225   X(4) Occurs 10		
        <ArraySize(4)> Public PcaExempt() As String 'X(1) Occurs  5.  EXEMPT FLAGS   226-235   X(1) Occurs 10
        <ArraySize(4)> Public PcaSpecRule() As String 'X(1) Occurs  5.  SPEC RULE  236-245   X(1) Occurs 10
        ''' <summary>
        ''' S9(5)V99 has five whole digits and two implied decimal digits, so the largest value is
        ''' 99,999.99.
        ''' </summary>
        <ArraySize(4)> Public PcaSpecAmt() As Double 'S9(5)V99 Occurs  5.  SPEC AMT   246-286  S9(5)V99 Occurs 20
        <ArraySize(4)> Public PcaAtaxAmt() As Double '865-884  9(4)v9(2) occurs 5
        <ArraySize(4)> Public PcaAtaxDs() As String  '885-886 X(2) occurs 5
        Public PcaBankHoldFlag As String 'X(1) .  387
        Public PcaBankRfu As String 'X(1) .  388 Related to above.                                                      
        Public PcaPendRet As String 'X(1) 'DIP-PRTHLD-PEND-RET .  449
        Public PcaSmfStatus As String 'X(1). <4 376)
        Public PcaApdPrenoteDate As Date 'DIP-APD-PRENOTE-DATE .  EHSINT is 9.  450-455
        Public PcaBankTrType As String 'X(3) 'DIP-BANK-TR-TYPE .  456-458
        Public PcaBankAbaNo As String 'X(9)  '459-467
        Public PcaBankAcctNo As String 'X(17)' '468-484
        Public PcaCuAcctNo As String 'X(10) 'DIP-CU-ACCT-NO .  485-494
        Public PcaCheckSort1 As String 'DIP-OCB-01 cya cemp pers. <--delete. X(6) .   invalid code 058-063
        Public PcaCheckSort2 As String 'DIP-OCB-02 cya cemp pers. <--delete. X(6) .  invalid code 064-069
        Public PcaPcNo As String 'X(2).  DIP-PAY-CHKOCB-01-04.  495-496
        Public PcaEicMethod As String 'X(1) 'DIP-EIC-METHODV .  767
        Public PcaAccruePayroll As String 'X(1) DIP-Y2K-LEAP-ACCRUAL-PAY .  770
        Public PcaControlGroup As String 'X(1) 'DIP-CONTROL-GROUP .  771 --> STRSINT    
        Public PcaRetSystem As Integer 'S9(3) <8; else 0.  'DIP-RETIRE-SYSTEM .  772-774 9(3)     
        Public PcaRsAc As String 'X(1) . 775
        Public PcaRsGroup As String 'X(1) .  776.  Could have been GRID.9(1). I cya.
        ''' <summary>
        ''' This field has no As clause, so it is typed Object. It starts as Nothing and is not set
        ''' by the constructor.
        ''' </summary>
        Public PcaRetRate '.9(3)V9(3) .  777-782
        Public PcaRetMemberId As String 'X(11) 'DIP-RET-MEMBER-ID .  783-793
        <ArraySize(4)> Public PcaUserDefined() As String 'X(2).  OCCURS.  838-847
        'CHECK CONTROL GROUP                                                         
        Public PcaLastCheckDate As Date 'S9(7) <7 else 0.X(7 Occurs  3  DIP-PP-LAST-CHECK-DATE.  894-913
        ''' <summary>
        ''' S9(7) holds at most 9,999,999, which fits in an Integer.
        ''' </summary>
        Public PcaLastCheckNum As Integer 'S9(7). 914-920
        Public PcaLastCheckAmt As Double 'DIP-PP-LAST-CHECK-AMOUNT .  2S9(7)V99 .  921-929            
        'RECORD POINTERS                                                             
        Public PcaBRecBeg As Integer 'S9(3).  209-211
        Public PcaBRecCnt As Integer 'S9(4) .  212-213            
        Public PcaDRecBeg As Integer 'S9(3).  214-216
        Public PcaDRecCnt As Integer 'S9(4) .  217-218
        Public PcaFRecBeg As Integer 'S9(3).  219-221
        Public PcaFRecCnt As Integer 'S9(4) .  222-223
        Public PcaHRecBeg As Integer 'S9(3).  224-226
        Public PcaHRecCnt As Integer 'S9(4) .  227-228
        Public Pca1RecBeg As Integer 'S9(3).  229-231
        Public Pca1RecCnt As Integer 'S9(4) .  232-233
        Public Pca2RecBeg As Integer 'S9(3).  234-236
        Public Pca2RecCnt As Integer 'S9(4) .  237-238
        Public Pca3RecBeg As Integer 'S9(3).  239-241
        Public Pca3RecCnt As Integer 'S9(4) .  242-243
        Public Pca4RecBeg As Integer 'S9(3).  244-246
        Public PcaRecCnt As Integer 'S9(2) .  247-248     
        'CONTROL TOTALS                                                              
        Public PcaCtdGross As Double 'S9(7)V99.  000328-000336    
        Public PcaCtdCarGross As Double 'S9(7)V99 .  000337-000345       
        <ArraySize(4)> Public PcaCtdImputedGross() As Double 'S9(7)V99 Occurs  4.  000346-000381 
        <ArraySize(4)> Public PcaCtdTaiGross() As Double 'S9(7)V99 Occurs  4.  000382-000417
        <ArraySize(4)> Public PcaCtdTsa() As Double 'S9(7)V99 Occurs  4.  000418-000453
        Public PcaCtdDefComp As Double 'S9(7)V99  .  000454-000462
        <ArraySize(4)> Public PcaCtdNtxGross() As Double 'S9(7)V99 Occurs  4.  000463-000498
        <ArraySize(4)> Public PcaCtdTaiTax() As Double 'S9(7)V99 Occurs  4.  000499-000534 
        Public PcaCtdFicaGross As Double 'S9(7)V99.  000535-000543      
        Public PcaCtdFica As Double 'S9(7)V99  .  000544-000552
        Public PcaCtdMedicareGross As Double 'S9(7)V99.  000553-000561
        Public PcaCtdMedicare As Double 'S9(7)V99  .  000562-000570
        Public PcaCtdSurvBen As Double 'S9(7)V99 .  000571-000579
        Public PcaCtdSdiGross As Double 'S9(7)V99 .  000580-000588
        Public PcaCtdSdi As Double 'S9(7)V99 .  000589-000597
        Public PcaCtdSuiGross As Double 'S9(7)V99.  000598-000606
        Public PcaCtdSui As Double '.  000607-000615
        ''' <summary>
        ''' This array has three elements even though the comment says Occurs 2, because the bound
        ''' in &lt;ArraySize(2)&gt; is an upper index.
        ''' </summary>
        <ArraySize(2)> Public PcaCtdRetSPaid() As Double 'S9(7)V99 Occurs  2.  000616-000633
        Public PcaCtdDed As Double 'S9(7)V99 .  000634-000642              
        Public PcaCtdEic As Double 'S9(7)V99  .  000643-000651
        Public PcaCtdNetPay As Double 'S9(7)V99  .  000652-000660
        <ArraySize(2)> Public PcaCtdRetSTs() As Double 'S9(7)V99 Occurs  2 .  000661-000678          
        <ArraySize(2)> Public PcaCtdRetSEmpr() As Double 'S9(7)V99 Occurs  2.  000679-000696          
        Public PcaCtdFicaEmpr As Double 'S9(7)V99  .  000697-000705
        Public PcaCtdMediEmpr As Double 'S9(7)V99  .  000706-000714       
        <ArraySize(4)> Public PcaCtdRfu() As Double 'S9(7)V99  Occurs  4.  000715-000750 
        'DAILY PAY TOTALS                                                             
        Public PcaGross As Double 'S9(7)V99  .  000751-000759
        Public PcaCarGross As Double 'S9(7)V99 .  000760-000768
        <ArraySize(4)> Public PcaImputedGross() As Double 'S9(7)V99 Occurs  4  .  000769-000804
        <ArraySize(4)> Public PcaTaiGross() As Double 'S9(7)V99 Occurs  4.  000805-000840
        <ArraySize(4)> Public PcaTsa() As Double 'S9(7)V99 Occurs  4.  000841-000876
        Public PcaDefComp As Double 'S9(7)V99  .  000877-000885
        <ArraySize(4)> Public PcaNtxGross() As Double 'S9(7)V99 Occurs  4.  000886-000921
        <ArraySize(4)> Public PcaTaiTax() As Double 'S9(7)V99 Occurs  4.  000922-000957
        ''' <summary>
        ''' This array has five elements, matching &lt;ArraySize(4)&gt;. The constructor creates it
        ''' like the other five-element totals.
        ''' </summary>
        <ArraySize(4)> Public PcaAtax() As Double
        Public PcaFicaGross As Double 'S9(7)V99  .  000958-000966
        Public PcaFica As Double 'S9(7)V99.  000967-000975
        Public PcaMedicareGross As Double 'S9(7)V99.  000976-000984
        Public PcaMedicare As Double 'S9(7)V99 .  000985-000993
        Public PcaSurvBen As Double 'S9(7)V99  .  000994-001002 
        Public PcaSdiGross As Double 'S9(7)V99.  001003-001011
        Public PcaSdi As Double 'S9(7)V99 .  001012-001020        
        Public PcaSuiGross As Double 'S9(7)V99.  001021-001029
        Public PcaSui As Double 'S9(7)V99  .  001030-001038        
        <ArraySize(2)> Public PcaRetSPaid() As Double 'S9(7)V99 Occurs  2.  001039-001056
        Public PcaDed As Double 'S9(7)V99 .  001057-001065
        Public PcaEic As Double 'S9(7)V99 .  001066-001074
        Public PcaNetPay As Double 'S9(7)V99 .  001075-001083        
        <ArraySize(2)> Public PcaRetSTs() As Double 'S9(7)V99 Occurs  2.  001084-001101
        <ArraySize(2)> Public PcaRetSEmpr() As Double 'S9(7)V99 Occurs  2.  001102-001119
        <ArraySize(2)> Public PcaRetSEmprEmpr() As Double 'S9(7)V99 Occurs  2.  001120-001137
        <ArraySize(2)> Public PcaRetSSubj() As Double 'S9(7)V99 Occurs  2 .  001138-001155         
        Public PcaFicaEmpr As Double 'S9(7)V99 .  001156-001164
        Public PcaMediEmpr As Double 'S9(7)V99 .  001165-001173
        <ArraySize(4)> Public PcaComputedRfu() As Double 'S9(7)V99 Occurs  4. 001174-001209         
        Public PcaPayLoc As Integer 'S9(3) .  001210-001212  <001 else 0           
        Public PcaStrsOption As String 'X(1) .  001213
        Public PcaPersOption As String 'X(1) .  001214
        Public PcaFicaOption As String 'X(1) .  001215
        Public PcaRegSup As String 'X(1).  'DIP-PP-REG-SUPP-FLAG  001216 status has processing option.
        Public PcaDefMediFlag As String 'X(1) 'DIP-PP-DEF-MEDICARE-FLAG.  001217    
        Public PcaVersion As String 'X(1) 'BIPVERSION .  001233 
        'ADDITONAL PAYROLL                                                           
        <ArraySize(2)> Public PcaAddRetSPaid() As Double 'S9(7)V99 Occurs  2.  001234-001251
        <ArraySize(2)> Public PcaAddRetSTs() As Double 'S9(7)V99 Occurs  2.  001252-001269
        <ArraySize(2)> Public PcaAddRetSEmpr() As Double 'S9(7)V99 Occurs  2.  001270-001287
        Public PcaAddFica As Double 'S9(7)V99.  001288-001296
        Public PcaAddFicaGross As Double 'S9(7)V99 .  001297-001305
        Public PcaAddMedicare As Double 'S9(7)V99 .  001306-001314
        Public PcaAddMedicareGross As Double 'S9(7)V99 .  001315-001323
        Public PcaAddSdi As Double 'S9(7)V99  .  001324-001332
        Public PcaAddSdiGross As Double 'S9(7)V99 .  001333-001341
        Public PcaAddSui As Double 'S9(7)V99  .  001342-001350
        Public PcaAddSuiGross As Double
        <ArraySize(4)> Public PcaAddRfu() As Double 'S9(7)V99 Occurs  4.  001351-001386
        Public PcaDeferPay As Double 'S9(7)V99 .  001387-001395
        Public PcaFtdDeferPay As Double 'S9(7)V99.  001396-001404
        Public PcaDeferRefund As Double 'S9(7)V99.  001405-001413      
        Public PcaBirthDate As Date 'x(23) 'DIP-BIRTH-DATE . 862-868 9(7)
        Public PcaTrs373b As String 'x(1) DIP-5-TRS-373(B) .869
        Public PcaRetOverride As String 'DIP-Y2K-RETIRE-OVERRIDE . 870  1 or 9
        Public PcaDpoFlag As String 'X(1).   871
        Public PcaErrorCode As Integer 'S9(3). <4and8 872-874 9(3)
        Public PcaTermDate As Date 'EXPANDED TERM DATE .  Must be greater than all other dates -> (850-856) <8 else 0 x(7)
        Public PcaHireDate As Date 'ROT/IBU HIRE DATE . Greater than effective date and birthdate. (857-863) x(7)         
        Public PcaFuNo As String 'X(2) 'DIP-FUND-NO .  631-632        
        Public PcaBalOfContract As String 'X(1) DIP-DUE-CONTRACT .  635
        Public PcaOkToPay As String 'X(1) 'DIP-WF-OK-TO-PAY .  6  000636
        Public PcaPaySchedule As String 'X(1) 'DIP-PAYROLL-SCHEDULE.   001263   
        Public PcaWcDays As Integer 'S9(4).  796-799
        Public PcaSuiWeeks As Integer 'S9(4).  8 800-803
        Public PcaAnnTaxFactor As Integer 'S9(4) . 804-807
        Public PcaTaxCalcType As String 'X(3).   808-810
        Public PcaOrSuipersHrs As Double 'S9(5)V99.  811-817                
        Public PcaNvCtdSuiSubj As Double '818 - 826    9(7)v99
        Public PcaOrWcHours As Double 'S9(5)V99 .  827-833             
        Public PcaNvCtdWcSubj As Double 'S9(7)V99 .  834-842
        Public PcaRegFedGross As Double 'S9(7)V99.  001357-001365
        Public PcaRegFedTax As Double 'S9(7)V99 .  001366-001374             
        Public PcaRegStxTax As Double 'S9(7)V99 .  001375-001383
        <ArraySize(4)> Public PcaMiscRfu() As Double 'S9(7)V99 Occurs  4 .  001384-001419
        Public PcaHcFlag As String 'X(1) .  001424
        Public PcaOldWrNo As Integer 'S9(5).  1425-1429
        Public PcaHwSeq As Integer 's9999 1430-1433
        Public PcaS125EmprTotal As Double 'S9(7)V99.  1434-1442(Please note that there is no coverage expected due to this not being an option to update from paperless screens and more than likely will never be!
        Public PcaS125CapAmount As Double 'S9(7)V99.  1443-1451
        ''' <summary>
        ''' S9(3)V999 has three whole digits and three implied decimal digits, so the largest value
        ''' is 999.999.
        ''' </summary>
        Public PcaS125CapFte As Double 'S9(3)V999.  1452-1456
        Public PcaS125EmpEnabledFlag As String 'X(1).  1457
        Public PcaS125EmpVdPlan As String 'X(1).  1458
        Public PcaS125EmpFteOveride As String 'X(1).  1459
        Public PcaEmpPersGroup As Integer 'S9(3).   1460-1462
        ''' <summary>
        ''' S9(9) holds at most 999,999,999, which fits in an Integer.
        ''' </summary>
        Public PcaEmpNo As Integer 'S9(9) .  1463-1471   
        <ArraySize(9)> Public PcaLeaveOverrideFlag() As String 'X(1) Occurs 10.  DIP-LEAVE-OVERRIDE-FLAG 1472    - 1481            
        ''' <summary>
        ''' The constructor does not set this field, so it starts as Nothing until it is assigned.
        ''' </summary>
        Public PcaAuditValidFlag As String 'AuditValidFlag The validity of the object is indicated by this flag. The default is true.
        ''' <summary>
        ''' Shared fields are not part of each record. These two instances exist only to be passed
        ''' to Marshal.SizeOf in GetSize.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        Public PcaAuditIdPp As String ' X(3) . Paperless Payroll ID Code .1483
        Public PcaAuditDatePp As Date ' X(7) . Paperless Payroll Date. 1486
        Public PcaAuditIdPpm As String ' X(3) . Paperless Payroll Maintenance ID Code . 1493
        Public PcaAuditDatePpm As Date ' X(7) . Paperless Payroll Maintenance Date 1496
        Public PcaSecRsNo As Integer 's9(3) 1503-1505
        Public PcaPriUnitCode As Integer 's9(5) 1506-1510
        Public PcaSecUnitCode As Integer 's9(5) 1511-1515
        Public PcaRfu As String 'X(11) .  1516-1526

    End Structure

End Class
