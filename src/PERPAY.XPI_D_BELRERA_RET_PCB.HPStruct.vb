Partial Public Class PERPAY

    Partial Public Structure XPI_D_BELRERA_RET_PCB
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Copy Memory Record
        ''' </summary>
        Partial Private Structure HPStruct
            ''' <summary>
            ''' Each field below is one fixed-width column of the record, written in declaration
            ''' order with SizeConst as its width. Adding, removing, reordering or resizing a field
            ''' moves every later column. The widths add up to 526 in all.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbDiNo As Char()
            ''' <summary>
            ''' Two wide, right after PicbDiNo, so it covers positions 3 to 4. In the text from
            ''' AsString this is Substring(2, 2), since string indexes start at 0.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbYrNo As Char()
            ''' <summary>
            ''' Four wide, covering positions 5 to 8. It is the last column before the one-character
            ''' PicbSsn0 at position 9.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbIdNo As Char()
            ''' <summary>
            ''' One character at position 9, directly ahead of the nine-character PicbSsn; in
            ''' AsString text that is index 8.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSsn0 As Char()
            ''' <summary>
            ''' This column starts after 9 characters (2 + 2 + 4 + 1), so it covers positions 10 to
            ''' 18 when counting from 1.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)>
            Friend PicbSsn As Char()
            ''' <summary>
            ''' Eight wide, starting after PicbSsn ends at 18, so it covers positions 19 to 26.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PicbWrNo As Char()
            ''' <summary>
            ''' Two wide, covering positions 27 to 28.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbDist As Char()
            ''' <summary>
            ''' One character at position 29, directly ahead of PicbSsn2.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSsn20 As Char()
            ''' <summary>
            ''' This column has the same 1 + 9 shape as PicbSsn0 and PicbSsn. It starts after 29
            ''' characters and covers positions 30 to 38.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)>
            Friend PicbSsn2 As Char()
            ''' <summary>
            ''' Eight wide, following PicbSsn2, so it covers positions 39 to 46.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PicbWarrant As Char()
            ''' <summary>
            ''' Six wide, covering positions 47 to 52.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbPosition As Char()
            ''' <summary>
            ''' Six wide, covering positions 53 to 58. This is a separate column from PicbJobCodePcf
            ''' at positions 281 to 286.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbJobCode As Char()
            ''' <summary>
            ''' Two wide, covering positions 59 to 60.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbSeqNo As Char()
            ''' <summary>
            ''' Four wide, covering positions 61 to 64; Substring(60, 4) in AsString text.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRate As Char()
            ''' <summary>
            ''' Four wide, covering positions 65 to 68.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbUnits As Char()
            ''' <summary>
            ''' One character at position 69, followed at once by PicbUnitType at 70.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbRateType As Char()
            ''' <summary>
            ''' One character at position 70.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbUnitType As Char()
            ''' <summary>
            ''' Four wide, covering positions 71 to 74.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbPayType As Char()
            ''' <summary>
            ''' Six wide, covering positions 75 to 80.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbStaDedProfile As Char()
            ''' <summary>
            ''' Six wide, covering positions 81 to 86.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbPaySchedule As Char()
            ''' <summary>
            ''' Two wide, covering positions 87 to 88; PicbPayrollEnd follows immediately.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbPayrollBeg As Char()
            ''' <summary>
            ''' Two wide, covering positions 89 to 90.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbPayrollEnd As Char()
            ''' <summary>
            ''' Six wide, covering positions 91 to 96. It ends exactly where PicbRetCodes begins.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbRetBase As Char()
            ''' <summary>
            ''' At 8 wide, this column starts after 96 characters and covers positions 97 to 104.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PicbRetCodes As Char()
            ''' <summary>
            ''' Four wide, following PicbRetCodes, so it covers positions 105 to 108.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbDateBegin As Char()
            ''' <summary>
            ''' Four wide, covering positions 109 to 112.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbDateEnd As Char()
            ''' <summary>
            ''' Six wide, covering positions 113 to 118.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbContractPay As Char()
            ''' <summary>
            ''' Two wide, covering positions 119 to 120.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbContractCtrl As Char()
            ''' <summary>
            ''' Six wide, covering positions 121 to 126.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbContractAdj As Char()
            ''' <summary>
            ''' Four wide, covering positions 127 to 130.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbWorkSched As Char()
            ''' <summary>
            ''' Six wide, covering positions 131 to 136.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbUserField As Char()
            ''' <summary>
            ''' One character at position 137. It starts a run of nine one-character columns that
            ''' ends with PicbSource at 145.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbActive As Char()
            ''' <summary>
            ''' One character at position 138.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbDisposition As Char()
            ''' <summary>
            ''' One character at position 139.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSui As Char()
            ''' <summary>
            ''' One character at position 140.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbBen As Char()
            ''' <summary>
            ''' One character at position 141.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbFicaGroup As Char()
            ''' <summary>
            ''' One character at position 142.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbPosFlag As Char()
            ''' <summary>
            ''' One character at position 143.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbOvertimeType As Char()
            ''' <summary>
            ''' One character at position 144.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbPU As Char()
            ''' <summary>
            ''' One character at position 145, the last column before the eleven-wide PicbMf.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSource As Char()
            ''' <summary>
            ''' This is the widest column, at 11. It starts after 145 characters and covers
            ''' positions 146 to 156.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=11)>
            Friend PicbMf As Char()
            ''' <summary>
            ''' Four wide, right after PicbMf, so it covers positions 157 to 160.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbExtGross As Char()
            ''' <summary>
            ''' Four wide, covering positions 161 to 164.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbAdjAmt As Char()
            ''' <summary>
            ''' Four wide, covering positions 165 to 168.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbAdjGross As Char()
            ''' <summary>
            ''' Two wide, covering positions 169 to 170.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbPayCycle As Char()
            ''' <summary>
            ''' One character at position 171.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbPayDefer As Char()
            ''' <summary>
            ''' One character at position 172.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbPayClass As Char()
            ''' <summary>
            ''' Two wide, covering positions 173 to 174.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbPayrollNumber As Char()
            ''' <summary>
            ''' Two wide, covering positions 175 to 176.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbNoPaid As Char()
            ''' <summary>
            ''' Two wide, covering positions 177 to 178.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbNoWork As Char()
            ''' <summary>
            ''' Two wide, covering positions 179 to 180. It is the last column before the twenty
            ''' PicbSubj columns.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbMaxSubj As Char()
            ''' <summary>
            ''' PicbSubj_1 to PicbSubj_20 are twenty one-character columns in a row, covering
            ''' positions 181 to 200. Their numbered order is their order in the record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_1 As Char()
            ''' <summary>
            ''' Position 182. Each PicbSubj_n sits at position 180 plus n, so PicbSubj_2 is at 182,
            ''' which is index 181 in AsString text.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_2 As Char()
            ''' <summary>
            ''' Position 183.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_3 As Char()
            ''' <summary>
            ''' Position 184.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_4 As Char()
            ''' <summary>
            ''' Position 185.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_5 As Char()
            ''' <summary>
            ''' Position 186.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_6 As Char()
            ''' <summary>
            ''' Position 187.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_7 As Char()
            ''' <summary>
            ''' Position 188.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_8 As Char()
            ''' <summary>
            ''' Position 189.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_9 As Char()
            ''' <summary>
            ''' Position 190.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_10 As Char()
            ''' <summary>
            ''' Position 191.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_11 As Char()
            ''' <summary>
            ''' Position 192.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_12 As Char()
            ''' <summary>
            ''' Position 193.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_13 As Char()
            ''' <summary>
            ''' Position 194.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_14 As Char()
            ''' <summary>
            ''' Position 195.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_15 As Char()
            ''' <summary>
            ''' Position 196.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_16 As Char()
            ''' <summary>
            ''' Position 197.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_17 As Char()
            ''' <summary>
            ''' Position 198.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_18 As Char()
            ''' <summary>
            ''' Position 199.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_19 As Char()
            ''' <summary>
            ''' Position 200, the last of the run; inserting a PicbSubj_21 would push PicbRetAdj and
            ''' everything after it one place right.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbSubj_20 As Char()
            ''' <summary>
            ''' At this point 200 characters have been laid out, so this column starts at position
            ''' 201.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRetAdj As Char()
            ''' <summary>
            ''' Two wide, following the four-wide PicbRetAdj, so it covers positions 205 to 206.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbRetRule_1 As Char()
            ''' <summary>
            ''' Two wide, covering positions 207 to 208.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbRetRule_2 As Char()
            ''' <summary>
            ''' Two wide, covering positions 209 to 210.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbRetOpt_1 As Char()
            ''' <summary>
            ''' Two wide, covering positions 211 to 212, the last column before the block of sixteen
            ''' four-wide columns.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbRetOpt_2 As Char()
            ''' <summary>
            ''' This block holds sixteen 4-wide columns, _1 and _2 of each kind in pairs, 64
            ''' characters in all, covering positions 213 to 276.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRetSGross_1 As Char()
            ''' <summary>
            ''' Positions 217 to 220.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRetSGross_2 As Char()
            ''' <summary>
            ''' Positions 221 to 224.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRetSPaid_1 As Char()
            ''' <summary>
            ''' Positions 225 to 228.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRetSPaid_2 As Char()
            ''' <summary>
            ''' Positions 229 to 232.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRetSTs_1 As Char()
            ''' <summary>
            ''' Positions 233 to 236.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRetSTs_2 As Char()
            ''' <summary>
            ''' Positions 237 to 240.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRetSEmpr_1 As Char()
            ''' <summary>
            ''' Positions 241 to 244.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRetSEmpr_2 As Char()
            ''' <summary>
            ''' Positions 245 to 248.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRetroSGross_1 As Char()
            ''' <summary>
            ''' Positions 249 to 252.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRetroSGross_2 As Char()
            ''' <summary>
            ''' Positions 253 to 256.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRetroSPaid_1 As Char()
            ''' <summary>
            ''' Positions 257 to 260.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRetroSPaid_2 As Char()
            ''' <summary>
            ''' Positions 261 to 264.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbUnmodSGross_1 As Char()
            ''' <summary>
            ''' Positions 265 to 268.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbUnmodSGross_2 As Char()
            ''' <summary>
            ''' Positions 269 to 272.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbUnmodSPaid_1 As Char()
            ''' <summary>
            ''' Positions 273 to 276, closing the four-wide block.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbUnmodSPaid_2 As Char()
            ''' <summary>
            ''' The two 1-wide columns here start at position 277.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbBalOfContract As Char()
            ''' <summary>
            ''' One character at position 278, after PicbBalOfContract at 277.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbRfu1 As Char()
            ''' <summary>
            ''' Two wide, covering positions 279 to 280.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbPosSeqNo As Char()
            ''' <summary>
            ''' Six wide, covering positions 281 to 286; Substring(280, 6) in AsString text.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbJobCodePcf As Char()
            ''' <summary>
            ''' One character at position 287.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbPayBaseOver As Char()
            ''' <summary>
            ''' One character at position 288.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbRetBaseOver As Char()
            ''' <summary>
            ''' Four wide, covering positions 289 to 292.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRateHr As Char()
            ''' <summary>
            ''' Four wide, covering positions 293 to 296.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRateDa As Char()
            ''' <summary>
            ''' Two wide, covering positions 297 to 298.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbSched As Char()
            ''' <summary>
            ''' Four wide, covering positions 299 to 302.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRange As Char()
            ''' <summary>
            ''' Two wide, covering positions 303 to 304.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbStep As Char()
            ''' <summary>
            ''' Four wide, covering positions 305 to 308.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbDaysYear As Char()
            ''' <summary>
            ''' Two wide, covering positions 309 to 310.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbHoursDay As Char()
            ''' <summary>
            ''' Two wide, covering positions 311 to 312.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbMonthsYear As Char()
            ''' <summary>
            ''' Four wide, covering positions 313 to 316.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbFte As Char()
            ''' <summary>
            ''' Four wide, covering positions 317 to 320.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbWorkCalendar As Char()
            ''' <summary>
            ''' Four wide, covering positions 321 to 324.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbWorkLocation As Char()
            ''' <summary>
            ''' Two wide, covering positions 325 to 326.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbBuNo As Char()
            ''' <summary>
            ''' Two wide, covering positions 327 to 328.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbClass As Char()
            ''' <summary>
            ''' Two wide, covering positions 329 to 330.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PicbLinkage As Char()
            ''' <summary>
            ''' Four wide, covering positions 331 to 334.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbDateStartPcf As Char()
            ''' <summary>
            ''' Four wide, covering positions 335 to 338.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbDateEndPcf As Char()
            ''' <summary>
            ''' Four wide, covering positions 339 to 342.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBasePay As Char()
            ''' <summary>
            ''' Four wide, covering positions 343 to 346.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBaseRet As Char()
            ''' <summary>
            ''' Four wide, covering positions 347 to 350.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbPayBonus As Char()
            ''' <summary>
            ''' Four wide, covering positions 351 to 354. It is the last column before the eight
            ''' PicbFteCode columns.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRetBonus As Char()
            ''' <summary>
            ''' PicbFteCode_1 to PicbFteCode_8 are eight one-character columns covering positions
            ''' 355 to 362.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbFteCode_1 As Char()
            ''' <summary>
            ''' Position 356. Each PicbFteCode_n sits at position 354 plus n.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbFteCode_2 As Char()
            ''' <summary>
            ''' Position 357.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbFteCode_3 As Char()
            ''' <summary>
            ''' Position 358.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbFteCode_4 As Char()
            ''' <summary>
            ''' Position 359.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbFteCode_5 As Char()
            ''' <summary>
            ''' Position 360.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbFteCode_6 As Char()
            ''' <summary>
            ''' Position 361.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbFteCode_7 As Char()
            ''' <summary>
            ''' Position 362, the last of the run.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PicbFteCode_8 As Char()
            ''' <summary>
            ''' Four wide, covering positions 363 to 366.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbPayBonusPercent As Char()
            ''' <summary>
            ''' Four wide, covering positions 367 to 370.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbPayBonusPctAmt As Char()
            ''' <summary>
            ''' Four wide, covering positions 371 to 374. It is the last column before the ten
            ''' PicbBonusCode columns.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbRetBonusPctAmt As Char()
            ''' <summary>
            ''' PicbBonusCode_1 to PicbBonusCode_10 are ten 6-wide columns, 60 characters in all,
            ''' covering positions 375 to 434.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbBonusCode_1 As Char()
            ''' <summary>
            ''' Positions 381 to 386. Each PicbBonusCode_n covers 369 plus 6n to 374 plus 6n, so for
            ''' n = 2 that is 381 to 386.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbBonusCode_2 As Char()
            ''' <summary>
            ''' Positions 387 to 392.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbBonusCode_3 As Char()
            ''' <summary>
            ''' Positions 393 to 398.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbBonusCode_4 As Char()
            ''' <summary>
            ''' Positions 399 to 404.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbBonusCode_5 As Char()
            ''' <summary>
            ''' Positions 405 to 410.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbBonusCode_6 As Char()
            ''' <summary>
            ''' Positions 411 to 416.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbBonusCode_7 As Char()
            ''' <summary>
            ''' Positions 417 to 422.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbBonusCode_8 As Char()
            ''' <summary>
            ''' Positions 423 to 428.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbBonusCode_9 As Char()
            ''' <summary>
            ''' Positions 429 to 434, closing the bonus code run.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PicbBonusCode_10 As Char()
            ''' <summary>
            ''' The ten 4-wide bonus pay columns cover positions 435 to 474, and the ten bonus
            ''' retirement columns after them cover positions 475 to 514.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusPay_1 As Char()
            ''' <summary>
            ''' Positions 439 to 442. Each PicbBonusPay_n covers 431 plus 4n to 434 plus 4n.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusPay_2 As Char()
            ''' <summary>
            ''' Positions 443 to 446.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusPay_3 As Char()
            ''' <summary>
            ''' Positions 447 to 450.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusPay_4 As Char()
            ''' <summary>
            ''' Positions 451 to 454.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusPay_5 As Char()
            ''' <summary>
            ''' Positions 455 to 458.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusPay_6 As Char()
            ''' <summary>
            ''' Positions 459 to 462.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusPay_7 As Char()
            ''' <summary>
            ''' Positions 463 to 466.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusPay_8 As Char()
            ''' <summary>
            ''' Positions 467 to 470.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusPay_9 As Char()
            ''' <summary>
            ''' Positions 471 to 474, the last bonus pay column.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusPay_10 As Char()
            ''' <summary>
            ''' Positions 475 to 478. Each PicbBonusRet_n covers 471 plus 4n to 474 plus 4n.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusRet_1 As Char()
            ''' <summary>
            ''' Positions 479 to 482.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusRet_2 As Char()
            ''' <summary>
            ''' Positions 483 to 486.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusRet_3 As Char()
            ''' <summary>
            ''' Positions 487 to 490.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusRet_4 As Char()
            ''' <summary>
            ''' Positions 491 to 494.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusRet_5 As Char()
            ''' <summary>
            ''' Positions 495 to 498.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusRet_6 As Char()
            ''' <summary>
            ''' Positions 499 to 502.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusRet_7 As Char()
            ''' <summary>
            ''' Positions 503 to 506.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusRet_8 As Char()
            ''' <summary>
            ''' Positions 507 to 510.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusRet_9 As Char()
            ''' <summary>
            ''' Positions 511 to 514, the last column before the audit columns.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbBonusRet_10 As Char()
            ''' <summary>
            ''' The three audit columns close the record, covering positions 515 to 526.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbAuditId As Char()
            ''' <summary>
            ''' Four wide, covering positions 519 to 522, between PicbAuditId and PicbAuditTime.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbAuditDate As Char()
            ''' <summary>
            ''' This is the last column, so a new field added after it extends the record past 526
            ''' characters.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PicbAuditTime As Char()

            ''' <summary>
            ''' Turns this record into its text form by marshaling the whole structure into
            ''' unmanaged memory, copying those bytes back into a managed array and handing them to
            ''' ByteArrayToString. On any failure it shows the error and throws an
            ''' ApplicationException, so a caller never gets a partial or empty record.
            ''' </summary>
            Friend Function AsString() As String
                ' Declared before the Try so that it is still in scope for the Return placed after
                ' End Try.
                Dim result As String

                ' This outer Try covers SizeOf, the allocation, the marshaling and
                ' ByteArrayToString, so a failure in any one of them ends in the single Catch
                ' below.
                Try
                    ' No size is given here; the ReDim below sets its length from the marshaled
                    ' layout.
                    Dim arr As Byte()
                    ' The size comes from the marshaling layout of the fields above, not from the
                    ' managed arrays. A change to any SizeConst changes this value and the length
                    ' of the text produced.
                    Dim iLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The array is sized to exactly iLen bytes, so the copy below fills it
                    ' completely with nothing left over.
                    ReDim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    ' AllocHGlobal sits outside the inner Try. If it fails, there is no block to
                    ' free and the error goes straight to the outer Catch; once it succeeds, the
                    ' Finally below releases the block.
                    Dim p As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iLen)  'allocate memory requirement of unmanaged code
                    ' This writes every field at its layout offset in the buffer, in the same
                    ' order as the declarations.
                    Try
                        ' Me is passed as the source, so the bytes reflect the field values at the
                        ' moment of this call; a field changed afterwards needs another AsString
                        ' call to appear in the text.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, p, True)
                        ' The copy has to happen before the buffer is released on the next line,
                        ' because the bytes are not readable once it is freed.
                        System.Runtime.InteropServices.Marshal.Copy(p, arr, 0, iLen)  'creates managed byte array
                    Finally
                        ' This runs whether StructureToPtr and Copy succeed or throw, so the block
                        ' is released once on either path. An exception from them still reaches
                        ' the outer Catch after this runs.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(p)  'release allocated memory
                    End Try
                    ' The text is built from the whole marshaled buffer, so its length follows the
                    ' layout size and not any trimmed field content.
                    result = ByteArrayToString(arr)
                Catch ex As Exception
                    ' The message carries the type names, the original message and the stack
                    ' trace. These are the only details that survive, because the original
                    ' exception is not passed on to the new one.
                    Dim errMessage As String = String.Concat("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>", ex.Message.ToString, "<stacktrace>", ex.StackTrace.ToString)
                    ' A message box is shown before the throw, so processing pauses until the user
                    ' dismisses it.
                    MsgBox(errMessage)
                    ' Callers see an ApplicationException whatever the original exception type
                    ' was.
                    Throw New ApplicationException(errMessage)
                End Try
                ' This line is reached only when the Try block finished, because the Catch always
                ' throws. That means result is always assigned here.
                Return result
            End Function
        End Structure

    End Structure


End Class
