' Defines a fixed-width character record for D_SCHEDULE rows and converts a whole record to and
' from a single string by marshaling it through unmanaged memory. Each field is a Char array whose
' SizeConst sets its width. AsString and FromString are a pair: AsString writes the record's bytes
' out as one character per byte, and FromString reads a string of that shape back into a new
' record. D_SCHED_MATRIX holds its data as ordinary .NET fields, including three 30-slot arrays
' sized by its string constructor, and GetSize reports the marshaled width of its QDBI or other
' record form. Every helper shows a failure in a message box and then rethrows it as
' ApplicationException.
Option Strict On
Option Explicit On
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Public Structure D_SCHEDULE
        Implements IMasterfileRetriever
        'structure generated for database D_SCHEDULE type TELTANOR
        Private Structure QDBIStruct
            ''' <summary>
            ''' Fields are laid out one after another in declaration order, and each SizeConst fixes
            ''' a field's width. Inserting, reordering or resizing any field therefore shifts the
            ''' offset of every later field and changes the width that AsString produces and
            ''' FromString expects. The SizeConst values add up to 446 characters.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char 'codes.xml value:data-item
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo() As Char 'codes.xml value:data-item
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend No() As Char 'codes.xml value:data-item
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ModelNo() As Char 'codes.xml value:data-item
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BuNo() As Char 'codes.xml value:data-item
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char 'codes.xml value:data-item
            ''' <summary>
            ''' Money fields such as MasterPay are held as eight raw characters, and nothing in this
            ''' structure parses them into numbers.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MasterPay() As Char 'codes.xml value:field-item-money
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DoctorPay() As Char 'codes.xml value:field-item-money
            ''' <summary>
            ''' LongBonus_1 to LongBonus_10 are ten 12-character slots, and LongBonus2_1 to
            ''' LongBonus2_5 add five more, so the fifteen take 180 characters in a row.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend LongBonus_1() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend LongBonus_2() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend LongBonus_3() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend LongBonus_4() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend LongBonus_5() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend LongBonus_6() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend LongBonus_7() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend LongBonus_8() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend LongBonus_9() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend LongBonus_10() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend LongBonus2_1() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend LongBonus2_2() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend LongBonus2_3() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend LongBonus2_4() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend LongBonus2_5() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MiscBonus() As Char 'codes.xml value:field-item-money
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend CalcDefinition() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend FteFactor() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend CalcIncrease() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MaxStep() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BegStep() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend StepIncPercent() As Char 'codes.xml value:field-item-money
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RangeIncPercent() As Char 'codes.xml value:field-item-money
            ''' <summary>
            ''' LongInc_1 to LongInc_10 and LongInc2_1 to LongInc2_5 are fifteen 2-character slots,
            ''' 30 characters in all.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LongInc_1() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LongInc_2() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LongInc_3() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LongInc_4() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LongInc_5() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LongInc_6() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LongInc_7() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LongInc_8() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LongInc_9() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LongInc_10() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LongInc2_1() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LongInc2_2() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LongInc2_3() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LongInc2_4() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LongInc2_5() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PctFlag() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend RangeType() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Kind() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AdvanceType() As Char 'codes.xml value:field-item-text
            ''' <summary>
            ''' BenMask1 and BenMask2 are each 32 characters wide and are stored as plain Char
            ''' arrays like every other field.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=32)> Friend BenMask1() As Char 'codes.xml value:field-item-bitstream
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend AdvanceVector() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend RangeIncType() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MdType() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend RoundRule() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PayClass() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend StepIncType() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend CalcPriority() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DefaultCalendar() As Char 'codes.xml value:named-field
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend FaCutoffDate() As Char 'codes.xml value:date/month
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PaySchedule() As Char 'codes.xml value:filler
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PayType() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PayTypeBonus() As Char 'codes.xml value:field-item-text
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PayRate() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RetBaseRate() As Char 'codes.xml value:field-item-integer
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PayCalcRule() As Char 'codes.xml value:field-item-integer
            ''' <summary>
            ''' Each PaySplitFlag is a single character wide, whatever its codes.xml tag says.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PaySplitFlag_1() As Char 'codes.xml value:field-item-date
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PaySplitFlag_2() As Char 'codes.xml value:field-item-date
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PaySplitFlag_3() As Char 'codes.xml value:field-item-date
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PaySplitFlag_4() As Char 'codes.xml value:field-item-date
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PaySplitFlag_5() As Char 'codes.xml value:field-item-date
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PaySplitFlag_6() As Char 'codes.xml value:field-item-date
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend IncStepValue() As Char 'codes.xml value:range
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=32)> Friend BenMask2() As Char 'codes.xml value:field-item-bitstream
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend LongRule() As Char 'codes.xml value:range
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend LongExt() As Char 'codes.xml value:field-item-auto
            ''' <summary>
            ''' The three audit fields are each eight characters wide and kept as text, not as date
            ''' or time values.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char 'codes.xml value:audit-id
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char 'codes.xml value:audit-date
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char 'codes.xml value:audit-time
            ''' <summary>
            ''' By the running total of widths, BenTable is the last character of the record, at
            ''' zero-based position 445.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BenTable() As Char 'codes.xml value:FileHdr.Property:declare=True

            ''' <summary>
            ''' Measures the marshaled size of this record, allocates that many bytes of unmanaged
            ''' memory and marshals the fields into it. It then copies the bytes back into a managed
            ''' array and turns each byte into one character. The result is as long as the record is
            ''' wide, for example 446 characters when each Char marshals to one byte.
            ''' </summary>
            Friend Function AsString() As String
                'New method to generate filled structure and put in a string.
                Dim retval As String
                Try
                    Dim Q_size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' An upper bound of SizeOf minus one gives exactly SizeOf elements, so the
                    ' copy below fills the array with no slack.
                    Dim byt_Array(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim q_ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Q_size)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, q_ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(q_ptr, byt_Array, 0, Q_size)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when StructureToPtr
                        ' or Copy throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(q_ptr)
                    End Try
                    ' The conversion works only on the managed copy, which is why it can run after
                    ' the unmanaged block has been freed.
                    retval = ByteArrayToString(byt_Array)
                Catch ex As Exception
                    ' The message box blocks until someone dismisses it. Callers then receive an
                    ' ApplicationException, and the original exception type survives only inside
                    ' the message text.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                Return retval
            End Function

            ''' <summary>
            ''' Me supplies only the size and the type here. The parsed record comes back as the
            ''' return value and Me is left unchanged, so callers must use what is returned.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                'New method takes a sting of exactly the correct length and makes the struct out of them.
                Dim retval As QDBIStruct
                Try
                    ' q_size is the target width, and the padding below is based on it.
                    Dim q_size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies str as ANSI bytes plus one terminator, but
                    ' PtrToStructure reads the full record width, so a shorter str is first padded
                    ' with spaces to that width. Characters past the width are ignored. Characters
                    ' with no ANSI mapping do not come back unchanged.
                    Dim q_ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(q_size)))
                    ' PtrToStructure reads q_size bytes and fills the fields in declaration order,
                    ' so the first 3 characters become DiNo, the next 4 become YrNo, and so on.
                    retval = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(q_ptr, Me.GetType), QDBIStruct)
                    ' The ANSI copy can be freed at this point because PtrToStructure has already
                    ' copied the bytes into the new record's managed arrays.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(q_ptr)
                Catch ex As Exception
                    ' As in AsString, the error is shown and then rethrown as ApplicationException
                    ' carrying the message and stack trace as text.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                Return retval
            End Function

            ''' <summary>
            ''' Shared, so it needs no record instance. Each byte becomes one character through Chr,
            ''' so the output has as many characters as there are bytes; for example, bytes 65 and
            ''' 66 give "AB".
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The width is taken from D_SCHEDULE.sQDBIInt before the null check, but it is
                    ' used only when no byte array is given.
                    Dim size_out As Integer = System.Runtime.InteropServices.Marshal.SizeOf(PERPAY.D_SCHEDULE.sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A missing array yields a string of spaces as wide as that record, rather
                        ' than an empty string.
                        Return New String(CChar(Space(1)), size_out)
                    End If
                    Dim s As String = ""
                    ' Chr maps bytes above 127 through the current ANSI code page, so those
                    ' characters follow that code page and not the raw byte value.
                    For Each b As Byte In byteArray
                        s = s & Chr(b)
                    Next
                    Return s
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes the string as UTF-16 little-endian with two bytes per character and no byte
            ''' order mark, so "AB" gives 65, 0, 66, 0. That is twice the length of AsString's one
            ''' byte per character, so these bytes are not a record image for FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' A Nothing string makes GetBytes throw ArgumentNullException, which the Catch
                    ' below turns into a message box and an ApplicationException.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
End Class
Partial Public Class PERPAY
    Partial Public Structure D_SCHED_MATRIX
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag is set to a fresh Object only by the string constructor; a default-valued structure
        ''' leaves it Nothing.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' ExtraData is created only by the string constructor, so on a default-valued structure it
        ''' is Nothing and must be checked before use. Copying this structure copies the dictionary
        ''' reference, so the copy and the original share one dictionary.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' IsDirty starts False, and neither the constructor nor GetSize changes it.
        ''' </summary>
        Public IsDirty As Boolean


        'structure generated for database D_SCHED_MATRIX type TELTANOR
        Public SsDiNoR As String   '> $WAGETABLE*DD.pDiNo
        Public SsYrNoR As String   '> $WAGETABLE*DD.pYrNo
        Public SsNoR As String   '> $WAGETABLE*DD.pNo
        Public SsModelNoR As String   '> $WAGETABLE*DD.pModelNo
        Public SsRange As String   '> $WAGETABLE*DD.pRange
        Public SsDiNo As String   '> $WAGETABLE*DD.pDiNo
        Public SsYrNo As String   '> $WAGETABLE*DD.pYrNo
        Public SsNo As String   '> $WAGETABLE*DD.pNo
        Public SsModelNo As String   '> $WAGETABLE*DD.pModelNo
        Public DiNo As String 'codes.xml value:field-item-text
        Public YrNo As String 'codes.xml value:field-item-text
        Public IncrementType As String      '> $WAGETABLE*DD.IncTyp
        Public RangeIncType As String      '> $WAGETABLE*DD.RngTyp
        Public IncrementPercent As Double      '> $WAGETABLE*DD.IncPct
        ''' <summary>
        ''' The constructor's ReDim uses the same bound of 29. Changing the attribute without
        ''' changing the ReDim leaves the declared size and the actual array size apart.
        ''' </summary>
        <ArraySize(29)>
        Public Amount() As Double      '> $WAGETABLE*DD.Rate
        Public RangeNo As String      '> $WAGETABLE*DD.RangeNo
        Public RangeIncDollar As Double      '> $WAGETABLE*DD.RngIncDol
        <ArraySize(29)>
        Public InserviceUnits() As Integer      '> $WAGETABLE*DD.GrdPct
        <ArraySize(29)>
        Public CollegeUnits() As Integer      '> $WAGETABLE*DD.CollUnit
        Public AuditId As String      '> $AUDIT_ID
        ''' <summary>
        ''' AuditDate and AuditTime are held as a Date and an Integer here, not as character fields.
        ''' </summary>
        Public AuditDate As Date      '> $DATE8
        Public AuditTime As Integer      '> $TIME4
        ''' <summary>
        ''' sHPInt and sQDBIInt are shared, so one of each exists per type, created once. GetSize
        ''' passes them only to Marshal.SizeOf, so their field values never matter.
        ''' </summary>
        Private Shared sHPInt As New PERPAY.D_SCHED_MATRIX.HPStruct
        Private Shared sQDBIInt As New PERPAY.D_SCHED_MATRIX.QDBIStruct
        ''' <summary>
        ''' The dummy argument is ignored. It exists because a Visual Basic structure cannot declare
        ''' a parameterless Sub New, and this is the only way to run setup code. A structure made
        ''' without it keeps Tag, ExtraData and all three arrays as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
            'Arrays need to be initialized to size.
            ReDim Me.Amount(29) '> $WAGETABLE*DD.Rate
            ReDim Me.InserviceUnits(29) '> $WAGETABLE*DD.GrdPct
            ReDim Me.CollegeUnits(29) '> $WAGETABLE*DD.CollUnit
        End Sub

        ''' <summary>
        ''' Shared, so the width can be read before any record exists, for example to size a buffer.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" also selects the sQDBIInt
            ' width; any other value, including Nothing, returns the sHPInt width.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The QDBI width is the marshaled size of D_SCHED_MATRIX's own QDBIStruct, not
                    ' the D_SCHEDULE layout above.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(PERPAY.D_SCHED_MATRIX.sQDBIInt)
                Catch ex As Exception
                    ' The error text names this branch GetSizeQDBI, although the method itself is
                    ' GetSize.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_SCHED_MATRIX.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_SCHED_MATRIX.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Every other format name, including an empty string, measures sHPInt, and its
                    ' error text calls the branch GetSizeMPE.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(PERPAY.D_SCHED_MATRIX.sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_SCHED_MATRIX.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_SCHED_MATRIX.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
End Class
