Partial Public Class PERPAY
#Region "VOLDED_FREQ"
    Partial Public Structure VOLDED_FREQ
        Implements TELTANORNetBase.IMasterfileRetriever
#Region "HP Structure"
        ''' <summary>
        ''' Layout of one frequency record. With no StructLayout attribute a VB structure is laid
        ''' out in sequence, so declaration order is byte order. Reordering, adding or resizing a
        ''' field moves every later offset.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' The SizeConst values add up to 160 characters. That is 2+30+8+2+2+2+2 = 48 for the
            ''' header, 52 one-character period flags to reach 100, 48 unused to reach 148, and 3×4
            ''' audit characters to reach 160.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Freq As Char()
            ''' <summary>
            ''' Name starts at offset 2, right after the two Freq characters, and runs through
            ''' offset 31. Its slot width comes from SizeConst, not from the length of whatever
            ''' array a caller assigns.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name As Char()
            ''' <summary>
            ''' Abbr occupies offsets 32 to 39. Changing Name's width of 30 would move Abbr and
            ''' every field after it.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Abbr As Char()
            ''' <summary>
            ''' PayCycle sits at offsets 40 and 41, the first of four two-character fields that end
            ''' the header.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PayCycle As Char()
            ''' <summary>
            ''' Flag2 occupies offsets 42 and 43.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Flag2 As Char()
            ''' <summary>
            ''' Flag3 occupies offsets 44 and 45.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Flag3 As Char()
            ''' <summary>
            ''' Flag4 occupies offsets 46 and 47. It ends the 48-character header, so the next
            ''' field, PeriodFlags_1, begins at 48.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Flag4 As Char()
            ''' <summary>
            ''' Each pay period has its own one-character field, so period n sits at offset 47+n.
            ''' For example, PeriodFlags_1 is at 48, PeriodFlags_10 at 57 and PeriodFlags_52 at 99.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_1 As Char()
            ''' <summary>
            ''' By the 47+n rule, PeriodFlags_2 is at offset 49, directly after PeriodFlags_1.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_2 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_3 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_4 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_5 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_6 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_7 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_8 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_9 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_10 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_11 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_12 As Char()
            ''' <summary>
            ''' PeriodFlags_13 is at offset 47+13 = 60.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_13 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_14 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_15 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_16 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_17 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_18 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_19 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_20 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_21 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_22 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_23 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_24 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_25 As Char()
            ''' <summary>
            ''' PeriodFlags_26 is at offset 47+26 = 73, halfway through the 52 flags.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_26 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_27 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_28 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_29 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_30 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_31 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_32 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_33 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_34 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_35 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_36 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_37 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_38 As Char()
            ''' <summary>
            ''' PeriodFlags_39 is at offset 47+39 = 86.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_39 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_40 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_41 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_42 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_43 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_44 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_45 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_46 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_47 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_48 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_49 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_50 As Char()
            ''' <summary>
            ''' PeriodFlags_51 is at offset 47+51 = 98.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_51 As Char()
            ''' <summary>
            ''' PeriodFlags_52 is the last flag. The byte after it, offset 100, is where Unused
            ''' begins, so adding a 53rd flag would push Unused and all three audit stamps up by
            ''' one.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_52 As Char()
            ''' <summary>
            ''' This field only holds space. Removing it would move AuditId from offset 148 down to
            ''' 100 and break every stored record.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=48)>
            Friend Unused As Char()
            ''' <summary>
            ''' The audit stamps start at offset 148 and are 4 characters each: AuditId 148,
            ''' AuditDate 152, AuditTime 156.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId As Char()
            ''' <summary>
            ''' AuditDate is four characters wide, like AuditId. These narrow stamps are what keep
            ''' this layout at 160 characters, against 172 in QDBIStruct.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate As Char()
            ''' <summary>
            ''' AuditTime ends at offset 159, the last character of the record. Widening it to
            ''' QDBIStruct's 8 would make SizeOf 164 (160 + 4), and every string this layout reads
            ''' or writes would change length.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime As Char()

            ''' <summary>
            ''' Renders the record as its fixed-width text form, one character per marshaled byte.
            ''' </summary>
            Friend Function AsString() As String

                ' The outer Try catches failures from SizeOf, from allocation, from marshaling and
                ' from ByteArrayToString alike. Each one ends in the same message box and rethrow.
                Try
                    ' SizeOf boxes Me and measures the marshaled size, which comes from the
                    ' SizeConst values and not from the current array lengths. For this layout
                    ' that is 160.
                    Dim Size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A VB array declaration gives the upper bound, so SizeOf − 1 = 159 yields 160
                    ' elements, indices 0 to 159, one per marshaled byte. SizeOf is called a
                    ' second time here and returns the same value as Size.
                    Dim Arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' AllocHGlobal returns Size bytes of unmanaged memory. They must be released
                    ' with FreeHGlobal, which the Finally below does even if marshaling throws.
                    Dim Ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Size)
                    ' StructureToPtr copies each Char array into its fixed slot in the unmanaged
                    ' block.
                    Try
                        ' Fields are written in declaration order at the offsets given above. For
                        ' example, Freq lands in bytes 0 and 1, PeriodFlags_1 in byte 48 and
                        ' AuditTime in bytes 156 to 159.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, Ptr, True)
                        ' Arr and Size both come from SizeOf, so the copy fills Arr exactly.
                        Runtime.InteropServices.Marshal.Copy(Ptr, Arr, 0, Size)
                        ' Arr is a managed copy, so the unmanaged block can be released before the
                        ' conversion below.
                    Finally
                        ' The Finally runs whether StructureToPtr or Copy succeeded or threw. An
                        ' exception in either still releases the 160-byte block before control
                        ' reaches the outer Catch.
                        Runtime.InteropServices.Marshal.FreeHGlobal(Ptr)
                    End Try
                    ' ByteArrayToString turns byte i of Arr into character i of the result. The
                    ' returned string is therefore 160 characters long, and each field keeps its
                    ' byte offset as its character index.
                    Return ByteArrayToString(Arr)

                Catch ex As Exception
                    ' The message box blocks until dismissed, then the failure is rethrown. Only
                    ' the original message and stack trace travel as text; the original exception
                    ' is not attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Callers always receive ApplicationException here, whatever the original
                    ' exception type was. A caller therefore cannot catch by the marshaling
                    ' exception's own type; the original text survives only inside Message.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Returns a new structure built from str and leaves the instance it is called on
            ''' unchanged, so callers must use the return value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                ' This Try covers sizing, padding, marshaling and the release of the buffer. An
                ' exception in any of them produces the FromString message box and an
                ' ApplicationException.
                Try
                    ' Size is 160 here and is used only as the pad width for str. A 10-character
                    ' str, for example, becomes those 10 characters followed by 150 spaces.
                    Dim Size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes str as ANSI bytes plus a terminating null. A
                    ' character that maps to more than one byte shifts every field after it.
                    Dim Ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    ' PtrToStructure reads the layout's full size from Ptr, whatever the length of
                    ' str. A shorter str was padded with spaces to the whole 160-character record;
                    ' each character must give one ANSI byte, or later fields are read from the
                    ' wrong place.
                    Dim Tmp As Object = Runtime.InteropServices.Marshal.PtrToStructure(Ptr, Me.GetType)
                    ' If PtrToStructure gives Nothing, a default HPStruct with all arrays Nothing
                    ' is returned instead of failing.
                    Dim t As HPStruct = If(Tmp Is Nothing, New HPStruct, CType(Tmp, HPStruct))
                    ' When str is Nothing, StringToHGlobalAnsi returns IntPtr.Zero and
                    ' PtrToStructure returns Nothing for it. FreeHGlobal does nothing with
                    ' IntPtr.Zero, so a null str ends in the default HPStruct without an
                    ' exception. Otherwise t's arrays are managed copies, so releasing the block
                    ' here leaves them intact.
                    Runtime.InteropServices.Marshal.FreeHGlobal(Ptr)
                    ' Each array in t has exactly its SizeConst length and keeps its trailing
                    ' spaces. For a 10-character str, Freq gets the first two characters and Name
                    ' gets the next eight followed by 22 spaces; every later field is spaces. A
                    ' str longer than 160 characters contributes only its first 160.
                    Return t

                Catch ex As Exception
                    ' The box shows the original message and stack trace and blocks until the user
                    ' dismisses it; only then does the rethrow below run.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' As in AsString, the caller receives an ApplicationException carrying only
                    ' the text, whatever the original exception type was.
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Converts raw record bytes to text one byte per character, keeping each field at the
            ''' same offset in the string as in the byte block.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String

                ' This Try also covers SizeOf(sHPInt). A failure measuring sHPInt therefore fails
                ' the conversion even when byteArray holds data and the null branch is never
                ' taken.
                Try
                    ' The null case returns a string of spaces whose length is
                    ' Marshal.SizeOf(sHPInt), so callers still get a record-length string.
                    Dim ByteSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' Only Nothing takes this branch. An empty array skips it, the loop runs zero
                    ' times, and the method returns an empty string rather than a record of
                    ' spaces.
                    If byteArray Is Nothing Then
                        ' CChar(Space(1)) is a single space character, and New String repeats it
                        ' ByteSize times to produce a blank record of that length.
                        Return New String(CChar(Space(1)), ByteSize)
                    End If
                    ' The builder collects one character per byte. Its final length is set by the
                    ' input array, not by any record size.
                    Dim sb As New System.Text.StringBuilder
                    ' For Each walks the array from index 0 upward. Character i of the result
                    ' therefore comes from byte i, which keeps, for example, PeriodFlags_1 at
                    ' index 48 and AuditId at index 148.
                    For Each b As Byte In byteArray
                        ' Chr maps values 0 to 127 to ASCII. Values 128 to 255 go through the
                        ' current thread's code page. Each byte becomes one character, so a
                        ' 160-byte record gives a 160-character string.
                        sb.Append(Chr(b))
                    Next
                    ' The result length equals byteArray.Length. The method does not compare it
                    ' with the record size, so a 172-byte array gives a 172-character string and a
                    ' 10-byte array a 10-character one.
                    Return sb.ToString

                Catch ex As Exception
                    ' The box shows the failure before the rethrow; the text names
                    ' ByteArrayToString without the word Internal that the other two methods use.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' As elsewhere, the caller receives only an ApplicationException carrying the
                    ' original message and stack trace as text.
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Encodes str as UTF-16 little-endian, two bytes per character. That is a different
            ''' form from the one-byte-per-character text that AsString produces and FromString
            ''' reads, so the result is not a record byte block. A Nothing str makes GetBytes throw,
            ''' which ends in the Catch below; an empty string gives an empty array.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                ' GetBytes is the only call that can fail here, for instance on a Nothing str. Its
                ' exception becomes the message box and ApplicationException below.
                Try
                    ' UnicodeEncoding writes UTF-16 little-endian with two bytes per character and
                    ' no byte order mark. A 160-character string gives 320 bytes, unlike the
                    ' one-byte-per-character form ByteArrayToString reads.
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)

                Catch ex As Exception
                    ' The message text names StringToByteArray, so a failure here can be told
                    ' apart from the other conversions.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The rethrown ApplicationException carries the original message and stack
                    ' trace as text only.
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
        End Structure
#End Region
#Region "QDBI Structure"
        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Same field order as HPStruct, but the three audit stamps are 8 characters wide. That
            ''' makes this record 172 characters: AuditId 148, AuditDate 156, AuditTime 164.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Freq As Char()
            ''' <summary>
            ''' Up to Unused, every field here has the same width and offset as in HPStruct. Name
            ''' again spans offsets 2 to 31.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name As Char()
            ''' <summary>
            ''' Abbr occupies offsets 32 to 39, as in HPStruct.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Abbr As Char()
            ''' <summary>
            ''' PayCycle sits at offsets 40 and 41. Flag2, Flag3 and Flag4 follow at 42, 44 and 46,
            ''' ending the 48-character header.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PayCycle As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Flag2 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Flag3 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Flag4 As Char()
            ''' <summary>
            ''' PeriodFlags_1 starts the flag block at offset 48, and period n again sits at 47+n.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_1 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_2 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_3 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_4 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_5 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_6 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_7 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_8 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_9 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_10 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_11 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_12 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_13 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_14 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_15 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_16 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_17 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_18 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_19 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_20 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_21 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_22 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_23 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_24 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_25 As Char()
            ''' <summary>
            ''' PeriodFlags_26 is at offset 47+26 = 73, the same position as in HPStruct.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_26 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_27 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_28 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_29 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_30 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_31 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_32 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_33 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_34 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_35 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_36 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_37 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_38 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_39 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_40 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_41 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_42 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_43 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_44 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_45 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_46 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_47 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_48 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_49 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_50 As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_51 As Char()
            ''' <summary>
            ''' PeriodFlags_52 is at offset 99, the last flag before Unused.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PeriodFlags_52 As Char()
            ''' <summary>
            ''' Unused spans offsets 100 to 147, exactly as in HPStruct. Everything before offset
            ''' 148 is therefore laid out alike in both structures, and only what follows differs.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=48)>
            Friend Unused As Char()
            ''' <summary>
            ''' The wider stamps are the only size difference from HPStruct. Offsets up to 148
            ''' match, so the leading fields line up between the two layouts.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId As Char()
            ''' <summary>
            ''' AuditDate is eight characters wide here. Its start moves from 152 in HPStruct to
            ''' 156, because AuditId before it also doubled in width.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate As Char()
            ''' <summary>
            ''' AuditTime ends at offset 171, the last character of the record: 148 + 3 × 8 = 172.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime As Char()
            ''' <summary>
            ''' Same conversion as HPStruct.AsString, giving the 172-character form of this layout.
            ''' </summary>
            Friend Function AsString() As String

                ' The outer Try catches failures from sizing, allocation, marshaling and
                ' conversion alike, then reports and rethrows them.
                Try
                    ' SizeOf gives 172 for this layout: the 148 characters shared with HPStruct
                    ' plus three 8-character stamps.
                    Dim Size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' An upper bound of 171 yields 172 elements, one per marshaled byte, indices 0
                    ' to 171.
                    Dim Arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The block is Size bytes, 172 here, and must be released with FreeHGlobal,
                    ' which the Finally below guarantees.
                    Dim Ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Size)
                    ' The inner Try pairs the allocation above with the release in Finally, so
                    ' marshaling failures do not leave the block allocated.
                    Try
                        ' Fields are written in declaration order, so Freq lands in bytes 0 and 1
                        ' and PeriodFlags_1 in byte 48, matching HPStruct up to offset 148.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, Ptr, True)
                        ' Arr and Size both come from SizeOf, so all 172 bytes are copied and Arr
                        ' is filled exactly.
                        Runtime.InteropServices.Marshal.Copy(Ptr, Arr, 0, Size)
                    Finally
                        ' The Finally releases the block whether StructureToPtr or Copy succeeded
                        ' or threw, before the outer Catch runs.
                        Runtime.InteropServices.Marshal.FreeHGlobal(Ptr)
                    End Try
                    ' Arr holds the 172 marshaled bytes in offset order and is passed on for
                    ' conversion to the record text.
                    Return ByteArrayToString(Arr)

                Catch ex As Exception
                    ' The text matches the HPStruct message, so the message alone does not show
                    ' which of the two layouts failed.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Callers receive an ApplicationException whatever the original failure was.
                    ' The shared text gives no sign that this 172-character layout, rather than
                    ' HPStruct, raised it.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
        End Structure
#End Region
    End Structure
#End Region
End Class
