' Lays out one fixed-width character record in two ways, and converts the first layout to and from
' a flat string. HPStruct is a 416-character layout. AsString marshals its char arrays into
' unmanaged memory, copies the bytes out and turns each byte into one character. FromString pads a
' string, copies it to unmanaged ANSI memory and marshals it back into a new HPStruct. Field order
' and SizeConst values alone fix each field's offset, so inserting, removing or resizing a field
' shifts every later one. QDBIStruct is a wider layout whose fields here total 534 characters, and
' it has no conversion code here. Each conversion method reports a failure in a message box and
' then rethrows it as an ApplicationException.
Imports System.Data.SqlTypes
Partial Public Class PERPAY
    Partial Public Structure M_EMP_EMER_DATA
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' With no StructLayout attribute the structure marshals sequentially with the ANSI
        ''' character set. Each Char in a ByValArray therefore takes one byte, and one-byte fields
        ''' need no padding, so the fields sit end to end. Their SizeConst values add up to 416,
        ''' which is what Marshal.SizeOf returns: the width AsString produces and FromString reads.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' DiSsn, Ssn0 and Ssn together fill offsets 0 to 11 (2 + 1 + 9 characters). QDBIStruct
            ''' covers the same twelve positions with a 3-character DiSsn and a 9-character Ssn, so
            ''' both layouts agree on every offset up to 127.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Ssn0() As Char
            ''' <summary>
            ''' Ssn starts at offset 3, right after the single Ssn0 character at offset 2.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Ssn() As Char
            ''' <summary>
            ''' PhysName occupies offsets 12 to 41.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend PhysName() As Char
            ''' <summary>
            ''' The three Phys phone parts take 3, 7 and 4 characters, at offsets 42 to 44, 45 to 51
            ''' and 52 to 55.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend PhysAreaCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
            Friend PhysPhoneNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PhysPhoneExt() As Char
            ''' <summary>
            ''' EmerPerson starts at offset 56. With its 3-, 7- and 4-character phone parts and the
            ''' 8-character EmerRelation, this group ends at offset 107.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend EmerPerson() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend EmerAreaCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
            Friend EmerPhoneNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EmerPhoneExt() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EmerRelation() As Char
            ''' <summary>
            ''' SpouseName, at offsets 108 to 127, is the last field whose position and width match
            ''' QDBIStruct.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
            Friend SpouseName() As Char
            ''' <summary>
            ''' LastPhysicalDate is 4 characters here (offsets 128 to 131) but 8 in QDBIStruct, so
            ''' every later field sits at a different position in the two layouts.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend LastPhysicalDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PreferredHospital() As Char
            ''' <summary>
            ''' Medication takes offsets 136 to 165, InsurCarrier 166 to 169 and InsurAccnt 170 to
            ''' 185.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Medication() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend InsurCarrier() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend InsurAccnt() As Char
            ''' <summary>
            ''' The twelve MedicalCodes fields are declared as separate 4-character fields and fill
            ''' offsets 186 to 233. MedicalCodes_n starts at 186 + 4*(n-1); for example,
            ''' MedicalCodes_5 starts at 202.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_12() As Char
            ''' <summary>
            ''' The six HandicapCodes fields fill offsets 234 to 257, with HandicapCodes_n at 234 +
            ''' 4*(n-1).
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend HandicapCodes_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend HandicapCodes_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend HandicapCodes_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend HandicapCodes_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend HandicapCodes_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend HandicapCodes_6() As Char
            ''' <summary>
            ''' ImmunizeCodes_1 through ImmunizeCodes_12 fill offsets 258 to 305, four characters
            ''' each.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_12() As Char
            ''' <summary>
            ''' Each ImmuDates field is 4 characters here, 306 to 353 in total, with ImmuDates_n at
            ''' 306 + 4*(n-1); for example, ImmuDates_12 starts at 350. QDBIStruct makes each of
            ''' these 8 characters wide.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmuDates_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmuDates_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmuDates_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmuDates_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmuDates_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmuDates_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmuDates_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmuDates_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmuDates_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmuDates_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmuDates_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmuDates_12() As Char
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime take 4 characters each, starting at offsets 354,
            ''' 358 and 362. QDBIStruct gives each 8.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime() As Char
            ''' <summary>
            ''' Rfu fills the last 50 positions, offsets 366 to 415. It takes part in every
            ''' conversion like any other field, so changing its size changes SizeOf and therefore
            ''' the width of every string AsString builds and FromString pads to.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend Rfu() As Char
            ''' <summary>
            ''' Builds the record text by marshaling this instance to unmanaged memory and reading
            ''' the raw bytes back. The result is SizeOf(Me) characters long with every field at its
            ''' fixed offset; for example, Ssn is at characters 3 to 11. FromString reads text in
            ''' this form back into a structure.
            ''' </summary>
            Friend Function AsString() As String
                ' ******************************************************************
                ' Create a String from structure
                '
                ' Returns:      String
                '
                ' ******************************************************************
                Try
                    ' For HPStruct SizeOf gives 416, the sum of the SizeConst values, because each
                    ' Char marshals as one byte.
                    Dim iLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' VB array bounds are inclusive, so an upper bound of SizeOf - 1 = 415 gives
                    ' exactly 416 elements, one per marshaled byte.
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The block is allocated before the inner Try. If AllocHGlobal itself fails,
                    ' there is no pointer, and the Finally that frees it is never entered.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iLen)  'Alloc unmanaged memory to hold the array
                    Try
                        ' StructureToPtr converts each Char array to ANSI bytes and writes it at
                        ' its field offset, so the unmanaged block holds the record exactly as the
                        ' declarations lay it out.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)  'Copy data from structure to array and convert to byte array
                        ' Copies all iLen bytes into the managed array. After this the unmanaged
                        ' block is no longer needed.
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, iLen)
                    Finally
                        ' Runs whether or not StructureToPtr or Copy succeeded, so an exception in
                        ' either does not leave the HGlobal block allocated.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString maps each byte to one character, which keeps the
                    ' 416-character width and the field offsets of the byte layout.
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    ' The message box is modal, so the exception reaches the caller only after the
                    ' user dismisses it. The original message and stack trace are copied into the
                    ' text rather than kept as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' Callers see an ApplicationException whatever type the original exception
                    ' had, so they cannot catch specific failure types.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                ' ******************************************************************
            End Function
            ''' <summary>
            ''' Builds a new HPStruct from record text and returns it. Me supplies only the size and
            ''' type and is not changed, so callers must use the returned value. The text is read by
            ''' position: characters 12 to 41 become PhysName, and characters 366 to 415 become Rfu.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' ******************************************************************
                ' Create structure from byte array
                '
                ' Returns:      Structure
                '
                ' ******************************************************************
                Try
                    Dim iLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)  'Get Size of structure
                    ' StringToHGlobalAnsi converts the text with the system ANSI code page into
                    ' one byte per character plus a terminating zero. PtrToStructure then reads
                    ' exactly SizeOf(Me) bytes from that copy, so a shorter text is first padded with
                    ' spaces to 416 characters, one per byte, in the form AsString produces.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))  'Alloc Unmanaged memory to hold the structure ,copy Byte to structure,get structure from pointer
                    ' PtrToStructure creates new Char arrays for the fields and fills them from
                    ' the ANSI bytes. PadRight never shortens text, so in a string longer than 416
                    ' characters the extra tail is copied to unmanaged memory but not read; it is
                    ' ignored rather than rejected.
                    Dim oStruct As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.[GetType]()), HPStruct)
                    ' The HGlobal block belongs to this method and is released once the structure
                    ' holds its own copies of the characters.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)  'Free allocated memory
                    FromString = oStruct
                Catch ex As Exception
                    ' Follows the same pattern as AsString: a modal message first, then an
                    ' ApplicationException carrying the original message and stack trace as text.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                ' ******************************************************************
            End Function
            ''' <summary>
            ''' Turns marshaled bytes into text by appending Chr of each byte, giving exactly one
            ''' character per input byte. Zero bytes stay in the string as Chr(0) characters rather
            ''' than ending it. The method is Shared and uses no instance state.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                ' ******************************************************************
                ' Convert a byte array to a string
                '
                ' Returns:      String
                '
                ' ******************************************************************
                Try
                    ' This size comes from sHPInt and is used only when no array is passed in.
                    Dim iLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    'Create a String from a byte array
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a string of iLen spaces instead of an empty
                        ' string, so the result stays at record width. Space(1) supplies the
                        ' single space character that is repeated.
                        ByteArrayToString = New [String](Space(1), iLen)
                        Exit Function
                    End If
                    ' A StringBuilder collects the characters so that each of the 416 appends does
                    ' not build a new intermediate string.
                    Dim r As New System.Text.StringBuilder
                    Dim b As Byte
                    ' For Each visits the bytes in index order, so character order matches byte
                    ' order.
                    For Each b In byteArray
                        ' Chr is called once per byte with a code from 0 to 255. The byte at
                        ' offset k becomes character k, so field offsets carry over unchanged, for
                        ' example PhysName at characters 12 to 41.
                        r.Append(Chr(b))
                    Next

                    ByteArrayToString = r.ToString
                Catch ex As Exception
                    ' Same modal-message-then-rethrow handling as the other conversion methods.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                ' ******************************************************************
            End Function
            ''' <summary>
            ''' Encodes text as little-endian UTF-16 through UnicodeEncoding: two bytes per
            ''' character with no byte-order mark. For example, 416 characters give 832 bytes, twice
            ''' the width of the one-byte-per-character form that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                ' ******************************************************************
                ' Convert a string to a byte array
                '
                ' Returns:      byte()
                '
                ' ******************************************************************
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' Passing Nothing makes GetBytes throw ArgumentNullException, which the
                    ' handler below reports and rethrows as an ApplicationException.
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_EMP_EMER_DATA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                ' ******************************************************************
            End Function

        End Structure
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBIStruct uses the same sequential ANSI marshaling as HPStruct but declares no
            ''' conversion methods here. Its 3-character DiSsn covers the positions HPStruct splits
            ''' into DiSsn and Ssn0, so offsets 0 to 127 line up between the two layouts.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend DiSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Ssn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend PhysName() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend PhysAreaCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
            Friend PhysPhoneNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PhysPhoneExt() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend EmerPerson() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend EmerAreaCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
            Friend EmerPhoneNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EmerPhoneExt() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EmerRelation() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
            Friend SpouseName() As Char
            ''' <summary>
            ''' From this field on, positions differ from HPStruct. This 8-character field occupies
            ''' offsets 128 to 135, which pushes PreferredHospital to 136 and Medication to 140
            ''' through 169.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend LastPhysicalDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PreferredHospital() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Medication() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend InsurCarrier() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend InsurAccnt() As Char
            ''' <summary>
            ''' MedicalCodes fill offsets 190 to 237 and HandicapCodes 238 to 261. They are four
            ''' characters each as in HPStruct, but start four positions later.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend MedicalCodes_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend HandicapCodes_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend HandicapCodes_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend HandicapCodes_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend HandicapCodes_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend HandicapCodes_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend HandicapCodes_6() As Char
            ''' <summary>
            ''' ImmunizeCodes_1 through ImmunizeCodes_12 fill offsets 262 to 309.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ImmunizeCodes_12() As Char
            ''' <summary>
            ''' Each ImmuDates field is 8 characters, so the twelve take 96 positions, offsets 310
            ''' to 405; for example, ImmuDates_3 starts at 326.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ImmuDates_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ImmuDates_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ImmuDates_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ImmuDates_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ImmuDates_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ImmuDates_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ImmuDates_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ImmuDates_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ImmuDates_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ImmuDates_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ImmuDates_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ImmuDates_12() As Char
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime start at offsets 406, 414 and 422, 8 characters
            ''' each. There is no Rfu field, so the trailing Emer groups follow directly from offset
            ''' 430.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditTime() As Char
            ''' <summary>
            ''' The first numbered Emer group repeats the 30/3/7/4/8 widths of EmerPerson through
            ''' EmerRelation, 52 characters in all, at offsets 430 to 481.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend EmerPerson1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend EmerAreaCode1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
            Friend EmerPhoneNo1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EmerPhoneExt1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EmerRelation1() As Char
            ''' <summary>
            ''' The second numbered group has the same widths at offsets 482 to 533, so the fields
            ''' declared here total 534 characters when marshaled.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend EmerPerson2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend EmerAreaCode2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
            Friend EmerPhoneNo2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EmerPhoneExt2() As Char
            ''' <summary>
            ''' EmerRelation2 ends at offset 533, the last position of the fields declared in this
            ''' layout.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EmerRelation2() As Char
        End Structure

    End Structure
End Class
