' Converts one employee-position record held in this structure into a fixed-format string, in one
' of two layouts chosen by the format name the caller passes. When the trimmed, upper-cased name
' is QDBI, each property is converted by a QSSHPNET helper and stored in the matching field of
' sQDBIInt; any other name fills sHPInt instead. Text fields are padded to their width, or sent as
' blanks when Nothing, while numbers and dates go through numeric and date helpers. The filled
' structure's own AsString supplies the result. The two layouts hold different sets of fields, and
' any failure shows a message box and is rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase 'for QSSHPNET
Partial Public Class PERPAY

    ''' <summary>
    ''' This structure is used to hold emp position information.
    ''' File - D-EMP-POSITION
    ''' Reserve length - 504?  currently - 495
    ''' </summary>
    ''' <remarks>
    ''' maintenance log:
    ''' 11/19/2001--changed signed/unsigned flag of ABTLOCATION from signed to unsigned.
    ''' </remarks>
    Partial Public Structure D_EMP_POSITION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " properties and methods which use structure "

        ''' <summary>
        ''' AsString - returns the structure as a string.
        ''' </summary>
        ''' <returns>a string</returns>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Normalizing the argument lets callers pass "qdbi" or " QDBI " and still reach the
            ' QDBI branch. Every other value, including an empty string or a misspelt name, falls
            ' through to the HP branch. A wrong format name therefore produces the HP layout
            ' rather than an error, so callers must spell the name correctly to get QDBI output.
            Dim formatStr As String = Trim(UCase(DataFormatString))
            ' Left unassigned here on purpose. Each branch either sets it from its staging
            ' structure's AsString as its last step or throws from its Catch, so by the Return it
            ' always holds the string of the branch that ran.
            Dim data As String

            ' QDBI path: each property of this structure is converted and written into sQDBIInt,
            ' whose AsString then gives the record text. Assignments follow the order of the 72-
            ' layout comments above them. Some properties appear only here (the BenMaskX array,
            ' AbtWorkCalendar and the fields after it) and some only in the HP branch, so a new
            ' field must be added to each branch whose layout holds it.
            If formatStr = "QDBI" Then ' a change in this phase (QNEXT 2) windows files are being stored in QDBI format!
                ' The whole field-by-field conversion sits in one Try. A failure on any single
                ' field, for example indexing a DowFlag or BenMaskX array that is Nothing or too
                ' short, abandons the whole record instead of returning a partly built string.
                Try
                    ' sQDBIInt serves as the staging area for this layout. Every field it carries
                    ' that this method knows about is assigned again on each call. Only the string
                    ' it produces at the end is returned; sHPInt is not touched on this path.
                    With Me.sQDBIInt
                        'PACKAGE-RECORD-AREA.                                    
                        'D-EMP-POSITION.                                         
                        '72-D-EMP-POSITION-KEY.                                  
                        '    05  72-DI-SSN           PIC X(3).                 
                        If Not Me.DiSsn Is Nothing Then
                            ' DiSsn is padded to three characters and passed to InflateString with
                            ' width 3, the fill argument "0" and False. The HP branch writes the
                            ' same property at width 2 through VBStrToHPStr, so the two layouts
                            ' size this key field differently. PadRight only lengthens: "AB"
                            ' becomes "AB " but "ABCDE" is passed whole, and its width is left to
                            ' the helper.
                            .DiSsn = QSSHPNET.InflateString(Me.DiSsn.PadRight(3), 3, "0", False)
                        Else
                            ' The Nothing check is needed because calling PadRight on a Nothing
                            ' string would throw NullReferenceException. Instead, a missing DiSsn
                            ' is sent as three spaces with the same width and fill arguments, so
                            ' the field is still written.
                            .DiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        '    05  72-SSN            PIC 9(9).                 
                        '    05  72-SSNV REDEFINES  72-SSN.                 
                        '        06  72-SSN1        PIC 9(1).                 
                        '        06  72-SSN2        PIC 9(8).                 
                        .Ssn = QSSHPNET.VarToHPUnsignedNum(Me.Ssn, 9, 0)
                        '    05  72-DIST           PIC X(2).                 
                        '    05  72-SSN0           PIC 9(1).                 
                        '    05  72-SSNY REDEFINES  72-SSN0.                 
                        '        06  72-SSNY1       PIC 9(1).                 
                        'created by 311 for code template.  may need to be updated for proper field.
                        '    05  72-YEAR           PIC X(2).                 
                        If Not Me.Year Is Nothing Then
                            ' Year goes through the dedicated year helper rather than
                            ' VBStrToHPStr. It is padded to four characters and passed with the
                            ' pattern string "XXXX", even though the layout comment shows X(2). A
                            ' two-character value such as "24" arrives as "24  ". The HP branch
                            ' instead sends Year as plain two-character text.
                            .Year = QSSHPNET.VBStrToQDBIYear(Me.Year.PadRight(4), "XXXX")
                        Else
                            ' A missing Year is sent as four spaces with the same "XXXX" pattern,
                            ' keeping the argument the same width as in the non-Nothing case.
                            .Year = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        '    05  72-POSIT-NO       PIC 9(6).                 
                        '    05  72-POSIT-NOA REDEFINES  72-POSIT-NO.        
                        '        06  72-POSIT-NOA1    PIC 9(1).             
                        '        06  72-POSIT-NOA2    PIC 9(5).             
                        .PositNo = QSSHPNET.VarToHPUnsignedNum(Me.PositNo, 6, 0)
                        '    05  72-DI-NO           PIC X(2).                 
                        '    05  72-YR-NO           PIC X(2).                 
                        '    05  72-EMP-POSIT-KEY REDEFINES  72-YR-NO.       
                        '        06  72-POSITION-NO.                         
                        '    05  72-POSITION-NON REDEFINES  72-POSITION-NO.  
                        '    05  72-DATE-START      PIC 9(8).                 
                        .DateStart = QSSHPNET.VBDateToHPUnsignedNum(Me.DateStart)
                        '    05  72-DATE-END        PIC 9(8).                 
                        .DateEnd = QSSHPNET.VBDateToHPUnsignedNum(Me.DateEnd)
                        '    05  72-ADVANCE-DATE    PIC 9(8).                 
                        .AdvanceDate = QSSHPNET.VBDateToHPUnsignedNum(Me.AdvanceDate)
                        '    05  72-SALARY-SCHED    PIC X(2).                 
                        If Not Me.SalarySched Is Nothing Then
                            ' Text fields from here on share one pattern: pad the property on the
                            ' right with spaces to the picture width, then pass it with that same
                            ' width. SalarySched "A" reaches the helper as "A " with width 2, and
                            ' Nothing reaches it as two spaces. PadRight does not truncate, so a
                            ' longer value is passed whole with the width argument.
                            .SalarySched = QSSHPNET.VBStrToHPStr(Me.SalarySched.PadRight(2), 2)
                        Else
                            ' Every Else arm in this method mirrors its If arm with Space(n) of
                            ' the same width. A field the caller never set is therefore still
                            ' written, as blanks, rather than being skipped.
                            .SalarySched = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  72-RANGE-OR-CLASS PIC X(4).                 
                        If Not Me.RangeOrClass Is Nothing Then
                            ' Width 4 follows the X(4) picture. Because string padding is used,
                            ' "12" becomes "12  ": blanks go on the right rather than zeros on the
                            ' left, even when the content looks numeric.
                            .RangeOrClass = QSSHPNET.VBStrToHPStr(Me.RangeOrClass.PadRight(4), 4)
                        Else
                            .RangeOrClass = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        '    05  72-STEP           PIC X(2).                 
                        If Not Me.Step Is Nothing Then
                            ' Step is handled as text, not as a number, so a value of "5" is sent
                            ' as "5 " rather than "05".
                            .Step = QSSHPNET.VBStrToHPStr(Me.Step.PadRight(2), 2)
                        Else
                            .Step = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  72-ADVANCE-SCHED PIC X(2).                 
                        If Not Me.AdvanceSched Is Nothing Then
                            ' AdvanceSched, AdvanceRange and AdvanceStep repeat the widths of
                            ' SalarySched, RangeOrClass and Step: 2, 4 and 2. A change to one
                            ' set's width should be checked against the other set and against the
                            ' HP branch, which uses the same widths.
                            .AdvanceSched = QSSHPNET.VBStrToHPStr(Me.AdvanceSched.PadRight(2), 2)
                        Else
                            .AdvanceSched = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  72-ADVANCE-RANGE PIC X(4).                 
                        If Not Me.AdvanceRange Is Nothing Then
                            ' As with RangeOrClass, four characters are passed, so "7" reaches
                            ' VBStrToHPStr as "7   ".
                            .AdvanceRange = QSSHPNET.VBStrToHPStr(Me.AdvanceRange.PadRight(4), 4)
                        Else
                            .AdvanceRange = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        '    05  72-ADVANCE-STEP PIC X(2).                 
                        If Not Me.AdvanceStep Is Nothing Then
                            ' A blank AdvanceStep is sent as two spaces, exactly like a blank
                            ' Step.
                            .AdvanceStep = QSSHPNET.VBStrToHPStr(Me.AdvanceStep.PadRight(2), 2)
                        Else
                            .AdvanceStep = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  72-MONTHS-YEAR  PIC S9(2)V9(2).            
                        '    05  72-MONTHS-YEARVV REDEFINES  72-MONTHS-YEAR.
                        '        06  72-MONTHS-YEARV1  PIC X(1).            
                        .MonthsYear = QSSHPNET.VarToQDBISignedNum(Me.MonthsYear, 2, 2)
                        '    05  72-DAYS-YEAR   PIC S9(4)V9(2).            
                        '    05  72-DAYS-YEARVV REDEFINES  72-DAYS-YEAR.    
                        '        06  72-DAYS-YEARV1     PIC X(1).            
                        .DaysYear = QSSHPNET.VarToQDBISignedNum(Me.DaysYear, 4, 2)
                        '    05  72-HOURS-DAY   PIC S9(2)V9(2).            
                        '    05  72-HOURS-DAYVV REDEFINES  72-HOURS-DAY.    
                        '        06  72-HOURS-DAYV1     PIC X(1).            
                        .HoursDay = QSSHPNET.VarToQDBISignedNum(Me.HoursDay, 2, 2)
                        '    05  72-CONTRACT-TYPE   PIC X(2).                 
                        If Not Me.ContractType Is Nothing Then
                            ' ContractType resumes the text pattern. The three numbers just before
                            ' it (MonthsYear, DaysYear and HoursDay) go through VarToQDBISignedNum
                            ' in this branch, while the HP branch sends the same properties
                            ' through VarToCOMP. The same property values therefore take different
                            ' numeric forms depending on the layout.
                            .ContractType = QSSHPNET.VBStrToHPStr(Me.ContractType.PadRight(2), 2)
                        Else
                            .ContractType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  72-PRIME-POS-FLG PIC X(1).                 
                        If Not Me.PrimePosFlag Is Nothing Then
                            ' For one-character flags, PadRight(1) leaves any non-empty value
                            ' unchanged. "Y" stays "Y", an empty string becomes a single blank,
                            ' and a longer value such as "YES" reaches the helper whole with width
                            ' 1.
                            .PrimePosFlag = QSSHPNET.VBStrToHPStr(Me.PrimePosFlag.PadRight(1), 1)
                        Else
                            .PrimePosFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        '    05  72-BENEFITS-FLG PIC X(1).                 
                        If Not Me.BenefitsFlag Is Nothing Then
                            ' Same one-character pattern as PrimePosFlag; a Nothing BenefitsFlag
                            ' becomes one space.
                            .BenefitsFlag = QSSHPNET.VBStrToHPStr(Me.BenefitsFlag.PadRight(1), 1)
                        Else
                            .BenefitsFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        '    05  72-SENIORITY-FLG PIC X(02).                 
                        If Not Me.SeniorityFlag Is Nothing Then
                            ' SeniorityFlag is the only flag in this group with width 2, following
                            ' its X(02) picture, so "Y" is sent as "Y ".
                            .SeniorityFlag = QSSHPNET.VBStrToHPStr(Me.SeniorityFlag.PadRight(2), 2)
                        Else
                            .SeniorityFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  72-SCHED-EDIT-FLAG PIC X(1).                 
                        If Not Me.SchedEditFlag Is Nothing Then
                            ' SchedEditFlag returns to width 1 and follows the single-character
                            ' rules above.
                            .SchedEditFlag = QSSHPNET.VBStrToHPStr(Me.SchedEditFlag.PadRight(1), 1)
                        Else
                            .SchedEditFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        '    05  72-WORK-WEEK    PIC 9(1).                 
                        .WorkWeek = QSSHPNET.VarToHPUnsignedNum(Me.WorkWeek, 1, 0)
                        '    05  72-ALLOW-OVERRIDE-FLAG PIC X(1).                 
                        If Not Me.AllowOverrideFlag Is Nothing Then
                            ' The WorkWeek line just above passes 1 and 0 to the unsigned helper,
                            ' matching PIC 9(1). Under COBOL picture rules that field holds a
                            ' single digit, 0 through 9. AllowOverrideFlag then returns to the
                            ' one-character text pattern.
                            .AllowOverrideFlag = QSSHPNET.VBStrToHPStr(Me.AllowOverrideFlag.PadRight(1), 1)
                        Else
                            .AllowOverrideFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        '    05  72-FROZEN-PLACEMENT PIC X(1).                 
                        If Not Me.FrozenPlacement Is Nothing Then
                            ' FrozenPlacement is the last single flag before the Percent and
                            ' TotSeniorityHrs numbers. Those two are passed with 3 and 4 and with
                            ' 5 and 2, matching S9(3)V9(4) and S9(5)V9(2).
                            .FrozenPlacement = QSSHPNET.VBStrToHPStr(Me.FrozenPlacement.PadRight(1), 1)
                        Else
                            .FrozenPlacement = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        '    05  72-PERCENT      PIC S9(3)V9(4).            
                        '    05  72-PERCENTVV REDEFINES  72-PERCENT.      
                        '        06  72-PERCENTV1    PIC X(1).             
                        .Percent = QSSHPNET.VarToQDBISignedNum(Me.Percent, 3, 4)
                        '    05  72-TOT-SENIORITY-HRS PIC S9(5)V9(2).      
                        '    05  72-TOT-SENIORITY-HRSV REDEFINES  72-TOT-SENIORITY-HRS.              
                        .TotSeniorityHrs = QSSHPNET.VarToQDBISignedNum(Me.TotSeniorityHrs, 5, 2)
                        '    05  72-SHIFT-WORKED   PIC X(2).                 
                        If Not Me.ShiftWorked Is Nothing Then
                            ' ShiftWorked is two characters. In this branch the TotSeniorityHrs
                            ' line above is a single assignment, while the HP branch also writes
                            ' Word1 to Word4 at the same point.
                            .ShiftWorked = QSSHPNET.VBStrToHPStr(Me.ShiftWorked.PadRight(2), 2)
                        Else
                            .ShiftWorked = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  72-RATE-TYPE       pic x(2).
                        If Not Me.RateType Is Nothing Then
                            ' RateType, also width 2, closes the text fields before the block of
                            ' amounts. Those amounts are all sent through VarToQDBISignedNum with
                            ' the digit arguments shown on each line.
                            .RateType = QSSHPNET.VBStrToHPStr(Me.RateType.PadRight(2), 2)
                        Else
                            ' A missing RateType becomes two spaces, in the same way as
                            ' ShiftWorked.
                            .RateType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  72-PAYROLL-BASE S9(7)V9(2).            
                        '    05  72-PAYROLL-BASEV REDEFINES  72-PAYROLL-BASE.      
                        '        06  72-PAYROLL-BASEV1 PIC X(01).        
                        .PayrollBase = QSSHPNET.VarToQDBISignedNum(Me.PayrollBase, 9, 2)
                        '    05  72-ANNUAL-BASE    S9(8)V9(2) COMP-3.            
                        '    05  72-ANNUAL-BASEV REDEFINES  72-ANNUAL-BASE.      
                        '        06  72-ANNUAL-BASEV1 PIC X(05).        
                        .AnnualBase = QSSHPNET.VarToQDBISignedNum(Me.AnnualBase, 9, 2)
                        '    05  72-ADDTL-PAY      S9(7)V9(2) COMP-3.            
                        '    05  72-ADDTL-PAYV REDEFINES  72-ADDTL-PAY.      
                        '        06  72-ADDTL-PAYV1  PIC X(05).        
                        .AddtlPay = QSSHPNET.VarToQDBISignedNum(Me.AddtlPay, 9, 2)
                        '    05  72-BONUS-PCT      S9(3)V9(4) COMP-3.            
                        '    05  72-BONUS-PCTV REDEFINES  72-BONUS-PCT.      
                        '        06  72-BONUS-PCTV1  PIC X(03).        
                        .BonusPct = QSSHPNET.VarToQDBISignedNum(Me.BonusPct, 3, 4)
                        '    05  72-PER-DIEM       S9(3)V9(2) COMP-3.            
                        '    05  72-PER-DIEMV REDEFINES  72-PER-DIEM.      
                        '        06  72-PER-DIEMV1   PIC X(02).        
                        .PerDiem = QSSHPNET.VarToQDBISignedNum(Me.PerDiem, 2, 2)
                        '    05  72-BENEFIT-AMOUNT S9(5)V9(2) COMP-3.            
                        '    05  72-BENEFIT-AMOUNTV REDEFINES  72-BENEFIT-AMOUNT.      
                        '        06  72-BENEFIT-AMOUNTV1 PIC X(03).        
                        .BenefitAmount = QSSHPNET.VarToQDBISignedNum(Me.BenefitAmount, 5, 2)
                        '    05  72-DEGREE-PAY     S9(7)V9(2) COMP-3.            
                        '    05  72-DEGREE-PAYV REDEFINES  72-DEGREE-PAY.      
                        '        06  72-DEGREE-PAYV1 PIC X(05).        
                        .DegreePay = QSSHPNET.VarToQDBISignedNum(Me.DegreePay, 9, 2)
                        '    05  72-LONG-BONUS     S9(7)V9(2) COMP-3.            
                        '    05  72-LONG-BONUSV REDEFINES  72-LONG-BONUS.      
                        '        06  72-LONG-BONUSV1 PIC X(05).        
                        .LongBonus = QSSHPNET.VarToQDBISignedNum(Me.LongBonus, 9, 2)
                        '    05  72-OTHER-BONUS    S9(7)V9(2) COMP-3.            
                        '    05  72-OTHER-BONUSV REDEFINES  72-OTHER-BONUS.      
                        '        06  72-OTHER-BONUSV1 PIC X(05).        
                        .OtherBonus = QSSHPNET.VarToQDBISignedNum(Me.OtherBonus, 9, 2)
                        '    05  72-WORK-CALENDAR  PIC 9(4).            
                        '    05  72-WORK-CALENDARV REDEFINES  72-WORK-CALENDAR.
                        '        06  72-WORK-CALENDARV1 PIC X(4).      
                        .WorkCalendar = QSSHPNET.VarToHPUnsignedNum(Me.WorkCalendar, 4, 0)
                        '    05  72-COMPONENT1-DAYS S999V99.                 
                        '    05  72-COMPONENT1-DAYSV  REDEFINES                      
                        '        72-COMPONENT1-DAYS   S999V99.                      
                        .Component1Days = QSSHPNET.VarToQDBISignedNum(Me.Component1Days, 4, 2)
                        '    05  72-COMPONENT2-DAYS S999V99.                 
                        '    05  72-COMPONENT2-DAYSV  REDEFINES                      
                        '        72-COMPONENT2-DAYS   S999V99.                      
                        .Component2Days = QSSHPNET.VarToQDBISignedNum(Me.Component2Days, 4, 2)
                        '    05  72-PAY-SCHEDULE PIC X(6).                 
                        If Not Me.PaySchedule Is Nothing Then
                            ' PaySchedule is six characters wide. Just above it, WorkCalendar goes
                            ' through the unsigned helper with 4 and 0. Component1Days and
                            ' Component2Days go through the signed helper with 4 and 2, which is
                            ' the same pair the HP branch passes to VarToCOMP for them.
                            .PaySchedule = QSSHPNET.VBStrToHPStr(Me.PaySchedule.PadRight(6), 6)
                        Else
                            ' Six spaces are written for a missing PaySchedule.
                            .PaySchedule = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If

                        '    05  72-LONG-RULE PIC X(1).                 
                        If Not Me.LongRule Is Nothing Then
                            ' LongRule is a single character. Nothing becomes one blank, and "L"
                            ' is passed unchanged.
                            .LongRule = QSSHPNET.VBStrToHPStr(Me.LongRule.PadRight(1), 1)
                        Else
                            .LongRule = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        '    05  72-DAYS-VALID-FLAG PIC X(1).                 
                        If Not Me.DaysValidFlag Is Nothing Then
                            ' DaysValidFlag is a single character. The Days value after it is
                            ' passed with 4 and 2, like the two Component days fields.
                            .DaysValidFlag = QSSHPNET.VBStrToHPStr(Me.DaysValidFlag.PadRight(1), 1)
                        Else
                            ' The blank case matches LongRule. The PercentBonus, PerDiemBonus and
                            ' projected amounts that follow are each passed with 9 and 2.
                            .DaysValidFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        '    05  72-DAYS        S999V99.
                        '    05  72-DAYSV REDEFINES  72-DAYS S999V99. 
                        .Days = QSSHPNET.VarToQDBISignedNum(Me.Days, 4, 2)

                        '    05  72-PERCENT-BONUS S9(7)V9(2) COMP-3.            
                        '    05  72-PERCENT-BONUSV REDEFINES  72-PERCENT-BONUS.      
                        '        06  72-PERCENT-BONUSV1 PIC X(5). 
                        .PercentBonus = QSSHPNET.VarToQDBISignedNum(Me.PercentBonus, 9, 2)

                        '    05  72-PER-DIEM-BONUS S9(7)V9(2) COMP-3.            
                        '    05  72-PER-DIEM-BONUSV REDEFINES  72-PER-DIEM-BONUS.      
                        '        06  72-PER-DIEM-BONUSV1 PIC X(5). 
                        .PerDiemBonus = QSSHPNET.VarToQDBISignedNum(Me.PerDiemBonus, 9, 2)

                        '    05  72-EFF-DATE         PIC 9(08).                 
                        .EffDate = QSSHPNET.VBDateToHPUnsignedNum(Me.EffDate)

                        '    05  72-UPLOAD-PAY-DATE         PIC 9(08).                 
                        .UploadPayDate = QSSHPNET.VBDateToHPUnsignedNum(Me.UploadPayDate)

                        '    05  72-PROJ-ANN-BASE S9(7)V9(2) COMP-3.            
                        '    05  72-PROJ-ANN-BASE REDEFINES  72-PROJ-ANN-BASE.         
                        '        06  72-PROJ-ANN-BASEV1 PIC X(5). 
                        .ProjAnnBase = QSSHPNET.VarToQDBISignedNum(Me.ProjAnnBase, 9, 2)

                        '    05  72-PROJ-ADDITIONAL S9(7)V9(2) COMP-3.            
                        '    05  72-PROJ-ADDITIONAL REDEFINES  72-PROJ-ADDITIONAL.         
                        '        06  72-PROJ-ADDITIONALV1 PIC X(5). 
                        .ProjAdditional = QSSHPNET.VarToQDBISignedNum(Me.ProjAdditional, 9, 2)

                        '    05  72-PROJ-PERCENT S9(7)V9(2) COMP-3.            
                        '    05  72-PROJ-PERCENT REDEFINES  72-PROJ-PERCENT.         
                        '        06  72-PROJ-PERCENTV1 PIC X(5). 
                        .ProjPercent = QSSHPNET.VarToQDBISignedNum(Me.ProjPercent, 9, 2)

                        '    05  72-PROJ-PER-DIEM S9(7)V9(2) COMP-3.            
                        '    05  72-PROJ-PER-DIEM REDEFINES  72-PROJ-PER-DIEM.         
                        '       06  72-PROJ-PER-DIEMV1 PIC X(5). 
                        .ProjPerDiem = QSSHPNET.VarToQDBISignedNum(Me.ProjPerDiem, 9, 2)

                        '    05  72-PROJ-DEGREE     S9(7)V9(2) COMP-3.            
                        '    05  72-PROJ-DEGREE REDEFINES  72-PROJ-DEGREE.         
                        '        06  72-PROJ-DEGREEV1 PIC X(5). 
                        .ProjDegree = QSSHPNET.VarToQDBISignedNum(Me.ProjDegree, 9, 2)

                        '    05  72-PROJ-LONGEVITY S9(7)V9(2) COMP-3.            
                        '    05  72-PROJ-LONGEVITY REDEFINES  72-PROJ-LONGEVITY.         
                        '        06  72-PROJ-LONGEVITYV1 PIC X(5). 
                        .ProjLongevity = QSSHPNET.VarToQDBISignedNum(Me.ProjLongevity, 9, 2)

                        '    05  72-PROJ-OTHER S9(7)V9(2) COMP-3.            
                        '    05  72-PROJ-OTHER REDEFINES  72-PROJ-OTHER.         
                        '        06  72-PROJ-OTHERV1 PIC X(5). 
                        .ProjOther = QSSHPNET.VarToQDBISignedNum(Me.ProjOther, 9, 2)

                        '    05  72-BENEFIT-AUDIT.                 
                        '        06  72-P-PAF-AUDIT-DATE PIC 9(8).  
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate)
                        '        06  72-P-PAF-AUDIT-TIME PIC 9(8).  
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8, 0)
                        '        06  72-AUDIT-ID         PIC X(8).  
                        If Not Me.AuditId Is Nothing Then
                            ' AuditId is eight characters in this layout but four in the HP
                            ' branch. For example, "OPER1" is sent here as "OPER1   " with width
                            ' 8, while the HP branch passes "OPER1" with width 4. Code that reads
                            ' the id back must expect the width of the layout it was written in.
                            .AuditId = QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(8), 8)
                        Else
                            ' A missing AuditId is eight blanks. The AuditDate and AuditTime
                            ' values above it are converted whether or not the id is set.
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        '    05  72-SEQ-NO        PIC 9(4).                 
                        .SeqNo = QSSHPNET.VarToHPUnsignedNum(Me.SeqNo, 4, 0)

                        '    05  72-CONTRACT-NO         PIC 99.                 
                        .ContractNo = QSSHPNET.VarToHPUnsignedNum(Me.ContractNo, 2, 0)

                        '    05  72-ABT-LOCATION         PIC 9999.                 
                        .AbtLocation = QSSHPNET.VarToHPUnsignedNum(Me.AbtLocation, 4, 0)

                        '    05  72-JH-PAF-COMMENT         PIC X(30).                 
                        If Not Me.JhPafComment Is Nothing Then
                            ' JhPafComment is the widest text field at 30 characters. "OK" becomes
                            ' "OK" followed by 28 spaces. A comment longer than 30 is passed whole
                            ' with width 30, so how the extra characters are handled depends on
                            ' VBStrToHPStr.
                            .JhPafComment = QSSHPNET.VBStrToHPStr(Me.JhPafComment.PadRight(30), 30)
                        Else
                            ' Thirty spaces are written when there is no comment.
                            .JhPafComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        '    05  72-DOW-FLAGS         occurs 7 times.
                        '      06  72-DOW-FLG      pic x(1).
                        If Not Me.DowFlag(0) Is Nothing Then
                            ' The seven DowFlag entries are read at indices 0 to 6 and written to
                            ' DowFlag_1 through DowFlag_7, so each target's suffix is the index
                            ' plus one. DowFlag must be an allocated array with at least seven
                            ' elements. A Nothing array or a shorter one throws here, and the
                            ' Catch turns that into a message box and an ApplicationException.
                            .DowFlag_1 = QSSHPNET.VBStrToHPStr(Me.DowFlag(0).PadRight(1), 1)
                        Else
                            .DowFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Each element has its own Nothing check. A partly filled array therefore
                        ' still gives blanks for the entries that were never set, instead of
                        ' failing.
                        If Not Me.DowFlag(1) Is Nothing Then
                            ' Index 1 feeds DowFlag_2. The element keeps the same one-character
                            ' padding rule as the other flags.
                            .DowFlag_2 = QSSHPNET.VBStrToHPStr(Me.DowFlag(1).PadRight(1), 1)
                        Else
                            .DowFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.DowFlag(2) Is Nothing Then
                            ' Index 2 goes to DowFlag_3 using the same pad-or-blank logic.
                            .DowFlag_3 = QSSHPNET.VBStrToHPStr(Me.DowFlag(2).PadRight(1), 1)
                        Else
                            .DowFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.DowFlag(3) Is Nothing Then
                            ' Index 3 goes to DowFlag_4.
                            .DowFlag_4 = QSSHPNET.VBStrToHPStr(Me.DowFlag(3).PadRight(1), 1)
                        Else
                            .DowFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.DowFlag(4) Is Nothing Then
                            ' Index 4 goes to DowFlag_5.
                            .DowFlag_5 = QSSHPNET.VBStrToHPStr(Me.DowFlag(4).PadRight(1), 1)
                        Else
                            .DowFlag_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.DowFlag(5) Is Nothing Then
                            ' Index 5 goes to DowFlag_6.
                            .DowFlag_6 = QSSHPNET.VBStrToHPStr(Me.DowFlag(5).PadRight(1), 1)
                        Else
                            .DowFlag_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.DowFlag(6) Is Nothing Then
                            ' Index 6 is the last of the seven. No loop is used, so changing the
                            ' OCCURS 7 count means adding or removing these blocks by hand, in
                            ' this branch and in the HP branch.
                            .DowFlag_7 = QSSHPNET.VBStrToHPStr(Me.DowFlag(6).PadRight(1), 1)
                        Else
                            .DowFlag_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        '    05  72-PP83-AREA-VALID   pic x(1).
                        If Not Me.Pp83AreaValid Is Nothing Then
                            ' Pp83AreaValid is one character. It is written between the day flags
                            ' and the daily hours, following the order of the layout comments.
                            .Pp83AreaValid = QSSHPNET.VBStrToHPStr(Me.Pp83AreaValid.PadRight(1), 1)
                        Else
                            .Pp83AreaValid = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        '    05  72-DOW-HRS-DAY           occurs 7 times
                        '                                PIC 9(2)V9(2).
                        '    05  72-DOW-HRS-DAYV  REDEFINES 72-DOW-HRS-DAY.
                        '    06  72-DOW-HRS-DAY1     PIC X(01).
                        .DowHrsDay_1 = QSSHPNET.VarToQDBISignedNum(Me.DowHrsDay(0), 2, 2)
                        ' DowHrsDay entries 0 to 6 go to DowHrsDay_1 through DowHrsDay_7, each
                        ' with 2 and 2, matching the 9(2)V9(2) picture. By COBOL picture rules
                        ' that holds 0.00 to 99.99, so 7.5 hours is the digits 0750 with an
                        ' implied decimal point. This branch uses the signed QDBI helper, while
                        ' the HP branch uses VarToHPUnsignedNum for the same entries.
                        .DowHrsDay_2 = QSSHPNET.VarToQDBISignedNum(Me.DowHrsDay(1), 2, 2)
                        ' Unlike DowFlag, the hour elements get no Nothing check. Each element is
                        ' passed directly to the helper, and the array itself must hold at least
                        ' seven elements.
                        .DowHrsDay_3 = QSSHPNET.VarToQDBISignedNum(Me.DowHrsDay(2), 2, 2)
                        .DowHrsDay_4 = QSSHPNET.VarToQDBISignedNum(Me.DowHrsDay(3), 2, 2)
                        ' Index 4 goes to the fifth target; the index-plus-one naming is the same
                        ' as for the flags.
                        .DowHrsDay_5 = QSSHPNET.VarToQDBISignedNum(Me.DowHrsDay(4), 2, 2)
                        .DowHrsDay_6 = QSSHPNET.VarToQDBISignedNum(Me.DowHrsDay(5), 2, 2)
                        ' Index 6 finishes the seven-day set. Nothing is written for indices past
                        ' 6, even if the array is longer.
                        .DowHrsDay_7 = QSSHPNET.VarToQDBISignedNum(Me.DowHrsDay(6), 2, 2)

                        '    05  72-JH-PAF-ACTION.                                  
                        '        06  72-JH-PAF-ACTION-BYTE-1    PIC X(1).
                        '        06  72-JH-PAF-ACTION-BYTE-2-4  PIC X(3).
                        If Not Me.JhPafAction Is Nothing Then
                            ' The layout splits this field into a one-byte part and a three-byte
                            ' part, but the code writes it as one four-character string covering
                            ' both. A value such as "ABCD" fills both parts, and "A" is sent as "A
                            ' ".
                            .JhPafAction = QSSHPNET.VBStrToHPStr(Me.JhPafAction.PadRight(4), 4)
                        Else
                            ' A missing JhPafAction is four blanks. JhPafDate and OverlapDays,
                            ' which follow, are converted independently of it.
                            .JhPafAction = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        '    05  72-JH-PAF-DATE                PIC 9(8).
                        .JhPafDate = QSSHPNET.VBDateToHPUnsignedNum(Me.JhPafDate)

                        '    05  72-OVERLAP-DAYS              PIC 9(2).
                        .OverlapDays = QSSHPNET.VarToHPUnsignedNum(Me.OverlapDays, 2, 0)

                        '    05  72-BEN-MASK-XI.
                        '        07  72-BEN-MASK-X   PIC X(01) OCCURS 64 TIMES.
                        If Not Me.BenMaskX(0) Is Nothing Then
                            ' BenMaskX exists only in this layout. Its 64 one-character entries,
                            ' indices 0 to 63, go to BenMaskX_1 through BenMaskX_64. The array
                            ' must have at least 64 elements or the indexing throws into the
                            ' Catch. The HP branch never reads it.
                            .BenMaskX_1 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(0).PadRight(1), 1)
                        Else
                            ' As with DowFlag, each missing entry is written as one blank, so a
                            ' sparse mask array still produces every position.
                            .BenMaskX_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(1) Is Nothing Then
                            .BenMaskX_2 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(1).PadRight(1), 1)
                        Else
                            .BenMaskX_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(2) Is Nothing Then
                            .BenMaskX_3 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(2).PadRight(1), 1)
                        Else
                            .BenMaskX_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(3) Is Nothing Then
                            .BenMaskX_4 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(3).PadRight(1), 1)
                        Else
                            .BenMaskX_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(4) Is Nothing Then
                            .BenMaskX_5 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(4).PadRight(1), 1)
                        Else
                            .BenMaskX_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(5) Is Nothing Then
                            .BenMaskX_6 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(5).PadRight(1), 1)
                        Else
                            .BenMaskX_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(6) Is Nothing Then
                            .BenMaskX_7 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(6).PadRight(1), 1)
                        Else
                            .BenMaskX_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(7) Is Nothing Then
                            .BenMaskX_8 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(7).PadRight(1), 1)
                        Else
                            .BenMaskX_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(8) Is Nothing Then
                            .BenMaskX_9 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(8).PadRight(1), 1)
                        Else
                            .BenMaskX_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' The target suffix is always the source index plus one; index 9 maps to
                        ' BenMaskX_10. Keep this mapping if an entry is edited, or a mask value
                        ' will shift to the wrong position.
                        If Not Me.BenMaskX(9) Is Nothing Then
                            .BenMaskX_10 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(9).PadRight(1), 1)
                        Else
                            .BenMaskX_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(10) Is Nothing Then
                            .BenMaskX_11 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(10).PadRight(1), 1)
                        Else
                            .BenMaskX_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(11) Is Nothing Then
                            .BenMaskX_12 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(11).PadRight(1), 1)
                        Else
                            .BenMaskX_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(12) Is Nothing Then
                            .BenMaskX_13 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(12).PadRight(1), 1)
                        Else
                            .BenMaskX_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(13) Is Nothing Then
                            .BenMaskX_14 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(13).PadRight(1), 1)
                        Else
                            .BenMaskX_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(14) Is Nothing Then
                            .BenMaskX_15 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(14).PadRight(1), 1)
                        Else
                            .BenMaskX_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(15) Is Nothing Then
                            .BenMaskX_16 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(15).PadRight(1), 1)
                        Else
                            .BenMaskX_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(16) Is Nothing Then
                            .BenMaskX_17 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(16).PadRight(1), 1)
                        Else
                            .BenMaskX_17 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(17) Is Nothing Then
                            .BenMaskX_18 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(17).PadRight(1), 1)
                        Else
                            .BenMaskX_18 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(18) Is Nothing Then
                            .BenMaskX_19 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(18).PadRight(1), 1)
                        Else
                            .BenMaskX_19 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Index 19 maps to BenMaskX_20; the pad-or-blank rule is the same as for
                        ' every other mask entry.
                        If Not Me.BenMaskX(19) Is Nothing Then
                            .BenMaskX_20 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(19).PadRight(1), 1)
                        Else
                            .BenMaskX_20 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(20) Is Nothing Then
                            .BenMaskX_21 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(20).PadRight(1), 1)
                        Else
                            .BenMaskX_21 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(21) Is Nothing Then
                            .BenMaskX_22 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(21).PadRight(1), 1)
                        Else
                            .BenMaskX_22 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(22) Is Nothing Then
                            .BenMaskX_23 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(22).PadRight(1), 1)
                        Else
                            .BenMaskX_23 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(23) Is Nothing Then
                            .BenMaskX_24 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(23).PadRight(1), 1)
                        Else
                            .BenMaskX_24 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(24) Is Nothing Then
                            .BenMaskX_25 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(24).PadRight(1), 1)
                        Else
                            .BenMaskX_25 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(25) Is Nothing Then
                            .BenMaskX_26 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(25).PadRight(1), 1)
                        Else
                            .BenMaskX_26 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(26) Is Nothing Then
                            .BenMaskX_27 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(26).PadRight(1), 1)
                        Else
                            .BenMaskX_27 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(27) Is Nothing Then
                            .BenMaskX_28 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(27).PadRight(1), 1)
                        Else
                            .BenMaskX_28 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(28) Is Nothing Then
                            .BenMaskX_29 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(28).PadRight(1), 1)
                        Else
                            .BenMaskX_29 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(29) Is Nothing Then
                            .BenMaskX_30 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(29).PadRight(1), 1)
                        Else
                            .BenMaskX_30 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(30) Is Nothing Then
                            .BenMaskX_31 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(30).PadRight(1), 1)
                        Else
                            .BenMaskX_31 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Index 31 maps to BenMaskX_32, the midpoint of the 64 entries.
                        If Not Me.BenMaskX(31) Is Nothing Then
                            .BenMaskX_32 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(31).PadRight(1), 1)
                        Else
                            .BenMaskX_32 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(32) Is Nothing Then
                            .BenMaskX_33 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(32).PadRight(1), 1)
                        Else
                            .BenMaskX_33 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(33) Is Nothing Then
                            .BenMaskX_34 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(33).PadRight(1), 1)
                        Else
                            .BenMaskX_34 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(34) Is Nothing Then
                            .BenMaskX_35 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(34).PadRight(1), 1)
                        Else
                            .BenMaskX_35 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(35) Is Nothing Then
                            .BenMaskX_36 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(35).PadRight(1), 1)
                        Else
                            .BenMaskX_36 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(36) Is Nothing Then
                            .BenMaskX_37 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(36).PadRight(1), 1)
                        Else
                            .BenMaskX_37 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(37) Is Nothing Then
                            .BenMaskX_38 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(37).PadRight(1), 1)
                        Else
                            .BenMaskX_38 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(38) Is Nothing Then
                            .BenMaskX_39 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(38).PadRight(1), 1)
                        Else
                            .BenMaskX_39 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(39) Is Nothing Then
                            .BenMaskX_40 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(39).PadRight(1), 1)
                        Else
                            .BenMaskX_40 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(40) Is Nothing Then
                            .BenMaskX_41 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(40).PadRight(1), 1)
                        Else
                            .BenMaskX_41 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Index 41 maps to BenMaskX_42.
                        If Not Me.BenMaskX(41) Is Nothing Then
                            .BenMaskX_42 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(41).PadRight(1), 1)
                        Else
                            .BenMaskX_42 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(42) Is Nothing Then
                            .BenMaskX_43 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(42).PadRight(1), 1)
                        Else
                            .BenMaskX_43 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(43) Is Nothing Then
                            .BenMaskX_44 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(43).PadRight(1), 1)
                        Else
                            .BenMaskX_44 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(44) Is Nothing Then
                            .BenMaskX_45 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(44).PadRight(1), 1)
                        Else
                            .BenMaskX_45 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(45) Is Nothing Then
                            .BenMaskX_46 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(45).PadRight(1), 1)
                        Else
                            .BenMaskX_46 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(46) Is Nothing Then
                            .BenMaskX_47 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(46).PadRight(1), 1)
                        Else
                            .BenMaskX_47 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(47) Is Nothing Then
                            .BenMaskX_48 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(47).PadRight(1), 1)
                        Else
                            .BenMaskX_48 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(48) Is Nothing Then
                            .BenMaskX_49 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(48).PadRight(1), 1)
                        Else
                            .BenMaskX_49 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(49) Is Nothing Then
                            .BenMaskX_50 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(49).PadRight(1), 1)
                        Else
                            .BenMaskX_50 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(50) Is Nothing Then
                            .BenMaskX_51 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(50).PadRight(1), 1)
                        Else
                            .BenMaskX_51 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Index 51 maps to BenMaskX_52.
                        If Not Me.BenMaskX(51) Is Nothing Then
                            .BenMaskX_52 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(51).PadRight(1), 1)
                        Else
                            .BenMaskX_52 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(52) Is Nothing Then
                            .BenMaskX_53 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(52).PadRight(1), 1)
                        Else
                            .BenMaskX_53 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(53) Is Nothing Then
                            .BenMaskX_54 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(53).PadRight(1), 1)
                        Else
                            .BenMaskX_54 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(54) Is Nothing Then
                            .BenMaskX_55 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(54).PadRight(1), 1)
                        Else
                            .BenMaskX_55 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(55) Is Nothing Then
                            .BenMaskX_56 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(55).PadRight(1), 1)
                        Else
                            .BenMaskX_56 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(56) Is Nothing Then
                            .BenMaskX_57 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(56).PadRight(1), 1)
                        Else
                            .BenMaskX_57 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(57) Is Nothing Then
                            .BenMaskX_58 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(57).PadRight(1), 1)
                        Else
                            .BenMaskX_58 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(58) Is Nothing Then
                            .BenMaskX_59 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(58).PadRight(1), 1)
                        Else
                            .BenMaskX_59 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(59) Is Nothing Then
                            .BenMaskX_60 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(59).PadRight(1), 1)
                        Else
                            .BenMaskX_60 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(60) Is Nothing Then
                            .BenMaskX_61 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(60).PadRight(1), 1)
                        Else
                            .BenMaskX_61 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Index 61 maps to BenMaskX_62.
                        If Not Me.BenMaskX(61) Is Nothing Then
                            .BenMaskX_62 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(61).PadRight(1), 1)
                        Else
                            .BenMaskX_62 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.BenMaskX(62) Is Nothing Then
                            .BenMaskX_63 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(62).PadRight(1), 1)
                        Else
                            .BenMaskX_63 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Index 63 is the last entry read. A BenMaskX array longer than 64 has its
                        ' extra elements ignored.
                        If Not Me.BenMaskX(63) Is Nothing Then
                            .BenMaskX_64 = QSSHPNET.VBStrToHPStr(Me.BenMaskX(63).PadRight(1), 1)
                        Else
                            .BenMaskX_64 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        '    05  72-ABT-WORK-CALENDAR       PIC 9(4).
                        .AbtWorkCalendar = QSSHPNET.VarToHPUnsignedNum(Me.AbtWorkCalendar, 4, 0)

                        'created by 311 for code template.  may need to be updated for proper field.
                        '    05  72-WorkCalendarFlag                    PIC X(1).
                        If Not Me.WorkCalendarFlag Is Nothing Then
                            ' WorkCalendarFlag is one character. AbtWorkCalendar, just above it,
                            ' is four unsigned digits passed with 4 and 0. AbtWorkCalendar and the
                            ' fields from here through PayrollEndUpdDate appear only in this
                            ' layout.
                            .WorkCalendarFlag = QSSHPNET.VBStrToHPStr(Me.WorkCalendarFlag.PadRight(1), 1)
                        Else
                            .WorkCalendarFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        'created by 311 for code template.
                        '    05  72-AbtWorkCalendarFlag                    PIC X(1).
                        If Not Me.AbtWorkCalendarFlag Is Nothing Then
                            ' AbtWorkCalendarFlag follows the same one-character pattern as
                            ' WorkCalendarFlag.
                            .AbtWorkCalendarFlag = QSSHPNET.VBStrToHPStr(Me.AbtWorkCalendarFlag.PadRight(1), 1)
                        Else
                            .AbtWorkCalendarFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' these might not be hp packed.
                        '    05  72-PAYROLL-END                        PIC X(2).
                        If Not Me.PayrollEnd Is Nothing Then
                            ' PayrollEnd is two characters of text. It is followed by
                            ' PayrollEndUpdDate, which is converted by the same date helper used
                            ' for the other PIC 9(8) dates in this branch.
                            .PayrollEnd = QSSHPNET.VBStrToHPStr(Me.PayrollEnd.PadRight(2), 2)
                        Else
                            ' Two blanks are written when PayrollEnd is Nothing.
                            .PayrollEnd = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  72-PAYROLL-END-UPD-DATE                PIC 9(8).
                        .PayrollEndUpdDate = QSSHPNET.VBDateToHPUnsignedNum(Me.PayrollEndUpdDate)

                        ' This must remain after every assignment. The string is taken from
                        ' sQDBIInt as it stands at this point, so a field assigned below this line
                        ' would not reach the result of this call.
                        data = .AsString
                    End With

                Catch ex As System.Exception
                    ' The error text and stack trace are shown in a message box before rethrowing.
                    ' Execution waits at this point until the box is closed.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The rethrown ApplicationException carries text only. The original message
                    ' and stack trace are joined into its message, and no inner exception is set,
                    ' so callers see one flat string. The wording is the same in both branches, so
                    ' the message does not say which layout failed.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else ' assume HP format.
                ' HP path, taken for every format name other than QDBI. The shared properties,
                ' plus several that only this layout has (Ssn0, Dist, Ssn10, Ssn1, DiNo, YrNo,
                ' PositionNo and Word1 to Word4), are written into sHPInt. Text follows the same
                ' pad-or-blank pattern, but numbers mostly go through VarToCOMP or VarToCOMP3, and
                ' dates through VBDateToCOMP.
                Try
                    ' sHPInt is a separate staging structure from sQDBIInt. Filling it leaves
                    ' sQDBIInt as it was, so each call rebuilds only the layout it returns.
                    With Me.sHPInt
                        '    05  D-DI-SSN          PIC X(2).                      
                        If Not Me.DiSsn Is Nothing Then
                            ' In this layout DiSsn is two characters through VBStrToHPStr, not
                            ' three through InflateString as in the QDBI branch; "AB" is sent
                            ' unchanged.
                            .DiSsn = QSSHPNET.VBStrToHPStr(Me.DiSsn.PadRight(2), 2)
                        Else
                            ' A missing DiSsn is two spaces here.
                            .DiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        '    05  D-SSN0           PIC 9.                         
                        .Ssn0 = QSSHPNET.VarToHPUnsignedNum(Me.Ssn0, 1, 0)
                        '    05  D-SSN             PIC 9(9).                      
                        .Ssn = QSSHPNET.VarToHPUnsignedNum(Me.Ssn, 9, 0)
                        '    05  D-DIST           PIC X.                         
                        If Not Me.Dist Is Nothing Then
                            ' Dist appears only in this branch. It is padded and passed at width
                            ' 2, so "5" becomes "5 ".
                            .Dist = QSSHPNET.VBStrToHPStr(Me.Dist.PadRight(2), 2)
                        Else
                            ' Two blanks are written when Dist is Nothing.
                            .Dist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        '    05  D-SSN10          PIC 9.                         
                        .Ssn10 = QSSHPNET.VarToHPUnsignedNum(Me.Ssn10, 1, 0)
                        '    05  D-SSN1           PIC 9(9).                      
                        .Ssn1 = QSSHPNET.VarToHPUnsignedNum(Me.Ssn1, 9, 0)
                        '    05  D-YEAR           PIC X(2).                      
                        If Not Me.Year Is Nothing Then
                            ' Year is plain two-character text here, with no year helper or "XXXX"
                            ' pattern. "24" stays "24", and "2024" is passed whole with width 2.
                            .Year = QSSHPNET.VBStrToHPStr(Me.Year.PadRight(2), 2)
                        Else
                            ' A missing Year is two spaces, not the four used in the QDBI branch.
                            .Year = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  D-POSIT-NO       PIC 9(6).                      
                        .PositNo = QSSHPNET.VarToHPUnsignedNum(Me.PositNo, 6, 0)
                        '    05  D-DI-NO           PIC X(2).                      
                        If Not Me.DiNo Is Nothing Then
                            ' DiNo is written only in this layout. The QDBI branch has a comment
                            ' line for it but no assignment.
                            .DiNo = QSSHPNET.VBStrToHPStr(Me.DiNo.PadRight(2), 2)
                        Else
                            .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  D-YR-NO           PIC X(2).                      
                        If Not Me.YrNo Is Nothing Then
                            ' YrNo is likewise written only here. The PositionNo line after it
                            ' sends six unsigned digits, separately from PositNo.
                            .YrNo = QSSHPNET.VBStrToHPStr(Me.YrNo.PadRight(2), 2)
                        Else
                            ' Two blanks are written for a missing YrNo.
                            .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  D-POSITION-NO.                                  
                        '    05  D-POSITION-NON REDEFINES 
                        .PositionNo = QSSHPNET.VarToHPUnsignedNum(Me.PositionNo, 6, 0)
                        '    05  D-DATE-START    COMP-3.                           
                        .DateStart = QSSHPNET.VBDateToCOMP(Me.DateStart)
                        '    05  D-DATE-END      COMP-3.                           
                        .DateEnd = QSSHPNET.VBDateToCOMP(Me.DateEnd)
                        '    05  D-ADVANCE-DATE  COMP-3.                           
                        .AdvanceDate = QSSHPNET.VBDateToCOMP(Me.AdvanceDate)
                        '    05  D-SALARY-SCHED  PIC X(2).                      
                        If Not Me.SalarySched Is Nothing Then
                            ' The three dates above go through VBDateToCOMP here, while the QDBI
                            ' branch sends them through VBDateToHPUnsignedNum. SalarySched is then
                            ' written with the same width 2 as in the QDBI branch.
                            .SalarySched = QSSHPNET.VBStrToHPStr(Me.SalarySched.PadRight(2), 2)
                        Else
                            .SalarySched = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  D-RANGE-OR-CLASS PIC X(4).                    
                        If Not Me.RangeOrClass Is Nothing Then
                            ' RangeOrClass keeps width 4 in both layouts, so "12" becomes "12  "
                            ' either way.
                            .RangeOrClass = QSSHPNET.VBStrToHPStr(Me.RangeOrClass.PadRight(4), 4)
                        Else
                            .RangeOrClass = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        '    05  D-STEP           PIC X(2).                      
                        If Not Me.Step Is Nothing Then
                            .Step = QSSHPNET.VBStrToHPStr(Me.Step.PadRight(2), 2)
                        Else
                            .Step = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  D-ADVANCE-SCHED PIC X(2).                      
                        If Not Me.AdvanceSched Is Nothing Then
                            .AdvanceSched = QSSHPNET.VBStrToHPStr(Me.AdvanceSched.PadRight(2), 2)
                        Else
                            .AdvanceSched = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  D-ADVANCE-RANGE PIC X(4).                      
                        If Not Me.AdvanceRange Is Nothing Then
                            ' AdvanceRange is four characters, the same as RangeOrClass.
                            .AdvanceRange = QSSHPNET.VBStrToHPStr(Me.AdvanceRange.PadRight(4), 4)
                        Else
                            .AdvanceRange = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        '    05  D-ADVANCE-STEP PIC X(2).                      
                        If Not Me.AdvanceStep Is Nothing Then
                            .AdvanceStep = QSSHPNET.VBStrToHPStr(Me.AdvanceStep.PadRight(2), 2)
                        Else
                            .AdvanceStep = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  D-MONTHS-YEAR  PIC S9(2)V9(2) COMP-3.         
                        .MonthsYear = QSSHPNET.VarToCOMP(Me.MonthsYear, 2, 2)
                        '    05  D-DAYS-YEAR   PIC S9(4)V9(2) COMP-3.          
                        .DaysYear = QSSHPNET.VarToCOMP(Me.DaysYear, 4, 2)
                        '    05  D-HOURS-DAY   PIC S9(2)V9(2) COMP-3.          
                        .HoursDay = QSSHPNET.VarToCOMP(Me.HoursDay, 2, 2)
                        '    05  D-CONTRACT-TYPE   PIC X(2).                     
                        If Not Me.ContractType Is Nothing Then
                            ' ContractType follows the three VarToCOMP calls for MonthsYear,
                            ' DaysYear and HoursDay, each passed the same digit pair as in the
                            ' QDBI branch.
                            .ContractType = QSSHPNET.VBStrToHPStr(Me.ContractType.PadRight(2), 2)
                        Else
                            .ContractType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  D-PRIME-POS-FLG PIC X(1).                     
                        If Not Me.PrimePosFlag Is Nothing Then
                            ' The one-character flags behave as in the QDBI branch: "YES" is
                            ' passed whole with width 1, and Nothing becomes one blank.
                            .PrimePosFlag = QSSHPNET.VBStrToHPStr(Me.PrimePosFlag.PadRight(1), 1)
                        Else
                            .PrimePosFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        '    05  D-BENEFITS-FLG PIC X(1).                     
                        If Not Me.BenefitsFlag Is Nothing Then
                            .BenefitsFlag = QSSHPNET.VBStrToHPStr(Me.BenefitsFlag.PadRight(1), 1)
                        Else
                            .BenefitsFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        '    05  D-SENIORITY-FLG PIC X(02).                     
                        If Not Me.SeniorityFlag Is Nothing Then
                            ' SeniorityFlag is again two characters wide.
                            .SeniorityFlag = QSSHPNET.VBStrToHPStr(Me.SeniorityFlag.PadRight(2), 2)
                        Else
                            .SeniorityFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  D-SCHED-EDIT-FLAG PIC X(1).                     
                        If Not Me.SchedEditFlag Is Nothing Then
                            .SchedEditFlag = QSSHPNET.VBStrToHPStr(Me.SchedEditFlag.PadRight(1), 1)
                        Else
                            .SchedEditFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        '    05  D-WORK-WEEK    PIC 9(1).                          
                        .WorkWeek = QSSHPNET.VarToHPUnsignedNum(Me.WorkWeek, 1, 0)
                        '    05  D-ALLOW-OVERRIDE-FLAG PIC X(1).                 
                        If Not Me.AllowOverrideFlag Is Nothing Then
                            ' AllowOverrideFlag comes after WorkWeek, which is one unsigned digit
                            ' (1 and 0) in both layouts.
                            .AllowOverrideFlag = QSSHPNET.VBStrToHPStr(Me.AllowOverrideFlag.PadRight(1), 1)
                        Else
                            .AllowOverrideFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        '    05  D-FROZEN-PLACEMENT PIC X(1).                  
                        If Not Me.FrozenPlacement Is Nothing Then
                            ' FrozenPlacement is one character. Percent, after it, uses VarToCOMP3
                            ' with 3 and 4 here, where the QDBI branch uses the signed QDBI
                            ' helper.
                            .FrozenPlacement = QSSHPNET.VBStrToHPStr(Me.FrozenPlacement.PadRight(1), 1)
                        Else
                            .FrozenPlacement = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        '    05  D-PERCENT      PIC S9(3)V9(4) COMP-3.          
                        .Percent = QSSHPNET.VarToCOMP3(Me.Percent, 3, 4)
                        '    05  D-TOT-SENIORITY-HRS PIC S9(5)V9(2) COMP-3.     
                        '    05  D-TOT-SENIORITY-HRS REDEFINES 
                        .Word1 = QSSHPNET.VarToCOMP(Me.Word1, 4, 0)
                        ' Word1 to Word4 exist only in this layout. Each is passed to VarToCOMP
                        ' with 4 and 0 under the TotSeniorityHrs REDEFINES comment.
                        ' TotSeniorityHrs is still assigned afterwards from its own property, so
                        ' both the words and the hours value are written into sHPInt.
                        .Word2 = QSSHPNET.VarToCOMP(Me.Word2, 4, 0)
                        ' Word3 gets the same 4 and 0 arguments as the other words.
                        .Word3 = QSSHPNET.VarToCOMP(Me.Word3, 4, 0)
                        .Word4 = QSSHPNET.VarToCOMP(Me.Word4, 4, 0)
                        ' TotSeniorityHrs uses VarToCOMP3 with 5 and 2, matching S9(5)V9(2). By
                        ' COBOL picture rules, 1234.5 is the digits 0123450 with an implied
                        ' decimal point and a sign.
                        .TotSeniorityHrs = QSSHPNET.VarToCOMP3(Me.TotSeniorityHrs, 5, 2)
                        '    05  D-SHIFT-WORKED   PIC X(2).                    
                        If Not Me.ShiftWorked Is Nothing Then
                            ' ShiftWorked has the same two-character text handling in both
                            ' layouts.
                            .ShiftWorked = QSSHPNET.VBStrToHPStr(Me.ShiftWorked.PadRight(2), 2)
                        Else
                            .ShiftWorked = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  D-RATE-TYPE       PIC X(02).  
                        If Not Me.RateType Is Nothing Then
                            ' RateType is two characters. The amounts after it use VarToCOMP3,
                            ' except PerDiem, which goes through VarToCOMP with 2 and 2.
                            .RateType = QSSHPNET.VBStrToHPStr(Me.RateType.PadRight(2), 2)
                        Else
                            .RateType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        '    05  D-PAYROLL-BASE S9(7)V9(2) COMP-3.
                        .PayrollBase = QSSHPNET.VarToCOMP3(Me.PayrollBase, 9, 2)
                        '    05  D-ANNUAL-BASE    S9(8)V9(2) COMP-3.
                        .AnnualBase = QSSHPNET.VarToCOMP3(Me.AnnualBase, 9, 2)
                        '    05  D-ADDTL-PAY      S9(7)V9(2) COMP-3.
                        .AddtlPay = QSSHPNET.VarToCOMP3(Me.AddtlPay, 9, 2)
                        '    05  D-BONUS-PCT      S9(3)V9(4) COMP-3.
                        .BonusPct = QSSHPNET.VarToCOMP3(Me.BonusPct, 3, 4)
                        '    05  D-PER-DIEM       S9(3)V9(2) COMP-3.
                        .PerDiem = QSSHPNET.VarToCOMP(Me.PerDiem, 2, 2)
                        '    05  D-BENEFIT-AMOUNT S9(5)V9(2) COMP-3.
                        .BenefitAmount = QSSHPNET.VarToCOMP3(Me.BenefitAmount, 5, 2)
                        '    05  D-DEGREE-PAY     S9(7)V9(2) COMP-3.
                        .DegreePay = QSSHPNET.VarToCOMP3(Me.DegreePay, 9, 2)
                        '    05  D-LONG-BONUS     S9(7)V9(2) COMP-3.
                        .LongBonus = QSSHPNET.VarToCOMP3(Me.LongBonus, 9, 2)
                        '    05  D-OTHER-BONUS    S9(7)V9(2) COMP-3.
                        .OtherBonus = QSSHPNET.VarToCOMP3(Me.OtherBonus, 9, 2)
                        '    05  D-WORK-CALENDAR  PIC 9(4) COMP.
                        .WorkCalendar = QSSHPNET.VarToCOMP(Me.WorkCalendar, 4, 0)
                        '    05  D-COMPONENT1-DAYS   COMPONENT OF USA PERSON 
                        .Component1Days = QSSHPNET.VarToCOMP(Me.Component1Days, 4, 2)
                        '    05  D-COMPONENT2-DAYS   COMPONENT OF USA PERSON 
                        .Component2Days = QSSHPNET.VarToCOMP(Me.Component2Days, 4, 2)
                        '    05  D-PAY-SCHEDULE PIC X(6).                     
                        If Not Me.PaySchedule Is Nothing Then
                            ' PaySchedule is six characters. Above it, WorkCalendar,
                            ' Component1Days and Component2Days use VarToCOMP with 4 and 0, and 4
                            ' and 2.
                            .PaySchedule = QSSHPNET.VBStrToHPStr(Me.PaySchedule.PadRight(6), 6)
                        Else
                            .PaySchedule = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        '    05  D-LONG-RULE PIC X(1).                     
                        If Not Me.LongRule Is Nothing Then
                            ' LongRule is one character, as in the QDBI layout.
                            .LongRule = QSSHPNET.VBStrToHPStr(Me.LongRule.PadRight(1), 1)
                        Else
                            .LongRule = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        '    05  D-DAYS-VALID-FLAG PIC X(1).                       
                        If Not Me.DaysValidFlag Is Nothing Then
                            ' DaysValidFlag is one character. Days, next, goes through VarToCOMP
                            ' with 4 and 2, and the bonus and projected amounts after that go
                            ' through VarToCOMP3 with 9 and 2.
                            .DaysValidFlag = QSSHPNET.VBStrToHPStr(Me.DaysValidFlag.PadRight(1), 1)
                        Else
                            .DaysValidFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        '    05  D-DAYS        PIC S999V99 COMP-3.            
                        .Days = QSSHPNET.VarToCOMP(Me.Days, 4, 2)
                        '    05  D-PERCENT-BONUS       S9(7)V9(2) COMP-3.             
                        .PercentBonus = QSSHPNET.VarToCOMP3(Me.PercentBonus, 9, 2)
                        '    05  D-PER-DIEM-BONUS   S9(7)V9(2) COMP-3.         
                        .PerDiemBonus = QSSHPNET.VarToCOMP3(Me.PerDiemBonus, 9, 2)
                        '    05  D-EFF-DATE           COMP-3.            
                        .EffDate = QSSHPNET.VBDateToCOMP(Me.EffDate)
                        '    05  D-UPLOAD-PAY-DATE    COMP-3.            
                        .UploadPayDate = QSSHPNET.VBDateToCOMP(Me.UploadPayDate)
                        '    05  D-PROJ-ANN-BASE S9(7)V9(2) COMP-3.                 
                        .ProjAnnBase = QSSHPNET.VarToCOMP3(Me.ProjAnnBase, 9, 2)
                        '    05  D-PROJ-ADDITIONAL S9(7)V9(2) COMP-3.                 
                        .ProjAdditional = QSSHPNET.VarToCOMP3(Me.ProjAdditional, 9, 2)
                        '    05  D-PROJ-PERCENT S9(7)V9(2) COMP-3.                 
                        .ProjPercent = QSSHPNET.VarToCOMP3(Me.ProjPercent, 9, 2)
                        '    05  D-PROJ-PER-DIEM S9(7)V9(2) COMP-3.                 
                        .ProjPerDiem = QSSHPNET.VarToCOMP3(Me.ProjPerDiem, 9, 2)
                        '    05  D-PROJ-DEGREE     S9(7)V9(2) COMP-3.                 
                        .ProjDegree = QSSHPNET.VarToCOMP3(Me.ProjDegree, 9, 2)
                        '    05  D-PROJ-LONGEVITY S9(7)V9(2) COMP-3.                 
                        .ProjLongevity = QSSHPNET.VarToCOMP3(Me.ProjLongevity, 9, 2)
                        '    05  D-PROJ-OTHER S9(7)V9(2) COMP-3.                 
                        .ProjOther = QSSHPNET.VarToCOMP3(Me.ProjOther, 9, 2)
                        '    05  D-AUDIT-DATE           COMP-3.            
                        .AuditDate = QSSHPNET.VBDateToCOMP(Me.AuditDate)
                        '    05  D-AUDIT-TIME             COMP-3.            
                        .AuditTime = QSSHPNET.VarToCOMP(Me.AuditTime, 8, 0)
                        '    05  D-AUDIT-ID         PIC X(4).            
                        If Not Me.AuditId Is Nothing Then
                            ' AuditId is only four characters in this layout. "OPER1" is passed
                            ' whole with width 4 here, but padded to eight in the QDBI branch.
                            ' AuditDate and AuditTime above it use VBDateToCOMP and VarToCOMP with
                            ' 8 and 0.
                            .AuditId = QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(4), 4)
                        Else
                            ' Four blanks are written for a missing AuditId.
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        '    05  D-SEQ-NO        PIC 9999.                 
                        .SeqNo = QSSHPNET.VarToHPUnsignedNum(Me.SeqNo, 4, 0)
                        '    05  D-CONTRACT-NO         PIC 99.                 
                        .ContractNo = QSSHPNET.VarToHPUnsignedNum(Me.ContractNo, 2, 0)
                        '    05  D-ABT-LOCATION         PIC 9999.                 
                        .AbtLocation = QSSHPNET.VarToHPUnsignedNum(Me.AbtLocation, 4, 0)
                        '    05  D-JH-PAF-COMMENT         PIC X(30).                 
                        If Not Me.JhPafComment Is Nothing Then
                            ' JhPafComment keeps the 30-character width it has in the QDBI layout.
                            ' SeqNo, ContractNo and AbtLocation above it use the same unsigned
                            ' arguments in both branches.
                            .JhPafComment = QSSHPNET.VBStrToHPStr(Me.JhPafComment.PadRight(30), 30)
                        Else
                            .JhPafComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        '    05  D-DOW-FLAGS         OCCURS 7 TIMES.
                        '      06  D-DOW-FLG      PIC x(1).
                        If Not Me.DowFlag(0) Is Nothing Then
                            ' DowFlag is read at indices 0 to 6 here as well, so this layout also
                            ' needs an array of at least seven elements.
                            .DowFlag_1 = QSSHPNET.VBStrToHPStr(Me.DowFlag(0).PadRight(1), 1)
                        Else
                            .DowFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.DowFlag(1) Is Nothing Then
                            .DowFlag_2 = QSSHPNET.VBStrToHPStr(Me.DowFlag(1).PadRight(1), 1)
                        Else
                            .DowFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Index 2 goes to DowFlag_3, using the same pad-or-blank rule.
                        If Not Me.DowFlag(2) Is Nothing Then
                            .DowFlag_3 = QSSHPNET.VBStrToHPStr(Me.DowFlag(2).PadRight(1), 1)
                        Else
                            .DowFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.DowFlag(3) Is Nothing Then
                            .DowFlag_4 = QSSHPNET.VBStrToHPStr(Me.DowFlag(3).PadRight(1), 1)
                        Else
                            .DowFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.DowFlag(4) Is Nothing Then
                            .DowFlag_5 = QSSHPNET.VBStrToHPStr(Me.DowFlag(4).PadRight(1), 1)
                        Else
                            .DowFlag_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.DowFlag(5) Is Nothing Then
                            .DowFlag_6 = QSSHPNET.VBStrToHPStr(Me.DowFlag(5).PadRight(1), 1)
                        Else
                            .DowFlag_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Me.DowFlag(6) Is Nothing Then
                            ' Index 6 is the seventh and last flag. Any change to the count must
                            ' be made in both branches.
                            .DowFlag_7 = QSSHPNET.VBStrToHPStr(Me.DowFlag(6).PadRight(1), 1)
                        Else
                            .DowFlag_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        '    05  D-PP83-AREA-VALID   pic x(1).
                        If Not Me.Pp83AreaValid Is Nothing Then
                            ' Pp83AreaValid is a single character in both layouts.
                            .Pp83AreaValid = QSSHPNET.VBStrToHPStr(Me.Pp83AreaValid.PadRight(1), 1)
                        Else
                            .Pp83AreaValid = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        '    05  D-DOW-HRS-DAY           OCCURS 7 TIMES
                        '                              PIC 9(2)V9(2).
                        '    05  D-DOW-HRS-DAYV  REDEFINES D-DOW-HRS-DAY.
                        '    06  D-DOW-HRS-DAY1     PIC X(01).
                        .DowHrsDay_1 = QSSHPNET.VarToHPUnsignedNum(Me.DowHrsDay(0), 2, 2)
                        ' In this layout the daily hours use VarToHPUnsignedNum with 2 and 2, not
                        ' the signed helper used by the QDBI branch. The elements again get no
                        ' Nothing check before the call.
                        .DowHrsDay_2 = QSSHPNET.VarToHPUnsignedNum(Me.DowHrsDay(1), 2, 2)
                        .DowHrsDay_3 = QSSHPNET.VarToHPUnsignedNum(Me.DowHrsDay(2), 2, 2)
                        .DowHrsDay_4 = QSSHPNET.VarToHPUnsignedNum(Me.DowHrsDay(3), 2, 2)
                        .DowHrsDay_5 = QSSHPNET.VarToHPUnsignedNum(Me.DowHrsDay(4), 2, 2)
                        .DowHrsDay_6 = QSSHPNET.VarToHPUnsignedNum(Me.DowHrsDay(5), 2, 2)
                        ' Index 6 completes the seven-day hours. The DowHrsDay array needs at
                        ' least seven elements here too.
                        .DowHrsDay_7 = QSSHPNET.VarToHPUnsignedNum(Me.DowHrsDay(6), 2, 2)
                        '    05  D-JH-PAF-ACTION.                                  
                        '        06  D-JH-PAF-ACTION-BYTE-1    PIC X(1).
                        '        06  D-JH-PAF-ACTION-BYTE-2-4  PIC X(3).
                        If Not Me.JhPafAction Is Nothing Then
                            ' JhPafAction is written as one four-character string covering both of
                            ' its sub-fields, as in the QDBI branch.
                            .JhPafAction = QSSHPNET.VBStrToHPStr(Me.JhPafAction.PadRight(4), 4)
                        Else
                            .JhPafAction = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        '    05  D-JH-PAF-DATE                PIC 9(8) COMP-3.
                        .JhPafDate = QSSHPNET.VBDateToHPUnsignedNum(Me.JhPafDate)
                        '    05  D-OVERLAP-DAYS              PIC 9(2).
                        .OverlapDays = QSSHPNET.VarToHPUnsignedNum(Me.OverlapDays, 2, 0)

                        ' This is the HP counterpart of the QDBI AsString call. It must remain
                        ' after every sHPInt assignment. The layout ends after OverlapDays, so
                        ' BenMaskX and the calendar and payroll-end fields are never part of HP
                        ' output.
                        data = .AsString
                    End With
                Catch ex As System.Exception
                    ' The message box wording matches the QDBI branch, so the text does not show
                    ' which layout was being built.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' As in the QDBI branch, only the text of the original exception is carried
                    ' into the ApplicationException, with no inner exception attached.
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' Reached only when a branch finished without throwing, so data always holds that
            ' branch's staging-structure string.
            Return data
        End Function

#End Region  ' properties and methods which use structure


    End Structure

End Class
