Option Explicit On 

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
#Region "Structures For Variable Length Data Items"

    ''' <summary>
    ''' Job History Data Base Strucutre Layout
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Structure PHST_D_JOB_HIST

        Implements IMasterfileRetriever

        ''' <summary>
        ''' Private structure used to read and update data from QDBI/Quadratron Database
        ''' </summary>
        ''' <remarks></remarks>
        Private Structure QDBIStruct

            ''' <summary>
            ''' DI NUMBER AND CURRENT SSN
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend SsnDiNo() As Char

            ''' <summary>
            ''' SOCIAL SECURITY NUMBER
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend Ssn() As Char

            ''' <summary>
            ''' POSITION NUMBER
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Position() As Char

            ''' <summary>
            ''' YEAR NUMBER
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend YearNo() As Char

            ''' <summary>
            ''' EMPLOYEE'S LAST NAME
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
            Friend LastName() As Char

            ''' <summary>
            ''' EMPLOYEE'S FIRST NAME
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend FirstName() As Char

            ''' <summary>
            ''' EMPLOYEE'S MIDDLE INITIAL
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MidInit() As Char

            ''' <summary>
            ''' EMPLOYEE TYPE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend EmpType() As Char

            ''' <summary>
            ''' BARGAINING UNIT
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BargUnitNo() As Char

            ''' <summary>
            ''' PAYROLL REPORT CODE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend ReportCode() As Char

            ''' <summary>
            ''' PAYROLL REPORT CODE NAME
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend ReportCodeName() As Char

            ''' <summary>
            ''' PAYROLL REPORT CODE NAME, ABBREVIATED
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend ReportCodeNameAbbr() As Char

            ''' <summary>
            ''' CONTRACT TYPE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend ContractType() As Char

            ''' <summary>
            ''' POSITION NAME, FULL
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend PosName() As Char

            ''' <summary>
            ''' POSITION NAME, ABBREVIATED
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PosNameAbbr() As Char

            ''' <summary>
            ''' POSITION START DATE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PosStartDate() As Char

            ''' <summary>
            ''' POSITION TERMINATION DATE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PosEndDate() As Char

            ''' <summary>
            ''' POSITION COMMENT
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)>
            Friend PosComment() As Char

            ''' <summary>
            ''' JOB CATEGORY
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend JobCat() As Char

            ''' <summary>
            ''' JOB CATEGORY NAME, FULL
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend JobCatName() As Char

            ''' <summary>
            ''' JOB CATEGORY NAME, ABBREVIATED
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend JobCatNameAbbr() As Char

            ''' <summary>
            ''' JOB CODE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend JobCode() As Char

            ''' <summary>
            ''' JOB CODE NAME, FULL
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend JobCodeName() As Char

            ''' <summary>
            ''' JOB CODE NAME, ABBREVIATED
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend JobCodeNameAbbr() As Char

            ''' <summary>
            ''' POSITION LOCATION/ACTIVITY
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Location() As Char

            ''' <summary>
            ''' POSITION LOCATION/ACTIVITY NAME, FULL
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend LocationName() As Char

            ''' <summary>
            ''' POSITION LOCATION/ACTIVITY NAME, ABBREVIATED
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend LocationNameAbbr() As Char

            ''' <summary>
            ''' POSITION FULL-TIME EQUIVALENCY
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Fte() As Char

            ''' <summary>
            ''' FTE MULTIPLIER
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend FteMultiplier() As Char

            ''' <summary>
            ''' FTE START DATE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend FteStartDate() As Char

            ''' <summary>
            ''' EMPLOYEE/POSITION START DATE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend EmpPosStartDate() As Char

            ''' <summary>
            ''' EMPLOYEE/POSITION TERMINATION DATE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend EmpPosEndDate() As Char

            ''' <summary>
            ''' EMPLOYEE/POSITION COMMENT
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend EmpPosComment() As Char

            ''' <summary>
            ''' PERCENT OF POSITION
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PercentOfPos() As Char

            ''' <summary>
            ''' HOURS IN WORK DAY
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend HoursDay() As Char

            ''' <summary>
            ''' HOURS IN WORK DAY - DAY 1 OF 7
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend HoursDayWeek_1() As Char

            ''' <summary>
            ''' HOURS IN WORK DAY - DAY 2 OF 7
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend HoursDayWeek_2() As Char

            ''' <summary>
            ''' HOURS IN WORK DAY - DAY 3 OF 7
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend HoursDayWeek_3() As Char

            ''' <summary>
            ''' HOURS IN WORK DAY - DAY 4 OF 7
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend HoursDayWeek_4() As Char

            ''' <summary>
            ''' HOURS IN WORK DAY - DAY 5 OF 7
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend HoursDayWeek_5() As Char

            ''' <summary>
            ''' HOURS IN WORK DAY - DAY 6 OF 7
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend HoursDayWeek_6() As Char

            ''' <summary>
            ''' HOURS IN WORK DAY - DAY 7 OF 7
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend HoursDayWeek_7() As Char

            ''' <summary>
            ''' BUDGETED CONTRACTUAL DAYS PER YEAR
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)>
            Friend DaysYear() As Char

            ''' <summary>
            ''' BUDGETED CONTRACTUAL MONTHS PER YEAR
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend MonthsYear() As Char

            ''' <summary>
            ''' WORK CALENDAR DAYS FOR POSITION
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend WorkCalDays() As Char

            ''' <summary>
            ''' SALARY SCHEDULE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend SalarySched() As Char

            ''' <summary>
            ''' RANGE/CLASS
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RangeOrClass() As Char

            ''' <summary>
            ''' STEP
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend [Step]() As Char

            ''' <summary>
            ''' SALARY SCHEDULE CELL AMOUNT
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend CellAmount() As Char

            ''' <summary>
            ''' ADVANCE RATE DATE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AdvDate() As Char

            ''' <summary>
            ''' ADVANCE SALARY SCHEDULE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AdvSalarySched() As Char

            ''' <summary>
            ''' ADVANCE RANGE/CLASS
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AdvRangeOrClass() As Char

            ''' <summary>
            ''' ADVANCE STEP
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AdvStep() As Char

            ''' <summary>
            ''' ADVANCE SALARY SCHEDULE CELL AMOUNT
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend AdvCellAmount() As Char

            ''' <summary>
            ''' SENIORITY NO
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Seniority() As Char

            ''' <summary>
            ''' SENIORITY NAME, FULL
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend SeniorityName() As Char

            ''' <summary>
            ''' SENIORITY NAME, ABBREVIATED
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend SeniorityNameAbbr() As Char

            ''' <summary>
            ''' SENIORITY HOURS
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend SeniorityHours() As Char

            ''' <summary>
            ''' PER DIEM DAYS PER YEAR
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend PerDiemDays() As Char

            ''' <summary>
            ''' HOURLY RATE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend PayRateEo() As Char

            ''' <summary>
            ''' Pay Rate % Of Base Pay Effective for the Employee Position
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend PayRatePpp() As Char

            ''' <summary>
            ''' POSITION ANNUAL BASE AMOUNT
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend AnnualBase() As Char

            ''' <summary>
            ''' ADDITIONAL PAY - EO
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend AddtlPay() As Char

            ''' <summary>
            ''' DEGREE PAY - EO
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend DegreePay() As Char

            ''' <summary>
            ''' PERCENTAGE OF BASE PAY - BONUS
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend PercentBonus() As Char

            ''' <summary>
            ''' PER DIEM PAY - BONUS
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend PerDiemBonus() As Char

            ''' <summary>
            ''' LONGEVITY PAY - BONUS
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend LongBonus() As Char

            ''' <summary>
            ''' OTHER PAY - BONUS
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend OtherBonus() As Char

            ''' <summary>
            ''' PAF DATE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PafDate() As Char

            ''' <summary>
            ''' PAF ID
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PafId() As Char

            ''' <summary>
            ''' PAF NAME, FULL
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend PafName() As Char

            ''' <summary>
            ''' PAF NAME, ABBREVIATED
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PafNameAbbr() As Char

            ''' <summary>
            ''' DATE EMPLOYED BY CAMPUS
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend HireDate() As Char

            ''' <summary>
            ''' DATE TERMINATED WITH CAMPUS
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TermDate() As Char

            ''' <summary>
            ''' TERMINATION CODE NO
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TermNo() As Char

            ''' <summary>
            ''' TERMINATION CODE NAME, FULL
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TermName() As Char

            ''' <summary>
            ''' TERMINATION CODE NAME, ABBREVIATED
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TermNameAbbr() As Char

            ''' <summary>
            ''' EFFECTIVE DATE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend EffectiveDate() As Char

            ''' <summary>
            ''' USER FIELD 1
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend UserField_1() As Char

            ''' <summary>
            ''' USER FIELD 2
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend UserField_2() As Char

            ''' <summary>
            ''' USER FIELD 3
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend UserField_3() As Char

            ''' <summary>
            ''' USER FIELD 4
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend UserField_4() As Char

            ''' <summary>
            ''' USER FIELD 5
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend UserField_5() As Char

            ''' <summary>
            ''' ADJUSTMENT START DATE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AdjStartDate() As Char

            ''' <summary>
            ''' EFFECTIVE DATE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend EffDate() As Char

            ''' <summary>
            ''' FOR EMPLOYER-OWNER - FULL TIME EQUIV. (RETIRME)
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend EoFte() As Char

            ''' <summary>
            ''' MARYLAND GROUP CODE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MaGroup() As Char

            ''' <summary>
            ''' WAGE CONTROL NUMBER FOR THE W-4 STATE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend W4ControlGroup() As Char

            ''' <summary>
            ''' PAY - HOURLY RATE OF PAY
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PayHourlyRate() As Char

            ''' <summary>
            ''' PAY - BASE RETIREMENT WAGE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend PayBaseRet() As Char

            ''' <summary>
            ''' RESERVED FOR FUTURE USE
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)>
            Friend Rfu() As Char

            ''' <summary>
            ''' FLAG 1
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_1() As Char

            ''' <summary>
            ''' FLAG 2
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_2() As Char

            ''' <summary>
            ''' FLAG 3
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_3() As Char

            ''' <summary>
            ''' FLAG 4
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_4() As Char

            ''' <summary>
            ''' FLAG 5
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_5() As Char

            ''' <summary>
            ''' FLAG 6
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_6() As Char

            ''' <summary>
            ''' FLAG 7
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_7() As Char

            ''' <summary>
            ''' FLAG 8
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_8() As Char

            ''' <summary>
            ''' FLAG 9
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_9() As Char

            ''' <summary>
            ''' FLAG 10
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_10() As Char

            ''' <summary>
            ''' FLAG 11
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_11() As Char

            ''' <summary>
            ''' FLAG 12
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_12() As Char

            ''' <summary>
            ''' FLAG 13
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_13() As Char

            ''' <summary>
            ''' FLAG 14
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_14() As Char

            ''' <summary>
            ''' FLAG 15
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_15() As Char

            ''' <summary>
            ''' FLAG 16
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_16() As Char

            ''' <summary>
            ''' FLAG 17
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_17() As Char

            ''' <summary>
            ''' FLAG 18
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_18() As Char

            ''' <summary>
            ''' FLAG 19
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_19() As Char

            ''' <summary>
            ''' FLAG 20
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Flag_20() As Char

            ''' <summary>
            ''' RECORD ID 1
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RecordId1() As Char

            ''' <summary>
            ''' RECORD ID 2
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RecordId2() As Char

            ''' <summary>
            ''' ID OF USER ADDING SEGMENT
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditAddId() As Char

            ''' <summary>
            ''' YYYYMMDD DATE SEGMENT ADDED
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditAddDate() As Char

            ''' <summary>
            ''' HHMMSSTH TIME SEGMENT ADDED
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditAddTime() As Char

            ''' <summary>
            ''' ID OF USER CHANGING SEGMENT
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditChangeId() As Char

            ''' <summary>
            ''' YYYYMMDD DATE SEGMENT CHANGED
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditChangeDate() As Char

            ''' <summary>
            ''' HHMMSSTH TIME SEGMENT CHANGED
            ''' </summary>
            ''' <remarks></remarks>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditChangeTime() As Char

            ''' <summary>
            ''' Converts this record into the raw fixed-width string the database stores. Each
            ''' Char array marshals as one byte per character under the default ANSI character
            ''' set, so every field takes exactly its SizeConst bytes. Fields follow in
            ''' declaration order with no padding. For example, SsnDiNo (3) and Ssn (9) put
            ''' Position at offset 12, and the whole layout adds up to 938 bytes.
            ''' </summary>
            Friend Function AsString() As String
                Dim myBuffer As Byte()
                Try
                    ' Marshal.SizeOf gives the unmanaged record length, not the managed size
                    ' of the structure, and the returned string must have exactly that length.
                    Dim mybufferSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(Me)
                    ' The managed buffer has the same length, so the copy below fills it
                    ' exactly.
                    ReDim myBuffer(System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(Me) - 1)
                    ' The structure can only be laid out in unmanaged memory, so a temporary
                    ' block holds it until the bytes have been copied out.
                    Dim myPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mybufferSize)
                    ' This is where each Char is narrowed to an ANSI byte. A character the
                    ' code page cannot represent may come back as a different character after
                    ' a round trip.
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(myPtr, myBuffer, 0, mybufferSize)
                        ' Freed before the conversion below, which works only on the managed copy.
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(myPtr)
                    End Try
                    ' Each byte becomes one character, so the string length equals the record
                    ' length.
                    Return ByteArrayToString(myBuffer)
                Catch ex As Exception
                    ' The message box is shown first and blocks until it is dismissed, and
                    ' only then does the caller receive the ApplicationException. That
                    ' exception carries the original message and stack trace as text rather
                    ' than as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a record from a raw database string and returns it as a new value. Me
            ''' supplies only the type, so callers must use the return value. A shorter string
            ''' is first padded with spaces to the record layout size, because PtrToStructure
            ''' reads the full layout size from the ANSI copy whatever the string's length.
            ''' Characters past that length are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim mybufferSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(Me)
                    ' The ANSI copy holds one byte per character followed by a terminating
                    ' null, matching the narrowing done in AsString.
                    Dim p As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(System.Runtime.InteropServices.Marshal.SizeOf(Me))))
                    ' The marshaler copies each field into new managed arrays, so the
                    ' unmanaged block can be freed immediately afterwards.
                    Dim mystruct As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(p, Me.GetType), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(p)
                    Return mystruct
                Catch ex As Exception
                    ' Same reporting order as AsString: the dialog comes first, then an
                    ' ApplicationException with the details as text.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr. A Nothing array yields a string of
            ''' spaces as long as the record layout, which reads back as a blank record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The layout size is needed only for the Nothing case.
                    Dim myBufferSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), myBufferSize)
                    End If
                    Dim myString As String = ""
                    ' One character per byte keeps every field at its fixed offset within the
                    ' string.
                    For Each aByte As Byte In byteArray
                        myString = myString & Chr(aByte).ToString
                    Next
                    Return myString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes the string as UTF-16 little-endian without a byte-order mark, two bytes
            ''' per character. A 938-character record therefore becomes 1,876 bytes, unlike the
            ''' one byte per character used by the record layout. A Nothing string makes
            ''' GetBytes throw, which surfaces as an ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim str_to_bytes As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    StringToByteArray = str_to_bytes.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    ''' <summary>
    ''' (PHST_M_DI_FORMAT) - DES Report Format File Data Base Layout
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Structure PHST_M_DI_FORMAT

        Implements IMasterfileRetriever

        ''' <summary>
        ''' Gets or sets tag data.  
        ''' </summary>
        ''' <remarks>This gives clients to capability to add data during processing that doesn't get carried through the pipeline automatically. </remarks>
        Public Tag As Object

        ''' <summary>
        ''' Gets or sets extra data.  
        ''' </summary>
        ''' <remarks>This gives clients to capability to add data during processing that doesn't get carried through the pipeline automatically. </remarks>
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' Gets or sets whether this record has been not been updated yet.  
        ''' </summary>
        Public IsDirty As Boolean

        ''' <summary>
        ''' DI Report Number
        ''' </summary>
        ''' <remarks></remarks>
        Public DiNo As String

        ''' <summary>
        ''' Format Id
        ''' </summary>
        ''' <remarks></remarks>
        Public FormatId As String

        ''' <summary>
        ''' Format Name
        ''' </summary>
        ''' <remarks></remarks>
        Public FormatName As String

        ''' <summary>
        ''' Report Size
        ''' </summary>
        ''' <remarks></remarks>
        Public ReportSize As String

        ''' <summary>
        ''' Report Type
        ''' </summary>
        ''' <remarks></remarks>
        Public ReportType As String

        ''' <summary>
        ''' Active Flag
        ''' </summary>
        ''' <remarks></remarks>
        Public ActiveFlag As String

        ''' <summary>
        ''' RFU Flag
        ''' </summary>
        ''' <remarks></remarks>
        Public RfuFlag As String

        ''' <summary>
        ''' The add and change pairs mirror the id, date and time audit fields of the raw job
        ''' history layout, but hold them as typed Date and Integer values rather than
        ''' fixed-width text.
        ''' </summary>
        Public AuditAddId As String
        Public AuditAddDate As Date
        Public AuditAddTime As Integer

        Public AuditChangeId As String
        Public AuditChangeDate As Date
        Public AuditChangeTime As Integer

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so the dummy
        ''' argument is never read and exists only to run this initialization. A record created
        ''' with its default value leaves Tag and ExtraData as Nothing, and callers must check
        ''' for that before using them. Every other field keeps its default, so IsDirty starts
        ''' False.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object()
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

#If Not TARGET_DB = "INFORMIX" Then
        ''' <summary>
        ''' These instances exist so Marshal.SizeOf has a value of each layout to measure, and
        ''' GetSize reads no data from them. They are compiled only when TARGET_DB is not
        ''' INFORMIX, matching the only branch of GetSize that uses them.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct
#End If

        ''' <summary>
        ''' Returns the raw record length in bytes for the named format. The name is trimmed and
        ''' upper-cased first, so "qdbi" also selects that layout, and any other value,
        ''' including Nothing, falls through to the HPStruct layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
#If TARGET_DB = "INFORMIX" Then
            ' Under INFORMIX no fixed-width layout is measured and the result is always 0, so
            ' a caller sizing a buffer from it gets no usable length.
            Return 0
#Else
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Assigning to the function name sets the return value, and execution then
                    ' falls out of the If to the end of the function.
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    ' The label differs per branch, QDBI or MPE, so the dialog and the
                    ' exception show which layout failed to measure.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PHST_M_DI_FORMAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
#End If
        End Function

    End Structure

#End Region 'Structures For Variable Length Data Items

End Class
