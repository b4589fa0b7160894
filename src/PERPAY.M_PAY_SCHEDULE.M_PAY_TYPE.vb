' Converts pay schedule records between fixed-width text and a structure of fixed-length character
' fields, and declares the public fields of a pay type record. The conditional imports choose
' between the SQL Server and Informix client libraries based on the TARGET_DB compile constant. In
' M_PAY_SCHEDULE, the private QDBIStruct lays the record out as sequential one-byte ANSI character
' arrays, 853 bytes in all. AsString copies a struct through unmanaged memory into bytes and
' passes them to ByteArrayToString. FromString goes the other way, reading a padded string into a
' new struct. Each helper shows any failure in a message box and then rethrows it as an
' ApplicationException.
#If TARGET_DB <> "INFORMIX" Then
Imports System.Data.SqlClient
#Else
Imports IBM.Data.Informix
Imports System.Data
#End If


Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QNBLL
Imports System.Runtime.InteropServices



Partial Public Class PERPAY


    ''' <summary>
    ''' Put all value fields in this structure.  NOTE: in order at the message for conversion to record types
    ''' </summary>

    Partial Public Structure M_PAY_SCHEDULE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Sequential layout with the default Ansi character set marshals each Char() as exactly
        ''' SizeConst single bytes with no padding between fields, so the declaration order is the
        ''' record layout. Reordering a field or changing any SizeConst shifts every later field.
        ''' The first fields take offsets MpsDiNo 0-2, MpsYrNo 3-6, MpsPaySched 7-12, MpsSeqNo 13-14
        ''' and MpsPaySchedDesc 15-44, followed by MpsPayCycle 45-46 and MpsClass 47-48.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=3)> Friend MpsDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=4)> Friend MpsYrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=6)> Friend MpsPaySched As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=2)> Friend MpsSeqNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=30)> Friend MpsPaySchedDesc As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=2)> Friend MpsPayCycle As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=2)> Friend MpsClass As Char()
            ''' <summary>
            ''' Each group from here repeats thirteen times, with suffixes _1 to _13, in one
            ''' contiguous block. Entry n sits at the block start plus (n-1) times its width. The
            ''' MpsPayroll block runs from offset 49 to 74 at two bytes per entry, so MpsPayroll_3
            ''' occupies offsets 53-54.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=2)> Friend MpsPayroll_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=2)> Friend MpsPayroll_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=2)> Friend MpsPayroll_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=2)> Friend MpsPayroll_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=2)> Friend MpsPayroll_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=2)> Friend MpsPayroll_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=2)> Friend MpsPayroll_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=2)> Friend MpsPayroll_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=2)> Friend MpsPayroll_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=2)> Friend MpsPayroll_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=2)> Friend MpsPayroll_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=2)> Friend MpsPayroll_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=2)> Friend MpsPayroll_13 As Char()
            ''' <summary>
            ''' The one-byte MpsPayDefer block occupies offsets 75-87, and MpsUseCycleForTax follows
            ''' alone at offset 88.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=1)> Friend MpsPayDefer_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=1)> Friend MpsPayDefer_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=1)> Friend MpsPayDefer_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=1)> Friend MpsPayDefer_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=1)> Friend MpsPayDefer_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=1)> Friend MpsPayDefer_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=1)> Friend MpsPayDefer_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=1)> Friend MpsPayDefer_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=1)> Friend MpsPayDefer_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=1)> Friend MpsPayDefer_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=1)> Friend MpsPayDefer_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=1)> Friend MpsPayDefer_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=1)> Friend MpsPayDefer_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=1)> Friend MpsUseCycleForTax As Char()
            ''' <summary>
            ''' From here every field is eight bytes wide, so each block of thirteen spans 104
            ''' bytes: MpsDateStart 89-192, MpsDateEnd 193-296, MpsDatePaid 297-400, MpsPayDays
            ''' 401-504, MpsPayHours 505-608, MpsPayWeeks 609-712 and MpsUserField 713-816.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateStart_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateStart_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateStart_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateStart_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateStart_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateStart_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateStart_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateStart_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateStart_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateStart_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateStart_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateStart_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateStart_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateEnd_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateEnd_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateEnd_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateEnd_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateEnd_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateEnd_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateEnd_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateEnd_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateEnd_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateEnd_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateEnd_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateEnd_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDateEnd_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDatePaid_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDatePaid_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDatePaid_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDatePaid_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDatePaid_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDatePaid_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDatePaid_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDatePaid_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDatePaid_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDatePaid_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDatePaid_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDatePaid_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsDatePaid_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayDays_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayDays_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayDays_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayDays_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayDays_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayDays_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayDays_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayDays_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayDays_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayDays_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayDays_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayDays_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayDays_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayHours_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayHours_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayHours_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayHours_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayHours_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayHours_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayHours_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayHours_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayHours_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayHours_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayHours_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayHours_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayHours_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayWeeks_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayWeeks_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayWeeks_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayWeeks_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayWeeks_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayWeeks_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayWeeks_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayWeeks_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayWeeks_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayWeeks_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayWeeks_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayWeeks_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsPayWeeks_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsUserField_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsUserField_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsUserField_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsUserField_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsUserField_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsUserField_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsUserField_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsUserField_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsUserField_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsUserField_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsUserField_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsUserField_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsUserField_13 As Char()
            ''' <summary>
            ''' The three audit fields fill offsets 817-840. MpsVdNo1, MpsVdNo2 and MpsSTRSPayPeriod
            ''' then take four bytes each, ending the record at offset 852, which gives the 853-byte
            ''' total.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> Friend MpsAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=4)> Friend MpsVdNo1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=4)> Friend MpsVdNo2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=4)> Friend MpsSTRSPayPeriod As Char()


            ''' <summary>
            ''' Marshals this value into a freshly allocated unmanaged block of Marshal.SizeOf
            ''' bytes, copies that block into a managed byte array, and turns each byte into one
            ''' character. The result is therefore always the record length, 853 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    'Internal function for debugging purposes
                    Dim Size As Integer
                    Dim Ptr As IntPtr

                    Dim byteArr As Byte()

                    Size = Marshal.SizeOf(Me)
                    ' Both the array length and the later copy length come from Marshal.SizeOf, so
                    ' Marshal.Copy fills the array exactly with no bytes left over.
                    ReDim byteArr(Marshal.SizeOf(Me) - 1)
                    Ptr = Marshal.AllocHGlobal(Size)

                    ' The inner Try makes the Finally release the unmanaged block whether
                    ' StructureToPtr or Copy succeeds or throws.
                    Try
                        Marshal.StructureToPtr(Me, Ptr, True)
                        Marshal.Copy(Ptr, byteArr, 0, Size)
                    Finally
                        Marshal.FreeHGlobal(Ptr)
                    End Try

                    ' The bytes become text through ByteArrayToString, the same helper that yields
                    ' a blank record when given Nothing.
                    Return ByteArrayToString(byteArr)
                Catch ex As Exception
                    ' The failure is shown in a blocking message box and then rethrown with the
                    ' message and stack trace flattened into text. The original exception is not
                    ' attached as InnerException, so callers can only catch ApplicationException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns a new QDBIStruct and does not change the instance it is called on. That
            ''' instance only supplies the type. Fields are taken by position, one character per
            ''' byte, in the same order as the declarations above. A shorter string is first padded
            ''' with spaces to the whole record.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct

                Try
                    Dim Size As Integer

                    Dim MyName As QDBIStruct
                    Dim Ptr As IntPtr

                    ' Size is the full record length, 853 bytes. Padding a short string to it
                    ' yields an unmanaged block at least as long as the record, so PtrToStructure
                    ' always has enough bytes to read.
                    Size = Marshal.SizeOf(Me)

                    ' StringToHGlobalAnsi converts the text to the system ANSI code page and
                    ' appends a terminating null. A string longer than the record is kept whole,
                    ' but any characters after the 853rd are ignored by the read. A Nothing
                    ' argument is passed on without padding.
                    Ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))

                    ' PtrToStructure copies the bytes into new character arrays, each as long as
                    ' its field's SizeConst. The returned value therefore shares no memory with
                    ' the block freed on the next step.
                    MyName = CType(Marshal.PtrToStructure(Ptr, Me.GetType()), QDBIStruct)

                    Marshal.FreeHGlobal(Ptr)
                    Return MyName
                Catch ex As Exception
                    ' Same reporting as in AsString: a message box first, then an
                    ' ApplicationException that carries the text of the original error but not its
                    ' type.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, so the output is as long as the input.
            ''' Bytes 0-127 give the matching ASCII characters, so bytes 65 and 66 produce "AB".
            ''' Bytes above 127 are mapped through the current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String

                Try

                    Dim x As Byte
                    Dim ReturnString As String
                    Dim DefaultSize As Integer
                    DefaultSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    ' A Nothing array produces a string of spaces as long as Marshal.SizeOf of
                    ' sQDBIInt, rather than an empty string. Callers therefore still receive a
                    ' full-width blank record.
                    If byteArray Is Nothing Then
                        ReturnString = New String(CChar(Space(1)), DefaultSize)
                        Return ReturnString
                    End If
                    ' A StringBuilder appends the several hundred characters of a record without
                    ' building a new string on every iteration.
                    Dim sb As New System.Text.StringBuilder
                    For Each x In byteArray
                        sb.Append(Chr(x))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding, which gives UTF-16 little-endian bytes, two per
            ''' character, with no byte-order mark. This differs from the one-byte-per-character
            ''' form that AsString and FromString use, so a full 853-character record becomes 1706
            ''' bytes here. A Nothing string makes GetBytes throw, and the Catch below reports and
            ''' rethrows that error.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure


    Partial Public Structure M_PAY_TYPE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
