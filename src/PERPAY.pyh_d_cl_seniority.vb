Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORShared

Partial Public Class PERPAY

  Partial Structure PYH_D_CL_SENIORITY
    Implements IMasterfileRetriever
    'The following attributes of the data elements found in all supported database formats are as follows (the names of these
    'attributes do not implicitly indicate the data contained;  rather they represent kinds of data each may contain and the 
    'manner in which each is used): 
    'Type of Symbol - this signifies the kind of data the element contains (data, pointer, record length, etc.) 
    'Type of Data - this is similar to the type-of-symbol attribute but is used way at a lower level.  Examples of types of 
    'data are integers (signed/unsigned), reals, display forms, bool, etc. 
    'Size of Symbol - this is a derived attribute and indicates how many digits (binary, decimal, etc.) the value contains. 
    'Allowed Values - what values the symbol can contain (mostly obsolete and not reliable) 
    'Value Meaning - how the value may be interpreted 
    'NOTE: This is a long data name, the standard should be 30 and some are 35, 40, 48. 

    'NAME                LengthType ValueMeaning 
    '-------------------- ------ ----------------------------------------------- 
    'DSH-DI-SSN           X(02). Duplicate SSN file designator in which the employee 
    '                            record may exist.  If blank, then the record resides 
    '                            in the primary SSN file and applicable alternate SSN 
    '                            files. 
    'DSH-SSN-0            X(01). 0 = male;  0 = female 
    'DSH-SSN              X(09). Social Security Number;  alphanumeric.  Alpha-SSNs 
    '                            are also referred to as pseudo SSNs and begin with 
    '                            an alpha character.  These pseudo SSNs may be found 
    '                            on the SSN-DI-SSN-CONVERSION-FILE. 
    'DSH-DI-NO             9(02). The two character categorization of BASIS operations 
    '                            within different departments;  one generally associated 
    '                            with payroll, one associated with accounts payable, 
    '                            etc..  Since the numbers may be duplicated among 
    '                            BASIS operating areas, the DI-YR-NO is used to create 
    '                            a unique key. 
    'DSH-AUDIT-ID         X(04). Identifier automatically assigned by the system upon 
    '                            completion of a transaction entry or batch activity. 
    '                            The audit id is entered on the corresponding records 
    '                            of the audit file.  Audit-id's are assigned sequentially 
    '                            and the id with the highest value is associated with 
    '                            the latest update to the data base.  Computer operations, 
    '                            transaction entry, and posting are regimented in 
    '                            the functions each normally perform and in the sequence 
    '                            in which each is performed.  This discipline allows 
    '                            the operator to sequentially code successive transactions 
    '                            for an employee and have all actions for the employee 
    '                            function smoothly as long as the correct sequence 
    '                            is applied.  For example; if an employee is the 
    '                            target of two hire transactions with forcasted dates 
    '                            of hire, the transactions would be coded in the 
    '                            order in which they are expected to be effectivized. 
    '                            Once the transactions were entered and posted to 
    '                            the data base, the employee information would reflect 
    '                            the last change made.  Not only are the data values 
    '                            overlayed, but the audit process verifies that certain 
    '                            changes can be made to the file.  For example: A 
    '                            terminated employee (in data base status) cannot 
    '                            be demoted until rehired and still maintain data 
    '                            continuity in the file.  Therefore the last transaction 
    '                            posted to the file can be determined by locating 
    '                            the record containing the highest Audit id in this 
    '                            file.  In addition, the relationship between the 
    '                            date of the transaction and the date of entry and 
    '                            other sequencing tests are verified during the audit 
    '                            proccessing. 
    'DSH-AUDIT-DATE       X(04). Date of latest change to the data base. 
    'DSH-AUDIT-TIME       X(04). Time of latest change to the data base. 
    'DSH-YR-NO             9(02). The four-digit combination of the DI-NO and YEAR-NO 
    '                            elements.  This association is unique to most data 
    '                            sets within the entire BASIS database.  See the DI-NO. 
    '                            and YEAR-NO elements. 
    'DSH-WR-NO             x(08). A generic term depicting the employee's reference 
    '                            number.  The specific unique key is the YR-NO, PL-NO, 
    '                            WR-NO.  This value is assigned the first time an 
    '                            employee is hired and remains constant for the life 
    '                            of the employee. 
    'DSH-PAY-EFF-DATE      9(08). Payroll Effective Date. DATE element.   Optional 
    'DSH-PAY-PER-BEG       9(08). DATE Type element. Optional 
    'DSH-PAY-PER-END       9(08). DATE Type Element. Optional 
    'DSH-POSITION         X(05). Type of assignment.  You may define a position as 
    '                            the job classification code or as an item which ties 
    '                            in to a specific employee or as precise as both. 
    '                            The position number does not identify a slot to be 
    '                            filled, but rather a classification.  This field 
    '                            follows the POSITION-NO standards. 
    'DSH-JOB-CODE         X(05). Job Code. Optional 
    'DSH-JOB-CATEGORY     X(05)  Job Category 
    'DSH-JOB-FAMILY       X(05)  Job Family 
    'DSH-BU-NO            X(05). The four digit organization number associated with 
    '                            the BUD-DI-NO-DIST-DEPT number.  A value 
    '                            constructed to indicate the region of the organizational 
    '                            hierarchal structure which is being addressed.  The 
    '                            BU-NO once combined with the DI-NO becomes the identifier 
    '                            for the Budget File level of the hierarchy. 
    'DSH-LOCATION         X(05). Generic term representing a non-bu-no element that 
    '                            identifies location information pertinent to the 
    '                            specific budget and organization information required 
    '                            for a particular customer.  Used in conjunction with 
    '                            the dept.  This is usually a name or accepted/approved 
    '                            code. 
    'DSH-SAL-SCHED        X(01). Contains alphanumeric characters which depict the 
    '                            broadest part of the grading system.  K N S 5 in 
    '                            washington state =minimum clerical standards A U 
    '                            1 2. 
    'DSH-RANGE            X(04). The numeric character right-justified within the 
    '                            KNS5 grade depicting the wage scales.  The range 
    '                            values for KNS5 now go from 15 to 26.  Thus a KNS5-22 
    '                            designates a wage scale of between KNS5-04 and KNS5-30 
    '                            points.  The individual at KNS5-22 given the right 
    '                            economic forces can now grow to a disparity of 8 
    '                            above the base rate. 
    'DSH-STEP             X(02). The numeric character left-justified within the KNS5 
    '                            grade depicting the wage scales.  KNS5-22-03 designates 
    '                            the third step of the 22 pay range.  Employees are 
    '                            associated with a specific pay range designated 
    '                            by only KNS5 and 22.  All other values (greater than 
    '                            one character) are based upon an algorithm combining 
    '                            the range and the step.  No information is contained 
    '                            in this algorithm which addresses actual disparities 
    '                            deviating from the base range rates.  Eventually 
    '                            KNS5-22-03 could be paid at base KNS5-22 or the 
    '                            current PFT for KNS5-22.  While on the surface, KNS5-22 
    '                            may have some use, the majority of forces from differential 
    '                            reductions, classified reductions, and natural attrition 
    '                            acknowledge the deficiencies of such a system and 
    '                            work to alleviate the problems. 
    'DSH-NO-FTE           9(01). full time equivaleny - a reflection of the percent 
    '                            of on-going employment of an individual based upon 
    '                            hours. 
    '                            with most customers, especially those with hourly 
    '                            workers, it is wise to set the hourly rate in the 
    '                            classification table to be based on 1/1 FTE and 
    '                            produce an FTE value in the PYR-SENIORITY-FILE and 
    '                            in the PYN-EMPLOYEE-MASTER-FILE that identifies 
    '                            the fraction of a 1/1 employee.  The FTE's are used 
    '                            to determine vacation and sick leave accrual bases 
    '                            for part time non-benefit eligible employees. 
    'DSH-MO-YR            9(03). represents the number of months (times 8.7) or number 
    '                            of working days (times 174) relative to only the 
    '                            FTE represented in the NO-FTE field. 
    '                            this represents the annual total of payroll months 
    '                            -or- work days for each employee.  The information 
    '                            can reside in the input batch record or the master 
    '                            file.  The field indicates the amount of time the 
    '                            employee is expected to be paid on this payroll. 
    '                            This value is used to apportion primary earnings 
    '                            (paydays-in-period/calendar year paydays).  It will 
    '                            also be used as the denominator in daily rate computations 
    '                            (paydays-in-year/days-hours-worked). 
    'DSH-DAYSYR            9(03). 
    '                            Paydays Per Year is used to calculate accrual for 
    '                            Vacation's and Sick Leave.  In conjunction with 
    '                            Hour//Day uses this fields to calculate the normal 
    '                            'daily' rate for an employee. 
    'DSH-HR-DA            9(01)v99. Hours Per/Day is inconjunction with PaydaysPerYear 
    '                            used to calculate a normal 'daily' rate for an employee 
    '                            and Sick Leave and Vacation Accrual's. 
    'DSH-SENHOURS         9(06). Hours associated with Seniority 
    'DSH-GROSS            9(07)v99. this should be monthly gross for display 
    'DSH-NET              9(07)v99. net on annual basis.  Net always figured at termination. 
    'DSH-RATE             9(06)v99. 
    '                            this is the rate of pay per pay unit expressed in 
    '                            terms of DOLLARS-PER-HOUR,  DOLLARS-PER-DAY,  DOLLARS-PER-MONTH 
    'DSH-UNITS            9(06)v99. conditional if rate-type = points, number of hours 
    '                            if unit_type = hours,  number of days or fraction 
    '                            if unit_type = days,  etc 
    'DSH-RATE-TYPE         x(02). Recently changed 4 times from COL to CL 
    '                            in reports. 
    'DSH-UNIT-TYPE         x(02). Unit Type 
    'DSH-PAY-TYPE          x(01). identifies the payroll for quick rate type validation. 
    '                            NO-FTE will be compared to FTE of classification 
    '                            in order to determine if an employee is qualified 
    '                            to be in the selected payroll. 
    'DSH-PAY-SCHEDULE      x(02). Pay Schedule of Position 
    'DSH-MISC-FLAG        X(20). A mask which represents the accounts payable action 
    '                            fields for those customers who also want to use 
    '                            BASIS for paying the employees.  Each accounts payable 
    '                            field equates to a bit position that has meaning 
    '                            in AP.  The bits are summed together to form the 
    '                            value in the MISC-FLAG. 
    'DSH-REMARKS           X(14). N/A 
    'DSH-WRK-CAL           X(02). Work Calendar of Position. The salaried position 
    '                            on staff position file that is used for Teacher 
    '                            and Administrator Payroll processing are an effort 
    '                            to simplify the day of the month that a work period 
    '                            takes place.  Great efforts are taken to ensure 
    '                            that predictable effective dates and end of period 
    '                            dates match, therefore making it very simply to 
    '                            describe when an action is effective.  To add further 
    '                            straight-forward information, simply stating the 
    '                            payroll number and period as compared to an actual 
    '                            date is another plus.  The position file takes all 
    '                            of this into account by presetting the payroll information 
    '                            based on a PYM-PAY-CALENDAR-FILE.  The calendar file 
    '                            is the working legal calendar of activities (posting 
    '                            dates, paydays, benefit dates, accrual and withholdings 
    '                            dates, for each of ninety plus customers by establishment 
    '                            of unique identifiers and a device of using a start 
    '                            date and end date period to slice through time and 
    '                            arrive at the approprate period.  This sequence of 
    '                            converts an abstract thought into concise points, 
    '                            from hire to termination.  Begining Effecitve Date, 
    '                            Ending Effective Date and other benefit dates provide 
    '                            a reference as to how long and why an employee was 
    '                            or is entitled to a benefit.  Rates of pay along 
    '                            with salary schedules are applicable and should 
    '                            be on this file too for each occurance 
    'DSH-RFU-2             x(30). X(30)    REMARKS.  Temporary remarks used for salary 
    '                            study or identification purposes.  EX: Vacancy for Proj Ofr. 
    'DSH-RFU-3             x(1).  N/A 

    Public Tag As Object
    ''' <summary>
    ''' This is created only by New(dummy). A default-constructed value leaves ExtraData, Tag and
    ''' MiscFlag as Nothing.
    ''' </summary>
    Public ExtraData As Dictionary(Of String, Object)
    Public IsDirty As Boolean

    ''' <summary>
    ''' These shared instances are used in the code here only as arguments to Marshal.SizeOf. One
    ''' instance per layout serves every record, because the size depends only on the layout.
    ''' </summary>
    Private Shared sHPInt As New HPStruct
    Private Shared sQDBIInt As New QDBIStruct

    ''' <summary>
    ''' A Visual Basic structure cannot declare a parameterless instance constructor, so this takes
    ''' an argument whose value is never read. Only this constructor initializes Tag, ExtraData and
    ''' MiscFlag.
    ''' </summary>
    Public Sub New(ByVal dummy As String)
      Tag = New Object
      ExtraData = New Dictionary(Of String, Object)
      ' ReDim with upper bound 19 creates 20 elements, matching the <ArraySize(19)> value on
      ' MiscFlag.
      ReDim MiscFlag(19)
    End Sub

    ''' <summary>
    ''' Returns the byte width of one record for the chosen storage layout.
    ''' </summary>
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
      ' The name is trimmed and upper-cased first, so "qdbi" also selects the QDBI layout. Any
      ' other value, including Nothing, falls through to the HP layout.
      If Trim(UCase(DataFormatString)) = "QDBI" Then
        Try
          Return Marshal.SizeOf(sQDBIInt)
        Catch ex As Exception
          ' The label names QDBI so the message box and the rethrown ApplicationException show
          ' which branch failed. The original exception is not attached as InnerException.
          MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      Else
        Try
          Return Marshal.SizeOf(sHPInt)
        Catch ex As Exception
          ' This branch reports as GetSizeMPE even though it sizes the HP layout, so searches of
          ' logs for this failure must use that label.
          MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_CL_SENIORITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End If
    End Function

  End Structure
End Class
