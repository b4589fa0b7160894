' Defines a fixed-width 222-character record layout, HPStruct, nested inside D_SCHEDULE, and
' converts it to and from a flat string. AsString marshals the structure into unmanaged memory,
' copies those bytes into a managed array, and turns each byte into one character through
' ByteArrayToString. FromString goes the other way: it pads the string, copies it as ANSI text
' into unmanaged memory, and lets PtrToStructure slice it into the Char array fields. No state is
' shared between calls beyond the instance the method runs on. The field order and SizeConst
' values alone fix every byte offset, so inserting, removing or resizing a field shifts all later
' fields in every stored record.
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure D_SCHEDULE
        Implements IMasterfileRetriever

#Region " API Structure "
        ''' <summary>
        ''' Fields are laid out sequentially with the default Ansi character set, so each Char
        ''' marshals as one byte and a field's offset is the sum of the SizeConst values above it.
        ''' For example, DiNo through BuNo take 7 × 2 = 14 bytes, so Name starts at offset 14.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' At offset 0, the first 2 characters of the record. In a managed instance each array
            ''' must be set before AsString is called, or marshalling has nothing to copy for that
            ''' field.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend YrNo As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend No As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend ModelNo As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNoX As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend YrNoX As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BuNo As Char()

            ''' <summary>
            ''' Occupies offsets 14 to 43 (30 characters). A shorter name must be space-padded by
            ''' the caller, because the layout stores no length.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MasterPay As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DoctorPay As Char()

            ''' <summary>
            ''' The ten 6-character LongBonus fields run back to back from offset 52 to 111, with
            ''' LongBonus_n starting at 52 + 6 × (n − 1). For example, LongBonus_8 covers offsets 94
            ''' to 99.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_1 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_2 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_3 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_4 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_5 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_6 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_7 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_8 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_9 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LongBonus_10 As Char()

            ''' <summary>
            ''' Offsets 112 to 115, directly after LongBonus_10.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MiscBonus As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CalcDefinition As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FteFactor As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend CalcIncrease As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MaxStep As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BegStep As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend StepIncPercent As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RangeIncPercent As Char()

            ''' <summary>
            ''' The ten 2-character LongInc fields cover offsets 132 to 151, with LongInc_n at 132 +
            ''' 2 × (n − 1).
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_1 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_2 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_3 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_4 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_5 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_6 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_7 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_8 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_9 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LongInc_10 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PctFlag As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RangeType As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Kind As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AdvanceType As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Word1 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Word2 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AdvanceVector As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RangeIncType As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MdType As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RoundRule As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PayClass As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend StepIncType As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend CalcPriority As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DefaultCalendar As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend FaCutoffDate As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PaySchedule As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PayType As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PayTypeBonus As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PayRate As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RetBaseRate As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PayCalcRule As Char()

            ''' <summary>
            ''' The six 1-character PaySplitFlag fields sit at offsets 194 to 199, one flag per
            ''' character.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PaySplitFlag_1 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PaySplitFlag_2 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PaySplitFlag_3 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PaySplitFlag_4 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PaySplitFlag_5 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PaySplitFlag_6 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend IncStepValue As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Word3 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Word4 As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Ben64Active As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend BenTable As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LongRule As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend LongExt As Char()

            ''' <summary>
            ''' The three 4-character audit fields are the last 12 bytes, offsets 210 to 221.
            ''' AuditTime ends at 221, which makes the total marshalled size 222.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate As Char()

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime As Char()

            ''' <summary>
            ''' Builds the flat record by letting the marshaller write every field at its fixed
            ''' offset. The result has exactly SizeOf(Me) characters, one per byte, in the same
            ''' layout that FromString reads back.
            ''' </summary>
            Friend Function AsString() As String
                Dim len As Integer
                Dim str As Byte()
                Dim buffer As IntPtr
                Try
                    ' SizeOf depends only on the declared layout, so it is 222 whatever the fields
                    ' currently hold.
                    len = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Sizes the byte array from 0 to len − 1, so it holds exactly len bytes to
                    ' match the Copy call below.
                    ReDim str(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    ' Alloc a pointer and copy the struct to unmanaged memory. 
                    buffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(len)
                    Try
                        ' StructureToPtr writes each Char array as ANSI bytes into its slot at the
                        ' offsets computed from the SizeConst values.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, buffer, True)
                        ' Copy the bytes from unmanaged memory to the managed Byte array. 
                        System.Runtime.InteropServices.Marshal.Copy(buffer, str, 0, len)
                        ' Free the unmanaged memory allocated above. 
                    Finally
                        ' Placed in Finally, so the unmanaged block is released even when
                        ' StructureToPtr or Copy throws. The outer Catch then reports the failure.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
                    End Try
                    ' Each byte becomes one character, which keeps the string position equal to
                    ' the byte offset. For example, character 14 is the first character of Name.
                    Return ByteArrayToString(str)
                Catch ex As Exception
                    ' Shows the message and stack trace in a dialog first, then rethrows as
                    ' ApplicationException with the same text. Callers see only
                    ' ApplicationException, and the original exception type survives only inside
                    ' the message string.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses a flat record into a new HPStruct and leaves Me unchanged. PtrToStructure
            ''' reads SizeOf(Me) bytes, 222, from the buffer, so a shorter str is first padded with
            ''' spaces to that length. Characters past position 222 are never read.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Dim len As Integer
                Dim buffer As IntPtr
                Dim tmp As HPStruct
                Try
                    ' As in AsString, this size comes from the type layout, so the values in Me's
                    ' fields have no effect on the parse.
                    len = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Alloc a global and copy the string to that memory 
                    buffer = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
                    ' Use PtrToStructure to get the structure object from the unmanaged pointer.
                    tmp = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(buffer, Me.GetType()), HPStruct)
                    ' free the previously allocated memory 
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
                    Return tmp
                Catch ex As Exception
                    ' Uses the same reporting pattern as AsString: a dialog first, then an
                    ' ApplicationException whose message carries the original message and stack
                    ' trace.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts raw record bytes into a string with one character per byte, so string
            ''' length and positions match the byte layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Dim str As String
                Dim bytes As Byte
                Dim len As Integer
                Try
                    ' This length is used only for the Nothing case below; a non-null array sets
                    ' the result length by its own size.
                    len = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a blank record of len spaces instead of an empty
                        ' string, so callers still get a full-width record.
                        Return New String(CChar(Space(1)), len)
                    End If
                    ' An empty, non-null array skips the loop and returns "", not a space-filled
                    ' record.
                    str = ""
                    For Each bytes In byteArray
                        ' Chr maps bytes 0 to 127 to the same ASCII characters and maps higher
                        ' bytes through the current ANSI code page. This matches how
                        ' StringToHGlobalAnsi encodes in FromString, so the two methods round-trip
                        ' on the same machine. Building the string by repeated concatenation
                        ' creates a new string for each of the 222 bytes.
                        str = str & Chr(bytes).ToString
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes with UTF-16, two bytes per character, so its output is not the single-byte
            ''' layout that ByteArrayToString expects. For example, "AB" gives 4 bytes, not 2.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding writes little-endian UTF-16 with no byte-order mark, and
                    ' GetBytes throws ArgumentNullException for Nothing. That exception reaches
                    ' the Catch below and is rethrown as ApplicationException.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
#End Region
    End Structure

End Class
