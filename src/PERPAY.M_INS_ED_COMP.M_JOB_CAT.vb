' Converts two masterfile record types, M_INS_ED_COMP and M_JOB_CAT, between ordinary .NET fields
' and fixed-width character records in one of two layouts: "QDBI", or an HP layout for any other
' format name. Writing fills a layout buffer field by field through QSSHPNET converters. It then
' marshals that buffer to unmanaged memory and copies it back out as one character per byte.
' Reading goes the other way: the text is padded, marshaled into a layout structure that slices it
' by position, and each slice is converted back into a typed field. The layout buffers are shared
' by all values of a type, so they hold whichever record was processed last.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY


    Partial Structure M_INS_ED_COMP : Implements IMasterfileRetriever

        Public Dist As String
        ''' <summary>
        ''' Code is numeric here, unlike the text Code of M_JOB_CAT. FromString runs the 8-character
        ''' field through HPUnsignedNumToVar and CInt, so text CInt cannot convert, or a number
        ''' outside Integer range, raises an exception that is reported and rethrown below.
        ''' </summary>
        Public Code As Integer
        Public Name As String
        Public NameAbbr As String
        ''' <summary>
        ''' MaxHours stays text: FromString copies its 4-character field through HPStrToVBStr in
        ''' both layouts without reading a number from it.
        ''' </summary>
        Public MaxHours As String
        Public AuditId As String
        ''' <summary>
        ''' AuditDate and AuditTime are decoded differently per layout. QDBI reads 8-character
        ''' fields with the unsigned-number helpers, while the HP layout reads 4-character fields
        ''' with the COMP helpers.
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer


        ''' <summary>
        ''' Builds and returns a new record from one fixed-width record string; the value it is
        ''' called on is not changed. The string is first parsed into the matching layout buffer.
        ''' Each Char array is then turned into a String and passed to the QSSHPNET converter for
        ''' that field's type.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_INS_ED_COMP
            Try
                Dim NewRec As New M_INS_ED_COMP(Nothing)
                ' The format name is trimmed and upper-cased, so " qdbi " selects the QDBI branch.
                ' Any other value falls to the HP branch, including an empty string or Nothing,
                ' because Trim and UCase yield an empty string for those.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed structure is stored back in sQDBIInt, so after this call that
                        ' buffer holds this string's fields until the next read or write replaces
                        ' them.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The QDBI Dist field is three characters wide and is narrowed through
                        ' DeflateString with width 2 and fill "0". The HP branch keeps its
                        ' two-character Dist as plain text, and M_JOB_CAT.AsString goes the other
                        ' way with InflateString to width 3.
                        NewRec.Dist = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                        NewRec.Code = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Code), 0))
                        NewRec.Name = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                        NewRec.NameAbbr = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                        NewRec.MaxHours = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MaxHours))
                        NewRec.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        NewRec.AuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        NewRec.AuditTime = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        NewRec.Dist = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                        NewRec.Code = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Code), 0))
                        NewRec.Name = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                        NewRec.NameAbbr = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                        NewRec.MaxHours = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MaxHours))
                        NewRec.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        ' The HP layout stores date and time as COMP values, so they go through
                        ' COMPToVBDate and COMPToVar rather than the unsigned-number helpers used
                        ' for QDBI.
                        NewRec.AuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        NewRec.AuditTime = CInt(TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                End Select
                Return NewRec
            Catch ex As Exception
                ' The message box blocks until the user closes it. The rethrown
                ' ApplicationException carries the original message and stack trace only as text,
                ' with no InnerException. A failure inside sHPInt.FromString or
                ' sQDBIInt.FromString is reported and wrapped there first, so it reaches this
                ' handler as a second dialog and a second layer of wrapping.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw (New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
            End Try
        End Function

        ''' <summary>
        ''' Serializes the value this is called on through AsString; the obj argument plays no part
        ''' in the result.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new record from FromString boxed as the interface type; the value this is
        ''' called on is left as it was.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


        ''' <summary>
        ''' Fixed HP layout of 64 characters, fields back to back in declaration order: Dist 0–1,
        ''' Code 2–9, Name 10–39, NameAbbr 40–47, MaxHours 48–51, AuditId 52–55, AuditDate 56–59,
        ''' AuditTime 60–63. Changing any SizeConst shifts every later field and the record length.
        ''' </summary>
        Private Structure HPStruct

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Dist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Code() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MaxHours() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime() As Char

            ''' <summary>
            ''' Marshals the structure into unmanaged memory and copies those bytes into a managed
            ''' array. Each byte then becomes one character, so the result is SizeOf characters
            ''' long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim mySize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The upper bound is SizeOf minus one, so the array holds exactly SizeOf
                    ' bytes, the count Marshal.Copy reads.
                    Dim myBytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte 'create byte array to hold information
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mySize) 'allocate a pointer location the size of information

                    'copy structure information into pointer
                    Try
                        ' Each Char array is written as SizeConst one-byte characters in
                        ' declaration order. The block is released in Finally so a marshaling or
                        ' copy error does not leave it allocated.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        'copy native memory to managed memory
                        System.Runtime.InteropServices.Marshal.Copy(ptr, myBytes, 0, mySize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr) 'free memory
                    End Try
                    Return (ByteArrayToString(myBytes)) 'call private function in this structure to return string from byte arrays
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw (New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                End Try
            End Function

            ''' <summary>
            ''' Parses one record string into a new HPStruct value, which callers must store because
            ''' the buffer it is called on is not updated. The string is copied to unmanaged ANSI
            ''' memory and read back through the structure layout.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim sz As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A shorter str is first padded with spaces to the record length (64 here),
                    ' because PtrToStructure reads SizeOf bytes from a buffer that holds only
                    ' the string's characters plus a terminator.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
                    ' PtrToStructure reads exactly sz bytes and splits them by field position, so
                    ' characters past sz are ignored. For a 70-character input only the first 64
                    ' are used. A 10-character input fills Dist and Code from its text and leaves
                    ' every field from Name on as spaces.
                    Dim dt As HPStruct = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return dt
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw (New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr. Bytes below 128 give the same ASCII
            ''' characters, while higher values depend on the current code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields a blank record of the layout length, 64 spaces here,
                    ' instead of an empty string.
                    If byteArray Is Nothing Then Return New String(Space(1), size)
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return (sb.ToString())
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw (New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding produces two bytes per character, so a 64-character record becomes
            ''' 128 bytes; this is not the one-byte-per-character form ByteArrayToString reads. A
            ''' Nothing string makes GetBytes throw, which is then wrapped below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw (New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Fixed QDBI layout of 77 characters: Dist 0–2, Code 3–10, Name 11–40, NameAbbr 41–48,
        ''' MaxHours 49–52, AuditId 53–60, AuditDate 61–68, AuditTime 69–76. Compared with the HP
        ''' layout, Dist is one character wider and the three audit fields are eight wide instead of
        ''' four.
        ''' </summary>
        Private Structure QDBIStruct

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
            Friend Dist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Code() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MaxHours() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime() As Char

            ''' <summary>
            ''' Uses the same marshal-and-copy steps as the HP version, so the result is 77
            ''' characters, one per byte of the marshaled structure.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim mySize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim myBytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte 'create byte array to hold information
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mySize) 'allocate a pointer location the size of information
                    'copy structure information into pointer
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, myBytes, 0, mySize) 'copy native memory to managed memory
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr) 'free memory
                    End Try
                    Return (ByteArrayToString(myBytes)) 'call private function in this structure to return string from byte arrays
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw (New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                End Try
            End Function

            ''' <summary>
            ''' Parses a QDBI record by position: characters 11 to 40 become Name and 69 to 76
            ''' become AuditTime. Text past position 76 is not read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim sz As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A shorter str is first padded with spaces to 77 characters for the
                    ' same reason as in the HP reader.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
                    Dim dt As QDBIStruct = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return dt
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw (New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The length comes from sQDBIInt, so a Nothing array gives 77 spaces here.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(Space(1), size)
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return (sb.ToString())
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw (New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                End Try
            End Function

            ''' <summary>
            ''' As in the HP layout, this yields two bytes per character, not the single-byte record
            ''' form.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw (New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_INS_ED_COMP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                End Try
            End Function

        End Structure

    End Structure

    Partial Structure M_JOB_CAT : Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are created only by the New(dummy) constructor. A value made with the
        ''' default structure initializer has both set to Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' IsDirty travels with the record; AsString and GetSize neither read nor change it.
        ''' </summary>
        Public IsDirty As Boolean

        ''' <summary>
        ''' VB structures cannot declare a parameterless constructor, so this one takes a parameter
        ''' whose value is never read.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub


        ''' <summary>
        ''' One buffer per layout is shared by every M_JOB_CAT value. AsString overwrites its fields
        ''' and reads them straight back, and GetSize measures it, so after a call its contents
        ''' belong to the last record serialized.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct


        '        DB__JOB_CAT
        '        Job Category Code File
        Public Dist As String
        ''' <summary>
        ''' Code is text here, padded to the 4-character Code field in both layouts.
        ''' </summary>
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer


        ''' <summary>
        ''' Returns the marshaled size of the layout buffer for the chosen format. The fields
        ''' declared below add up to 69 characters for QDBI and 56 for the HP layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' The name is trimmed and upper-cased, as in AsString. "qdbi" gets the QDBI
            ' size here, matching the QDBI layout from AsString.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try

                    ' SizeOf depends only on the structure's layout, not on what the shared buffer
                    ' holds, so the result is the same on every call.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw (New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw (New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                End Try
            End If
        End Function

        Partial Private Structure HPStruct

            ''' <summary>
            ''' HP positions for the fields declared here: Dist 0–1, Code 2–5, Name 6–35, NameAbbr
            ''' 36–43, AuditId 44–47, AuditDate 48–51, AuditTime 52–55, 56 characters in all. Unlike
            ''' M_INS_ED_COMP, there is no MaxHours field.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Dist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Code() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime() As Char

        End Structure

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' QDBI positions for the fields declared here: Dist 0–2, Code 3–6, Name 7–36, NameAbbr
            ''' 37–44, AuditId 45–52, AuditDate 53–60, AuditTime 61–68, 69 characters in all.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
            Friend Dist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Code() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime() As Char

        End Structure


        ''' <summary>
        ''' Writes each field of this record into the shared buffer for the chosen layout,
        ''' converting it with QSSHPNET, and returns that buffer's text. Text fields that are
        ''' Nothing are written as spaces of the field width, so Nothing and an empty string give
        ''' the same output.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"

                    Try
                        ' All seven fields declared in QDBIStruct are assigned on each call, so no
                        ' field value from a previously serialized record carries over into this
                        ' one.
                        With sQDBIInt
                            If Me.Dist IsNot Nothing Then
                                ' Dist is padded to 3 before InflateString with fill "0", so "A"
                                ' goes in as "A" followed by two spaces.
                                .Dist = TELTANORNetBase.QSSHPNET.InflateString(Me.Dist.PadRight(3), 3, "0", False)
                            Else
                                .Dist = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If Me.Code IsNot Nothing Then
                                ' PadRight only lengthens. "CLK" becomes "CLK " to fill 4
                                ' characters, but a value longer than the width reaches
                                ' VBStrToHPStr at full length.
                                .Code = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Code.PadRight(4), 4)
                            Else
                                .Code = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Me.Name IsNot Nothing Then
                                .Name = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30)
                            Else
                                .Name = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Me.NameAbbr IsNot Nothing Then
                                .NameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Me.AuditId IsNot Nothing Then
                                ' AuditId is 8 characters wide in the QDBI layout but 4 in the HP
                                ' layout below, so the same value is padded differently per
                                ' format.
                                .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(8), 8)
                            Else
                                .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' AuditDate and AuditTime are value types and cannot be Nothing, so
                            ' they need no check. An unset AuditDate is Date's default value and
                            ' an unset AuditTime is 0.
                            .AuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate)
                            .AuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8, 0)

                        End With
                        Return sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw (New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                    End Try
                ' Every format name other than QDBI, including an empty one, takes the HP layout.
                Case Else
                    Try
                        With sHPInt

                            If Me.Dist IsNot Nothing Then
                                ' In the HP layout Dist is plain two-character text, with no
                                ' InflateString step.
                                .Dist = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Dist.PadRight(2), 2)
                            Else
                                .Dist = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.Code IsNot Nothing Then
                                .Code = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Code.PadRight(4), 4)
                            Else
                                .Code = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Me.Name IsNot Nothing Then
                                .Name = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30)
                            Else
                                .Name = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Me.NameAbbr IsNot Nothing Then
                                .NameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Me.AuditId IsNot Nothing Then
                                .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(4), 4)
                            Else
                                .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' The HP layout uses the COMP converters for date and time, as the HP
                            ' branch of M_INS_ED_COMP.FromString does when reading.
                            .AuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(Me.AuditDate)
                            .AuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(Me.AuditTime, 8, 0)

                        End With
                        Return sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw (New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_JOB_CAT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                    End Try

            End Select

        End Function

    End Structure


End Class
