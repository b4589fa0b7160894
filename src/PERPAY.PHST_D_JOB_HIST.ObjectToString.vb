' Converts one job-history record between a fixed-width text line and a structure of fixed-length
' character fields. The IMasterfileRetriever methods pass their format string on to AsString and
' FromString overloads of PHST_D_JOB_HIST. The private HPStruct fixes the column layout through
' its field order and SizeConst values. Its AsString marshals the fields into an unmanaged buffer
' and reads the bytes back as characters, and FromString marshals a padded string back into a new
' HPStruct. Each routine shows a message box on failure and then throws an ApplicationException
' carrying the message and stack trace.
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

   Partial Public Structure PHST_D_JOB_HIST
      Implements IMasterfileRetriever

      'Implement per interface
      Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
         ' The obj argument is not used: the text is always built from the current instance, with
         ' DataFormatString passed through.
         Return AsString(DataFormatString)
      End Function

      'Implement per interface
      Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
         ' Returns what FromString builds from str and DataFormatString, typed as the interface so
         ' callers can treat every masterfile record the same way.
         Return FromString(str, DataFormatString)
      End Function

      ''' <summary>
      ''' Fixed-width image of one record: each field is a Char array that marshals as an inline
      ''' block of exactly SizeConst characters, so the structure's marshaled size is the record
      ''' length.
      ''' </summary>
      Private Structure HPStruct
         ''' <summary>
         ''' Fields are laid out in declaration order and, at one byte per character, with no gaps.
         ''' SsnDiNo takes bytes 0 to 1, Ssn0 byte 2, Ssn bytes 3 to 11, PosDiNo 12 to 13 and
         ''' Position 14 to 19. Inserting, removing or resizing any field shifts every later column
         ''' and changes how both AsString and FromString read the record.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend SsnDiNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Ssn0() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
         Friend Ssn() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend PosDiNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend Position() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend DiNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend YearNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
         Friend LastName() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
         Friend FirstName() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend MidInit() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend EmpType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend BargUnitNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend ReportCode() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
         Friend ReportCodeName() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend ReportCodeNameAbbr() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend ContractType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
         Friend PosName() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend PosNameAbbr() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend PosStartDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend PosEndDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
         Friend PosComment() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend JobCat() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
         Friend JobCatName() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend JobCatNameAbbr() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend JobCode() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
         Friend JobCodeName() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend JobCodeNameAbbr() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend Location() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
         Friend LocationName() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend LocationNameAbbr() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend Fte() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend FteMultiplier() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend FteStartDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend EmpPosStartDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend EmpPosEndDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
         Friend EmpPosComment() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend PercentOfPos() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend HoursDay() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend HoursDayWeek_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend HoursDayWeek_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend HoursDayWeek_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend HoursDayWeek_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend HoursDayWeek_5() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend HoursDayWeek_6() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend HoursDayWeek_7() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend DaysYear() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend MonthsYear() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend WorkCalDays() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend SalarySched() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend RangeOrClass() As Char
         ''' <summary>
         ''' The brackets are needed because Step is a Visual Basic keyword. The field is still
         ''' named Step.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend [Step]() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend CellAmount() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend AdvDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend AdvSalarySched() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend AdvRangeOrClass() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend AdvStep() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend AdvCellAmount() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend Seniority() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
         Friend SeniorityName() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend SeniorityNameAbbr() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend SeniorityHours() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend PerDiemDays() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend PayRateEo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend PayRatePpp() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend AnnualBase() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend AddtlPay() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend DegreePay() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend PercentBonus() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend PerDiemBonus() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend LongBonus() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend OtherBonus() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend PafDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend PafId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
         Friend PafName() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend PafNameAbbr() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend HireDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend TermDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend TermNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
         Friend TermName() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend TermNameAbbr() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend EffectiveDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend UserField_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend UserField_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend UserField_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend UserField_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend UserField_5() As Char
         ''' <summary>
         ''' AdjStartDate and EffDate are 8 characters wide, unlike the 4-character date-named
         ''' fields above. Each width must match the stored record, not a date format chosen here.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend AdjStartDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend EffDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
         Friend EoFte() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend MaGroup() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend W4ControlGroup() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
         Friend PayHourlyRate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend PayBaseRet() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)> _
         Friend Rfu() As Char
         ''' <summary>
         ''' The twenty one-character flags occupy twenty consecutive bytes, so each is read or
         ''' written as a single character at its own offset.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_5() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_6() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_7() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_8() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_9() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_10() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_11() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_12() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_13() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_14() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_15() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_16() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_17() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_18() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_19() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend Flag_20() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend RecordId1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend RecordId2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend AuditAddId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend AuditAddDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend AuditAddTime() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend AuditChangeId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend AuditChangeDate() As Char
         ''' <summary>
         ''' AuditChangeTime is the last column, so the record ends with its final byte.
         ''' Marshal.SizeOf on this structure is the sum of all the SizeConst values above.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend AuditChangeTime() As Char

         ''' <summary>
         ''' Produces the record as text of exactly Marshal.SizeOf(Me) characters, one per marshaled
         ''' byte, by round-tripping the structure through unmanaged memory.
         ''' </summary>
         Friend Function AsString() As String
            Try
               ' The byte length is read once and used for the allocation, the array and the copy,
               ' so all three stay the same size.
               Dim objectlength As Integer = Marshal.SizeOf(Me)
               Dim bytearr(Marshal.SizeOf(Me) - 1) As Byte
               ' Unmanaged memory from AllocHGlobal must be released with FreeHGlobal, which the
               ' inner Finally guarantees even if marshaling throws.
               Dim str As IntPtr = Marshal.AllocHGlobal(objectlength)
               Try
                  ' Writes each Char array into the buffer at its offset from the field order.
                  Marshal.StructureToPtr(Me, str, True)
                  ' Copies the whole buffer into managed memory so the unmanaged block can be
                  ' freed before the text is built.
                  Marshal.Copy(str, bytearr, 0, objectlength)
               Finally
                  Marshal.FreeHGlobal(str)
               End Try
               ' ByteArrayToString turns each byte into one character. For example, a buffer whose
               ' first two bytes are 65 and 66 yields a string starting with "AB".
               AsString = ByteArrayToString(bytearr)
            Catch ex As Exception
               ' The message box appears before the exception is raised, so callers still see an
               ' error even if they handle the ApplicationException.
               MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               ' The new exception gets the original message and stack trace as text in its own
               ' message. The original exception is not attached as InnerException.
               Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Builds a new HPStruct from text laid out as AsString produces it. The current instance
         ''' supplies only the size and the type and is not changed.
         ''' </summary>
         Friend Function FromString(str As String) As PHST_D_JOB_HIST.HPStruct
            Try
               ' The marshaled size is the length the input must reach, since PtrToStructure
               ' always reads that many bytes.
               Dim objectsize As Integer = Marshal.SizeOf(Me)
               ' PadRight fills a short string with spaces up to a full record. For example, "12"
               ' becomes "12" plus spaces, so SsnDiNo holds "12" and every other field is blank. A
               ' longer string is not cut, and characters past the record length are never read.
               ' StringToHGlobalAnsi writes one byte per character in the system ANSI code page.
               Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(objectsize)))
               ' PtrToStructure reads Marshal.SizeOf(Me) bytes from the buffer. The string is
               ' expected to hold each column at the offset set by the field order; a shorter
               ' one was padded with spaces to a full record.
               Dim tempHp As HPStruct = Marshal.PtrToStructure(i, Me.GetType)
               ' Releases the ANSI copy once PtrToStructure has built managed arrays from it.
               Marshal.FreeHGlobal(i)
               ' The result is a separate value, so the caller receives a copy of the parsed
               ' fields.
               FromString = tempHp
            Catch ex As Exception
               MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Turns marshaled bytes into text with exactly one character per byte, which keeps the
         ''' string length equal to the record length.
         ''' </summary>
         Private Shared Function ByteArrayToString(byteArray As Byte()) As String
            Try
               ' The fallback length is the marshaled size of sHPInt and is used only when no
               ' bytes are given.
               Dim len As Integer = Marshal.SizeOf(sHPInt)
               If byteArray Is Nothing Then
                  ' With no array, the result is a string of len spaces, so an all-blank record
                  ' still has full width.
                  Return New String(CType(Space(1), Char), len)
               End If
               Dim s As String = ""
               For Each b As Byte In byteArray
                  ' Chr maps each byte through the current ANSI code page. Bytes 0 to 127 give the
                  ' matching ASCII character, for example 32 gives a space.
                  s = s & Chr(b).ToString
               Next
               ByteArrayToString = s
            Catch ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Encodes text with UnicodeEncoding, which gives two bytes per character, unlike the
         ''' one-byte ANSI form used by AsString and FromString.
         ''' </summary>
         Private Shared Function StringToByteArray(str As String) As Byte()
            Try
               Dim u As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
               ' A default UnicodeEncoding writes little-endian UTF-16 with no byte order mark.
               ' For example, "A" becomes bytes 65 and 0.
               Return u.GetBytes(str)

            Catch ex As Exception
               ' Errors are reported the same way as in the other routines: a message box, then an
               ' ApplicationException with the message and stack trace.
               MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PHST_D_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function


      End Structure

   End Structure


End Class
