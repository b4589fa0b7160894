' Converts a pay-schedule record between one fixed-width line of text and a structure of
' fixed-length character fields, using interop marshaling as the go-between. The interface methods
' on M_PAY_SCHEDULE pass the text and a format string to FromString and AsString overloads that
' take that string. HPStruct holds the record in declaration order. Its AsString marshals the
' fields into an unmanaged buffer and turns each byte into one character. Its FromString pads the
' text, writes it out as ANSI bytes and marshals those bytes back into a new HPStruct. Each
' HPStruct method shows any failure in a message box and then rethrows it as an
' ApplicationException.
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY


    Partial Public Structure M_PAY_SCHEDULE
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Interface entry point for parsing. It adds no logic of its own and returns what the
        ''' FromString overload taking the format string yields, so the parsing rules, including how
        ''' DataFormatString is used, live in that overload.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
        ''' <summary>
        ''' Interface entry point for formatting. The text comes from the AsString overload that
        ''' takes the format string, called on the current instance.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Record image. With no layout attribute a VB structure is laid out sequentially with ANSI
        ''' characters, so each Char marshals as one byte. The fields sit back to back without
        ''' padding in the order declared, and the whole record is 526 bytes. Reordering, adding or
        ''' resizing any field shifts every later offset and changes the text format that is read
        ''' and written.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Offsets count from 0. MpsDiNo takes bytes 0-1, MpsYrNo 2-3, MpsPaySched 4-9 and
            ''' MpsSeqNo 10-11. SizeConst sets how many bytes each field occupies in the marshaled
            ''' record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsDiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsYrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpsPaySched() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsSeqNo() As Char
            ''' <summary>
            ''' MpsPaySchedDesc is the widest single field, 30 bytes at offsets 12-41. MpsPayCycle
            ''' follows at 42-43 and MpsClass at 44-45.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)>
            Friend MpsPaySchedDesc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsPayCycle() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsClass() As Char
            ''' <summary>
            ''' Thirteen 2-byte MpsPayroll fields fill offsets 46-71, so MpsPayroll_n starts at 46 +
            ''' 2*(n-1). For n = 13 that is 70.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsPayroll_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsPayroll_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsPayroll_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsPayroll_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsPayroll_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsPayroll_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsPayroll_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsPayroll_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsPayroll_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsPayroll_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsPayroll_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsPayroll_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend MpsPayroll_13() As Char
            ''' <summary>
            ''' Thirteen 1-byte MpsPayDefer fields fill offsets 72-84, with MpsPayDefer_n at 71 + n.
            ''' MpsUseCycleForTax, after them, is the single byte at 85.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpsPayDefer_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpsPayDefer_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpsPayDefer_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpsPayDefer_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpsPayDefer_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpsPayDefer_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpsPayDefer_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpsPayDefer_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpsPayDefer_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpsPayDefer_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpsPayDefer_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpsPayDefer_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpsPayDefer_13() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpsUseCycleForTax() As Char
            ''' <summary>
            ''' Six groups of thirteen 4-byte fields start here and run back to back, each group 52
            ''' bytes: MpsDateStart 86-137, MpsDateEnd 138-189, MpsDatePaid 190-241, MpsPayDays
            ''' 242-293, MpsPayHours 294-345 and MpsPayWeeks 346-397.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateStart_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateStart_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateStart_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateStart_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateStart_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateStart_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateStart_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateStart_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateStart_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateStart_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateStart_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateStart_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateStart_13() As Char
            ''' <summary>
            ''' MpsDateEnd_n starts at 138 + 4*(n-1), so MpsDateEnd_13 covers bytes 186-189 and
            ''' MpsDatePaid_1 follows at 190.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateEnd_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateEnd_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateEnd_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateEnd_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateEnd_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateEnd_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateEnd_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateEnd_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateEnd_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateEnd_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateEnd_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateEnd_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDateEnd_13() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDatePaid_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDatePaid_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDatePaid_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDatePaid_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDatePaid_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDatePaid_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDatePaid_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDatePaid_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDatePaid_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDatePaid_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDatePaid_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDatePaid_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsDatePaid_13() As Char
            ''' <summary>
            ''' MpsPayDays, MpsPayHours and MpsPayWeeks are character fields like the rest. The
            ''' marshaler copies their bytes unchanged and does no numeric conversion, so any number
            ''' format is up to the code that reads them.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayDays_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayDays_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayDays_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayDays_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayDays_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayDays_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayDays_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayDays_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayDays_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayDays_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayDays_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayDays_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayDays_13() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayHours_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayHours_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayHours_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayHours_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayHours_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayHours_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayHours_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayHours_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayHours_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayHours_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayHours_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayHours_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayHours_13() As Char
            ''' <summary>
            ''' MpsPayWeeks_n starts at 346 + 4*(n-1), so MpsPayWeeks_13 ends at byte 397, just
            ''' before the user fields.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayWeeks_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayWeeks_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayWeeks_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayWeeks_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayWeeks_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayWeeks_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayWeeks_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayWeeks_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayWeeks_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayWeeks_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayWeeks_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayWeeks_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsPayWeeks_13() As Char
            ''' <summary>
            ''' Thirteen 8-byte MpsUserField fields take offsets 398-501, with MpsUserField_n at 398
            ''' + 8*(n-1). For example, MpsUserField_2 covers 406-413.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpsUserField_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpsUserField_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpsUserField_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpsUserField_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpsUserField_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpsUserField_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpsUserField_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpsUserField_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpsUserField_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpsUserField_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpsUserField_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpsUserField_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpsUserField_13() As Char
            ''' <summary>
            ''' The last six 4-byte fields take 502-525: MpsAuditId at 502, MpsAuditDate at 506,
            ''' MpsAuditTime at 510, MpsVdNo1 at 514, MpsVdNo2 at 518 and MpsSTRSPayPeriod at 522,
            ''' which ends the 526-byte record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsVdNo1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsVdNo2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpsSTRSPayPeriod() As Char

            ''' <summary>
            ''' Serializes this instance into the fixed-width text. The marshaler writes the fields
            ''' into unmanaged memory, the bytes are copied back into a managed array, and each byte
            ''' becomes one character. The result is therefore as long as the marshaled size, 526
            ''' characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf measures the unmanaged layout rather than the managed object,
                    ' so len is the record width in bytes.
                    Dim len As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The array is sized by the same measure as len, so the Copy below fills it
                    ' exactly, from index 0 to len - 1.
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' AllocHGlobal returns len bytes of unmanaged memory that the garbage
                    ' collector does not track, which is why the inner Finally frees it.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(len)
                    Try
                        ' StructureToPtr converts each Char array to ANSI bytes and places them at
                        ' the field's fixed offset inside the block.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        ' Copies all len bytes from the unmanaged block into arr, so arr holds the
                        ' complete record image.
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, len)
                    Finally
                        ' Runs even when marshaling or copying throws, so the unmanaged block is
                        ' released on every exit from the inner Try.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte maps to exactly one character, so the text keeps the same length
                    ' and offsets as the byte record.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' Failures are reported twice: first in a modal message box, then as an
                    ' ApplicationException whose message carries the original message and stack
                    ' trace as text. The original exception is not attached as InnerException, so
                    ' callers see only the new type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses fixed-width text into a new HPStruct. This instance is read only for its
            ''' marshaled size and its type, and its own fields are left untouched.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                ' Holds its default value, with every Char array Nothing, until PtrToStructure
                ' assigns it.
                Dim sphp As HPStruct

                Try
                    ' Uses the same 526-byte measure as AsString, so parsing and formatting agree
                    ' on the record length.
                    Dim len As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Short text is padded with spaces up to the record width, so a full record of
                    ' bytes is always present to read. For example, a 500-character line gains 26
                    ' spaces and its last fields read as blanks. Longer text is not trimmed, and
                    ' characters past byte 525 are ignored. Nothing is passed through unpadded.
                    ' StringToHGlobalAnsi writes the text in the ANSI code page, followed by a
                    ' terminating null.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
                    ' PtrToStructure reads SizeOf bytes from ptr and cuts them into fields by the
                    ' declared SizeConst widths, producing a boxed HPStruct that is unboxed into
                    ' sphp.
                    sphp = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    ' Freed as soon as the read completes. The values in sphp are managed copies
                    ' and do not depend on the unmanaged block.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

                    Return sphp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Widens each byte to one Char with Chr, so the output length equals the input length.
            ''' Bytes 0-127 map to the same ASCII characters, while higher values depend on the code
            ''' page in effect.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' len is the marshaled size of sHPInt and is used only for the Nothing case
                    ' below.
                    Dim len As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    ' IsNot and = have equal precedence and evaluate left to right, so this reads
                    ' as (byteArray IsNot Nothing) = False. It is true only when no array was
                    ' passed.
                    If byteArray IsNot Nothing = False Then
                        ' A missing array yields a string of len spaces, which gives a blank
                        ' record instead of an empty string.
                        Return New String(CChar(Space(1)), len)
                    End If

                    Dim sb As New System.Text.StringBuilder

                    ' An empty array skips the loop and produces an empty string.
                    For Each byt As Byte In byteArray
                        sb.Append(Chr(byt))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    ' Uses the same report-then-rethrow pattern as AsString, including the message
                    ' box.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes text as UTF-16 little-endian with no byte-order mark, two bytes per
            ''' character. AsString and FromString use one byte per character, so a 526-character
            ''' string would become 1052 bytes here.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    ' GetBytes throws on Nothing. That exception lands in the Catch below and
                    ' comes out as an ApplicationException after the message box.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure 'HPStruct

    End Structure

End Class
