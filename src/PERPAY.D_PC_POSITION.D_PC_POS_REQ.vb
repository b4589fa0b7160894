Partial Public Class PERPAY

#Region "Structures"

    Partial Public Structure D_PC_POSITION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' structure to maintain for compatibility purposes.  direct access to properties in this structure is not supported
        ''' </summary>
        ''' <remarks>The length of each character array must match the declared 
        ''' length of the corresponding field within D_PC_POSITION</remarks>
        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Sequential layout with the default Ansi character set marshals each Char as one
            ''' byte, so each field takes exactly its SizeConst bytes and there are no gaps between
            ''' fields. The record is the plain concatenation of the fields, and the sizes here add
            ''' up to 477 bytes. Changing a size, or inserting, removing or reordering a field,
            ''' moves every later field and changes the record length.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDi() As Char '< Reference Address Device
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear() As Char '< Reference Address Year
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Code() As Char '< Complete Position Number
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDiFm() As Char '< Reference Address Device From
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYearFm() As Char '< Reference Address Year From
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend CodeFm() As Char '< Old Position Number
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend SchedNo() As Char '< Roster Schedule Number
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char '< Date
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char '< Time
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char '< Last Maintenance Operator Id
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EffDate() As Char '< As-of, Effective Date
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend StartDate() As Char '< Planned Start Date
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EndDate() As Char '< Planned End Date
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BoardDate() As Char '< Board Date
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char '< Full Name
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char '< Abbreviated Name
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Location() As Char '< Org. Unit Code: DDDDUUUU
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Notice() As Char '< Date assignee gave notice
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PayRate() As Char '< Functioning pay rate for a hired employee
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend BudgetPay() As Char '< Positions budgeted Pay amount per pay period
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend BudgetBenefits() As Char '< Positions budgeted Benefits amount per pay period
            ''' <summary>
            ''' Filler fields such as this one, Rfu2, Rfu3 and FlagRfu hold no position data but
            ''' keep later fields at their offsets. Dropping or resizing one shifts the rest of the
            ''' record.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Rfu6() As Char '< Reserved for future use
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DaysWeek() As Char '< XStoredAsPC_PAYTYPE(DaysWeek)
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Shift() As Char '< XStoredAsPC_PAYTYPE(Shift) Number of scheduled shifts per week.
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PayType() As Char '< XStoredAsPC_PAYTYPE(PayType)
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend JobFte() As Char '< FTE portion attributable to Job
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend JobCat() As Char '< Occupational Category (DHR checked)
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend JobCode() As Char '< Occup. Specialty Codes (multiple = different FTEs)
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend SchedRange() As Char '< Schedule Range of Salary/ Wage Scale
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend SchedStep() As Char '< Schedule Step of SalaryWage Scale
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend CalcFlag() As Char '< Calculation Flag for salaries and Wages
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ExperienceType() As Char '< XStoredAsPC_PAYTYPE(ExperienceType)
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ApplOpenDate() As Char '< Application Opening Date (DHR checked)
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ApplCloseDate() As Char '< Application Closing Date (DHR checked)
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend SeniorityClass() As Char '< XStoredAsPC_PAYTYPE(SeniorityClass)
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Bonus() As Char '< Bonus Amount
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BonusPct() As Char '< Bonus Percentage
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend PerDiem() As Char '< Per Diem pay rate for service aides positions
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend SplitFlag() As Char '< Identifies that it is a split position (agency positions only)
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Rfu2() As Char '< Spread filler
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend SupPos() As Char '< Supervises Number
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Rfu3() As Char '< Spread filler
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ContractType() As Char '< Contract Type
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend WorkCalendar() As Char '< Work Calendar Id
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PositionStatus() As Char '< Position Status for DHR tracking continuity
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend RolloverStatus() As Char '< To Rollover or not to rollover status
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MonthsYear() As Char '< Months of work year (agency positions)
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DaysYear() As Char '< Days of work year (agency positions)
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend HoursDay() As Char '< Hours of work day (agency positions)
            ''' <summary>
            ''' The 32 one-character BenMaskX1 fields sit at byte offsets 289 to 320 and differ only
            ''' by their numeric suffix. The suffix order is the storage order.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_1() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_2() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_3() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_4() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_5() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_6() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_7() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_8() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_9() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_10() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_11() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_12() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_13() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_14() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_15() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_16() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_17() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_18() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_19() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_20() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_21() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_22() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_23() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_24() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_25() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_26() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_27() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_28() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_29() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_30() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_31() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX1_32() As Char '< Benefit Mask of Position's Benefit Group-1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend FteMultiplier() As Char '< Entered FTE over '1.0' due to multiple incumbents (Y6)
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend JobSharingRule() As Char '< Incumbent's job sharing rule 1=1/2 2=1/4
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend UsePosForBens() As Char '< Incumbent's job sharing rule 1=use prstype pos=2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend OpenProjFlag() As Char '< (1) when there is an open project
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=17)> Friend FlagRfu() As Char '< Reserve for Flag expansion
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend Comment() As Char '< Comment- unstructured text provided to clarify content of record 
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend BonusCode_1() As Char '< Bonus Code #1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend BonusCode_2() As Char '< Bonus Code #2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend BonusCode_3() As Char '< Bonus Code #3
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend BonusCode_4() As Char '< Bonus Code #4
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend BonusCode_5() As Char '< Bonus Code #5
            ''' <summary>
            ''' The 32 BenMaskX2 fields sit at offsets 429 to 460, after the five bonus codes, so
            ''' they are not adjacent to the first mask group.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_1() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_2() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_3() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_4() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_5() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_6() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_7() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_8() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_9() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_10() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_11() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_12() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_13() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_14() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_15() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_16() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_17() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_18() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_19() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_20() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_21() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_22() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_23() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_24() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_25() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_26() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_27() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_28() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_29() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_30() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_31() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenMaskX2_32() As Char '< Benefit Mask of Position's Benefit Group-2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MaxOverlapDays() As Char '< Maximum Overlap days
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend SSType() As Char ' Split Shift Type
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend SSFteFactor() As Char ' Split Shift FTE Factor
            ''' <summary>
            ''' SSAmount is the last field and ends the record at byte 477. Any field appended after
            ''' it lengthens every record string, and FromString then needs that many characters.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend SSAmount() As Char ' Supplemental amount

            ''' <summary>
            ''' Converts the record to its text form, one character per marshaled byte, which is 477
            ''' characters with the current layout.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim Length As Integer
                    Dim Temp() As Byte
                    Dim pTemp As IntPtr

                    ' Length is the marshaled size, not the managed size of the structure. With
                    ' the layout above it is 477, and both the byte buffer and the unmanaged block
                    ' are sized from it.
                    Length = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim Temp(Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    pTemp = Runtime.InteropServices.Marshal.AllocHGlobal(Length)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, pTemp, True)
                        Runtime.InteropServices.Marshal.Copy(pTemp, Temp, 0, Length)
                        ' Temp already holds a managed copy of the bytes, so the unmanaged block can
                        ' be released before the conversion to text.
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(pTemp)
                    End Try
                    AsString = ByteArrayToString(Temp)
                Catch ex As Exception
                    ' MsgBox is modal, so the calling thread waits until the dialog is dismissed
                    ' before the exception below is thrown.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PC_POSITION.  message>" _
                    & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new ApplicationException carries the original message and stack trace
                    ' only as text. The original exception is not attached as InnerException, so
                    ' callers can catch ApplicationException but not the original exception type.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PC_POSITION.  message>" _
                    & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Returns a new record parsed from str and leaves Me untouched. PtrToStructure always
            ''' reads the full record length from the buffer, whatever the string's length. So a
            ''' shorter str is first padded with spaces to 477 characters, one per byte, laid out as
            ''' AsString produces them.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim tmpQDBI As QDBIStruct
                    Dim size As Integer
                    Dim rvStruct As Object
                    Dim inter As IntPtr
                    size = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies the string as ANSI bytes plus a terminating zero
                    ' into unmanaged memory, which the garbage collector never reclaims. The
                    ' FreeHGlobal below must run only after PtrToStructure has copied the data
                    ' out.
                    inter = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Me.GetType is QDBIStruct, so the bytes are read back with the same field
                    ' layout that AsString wrote them with.
                    rvStruct = Runtime.InteropServices.Marshal.PtrToStructure(inter, Me.GetType)
                    tmpQDBI = If(rvStruct Is Nothing, New QDBIStruct, CType(rvStruct, QDBIStruct))
                    Runtime.InteropServices.Marshal.FreeHGlobal(inter)
                    Return tmpQDBI
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PC_POSITION.  message>" _
                    & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PC_POSITION.  message>" _
                    & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    ' len is used only when byteArray is Nothing. In that case the method returns
                    ' a blank record of spaces at full record length instead of an empty string.
                    Dim len As Int32 = Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(Space(1), len)
                    End If

                    Dim returnString As String = ""
                    Dim b As Byte

                    For Each b In byteArray
                        ' Each byte becomes one character, so the result has as many characters as
                        ' the buffer has bytes (477 for a full record). Bytes 0 to 127 keep their
                        ' codes, while higher bytes go through the ANSI code page used by Chr.
                        ' FromString converts back with StringToHGlobalAnsi, so such bytes come
                        ' back unchanged only when both conversions use the same code page.
                        returnString &= Chr(b).ToString
                    Next
                    Return returnString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_POSITION.  message>" _
                    & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_POSITION.  message>" _
                    & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so this is not the inverse of
            ''' ByteArrayToString. A 477-character record string yields 954 bytes, not the 477-byte
            ''' layout. A Nothing argument makes GetBytes throw, and that exception ends up wrapped
            ''' below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Dim unicode As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return unicode.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_POSITION.  message>" _
                    & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_POSITION.  message>" _
                    & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

        End Structure

    End Structure

    Partial Public Structure D_PC_POS_REQ
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' indicates when data has been read from the table but changes have been made 
        ''' to it.
        ''' </summary>
        ''' <remarks></remarks>
        Public IsDirty As Boolean
        Public RefDi As String                  'Reference Address Device
        Public RefYear As String                'Reference Address Year
        Public Position As Integer              'Position
        Public Dist As Integer                  'Roster District
        Public Year As Integer                  'Budget Year
        Public AuditDate As Date                'Date
        Public AuditTime As Integer             'Time
        Public AuditId As String                'Last Maintenance Operator ID
        <ArraySize(2)> Public ReqCredential() As String                ' credential
        <ArraySize(2)> Public ReqSkill() As String                     ' skill
        <ArraySize(2)> Public ReqExperience() As String                ' experience
        ''' <summary>
        ''' ReqExpYears has the same bound as ReqExperience above, 2.
        ''' </summary>
        <ArraySize(2)> Public ReqExpYears() As Integer                 ' years experience
        <ArraySize(2)> Public ReqDegree() As String                    ' degree
        <ArraySize(5)> Public ReqSubject() As Integer                  ' subjects
        <ArraySize(2)> Public ReqProgGrad() As Integer                 ' program of graduation
        <ArraySize(5)> Public ReqTest() As String                      ' tests
        ''' <summary>
        ''' ReqTestScore has the same bound as ReqTest, 5.
        ''' </summary>
        <ArraySize(5)> Public ReqTestScore() As Integer                ' test scores
        ''' <summary>
        ''' ReqCr through ReqTs repeat the bounds of the full-named arrays above that carry the same
        ''' comment: 2 for credential, skill, experience, degree and program of graduation, and 5
        ''' for subjects and tests. Keep each pair the same size when changing either one.
        ''' </summary>
        <ArraySize(2)> Public ReqCr() As String                       ' credential
        <ArraySize(2)> Public ReqSk() As String                       ' skill
        <ArraySize(2)> Public ReqEx() As String                       ' experience
        <ArraySize(2)> Public ReqDt() As String                       ' degree
        <ArraySize(5)> Public ReqSu() As String                       ' subjects
        <ArraySize(2)> Public ReqPg() As String                       ' program of graduation
        <ArraySize(5)> Public ReqTs() As String                       ' tests
        Public ReqRf As String                  ' data access rules reference file
        Public ReqRfu As String                 ' reserved for future use (e.g. flags, cls, Sls)
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Visual Basic does not let a structure declare a parameterless instance constructor, so
        ''' this one takes an argument it never reads. Instances made any other way leave every Req
        ''' array as Nothing, and indexing them fails until they are allocated.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with an upper bound of 2 creates three elements, indexes 0 to 2. The bound
            ' matches the number in the field's ArraySize attribute.
            ReDim ReqCredential(2)
            ReDim ReqSkill(2)
            ReDim ReqExperience(2)
            ReDim ReqExpYears(2)
            ReDim ReqDegree(2)
            ' An upper bound of 5 gives six elements, indexes 0 to 5, matching ArraySize(5).
            ReDim ReqSubject(5)
            ReDim ReqProgGrad(2)
            ReDim ReqTest(5)
            ReDim ReqTestScore(5)
            ReDim ReqCr(2)
            ReDim ReqSk(2)
            ReDim ReqEx(2)
            ReDim ReqDt(2)
            ReDim ReqSu(5)
            ReDim ReqPg(2)
            ReDim ReqTs(5)
        End Sub

    End Structure

#End Region

End Class