#Region "QDBI Descriptors"

        ''' <summary>
        ''' Both descriptors are Shared, so they belong to the type rather than to any M_PAY_TYPE
        ''' value and are not copied when a value is copied.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
#End Region




        ''' <summary>
        ''' Tag and ExtraData are reference types held inside a value type. Copying an M_PAY_TYPE
        ''' copies only the references, so every copy shares one Tag object and one dictionary, and
        ''' an entry added through one copy is visible through all of them.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' This stays Nothing unless the value was created through New(dummy). A value made with a
        ''' plain Dim, or as an array element, has no dictionary, so it must be checked before
        ''' entries are added.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
#Region "Public Properties"
        ''' <summary>
        ''' Have any fields been changed since the object was instantiated?
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' Address: MPD_NO
        ''' </summary>
        Public Code As String
        ''' <summary>
        ''' Address: MPD_NAME
        ''' </summary>
        Public Name As String
        ''' <summary>
        ''' Address: MPD_NAME_ABBR
        ''' </summary>
        Public NameAbbr As String
        ''' <summary>
        ''' Address: MPD_KIND
        ''' </summary>
        Public Kind As String
        ''' <summary>
        ''' Address: MPD_AUDIT_ID
        ''' </summary>
        Public AuditId As String
        ''' <summary>
        ''' Address: MPD_AUDIT_DATE
        ''' </summary>
        Public AuditDate As Date
        ''' <summary>
        ''' Address: MPD_AUDIT_TIME
        ''' </summary>
        Public AuditTime As Integer

#End Region
        ''' <summary>
        ''' The argument is never read. A Visual Basic structure cannot declare a parameterless Sub
        ''' New, so this parameter gives the type a constructor that can allocate Tag and ExtraData.
        ''' Every other field keeps its default: strings are Nothing, IsDirty is False, AuditDate is
        ''' the minimum Date and AuditTime is 0.
        ''' </summary>
        Sub New(dummy As String)
            Tag = New Object
            ' Each constructed value gets its own empty dictionary, whose keys are compared with
            ' the default case-sensitive string comparer, so "Code" and "code" are separate
            ' entries.
            ExtraData = New Dictionary(Of String, Object)
        End Sub



    End Structure
End Class
