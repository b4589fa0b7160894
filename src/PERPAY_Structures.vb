Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

#Region " *** Class Structures ***"


#Region " *** Structure D_DIST_POSITION ***"

    ''' <summary>
    ''' D_DIST_POSITION contains the following fields:
    ''' <para> District Number [332[0-1]/10/1/N/&lt;&gt;] *ignore,RefDi - ignore</para>
    ''' <para> Position Classification Year [332[2-3]/10/1/N] *ignore,RefYear - ignore</para>
    ''' <para> Position Code [332[4-9]/10/1/N/&gt;0] *ignore,Code - ignore</para>
    ''' <para> District Number Formatted [547[0-1]/10/1/N/&lt;&gt;0] *ignore,RefDiFm - ignore</para>
    ''' <para> Position Classification Year Formatted [547[2-3]/10/1/N] *ignore,RefYearFm - ignore</para>
    ''' <para> Position Code Formatted [547[4-9]/10/1/N/&gt;0] *ignore,CodeFm - ignore</para>
    ''' <para> Current District Number [18[0-1]/10/1/N/&lt;&gt;] *ignore,Dist - ignore</para>
    ''' <para> Current Year [18[2-3]/10/1/N/{YY} ge[1996, CurrentFiscalYear+1]] *ignore,Year - ignore</para>
    ''' <para> Scheduled Job Action Code District Number [468[0-1]/10/1/N] *ignore,SchedDi - ignore</para>
    ''' <para> Scheduled Job Action Code Year [468[2-3]/10/1/N] *ignore,SchedYr - ignore</para>
    ''' <para> Scheduled Job Action Suffix Number [468[4-5]/10/1/N] *ignore,SchedNo - ignore</para>
    ''' <para> Position Rate Start Date (MMDD) [276[0-3]/10/1/C/{MMDD}] *ignore,StartDate - ignore</para>
    ''' <para> Position Rate End Date (MMDD) [276[4-7]/10/1/C/{MMDD}] *ignore,EndDate - ignore</para>
    ''' <para> Board Approved Date (CCYYMM) [236[0-3]/10/1/C/{MM}] *ignore,BoardDate - ignore</para>
    ''' <para> Position Title Name [238[0-9]/10/1/C/{Title Name - Free Form}] *ignore,Name - ignore</para>
    ''' <para> Name Abbreviation [522[8-9]/10/1/C/{Title Name - Free Form}] *ignore,NameAbbr - ignore</para>
    ''' <para> Location Code [297[6-7]/10/1/C] *ignore,Location - ignore</para>
    ''' <para> Notice Date [298[4-7]/10/1/C/{MMDDYY}] *ignore,Notice - ignore</para>
    ''' <para> Budgeted Salary (Actual Amounts) [382[0-3]/10/2/C/&lt;Labs2&gt;/C/&lt;LongPoints&gt;/L12] *ignore,PayRate - ignore</para>
    ''' <para> Part 2 (Long Term Trend Rate) PAY_DIST_PCT_PAY [384[5-6]/10/1/CC] *ignore,BudgetPay - ignore</para>
    ''' <para> Part 3 (Long Term Trend Rate) PAY_DIST_PCT_BEN [384[7-8]/10/1/CC] *ignore,BudgetBenefits - ignore</para>
    ''' <para> EMPTY - long term trend rate<bDA</para>
    ''' <para> Days Per Week [528[8-9]/10/1/N] *ignore,DaysWeek - ignore</para>
    ''' <para> Shift Code [167[0-1]/10/1/C/{Shift Code - Valid File Indicator}] *ignore,Shift - ignore</para>
    ''' <para> Pay Type [529[2-3]/10/1/C/{Pay Type - Valid File Indicator}] *ignore,PayType - ignore</para>
    ''' <para> FTE [453[6-9]/10/2/C/&lt;Labs2&gt;/C/&lt;Points100&gt;/L1] *ignore,JobFte - ignore</para>
    ''' <para> Job Category Code [524[2-3]/10/1/C/{Job Category Code - Valid File Indicator}] *ignore,JobCat - ignore</para>
    ''' <para> Job Code [230[8-9]/10/1/C/{Job Code - Country Specific}] *ignore,JobCode - ignore</para>
    ''' <para> Salary Range (Value) [181[6-9]/10/1/N/&lt;Labs2&gt;] *ignore,SchedRange - ignore</para>
    ''' <para> Salary Step [404[2-3]/10/2/N/0,0]-[40059] *ignore,SchedStep - ignore</para>
    ''' <para> Salary Flag [164[0-1]/10/2/C/{Salary Schedule Hierarchy Link} NE(&lt;Space&gt;)] *ignore,CalcFlag - ignore</para>
    ''' <para> Experience Type [424[6-7]/10/1/C/{Experience Type Country Specific}] *ignore,ExperienceType - ignore</para>
    ''' <para> Application Date Opened (CCYYMM) [236[4-9]/10/1/C/{DD}] *ignore,ApplOpenDate - ignore</para>
    ''' <para> Application Date Closed (CCYYMM) [237[0-5]/10/1/C/{DD}] *ignore,ApplCloseDate - ignore</para>
    ''' <para> Seniority Class [650[2-3]/10/1/C/{Seniority Class - Valid File Indicator}] *ignore,SeniorityClass - ignore</para>
    ''' <para> Bonus Amount [150[4-7]/10/1/N] *ignore,Bonus - ignore</para>
    ''' <para> Bonus Percent [150[8-9]/10/1/N/0,100.0]-[15122] *ignore,BonusPct - ignore</para>
    ''' <para> Per Diem Code [288[0-1]/10/1/C/{Per Diem Code - Valid File Indicator}] *ignore,PerDiem - ignore</para>
    ''' <para> Salary Commitment Item Split Flag [285[2]/10/1/C/{&lt;Space&gt;,L}] *ignore,SplitFlag - ignore</para>
    ''' <para> EMPTY - salary commitment item split code<bDB</para>
    ''' <para> Supervisor Dist [180[4-5]/10/1/N/&lt;&gt;0] *ignore,SupDiNo - ignore</para>
    ''' <para> Supervisor Position [330[0-5]/10/1/N/&lt;&gt;0] *ignore,SupPos - ignore</para>
    ''' <para> EMPTY - Supervisor Classification year<bDC</para>
    ''' <para> Contract Type [69[2-3]/10/1/C/{Contract Type - Valid File Indicator}] *ignore,ContractType - ignore</para>
    ''' <para> Required Credential Type #1 [8000[0-7]/10/1/C] *ignore,ReqCredential_1 - ignore</para>
    ''' <para> Required Credential Type #2 [8000[8-f]/10/1/C] *ignore,ReqCredential_2 - ignore</para>
    ''' <para> Required Credential Type #3 [8001[0-2]/5/1/C] *ignore,ReqCredential_3 - ignore</para>
    ''' <para> Required Skill Type #1 [8001[3-6]/10/1/C] *ignore,ReqSkill_1 - ignore</para>
    ''' <para> Required Skill Type #2 [8001[7]/10/1/C] *ignore,ReqSkill_2 - ignore</para>
    ''' <para> Required Skill Type #3 [8001[8-b]/10/1/C] *ignore,ReqSkill_3 - ignore</para>
    ''' <para> Required Experience Years #1 [8001[c-d]/10/1/N] *ignore,ReqExperience_1 - ignore</para>
    ''' <para> Required Experience Years #2 [8002[0-1]/10/1/N] *ignore,ReqExperience_2 - ignore</para>
    ''' <para> Required Experience Years #3 [8002[2-3]/10/1/N] *ignore,ReqExperience_3 - ignore</para>
    ''' <para> Required Experience Type/Years Type #1 [8001[e-f]/10/1/C] *ignore,ReqExpYears_1 - ignore</para>
    ''' <para> Required Experience Type/Years Type #2 [8002[4-5]/10/1/C] *ignore,ReqExpYears_2 - ignore</para>
    ''' <para> Required Experience Type/Years Type #3 [8002[6-7]/10/1/C] *ignore,ReqExpYears_3 - ignore</para>
    ''' <para> Required Degree #1 [8002[8-9]/10/1/C] *ignore,ReqDegree_1 - ignore</para>
    ''' <para> Required Degree #2 [8002[a-b]/10/1/C] *ignore,ReqDegree_2 - ignore</para>
    ''' <para> Required Degree #3 [8002[c-d]/10/1/C] *ignore,ReqDegree_3 - ignore</para>
    ''' <para> Required Subject 1 [8002[e-f]/10/1/C] *ignore,ReqSubject_1 - ignore</para>
    ''' <para> Required Subject 2 [8003[0-1]/10/1/C] *ignore,ReqSubject_2 - ignore</para>
    ''' <para> Required Subject 3 [8003[2-3]/10/1/C] *ignore,ReqSubject_3 - ignore</para>
    ''' <para> Required Subject 4 [8003[4-5]/5/1/C] *ignore,ReqSubject_4 - ignore</para>
    ''' <para> Required Subject 5 [8003[6-7]/5/1/C] *ignore,ReqSubject_5 - ignore</para>
    ''' <para> Required Subject 6 [8003[8-9]/5/1/C] *ignore,ReqSubject_6 - ignore</para>
    ''' <para> Required Programs of Graduation 1 [8003[a-b]/10/1/C] *ignore,ReqProgGrad_1 - ignore</para>
    ''' <para> Required Programs of Graduation 2 [8003[c-d]/10/1/C] *ignore,ReqProgGrad_2 - ignore</para>
    ''' <para> Required Programs of Graduation 3 [8003[e-f]/5/1/C] *ignore,ReqProgGrad_3 - ignore</para>
    ''' <para> Required Tests 1 [8004[0-1]/10/1/C] *ignore,ReqTest_1 - ignore</para>
    ''' <para> Required Tests 2 [8004[2-3]/10/1/C] *ignore,ReqTest_2 - ignore</para>
    ''' <para> Required Tests 3 [8004[4-5]/10/1/C] *ignore,ReqTest_3 - ignore</para>
    ''' <para> Required Tests 4 [8004[6-7]/10/1/C] *ignore,ReqTest_4 - ignore</para>
    ''' <para> Required Tests 5 [8004[8-9]/10/1/C] *ignore,ReqTest_5 - ignore</para>
    ''' <para> Required Tests 6 [8004[a-b]/5/1/C] *ignore,ReqTest_6 - ignore</para>
    ''' <para> Required Test Score 1 [8004[c-d]/10/1/N] *ignore,ReqTestScore_1 - ignore</para>
    ''' <para> Required Test Score 2 [8004[e-f]/10/1/N] *ignore,ReqTestScore_2 - ignore</para>
    ''' <para> Required Test Score 3 [8005[0-1]/10/1/N] *ignore,ReqTestScore_3 - ignore</para>
    ''' <para> Required Test Score 4 [8005[2-3]/10/1/N] *ignore,ReqTestScore_4 - ignore</para>
    ''' <para> Required Test Score 5 [8005[4-5]/10/1/N] *ignore,ReqTestScore_5 - ignore</para>
    ''' <para> Required Test Score 6 [8005[6-7]/5/1/N] *ignore,ReqTestScore_6 - ignore</para>
    ''' <para> Required Credential Type Description 1 [8005[8]/10/1/C] *ignore,ReqCr_1 - ignore</para>
    ''' <para> Required Credential Type Description 2 [8005[9]/10/1/C] *ignore,ReqCr_2 - ignore</para>
    ''' <para> Required Credential Type Description 3 [8005[a]/5/1/C] *ignore,ReqCr_3 - ignore</para>
    ''' <para> Required Skill Description Skill 1 [8005[b]/10/1/C] *ignore,ReqSk_1 - ignore</para>
    ''' <para> Required Skill Description Skill 2 [8005[c]/10/1/C] *ignore,ReqSk_2 - ignore</para>
    ''' <para> Required Skill Description Skill 3 [8005[d]/5/1/C] *ignore,ReqSk_3 - ignore</para>
    ''' <para> Required Experience Description 1 [8005[e]/10/1/C] *ignore,ReqEx_1 - ignore</para>
    ''' <para> Required Experience Description 2 [8005[f]/10/1/C] *ignore,ReqEx_2 - ignore</para>
    ''' <para> Required Experience Description 3 [8006[0]/5/1/C] *ignore,ReqEx_3 - ignore</para>
    ''' <para> Required Degree Description 1 [8006[1]/10/1/C] *ignore,ReqDt_1 - ignore</para>
    ''' <para> Required Degree Description 2 [8006[2]/10/1/C] *ignore,ReqDt_2 - ignore</para>
    ''' <para> Required Degree Description 3 [8006[3]/5/1/C] *ignore,ReqDt_3 - ignore</para>
    ''' <para> Required Subject Description 1 [8006[4]/10/1/C] *ignore,ReqSu_1 - ignore</para>
    ''' <para> Required Subject Description 2 [8006[5]/10/1/C] *ignore,ReqSu_2 - ignore</para>
    ''' <para> Required Subject Description 3 [8006[6]/10/1/C] *ignore,ReqSu_3 - ignore</para>
    ''' <para> Required Subject Description 4 [8006[7]/5/1/C] *ignore,ReqSu_4 - ignore</para>
    ''' <para> Required Subject Description 5 [8006[8]/5/1/C] *ignore,ReqSu_5 - ignore</para>
    ''' <para> Required Subject Description 6 [8006[9]/5/1/C] *ignore,ReqSu_6 - ignore</para>
    ''' <para> Required Programs Description 1 [8006[a]/10/1/C] *ignore,ReqPg_1 - ignore</para>
    ''' <para> Required Programs Description 2 [8006[b]/10/1/C] *ignore,ReqPg_2 - ignore</para>
    ''' <para> Required Programs Description 3 [8006[c]/5/1/C] *ignore,ReqPg_3 - ignore</para>
    ''' <para> Required Test Description 1 [8006[d]/10/1/C] *ignore,ReqTs_1 - ignore</para>
    ''' <para> Required Test Description 2 [8006[e]/10/1/C] *ignore,ReqTs_2 - ignore</para>
    ''' <para> Required Test Description 3 [8006[f]/10/1/C] *ignore,ReqTs_3 - ignore</para>
    ''' <para> Required Test Description 4 [8007[0]/10/1/C] *ignore,ReqTs_4 - ignore</para>
    ''' <para> Required Test Description 5 [8007[1]/10/1/C] *ignore,ReqTs_5 - ignore</para>
    ''' <para> Required Test Description 6 [8007[2]/5/1/C] *ignore,ReqTs_6 - ignore</para>
    ''' <para> Required Test Score Required Flag [8007[3]/1/1/C] *ignore,ReqRf - ignore</para>
    ''' <para> Required Test Score Required Flag Filler [8007[4-b]/24/1/C] *ignore,ReqRfu - ignore</para>
    ''' <para> Work Calendar [256[4-5]/10/1/C/{Work Calendar - Valid File Indicator}] *ignore,WorkCalendar - ignore</para>
    ''' <para> Status [136[0]/10/1/C/{D,V}] *ignore,PositionStatus - ignore</para>
    ''' <para> Rollover Status [136[1]/10/1/C/{D,V}] *ignore,RolloverStatus - ignore</para>
    ''' <para> Months Year for Long-Term Trend Projected Annual Salary and Benefit Expense [314[2-5]/10/2/C/&lt;Labs2&gt;/N/&lt;Points100&gt;/L1] *ignore,MonthsYear - ignore</para>
    ''' <para> Days Year for Long-Term Trend Projected Annual Salary and Benefit Expense [314[6-9]/10/1/C/{&lt;Labs2&gt;,L}] *ignore,DaysYear - ignore</para>
    ''' <para> Hours Day for Long-Term Trend Projected Annual Salary and Benefit Expense [315[0-1]/10/1/C/{&lt;Labs2&gt;,L}] *ignore,HoursDay - ignore</para>
    ''' <para> Benefits Mask 1 (Long Term Trend Rate) PAY_DIST_BEN_LTT_M1 [8007[c]/8/1/B/{80,40,20,10,08,04,02,01}]I *ignore,BenMaskX1_1..BenMaskX1_32 - ignore </para>
    ''' <para> FTE Multiplier [8008[a-d]/10/4/N/&lt;Points100&gt;/L1] *ignore,FteMultiplier - ignore</para>
    ''' <para> Disallow Job Sharing [226[0]/10/1/C/{L}] *ignore,DisallowJobSharing - ignore</para>
    ''' <para> Allow Position Benefits to Override Individual Employee Benefits [226[4]/10/1/C/{L}] *ignore,UsePosForBens - ignore</para>
    ''' <para> Don't Project Open End Position [226[6]/10/1/C/{L}] *ignore,DontProjOpen - ignore</para>
    ''' <para> Max Overlap Days [483[4-5]/10/1/N] *ignore,MaxOverlapDays - ignore</para>
    ''' <para> Rfu - filler<bDD</para>
    ''' <para> Audit ID Sequence Date Time [028[4-b]/10/2/C/&lt;S-JOBID&gt;/N/&lt;S-OCCUR&gt;/N] *ignore,AuditId - ignore</para>
    ''' <para> Audit Date CCYYMMDD [215[6-9]/10/1/N/&lt;S-AUDDT&gt;] *ignore,AuditDate - ignore</para>
    ''' <para> Audit Time HHMMSS [093[6-8]/10/1/N/&lt;D-AUDTI&gt;*100 ge[0 le 230000]] *ignore,AuditTime- ignore</para>
    ''' </summary>
    Partial Public Structure D_DIST_POSITION
        Implements TELTANORNetBase.IMasterfileRetriever

        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Partial Structure HPStruct
            ''' <summary>
            ''' HPStruct is the fixed-width record itself. Layout is Sequential and CharSet is Ansi,
            ''' so each Char in these ByValArray fields marshals as one byte. The record's byte
            ''' positions are therefore the running sum of the SizeConst values, taken in
            ''' declaration order. Inserting, removing, reordering or resizing any field shifts
            ''' every field after it and breaks records already written. The widths that count are
            ''' the SizeConst values, not the bracketed ranges in the summary above. Every field,
            ''' numeric or not, is held as raw characters, and no parsing or validation happens in
            ''' this structure.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDiFm() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYearFm() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend CodeFm() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Year() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SchedDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SchedYr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SchedNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StartDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BoardDate() As Char
            ''' <summary>
            ''' Name is the widest field at 30 bytes, 42 to 71. Titles longer than 30 characters
            ''' cannot be carried in this layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Location() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Notice() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend BudgetPay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend BudgetBenefits() As Char
            ''' <summary>
            ''' Rfu4 holds no named value, but its 6 bytes (106 to 111) must stay in place so that
            ''' DaysWeek starts at byte 112.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Rfu4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DaysWeek() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Shift() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PayType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend JobFte() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend JobCat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend JobCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SchedRange() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SchedStep() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CalcFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExperienceType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ApplOpenDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ApplCloseDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeniorityClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Bonus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BonusPct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PerDiem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SplitFlag() As Char
            ''' <summary>
            ''' Rfu2 is a one-byte gap at byte 159, between SplitFlag at 158 and SupDiNo at 160.
            ''' Removing it moves the supervisor and required-credential fields forward by one byte.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Rfu2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SupDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SupPos() As Char
            ''' <summary>
            ''' Rfu3 fills bytes 168 to 171. ContractType must start at byte 172.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Rfu3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ContractType() As Char
            ''' <summary>
            ''' The three credential types take 8 bytes each, bytes 174 to 197. The skill,
            ''' experience, degree, subject, program and test groups follow in blocks, with the test
            ''' scores ending at byte 299.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ReqCredential_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ReqCredential_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ReqCredential_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSkill_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSkill_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSkill_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqExperience_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqExperience_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqExperience_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqExpYears_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqExpYears_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqExpYears_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqDegree_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqDegree_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqDegree_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSubject_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSubject_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSubject_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSubject_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSubject_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqSubject_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqProgGrad_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqProgGrad_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqProgGrad_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTest_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTest_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTest_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTest_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTest_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReqTest_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqTestScore_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqTestScore_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqTestScore_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqTestScore_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqTestScore_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReqTestScore_6() As Char
            ''' <summary>
            ''' From here up to ReqTs_6, each description is one character wide: 27 single-byte
            ''' fields covering bytes 300 to 326.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqCr_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqCr_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqCr_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSk_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSk_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSk_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqEx_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqEx_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqEx_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqDt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqDt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqDt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSu_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSu_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSu_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSu_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSu_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqSu_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqPg_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqPg_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqPg_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqTs_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqTs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqTs_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqTs_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqTs_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqTs_6() As Char
            ''' <summary>
            ''' ReqRf sits at byte 327. The 24-byte ReqRfu filler after it (bytes 328 to 351) keeps
            ''' WorkCalendar at byte 352.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReqRf() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend ReqRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WorkCalendar() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PositionStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RolloverStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MonthsYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaysYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend HoursDay() As Char
            ''' <summary>
            ''' The benefits mask is carried as 32 separate one-character fields, BenMaskX1_1 to
            ''' BenMaskX1_32, at bytes 368 to 399. Each is read or written as its own character, not
            ''' as bits of a packed value.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_30() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_31() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_32() As Char
            ''' <summary>
            ''' FteMultiplier takes bytes 400 to 403, directly after the last mask character.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FteMultiplier() As Char
            ''' <summary>
            ''' The three single-character flags occupy bytes 404, 405 and 406, in this order.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DisallowJobSharing() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UsePosForBens() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DontProjOpen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MaxOverlapDays() As Char
            ''' <summary>
            ''' Rfu is the one-byte filler at 409. It keeps the three audit fields at bytes 410 to
            ''' 421, the end of the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Rfu() As Char
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime are 4 bytes each, so the record ends at 422 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            ''' <summary>
            ''' Serializes the record by copying the marshalled bytes of this structure. Field names
            ''' play no part, so the output is correct only while the field order and widths above
            ''' match the record layout.
            ''' </summary>
            Friend Function AsString() As String
                'this routine is needed for older code, new code should use the 
                'buildmodeluser definitions since they are use fieldnames instead of 
                'relying on the structure breaks
                Try
                    Dim structsize As Integer
                    Dim bytes As Byte()

                    ' Adding up the SizeConst values gives 422, so this is 422 bytes, with no
                    ' padding because every member is byte-sized. Examples: Name is bytes 42 to 71
                    ' counting from zero, and AuditTime is bytes 418 to 421.
                    structsize = Marshal.SizeOf(Me)
                    ReDim bytes(Marshal.SizeOf(Me) - 1)
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(structsize)
                    ' Each Char array must hold exactly its SizeConst elements. A field holding a
                    ' shorter or longer array makes StructureToPtr raise an ArgumentException,
                    ' which ends up in the Catch below. Characters outside the system ANSI code
                    ' page cannot keep their value in one byte.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' The copy covers exactly structsize bytes, so the byte array holds the record
                        ' with no terminator or trailing padding.
                        Marshal.Copy(ptr, bytes, 0, structsize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(bytes)

                Catch ex As Exception
                    ' MsgBox is modal, so the rethrow below happens only after the user dismisses
                    ' the box. In a process with no user interface this call is where the failure
                    ' first surfaces.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Callers see an ApplicationException whatever failed, including marshalling
                    ' errors from field lengths. The original message and stack trace travel only
                    ' as text inside its message.
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses a record string back into a new HPStruct purely by byte position. The inverse
            ''' of AsString for input of the same length.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                'this routine is needed for older code, new code should use the 
                'buildmodeluser definitions since they are use fieldnames instead of 
                'relying on the structure breaks
                Try
                    ' Marshal.SizeOf is the record width of 422 bytes. PtrToStructure consumes
                    ' that many bytes from the start of the buffer.
                    Dim structsize As Integer = Marshal.SizeOf(Me)
                    ' The string is converted with the system ANSI code page into unmanaged
                    ' memory. This is the inverse of the one-byte-per-char layout that AsString
                    ' produces.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structsize)))
                    ' PtrToStructure reads the full structure size from the buffer, so a shorter
                    ' str is first padded with spaces to 422 ANSI characters, laid out in the field
                    ' order above. Characters beyond byte 421 are ignored.
                    Dim s As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    ' The parsed record is returned as a new value and Me is left unchanged, so
                    ' callers must use the return value.
                    FromString = s

                Catch ex As Exception
                    ' The same modal message box as in AsString. A short or badly converted input
                    ' string reaches this point before anything is returned.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Whatever the underlying failure, callers get an ApplicationException
                    ' carrying the original message and stack trace as text.
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_DIST_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure


        ''' <summary>
        ''' The IMasterfileRetriever entry point for serialization. It produces the text through
        ''' this structure's AsString overload that takes the format string.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' D_DIST_POSITION contains the following fields:
        ''' <para> District Number [332[0-1]/10/1/N/&lt;&gt;] *ignore,RefDi - ignore</para>
        ''' <para> Position Classification Year [332[2-3]/10/1/N] *ignore,RefYear - ignore</para>
        ''' <para> Position Code [332[4-9]/10/1/N/&gt;0] *ignore,Code - ignore</para>
        ''' <para> District Number Formatted [547[0-1]/10/1/N/&lt;&gt;0] *ignore,RefDiFm - ignore</para>
        ''' <para> Position Classification Year Formatted [547[2-3]/10/1/N] *ignore,RefYearFm - ignore</para>
        ''' <para> Position Code Formatted [547[4-9]/10/1/N/&gt;0] *ignore,CodeFm - ignore</para>
        ''' <para> Current District Number [18[0-1]/10/1/N/&lt;&gt;] *ignore,Dist - ignore</para>
        ''' <para> Current Year [18[2-3]/10/1/N/{YY} ge[1996, CurrentFiscalYear+1]] *ignore,Year - ignore</para>
        ''' <para> Scheduled Job Action Code District Number [468[0-1]/10/1/N] *ignore,SchedDi - ignore</para>
        ''' <para> Scheduled Job Action Code Year [468[2-3]/10/1/N] *ignore,SchedYr - ignore</para>
        ''' <para> Scheduled Job Action Suffix Number [468[4-5]/10/1/N] *ignore,SchedNo - ignore</para>
        ''' <para> Position Rate Start Date (MMDD) [276[0-3]/10/1/C/{MMDD}] *ignore,StartDate - ignore</para>
        ''' <para> Position Rate End Date (MMDD) [276[4-7]/10/1/C/{MMDD}] *ignore,EndDate - ignore</para>
        ''' <para> Board Approved Date (CCYYMM) [236[0-3]/10/1/C/{MM}] *ignore,BoardDate - ignore</para>
        ''' <para> Position Title Name [238[0-9]/10/1/C/{Title Name - Free Form}] *ignore,Name - ignore</para>
        ''' <para> Name Abbreviation [522[8-9]/10/1/C/{Title Name - Free Form}] *ignore,NameAbbr - ignore</para>
        ''' <para> Location Code [297[6-7]/10/1/C] *ignore,Location - ignore</para>
        ''' <para> Notice Date [298[4-7]/10/1/C/{MMDDYY}] *ignore,Notice - ignore</para>
        ''' <para> Budgeted Salary (Actual Amounts) [382[0-3]/10/2/C/&lt;Labs2&gt;/C/&lt;LongPoints&gt;/L12] *ignore,PayRate - ignore</para>
        ''' <para> Part 2 (Long Term Trend Rate) PAY_DIST_PCT_PAY [384[5-6]/10/1/CC] *ignore,BudgetPay - ignore</para>
        ''' <para> Part 3 (Long Term Trend Rate) PAY_DIST_PCT_BEN [384[7-8]/10/1/CC] *ignore,BudgetBenefits - ignore</para>
        ''' <para> EMPTY - long term trend rate<bDA</para>
        ''' <para> Days Per Week [528[8-9]/10/1/N] *ignore,DaysWeek - ignore</para>
        ''' <para> Shift Code [167[0-1]/10/1/C/{Shift Code - Valid File Indicator}] *ignore,Shift - ignore</para>
        ''' <para> Pay Type [529[2-3]/10/1/C/{Pay Type - Valid File Indicator}] *ignore,PayType - ignore</para>
        ''' <para> FTE [453[6-9]/10/2/C/&lt;Labs2&gt;/C/&lt;Points100&gt;/L1] *ignore,JobFte - ignore</para>
        ''' <para> Job Category Code [524[2-3]/10/1/C/{Job Category Code - Valid File Indicator}] *ignore,JobCat - ignore</para>
        ''' <para> Job Code [230[8-9]/10/1/C/{Job Code - Country Specific}] *ignore,JobCode - ignore</para>
        ''' <para> Salary Range (Value) [181[6-9]/10/1/N/&lt;Labs2&gt;] *ignore,SchedRange - ignore</para>
        ''' <para> Salary Step [404[2-3]/10/2/N/0,0]-[40059] *ignore,SchedStep - ignore</para>
        ''' <para> Salary Flag [164[0-1]/10/2/C/{Salary Schedule Hierarchy Link} NE(&lt;Space&gt;)] *ignore,CalcFlag - ignore</para>
        ''' <para> Experience Type [424[6-7]/10/1/C/{Experience Type Country Specific}] *ignore,ExperienceType - ignore</para>
        ''' <para> Application Date Opened (CCYYMM) [236[4-9]/10/1/C/{DD}] *ignore,ApplOpenDate - ignore</para>
        ''' <para> Application Date Closed (CCYYMM) [237[0-5]/10/1/C/{DD}] *ignore,ApplCloseDate - ignore</para>
        ''' <para> Seniority Class [650[2-3]/10/1/C/{Seniority Class - Valid File Indicator}] *ignore,SeniorityClass - ignore</para>
        ''' <para> Bonus Amount [150[4-7]/10/1/N] *ignore,Bonus - ignore</para>
        ''' <para> Bonus Percent [150[8-9]/10/1/N/0,100.0]-[15122] *ignore,BonusPct - ignore</para>
        ''' <para> Per Diem Code [288[0-1]/10/1/C/{Per Diem Code - Valid File Indicator}] *ignore,PerDiem - ignore</para>
        ''' <para> Salary Commitment Item Split Flag [285[2]/10/1/C/{&lt;Space&gt;,L}] *ignore,SplitFlag - ignore</para>
        ''' <para> EMPTY - salary commitment item split code<bDB</para>
        ''' <para> Supervisor Dist [180[4-5]/10/1/N/&lt;&gt;0] *ignore,SupDiNo - ignore</para>
        ''' <para> Supervisor Position [330[0-5]/10/1/N/&lt;&gt;0] *ignore,SupPos - ignore</para>
        ''' <para> EMPTY - Supervisor Classification year<bDC</para>
        ''' <para> Contract Type [69[2-3]/10/1/C/{Contract Type - Valid File Indicator}] *ignore,ContractType - ignore</para>
        ''' <para> Required Credential Type #1 [8000[0-7]/10/1/C] *ignore,ReqCredential_1 - ignore</para>
        ''' <para> Required Credential Type #2 [8000[8-f]/10/1/C] *ignore,ReqCredential_2 - ignore</para>
        ''' <para> Required Credential Type #3 [8001[0-2]/5/1/C] *ignore,ReqCredential_3 - ignore</para>
        ''' <para> Required Skill Type #1 [8001[3-6]/10/1/C] *ignore,ReqSkill_1 - ignore</para>
        ''' <para> Required Skill Type #2 [8001[7]/10/1/C] *ignore,ReqSkill_2 - ignore</para>
        ''' <para> Required Skill Type #3 [8001[8-b]/10/1/C] *ignore,ReqSkill_3 - ignore</para>
        ''' <para> Required Experience Years #1 [8001[c-d]/10/1/N] *ignore,ReqExperience_1 - ignore</para>
        ''' <para> Required Experience Years #2 [8002[0-1]/10/1/N] *ignore,ReqExperience_2 - ignore</para>
        ''' <para> Required Experience Years #3 [8002[2-3]/10/1/N] *ignore,ReqExperience_3 - ignore</para>
        ''' <para> Required Experience Type/Years Type #1 [8001[e-f]/10/1/C] *ignore,ReqExpYears_1 - ignore</para>
        ''' <para> Required Experience Type/Years Type #2 [8002[4-5]/10/1/C] *ignore,ReqExpYears_2 - ignore</para>
        ''' <para> Required Experience Type/Years Type #3 [8002[6-7]/10/1/C] *ignore,ReqExpYears_3 - ignore</para>
        ''' <para> Required Degree #1 [8002[8-9]/10/1/C] *ignore,ReqDegree_1 - ignore</para>
        ''' <para> Required Degree #2 [8002[a-b]/10/1/C] *ignore,ReqDegree_2 - ignore</para>
        ''' <para> Required Degree #3 [8002[c-d]/10/1/C] *ignore,ReqDegree_3 - ignore</para>
        ''' <para> Required Subject 1 [8002[e-f]/10/1/C] *ignore,ReqSubject_1 - ignore</para>
        ''' <para> Required Subject 2 [8003[0-1]/10/1/C] *ignore,ReqSubject_2 - ignore</para>
        ''' <para> Required Subject 3 [8003[2-3]/10/1/C] *ignore,ReqSubject_3 - ignore</para>
        ''' <para> Required Subject 4 [8003[4-5]/5/1/C] *ignore,ReqSubject_4 - ignore</para>
        ''' <para> Required Subject 5 [8003[6-7]/5/1/C] *ignore,ReqSubject_5 - ignore</para>
        ''' <para> Required Subject 6 [8003[8-9]/5/1/C] *ignore,ReqSubject_6 - ignore</para>
        ''' <para> Required Programs of Graduation 1 [8003[a-b]/10/1/C] *ignore,ReqProgGrad_1 - ignore</para>
        ''' <para> Required Programs of Graduation 2 [8003[c-d]/10/1/C] *ignore,ReqProgGrad_2 - ignore</para>
        ''' <para> Required Programs of Graduation 3 [8003[e-f]/5/1/C] *ignore,ReqProgGrad_3 - ignore</para>
        ''' <para> Required Tests 1 [8004[0-1]/10/1/C] *ignore,ReqTest_1 - ignore</para>
        ''' <para> Required Tests 2 [8004[2-3]/10/1/C] *ignore,ReqTest_2 - ignore</para>
        ''' <para> Required Tests 3 [8004[4-5]/10/1/C] *ignore,ReqTest_3 - ignore</para>
        ''' <para> Required Tests 4 [8004[6-7]/10/1/C] *ignore,ReqTest_4 - ignore</para>
        ''' <para> Required Tests 5 [8004[8-9]/10/1/C] *ignore,ReqTest_5 - ignore</para>
        ''' <para> Required Tests 6 [8004[a-b]/5/1/C] *ignore,ReqTest_6 - ignore</para>
        ''' <para> Required Test Score 1 [8004[c-d]/10/1/N] *ignore,ReqTestScore_1 - ignore</para>
        ''' <para> Required Test Score 2 [8004[e-f]/10/1/N] *ignore,ReqTestScore_2 - ignore</para>
        ''' <para> Required Test Score 3 [8005[0-1]/10/1/N] *ignore,ReqTestScore_3 - ignore</para>
        ''' <para> Required Test Score 4 [8005[2-3]/10/1/N] *ignore,ReqTestScore_4 - ignore</para>
        ''' <para> Required Test Score 5 [8005[4-5]/10/1/N] *ignore,ReqTestScore_5 - ignore</para>
        ''' <para> Required Test Score 6 [8005[6-7]/5/1/N] *ignore,ReqTestScore_6 - ignore</para>
        ''' <para> Required Credential Type Description 1 [8005[8]/10/1/C] *ignore,ReqCr_1 - ignore</para>
        ''' <para> Required Credential Type Description 2 [8005[9]/10/1/C] *ignore,ReqCr_2 - ignore</para>
        ''' <para> Required Credential Type Description 3 [8005[a]/5/1/C] *ignore,ReqCr_3 - ignore</para>
        ''' <para> Required Skill Description Skill 1 [8005[b]/10/1/C] *ignore,ReqSk_1 - ignore</para>
        ''' <para> Required Skill Description Skill 2 [8005[c]/10/1/C] *ignore,ReqSk_2 - ignore</para>
        ''' <para> Required Skill Description Skill 3 [8005[d]/5/1/C] *ignore,ReqSk_3 - ignore</para>
        ''' <para> Required Experience Description 1 [8005[e]/10/1/C] *ignore,ReqEx_1 - ignore</para>
        ''' <para> Required Experience Description 2 [8005[f]/10/1/C] *ignore,ReqEx_2 - ignore</para>
        ''' <para> Required Experience Description 3 [8006[0]/5/1/C] *ignore,ReqEx_3 - ignore</para>
        ''' <para> Required Degree Description 1 [8006[1]/10/1/C] *ignore,ReqDt_1 - ignore</para>
        ''' <para> Required Degree Description 2 [8006[2]/10/1/C] *ignore,ReqDt_2 - ignore</para>
        ''' <para> Required Degree Description 3 [8006[3]/5/1/C] *ignore,ReqDt_3 - ignore</para>
        ''' <para> Required Subject Description 1 [8006[4]/10/1/C] *ignore,ReqSu_1 - ignore</para>
        ''' <para> Required Subject Description 2 [8006[5]/10/1/C] *ignore,ReqSu_2 - ignore</para>
        ''' <para> Required Subject Description 3 [8006[6]/10/1/C] *ignore,ReqSu_3 - ignore</para>
        ''' <para> Required Subject Description 4 [8006[7]/5/1/C] *ignore,ReqSu_4 - ignore</para>
        ''' <para> Required Subject Description 5 [8006[8]/5/1/C] *ignore,ReqSu_5 - ignore</para>
        ''' <para> Required Subject Description 6 [8006[9]/5/1/C] *ignore,ReqSu_6 - ignore</para>
        ''' <para> Required Programs Description 1 [8006[a]/10/1/C] *ignore,ReqPg_1 - ignore</para>
        ''' <para> Required Programs Description 2 [8006[b]/10/1/C] *ignore,ReqPg_2 - ignore</para>
        ''' <para> Required Programs Description 3 [8006[c]/5/1/C] *ignore,ReqPg_3 - ignore</para>
        ''' <para> Required Test Description 1 [8006[d]/10/1/C] *ignore,ReqTs_1 - ignore</para>
        ''' <para> Required Test Description 2 [8006[e]/10/1/C] *ignore,ReqTs_2 - ignore</para>
        ''' <para> Required Test Description 3 [8006[f]/10/1/C] *ignore,ReqTs_3 - ignore</para>
        ''' <para> Required Test Description 4 [8007[0]/10/1/C] *ignore,ReqTs_4 - ignore</para>
        ''' <para> Required Test Description 5 [8007[1]/10/1/C] *ignore,ReqTs_5 - ignore</para>
        ''' <para> Required Test Description 6 [8007[2]/5/1/C] *ignore,ReqTs_6 - ignore</para>
        ''' <para> Required Test Score Required Flag [8007[3]/1/1/C] *ignore,ReqRf - ignore</para>
        ''' <para> Required Test Score Required Flag Filler [8007[4-b]/24/1/C] *ignore,ReqRfu - ignore</para>
        ''' <para> Work Calendar [256[4-5]/10/1/C/{Work Calendar - Valid File Indicator}] *ignore,WorkCalendar - ignore</para>
        ''' <para> Status [136[0]/10/1/C/{D,V}] *ignore,PositionStatus - ignore</para>
        ''' <para> Rollover Status [136[1]/10/1/C/{D,V}] *ignore,RolloverStatus - ignore</para>
        ''' <para> Months Year for Long-Term Trend Projected Annual Salary and Benefit Expense [314[2-5]/10/2/C/&lt;Labs2&gt;/N/&lt;Points100&gt;/L1] *ignore,MonthsYear - ignore</para>
        ''' <para> Days Year for Long-Term Trend Projected Annual Salary and Benefit Expense [314[6-9]/10/1/C/{&lt;Labs2&gt;,L}] *ignore,DaysYear - ignore</para>
        ''' <para> Hours Day for Long-Term Trend Projected Annual Salary and Benefit Expense [315[0-1]/10/1/C/{&lt;Labs2&gt;,L}] *ignore,HoursDay - ignore</para>
        ''' <para> Benefits Mask 1 (Long Term Trend Rate) PAY_DIST_BEN_LTT_M1 [8007[c]/8/1/B/{80,40,20,10,08,04,02,01}]I *ignore,BenMaskX1_1..BenMaskX1_32 - ignore </para>
        ''' <para> FTE Multiplier [8008[a-d]/10/4/N/&lt;Points100&gt;/L1] *ignore,FteMultiplier - ignore</para>
        ''' <para> Disallow Job Sharing [226[0]/10/1/C/{L}] *ignore,DisallowJobSharing - ignore</para>
        ''' <para> Allow Position Benefits to Override Individual Employee Benefits [226[4]/10/1/C/{L}] *ignore,UsePosForBens - ignore</para>
        ''' <para> Don't Project Open End Position [226[6]/10/1/C/{L}] *ignore,DontProjOpen - ignore</para>
        ''' <para> Max Overlap Days [483[4-5]/10/1/N] *ignore,MaxOverlapDays - ignore</para>
        ''' <para> Rfu - filler<bDD</para>
        ''' <para> Audit ID Sequence Date Time [028[4-b]/10/2/C/&lt;S-JOBID&gt;/N/&lt;S-OCCUR&gt;/N] *ignore,AuditId - ignore</para>
        ''' <para> Audit Date CCYYMMDD [215[6-9]/10/1/N/&lt;S-AUDDT&gt;] *ignore,AuditDate - ignore</para>
        ''' <para> Audit Time HHMMSS [093[6-8]/10/1/N/&lt;D-AUDTI&gt;*100 ge[0 le 230000]] *ignore,AuditTime- ignore</para>
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The IMasterfileRetriever entry point for parsing. The result of FromString with the
            ' same format string is returned typed as the interface.
            Return CType(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

    End Structure

#End Region

#End Region

End Class
