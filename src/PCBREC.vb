Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class PERPAY
    Partial Public Structure PCBREC
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Retrieve_Methods"

#Region "QDBI_Retrieve"

        ''' <summary>
        ''' Fixed-width image of the QDBI record. Fields are laid out in declaration order with no
        ''' padding, and each Char takes one byte under the default ANSI character set. The record
        ''' width is therefore the sum of the SizeConst values, and each offset is the running
        ''' total. For example, PcbDiNo is bytes 0-2, PcbSsn is 3-11 and PcbRecNumber is 12-20. The
        ''' position ranges in the field comments play no part in this layout. Inserting, removing
        ''' or resizing a field moves every field after it. The repeated groups (PcbSubj_1 to _20
        ''' and the _1/_2 retirement pairs) are separate fields because a ByValArray holds one flat
        ''' array. They sit in consecutive slots in numeric order, so PcbSubj_1 to _20 take 40 bytes
        ''' in a row. An array whose length differs from its SizeConst makes StructureToPtr throw.
        ''' </summary>
        Private Structure QDBIStruct
            
            'Line#                  : 4345
            'PcbDiNo                : 1 to 6              QPCBHDR.PCBHDR.PCBDINO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PcbDiNo() As Char 'char(3)
            
            'Line#                  : 4346
            'PcbSsn                 : 7 to 18             QPCBHDR.PCBHDR.PCBSSN
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PcbSsn() As Char 'char(9)
            
            'Line#                  : 4347
            'PcbRecNumber           : 19 to 36            QPCBHDR.PCBHDR.PCBRECNUMBER+
            'PcbSeqAcct             : 19 to 36            QPCBHDR.PCBHDR.PCBSEQACCT+
            'PcbAcctClass           : 19 to 36            PCBACCTCLASS
            'PcbPercent             : 19 to 36            PCBPERCENT
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PcbRecNumber() As Char 'char(9)
            
            'Line#                  : 4348
            'PcbRecType             : 37 to 38            QPCBHDR.PCBHDR.PCBRECTYPE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbRecType() As Char 'char(2)
            
            'Line#                  : 4349
            'PcbCRecCnt             : 39 to 42            QPCBHDR.PCBHDR.PCBCRECCNT
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcbCRecCnt() As Char 'char(4)
            
            'Line#                  : 4350
            'PcbVersion             : 43 to 43            QPCBHDR.PCBHDR.PCBVERSION
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbVersion() As Char 'char(1)
            
            'Line#                  : 4351
            'PcbPosition            : 44 to 49            QPCBHDR.PCBHDR.PCBPOSITION
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PcbPosition() As Char 'char(6)
            
            'Line#                  : 4564
            'PcbContractType        : 50 to 51            PCBCONTRACTTYPE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbContractType() As Char 'char(2)
            
            'Line#                  : 4565
            'PcbContractNum         : 52 to 55            PCBCONTRACTNUM
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcbContractNum() As Char 'char(4)
            
            'Line#                  : 4566
            'PcbContractEvent       : 56 to 59            PCBCONTRACTEVENT
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcbContractEvent() As Char 'char(4)
            
            'Line#                  : 4567
            'PcbSeqNo               : 60 to 61            PCBSEQNO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSeqNo() As Char 'char(2)
            
            'Line#                  : 4568
            'PcbRate                : 62 to 69            PCBRATE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcbRate() As Char 'char(8)
            
            'Line#                  : 4569
            'PcbUnits               : 70 to 77            PCBUNITS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcbUnits() As Char 'char(8)
            
            'Line#                  : 4570
            'PcbRateType            : 78 to 78            PCBRATETYPE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbRateType() As Char 'char(1)
            
            'Line#                  : 4571
            'PcbUnitType            : 79 to 79            PCBUNITTYPE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbUnitType() As Char 'char(1)
            
            'Line#                  : 4572
            'PcbPayType             : 80 to 83            PCBPAYTYPE
            'PcbPay                 : 80 to 83            PCBPAY
            'PcbPayT                : 82 to 82            PCBPAYT
            'PcbPayY                : 83 to 83            PCBPAYY
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcbPayType() As Char 'char(4)
            
            'Line#                  : 4573
            'PcbStaDedProfile       : 84 to 89            PCBSTADEDPROFILE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PcbStaDedProfile() As Char 'char(6)
            
            'Line#                  : 4574
            'PcbPaySchedule         : 90 to 95            PCBPAYSCHEDULE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PcbPaySchedule() As Char 'char(6)
            
            'Line#                  : 4575
            'PcbPayrollBeg          : 96 to 97            PCBPAYROLLBEG
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbPayrollBeg() As Char 'char(2)
            
            'Line#                  : 4576
            'PcbPayrollEnd          : 98 to 99            PCBPAYROLLEND
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbPayrollEnd() As Char 'char(2)
            
            'Line#                  : 4577
            'PcbRetBase             : 100 to 111          PCBRETBASE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PcbRetBase() As Char 'char(12)
            
            'Line#                  : 4578
            'PcbRetCodes            : 112 to 119          PCBRETCODES
            'PcbRetC1               : 112 to 112          PCBRETC1
            'PcbRetC2               : 114 to 114          PCBRETC2
            'PcbRetC3               : 116 to 116          PCBRETC3
            'PcbRetC4               : 118 to 118          PCBRETC4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcbRetCodes() As Char 'char(8)
            
            'Line#                  : 4579
            'PcbDateBeginMdcy       : 120 to 127          PCBDATEBEGINMDCY
            'PcbDateBeginMm         : 120 to 121          PCBDATEBEGINMM
            'PcbDateBeginDd         : 122 to 123          PCBDATEBEGINDD
            'PcbDateBeginCc         : 124 to 125          PCBDATEBEGINCC
            'PcbDateBeginYy         : 126 to 127          PCBDATEBEGINYY
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcbDateBeginMdcy() As Char 'char(8)
            
            'Line#                  : 4580
            'PcbDateEndMdcy         : 128 to 135          PCBDATEENDMDCY
            'PcbDateEndMm           : 128 to 129          PCBDATEENDMM
            'PcbDateEndDd           : 130 to 131          PCBDATEENDDD
            'PcbDateEndCc           : 132 to 133          PCBDATEENDCC
            'PcbDateEndYy           : 134 to 135          PCBDATEENDYY
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcbDateEndMdcy() As Char 'char(8)
            
            'Line#                  : 4581
            'PcbContractPay         : 136 to 147          PCBCONTRACTPAY
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PcbContractPay() As Char 'char(12)
            
            'Line#                  : 4582
            'PcbContractCtrl        : 148 to 149          PCBCONTRACTCTRL
            'PcbContractCtrlZero    : 148 to 148          PCBCONTRACTCTRLZERO
            'PcbContractCtrlFic     : 149 to 149          PCBCONTRACTCTRLFIC
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbContractCtrl() As Char 'char(2)
            
            'Line#                  : 4583
            'PcbContractAdj         : 150 to 161          PCBCONTRACTADJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PcbContractAdj() As Char 'char(12)
            
            'Line#                  : 4584
            'PcbWorkSched           : 162 to 165          PCBWORKSCHED
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcbWorkSched() As Char 'char(4)
            
            'Line#                  : 4585
            'PcbUserField           : 166 to 171          PCBUSERFIELD
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PcbUserField() As Char 'char(6)
            
            'Line#                  : 4586
            'PcbActive              : 172 to 172          PCBACTIVE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbActive() As Char 'char(1)
            
            'Line#                  : 4587
            'PcbDisposition         : 173 to 173          PCBDISPOSITION
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbDisposition() As Char 'char(1)
            
            'Line#                  : 4588
            'PcbSui                 : 174 to 174          PCBSUI
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbSui() As Char 'char(1)
            
            'Line#                  : 4589
            'PcbBen                 : 175 to 175          PCBBEN
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbBen() As Char 'char(1)
            
            'Line#                  : 4590
            'PcbFicaGroup           : 176 to 176          PCBFICAGROUP
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbFicaGroup() As Char 'char(1)
            
            'Line#                  : 4591
            'PcbPosFlag             : 177 to 177          PCBPOSFLAG
            '*                       NEW FIELD
            ' --------------------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbPosFlag() As Char 'char(1)
            
            'Line#                  : 4597
            'PcbOvertimeType        : 178 to 178          PCBOVERTIMETYPE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbOvertimeType() As Char 'char(1)
            
            'Line#                  : 4598
            'PcbPU                  : 179 to 179          PCBPU
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbPU() As Char 'char(1)
            
            'Line#                  : 4599
            'PcbSource              : 180 to 180          PCBSOURCE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbSource() As Char 'char(1)
            
            'Line#                  : 4600
            'PcbCopied              : 181 to 181          PCBCOPIED
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbCopied() As Char 'char(1)
            
            'Line#                  : 4601
            'PcbRetOverAdj          : 182 to 182          PCBRETOVERADJ
            '* 09/06/89
            '* ALLOW OVERRIDE OF RETIREMENT ADJ
            ' --------------------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbRetOverAdj() As Char 'char(1)
            
            'Line#                  : 4602
            'PcbPppcalcOverride     : 183 to 183          PCBPPPCALCOVERRIDE
            '* 08/29/90
            '* ALLOW OVERRIDE OF PPP CALCULATED DIST.
            ' --------------------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbPppcalcOverride() As Char 'char(1)
            
            'Line#                  : 4603
            'PcbLink2PcSeq          : 184 to 184          PCBLINK2PCSEQ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbLink2PcSeq() As Char 'char(1)
            
            'Line#                  : 4604
            'PcbCapersScType        : 185 to 188          PCBCAPERSSCTYPE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcbCapersScType() As Char 'char(4)
            
            'Line#                  : 4605
            'PcbMf                  : 189 to 191          PCBMF
            'PcbMfX                 : 189 to 190          PCBMFX
            'PcbMfScxx              : 191 to 191          PCBMFSCXX
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PcbMf() As Char 'char(3)
            
            'Line#                  : 4606
            'PcbExtGross            : 192 to 201          PCBEXTGROSS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcbExtGross() As Char 'char(10)
            
            'Line#                  : 4607
            'PcbAdjAmt              : 202 to 211          PCBADJAMT
            '*                       NEW ADDITION TO CONVERT OLD AMOUNTS
            ' --------------------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcbAdjAmt() As Char 'char(10)
            
            'Line#                  : 4608
            'PcbAdjGross            : 212 to 221          PCBADJGROSS
            '*                       NEW ADDITION TO CONVERT OLD GROSS
            ' --------------------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcbAdjGross() As Char 'char(10)
            
            'Line#                  : 4609
            'PcbPayCycle            : 222 to 223          PCBPAYCYCLE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbPayCycle() As Char 'char(2)
            
            'Line#                  : 4610
            'PcbPayDefer            : 224 to 224          PCBPAYDEFER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbPayDefer() As Char 'char(1)
            
            'Line#                  : 4611
            'PcbPayClass            : 225 to 225          PCBPAYCLASS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbPayClass() As Char 'char(1)
            
            'Line#                  : 4612
            'PcbPayrollNumber       : 226 to 227          PCBPAYROLLNUMBER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbPayrollNumber() As Char 'char(2)
            
            'Line#                  : 4613
            'PcbNoPaid              : 228 to 229          PCBNOPAID
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbNoPaid() As Char 'char(2)
            
            'Line#                  : 4614
            'PcbNoWork              : 230 to 231          PCBNOWORK
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbNoWork() As Char 'char(2)
            
            'Line#                  : 4615
            'PcbMaxSubj             : 232 to 235          PCBMAXSUBJ
            'PcbMaxSubjT            : 232 to 233          PCBMAXSUBJT
            'PcbMaxSubjY            : 234 to 235          PCBMAXSUBJY
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcbMaxSubj() As Char 'char(4)
            
            'Line#                  : 4616
            'PcbSubj_1              : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_1 As Char() 'dim(20)
            
            'Line#                  : 4617
            'PcbSubj_2              : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_2 As Char() 'dim(20)
            
            'Line#                  : 4618
            'PcbSubj_3              : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_3 As Char() 'dim(20)
            
            'Line#                  : 4619
            'PcbSubj_4              : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_4 As Char() 'dim(20)
            
            'Line#                  : 4620
            'PcbSubj_5              : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_5 As Char() 'dim(20)
            
            'Line#                  : 4621
            'PcbSubj_6              : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_6 As Char() 'dim(20)
            
            'Line#                  : 4622
            'PcbSubj_7              : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_7 As Char() 'dim(20)
            
            'Line#                  : 4623
            'PcbSubj_8              : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_8 As Char() 'dim(20)
            
            'Line#                  : 4624
            'PcbSubj_9              : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_9 As Char() 'dim(20)
            
            'Line#                  : 4625
            'PcbSubj_10             : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_10 As Char() 'dim(20)
            
            'Line#                  : 4626
            'PcbSubj_11             : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_11 As Char() 'dim(20)
            
            'Line#                  : 4627
            'PcbSubj_12             : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_12 As Char() 'dim(20)
            
            'Line#                  : 4628
            'PcbSubj_13             : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_13 As Char() 'dim(20)
            
            'Line#                  : 4629
            'PcbSubj_14             : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_14 As Char() 'dim(20)
            
            'Line#                  : 4630
            'PcbSubj_15             : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_15 As Char() 'dim(20)
            
            'Line#                  : 4631
            'PcbSubj_16             : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_16 As Char() 'dim(20)
            
            'Line#                  : 4632
            'PcbSubj_17             : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_17 As Char() 'dim(20)
            
            'Line#                  : 4633
            'PcbSubj_18             : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_18 As Char() 'dim(20)
            
            'Line#                  : 4634
            'PcbSubj_19             : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_19 As Char() 'dim(20)
            
            'Line#                  : 4635
            'PcbSubj_20             : 236 to 237          PCBSUBJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbSubj_20 As Char() 'dim(20)
            
            'Line#                  : 4636
            'PcbRetAdj              : 276 to 283          PCBRETADJ
            'PcbRetAdjDigit         : 276 to 283          PCBRETADJDIGIT
            'PcbRetAdjPlus          : 276 to 283          PCBRETADJPLUS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcbRetAdj() As Char 'char(8)
            
            'Line#                  : 4637
            'PcbRetRule_1           : 284 to 285          PCBRETRULE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbRetRule_1() As Char 'dim(2) 
            'char(2)
            
            'PcbRetRule_2                                 PCBRETRULE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbRetRule_2() As Char 'dim(2) 
            'char(2)
            
            'Line#                  : 4638
            'PcbRetOpt_1            : 286 to 287          PCBRETOPT
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbRetOpt_1() As Char 'dim(2) 
            'char(2)
            
            'PcbRetOpt_2                                  PCBRETOPT
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbRetOpt_2() As Char 'dim(2) 
            'char(2)
            
            'Line#                  : 4639
            'PcbRetSGross_1         : 288 to 297          PCBRETSGROSS
            'PcbRetSGrossD_1        : 288 to 297          PCBRETSGROSSDIG
            'PcbRetSGrossP_1        : 288 to 297          PCBRETSGROSSPLUS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcbRetSGross_1() As Char 'dim(2) 
            'char(10)
            
            'PcbRetSGross_2                               PCBRETSGROSS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcbRetSGross_2() As Char 'dim(2) 
            'char(10)
            
            'Line#                  : 4640
            'PcbRetSPaid_1          : 298 to 307          PCBRETSPAID
            'PcbRetSPaidD_1         : 298 to 307          PCBRETSPAIDDIG
            'PcbRetSPaidP_1         : 298 to 307          PCBRETSPAIDPLUS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcbRetSPaid_1() As Char 'dim(2) 
            'char(10)
            
            'PcbRetSPaid_2                                PCBRETSPAID
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcbRetSPaid_2() As Char 'dim(2) 
            'char(10)
            
            'Line#                  : 4641
            'PcbRetSTs_1            : 308 to 317          PCBRETSTS
            'PcbRetSTsD_1           : 308 to 317          PCBRETSTSDIG
            'PcbRetSTsP_1           : 308 to 317          PCBRETSTSPLUS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcbRetSTs_1() As Char 'dim(2) 
            'char(10)
            
            'PcbRetSTs_2                                  PCBRETSTS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcbRetSTs_2() As Char 'dim(2) 
            'char(10)
            
            'Line#                  : 4642
            'PcbRetSEmpr_1          : 318 to 327          PCBRETSEMPR
            'PcbRetSEmprD_1         : 318 to 327          PCBRETSEMPRDIG
            'PcbRetSEmprP_1         : 318 to 327          PCBRETSEMPRPLUS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcbRetSEmpr_1() As Char 'dim(2) 
            'char(10)
            
            'PcbRetSEmpr_2                                PCBRETSEMPR
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcbRetSEmpr_2() As Char 'dim(2) 
            'char(10)
            
            'Line#                  : 4643
            'PcbRetroSGross_1       : 328 to 337          PCBRETROSGROSS
            'PcbRetroSGrossD_1      : 328 to 337          PCBRETROSGROSSDIG
            'PcbRetroSGrossP_1      : 328 to 337          PCBRETROSGROSSPLUS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcbRetroSGross_1() As Char 'dim(2) 
            'char(10)
            
            'PcbRetroSGross_2                             PCBRETROSGROSS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcbRetroSGross_2() As Char 'dim(2) 
            'char(10)
            
            'Line#                  : 4650
            'PcbRetSEmprEmpr_1      : 382 to 391          PCBRETSEMPREMPR
            'PcbRetSEmprEmprD_1     : 382 to 391          PCBRETSEMPREMPRDIG
            'PcbRetSEmprEmprP_1     : 382 to 391          PCBRETSEMPREMPRPLUS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcbRetSEmprEmpr_1() As Char 'dim(2) 
            'char(10)
            
            'Line#                  : 4651
            'PcbRetSEmprEmpr_2      : 382 to 391          PCBRETSEMPREMPR
            'PcbRetSEmprEmprD_2     : 382 to 391          PCBRETSEMPREMPRDIG
            'PcbRetSEmprEmprP_2     : 382 to 391          PCBRETSEMPREMPRPLUS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PcbRetSEmprEmpr_2() As Char 'dim(2) 
            'char(10)
            
            'Line#                  : 4366
            'PcbRetSEeRate_1        : 392 to 399          PCBRETSEERATE
            'PcbRetSEeRateD_1       : 392 to 399          PCBRETSEERATEDIG
            'PcbRetSEeRateP_1       : 392 to 399          PCBRETSEERATEPLUS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcbRetSEeRate_1() As Char 'dim(2) 
            'char(8)
            
            'Line#                  : 4367
            'PcbRetSEeRate_2        : 392 to 399          PCBRETSEERATE
            'PcbRetSEeRateD_2       : 392 to 399          PCBRETSEERATEDIG
            'PcbRetSEeRateP_2       : 392 to 399          PCBRETSEERATEPLUS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcbRetSEeRate_2() As Char 'dim(2) 
            'char(8)
            
            'Line#                  : 4378
            'PcbRetSErRate_1        : 400 to 407          PCBRETSERRATE
            'PcbRetSErRateD_1       : 400 to 407          PCBRETSERRATEDIG
            'PcbRetSErRateP_1       : 400 to 407          PCBRETSERRATEPLUS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcbRetSErRate_1() As Char 'dim(2) 
            'char(8)
            
            'Line#                  : 4379
            'PcbRetSErRate_2        : 400 to 407          PCBRETSERRATE
            'PcbRetSErRateD_2       : 400 to 407          PCBRETSERRATEDIG
            'PcbRetSErRateP_2       : 400 to 407          PCBRETSERRATEPLUS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcbRetSErRate_2() As Char 'dim(2) 
            'char(8)
            
            'Line#                  : 4380
            'PcbBalOfContract       : 408 to 408          PCBBALOFCONTRACT
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbBalOfContract() As Char 'char(1)
            
            'Line#                  : 4381
            'PcbDateGenFlag         : 409 to 409          PCBDATEGENFLAG
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbDateGenFlag() As Char 'char(1)
            
            'Line#                  : 4382
            'PcbWorkDays            : 410 to 417          PCBWORKDAYS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcbWorkDays() As Char 'char(8)
            
            'Line#                  : 4383
            'PcbAuditValidFlag      : 418 to 418          PCBAUDITVALIDFLAG
            '*
            '09/13/93 ADDED AUDIT FIELDS
            ' --------------------------------------------------
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcbAuditValidFlag() As Char 'char(1)
            
            'Line#                  : 4384
            'PcbAuditId             : 419 to 426          PCBAUDITID
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcbAuditId() As Char 'char(8)
            
            'Line#                  : 4385
            'PcbAuditDate           : 427 to 434          PCBAUDITDATE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcbAuditDate() As Char 'char(8)
            
            'Line#                  : 4386
            'PcbRfu                 : 435 to 491          PCBRFU
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=57)> Friend PcbRfu() As Char 'char(57)

            ''' <summary>
            ''' Serializes the record to one character per marshalled byte, so the result length
            ''' always equals Marshal.SizeOf of the structure.
            ''' </summary>
            Friend Function AsString() As String
                Dim result As String
                Try
                    ' The unmanaged buffer and the byte array are sized from the layout, not from
                    ' the field arrays. StructureToPtr writes each array into its fixed slot.
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' Copies exactly iSize bytes back, matching the length of bytes.
                        Marshal.Copy(ptr, bytes, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The byte-to-character mapping here is undone by the ANSI conversion in
                    ' FromString. A string made here round-trips on the same code page.
                    result = ByteArrayToString(bytes)
                Catch ex As Exception
                    ' On failure a modal message box blocks until dismissed. The
                    ' ApplicationException that follows carries the original message and stack
                    ' trace only as text, not as InnerException, so the original exception type is
                    ' lost to callers.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PCBREC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PCBREC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
                ' Reached only when the Try completed, because every failure leaves through Throw.
                Return result
            End Function

            ''' <summary>
            ''' Builds a new record from a text image. Me supplies only the type and is left
            ''' unchanged. A shorter str is first padded with spaces to the record width.
            ''' PtrToStructure reads that many bytes from the ANSI copy, which holds one byte
            ''' per character plus a terminating zero.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim result As QDBIStruct
                Try
                    ' The returned size is discarded. The call still throws for a layout that
                    ' cannot be marshalled, and that lands in the Catch before any memory is
                    ' allocated.
                    Marshal.SizeOf(Me)
                    ' Converts through the system ANSI code page. Characters that code page cannot
                    ' represent do not come back unchanged in the record.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure creates every array with exactly its SizeConst characters, so
                    ' no field of the result is Nothing.
                    Dim rec As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    ' Memory from StringToHGlobalAnsi is released with FreeHGlobal.
                    Marshal.FreeHGlobal(ptr)
                    result = rec
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PCBREC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PCBREC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
                Return result
            End Function

            ''' <summary>
            ''' Turns each byte into one character, so the string length equals the byte count. A
            ''' Nothing array gives a full-width record of spaces instead.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim result As String
                Try
                    ' Only the layout of the shared sQDBIInt matters here, not its field values.
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is a one-space string, and CChar takes its single character as
                        ' the fill.
                        Return New String(CChar(Space(1)), iSize)
                    End If
                    Dim text As String = ""
                    For Each b As Byte In byteArray
                        ' Chr returns bytes 0-127 as the same code points. Higher values go
                        ' through the current thread's ANSI code page, which StringToHGlobalAnsi
                        ' reverses.
                        text &= Chr(b).ToString()
                    Next
                    result = text
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PCBREC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PCBREC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
                Return result
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian with two bytes per character and no byte-order mark,
            ''' so "AB" becomes 4 bytes. The marshalled record uses one byte per character, so a
            ''' full record image encoded here is twice the record width. A Nothing str makes
            ''' GetBytes throw ArgumentNullException, which the Catch reports.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PCBREC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PCBREC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            
        End Structure

#End Region

#End Region

    End Structure

End Class
