' Converts a D_EMP_DEGREE record to and from a fixed-width character record in one of two layouts,
' chosen by a format string: "QDBI" gives a 68-character layout, and any other value gives an HP
' layout of 50 characters. The public AsString encodes each field through the conversion helpers
' into the staging record sQDBIInt or sHPInt. That nested structure then marshals itself into
' unmanaged memory and reads the bytes back as a string. FromString runs the other way: the nested
' FromString marshals the text into the staging record, then each slot is decoded into a new
' D_EMP_DEGREE. ObjectToString and StringToObject expose this pair through IMasterfileRetriever,
' and every failure shows a message box and then throws an ApplicationException.
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


    Partial Public Structure D_EMP_DEGREE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' DiSsn takes two characters in the HP layout and three in the QDBI layout; the QDBI read
        ''' deflates the value back to two.
        ''' </summary>
        Public DiSsn As String
        ''' <summary>
        ''' Ssn0 has a one-digit slot only in the HP layout. A QDBI write drops it, and a QDBI read
        ''' leaves it at 0 from New D_EMP_DEGREE.
        ''' </summary>
        Public Ssn0 As Int32
        Public Ssn As Int32
        ''' <summary>
        ''' DiNo has its own two-character slot only in the HP layout. The QDBI write does not store
        ''' it, and the QDBI read fills it from the DiSsn slot.
        ''' </summary>
        Public DiNo As String
        Public Institution As Int32
        Public Degree As String
        Public DateStamp As Date
        Public Major As String
        Public Minor As String
        ''' <summary>
        ''' Units passes through helpers called with the arguments 5 and 2 in both layouts, into
        ''' eight characters for QDBI and four for HP.
        ''' </summary>
        Public Units As Double
        ''' <summary>
        ''' AuditId is written to eight characters in QDBI and four in HP.
        ''' </summary>
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Int32


        ''' <summary>
        ''' The format test runs first. Then one branch fills every slot of its staging record
        ''' before that record's AsString is called, so no slot carries a value from an earlier
        ''' call. Each Nothing string field is written as spaces of the slot width, so a partly
        ''' filled record still yields a full-length string.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim retstr As String
            Dim strUCase As String

            ' Case and surrounding spaces are ignored: " Qdbi " becomes "QDBI" and takes the QDBI
            ' branch, while any other value, such as "HP", takes the HP branch.
            strUCase = Trim(UCase(DataFormatString))
            If strUCase = "QDBI" Then
                Try
                    With sQDBIInt
                        ' PadRight only lengthens, so a value longer than its slot reaches the
                        ' helper unchanged. DiSsn is padded to three, the QDBI width, and then
                        ' passed to InflateString with "0" for that same width.
                        If Not Me.DiSsn Is Nothing Then .DiSsn = InflateString(Me.DiSsn.PadRight(3), 3, "0", False) Else .DiSsn = InflateString(Space(3), 3, "0", False)
                        ' Ssn keeps nine digits in both layouts, and Institution keeps six.
                        .Ssn = VarToHPUnsignedNum(Me.Ssn, 9, 0) '9,0)
                        .Institution = VarToHPUnsignedNum(Me.Institution, 6, 0) '6,0)
                        If Not Me.Degree Is Nothing Then .Degree = VBStrToHPStr(Me.Degree.PadRight(2), 2) Else .Degree = VBStrToHPStr(Space(2), 2)
                        ' DateStamp and AuditDate fill eight-character slots here, against four in
                        ' the HP layout.
                        .DateStamp = VBDateToHPUnsignedNum(Me.DateStamp) '8)
                        If Not Me.Major Is Nothing Then .Major = VBStrToHPStr(Me.Major.PadRight(4), 4) Else .Major = VBStrToHPStr(Space(4), 4)
                        If Not Me.Minor Is Nothing Then .Minor = VBStrToHPStr(Me.Minor.PadRight(4), 4) Else .Minor = VBStrToHPStr(Space(4), 4)
                        .Units = VarToQDBISignedNum(Me.Units, 5, 2)
                        If Not Me.AuditId Is Nothing Then .AuditId = VBStrToHPStr(Me.AuditId.PadRight(8), 8) Else .AuditId = VBStrToHPStr(Space(8), 8)
                        .AuditDate = VBDateToHPUnsignedNum(Me.AuditDate) '8)
                        .AuditTime = VarToHPUnsignedNum(Me.AuditTime, 8, 0)

                        ' The staging record serializes itself to exactly 68 characters, one per
                        ' marshalled byte.
                        retstr = sQDBIInt.AsString()
                    End With
                Catch expException As Exception
                    ' The MsgBox runs before the throw, so the user sees the error even when a
                    ' caller catches the ApplicationException. The new exception carries only the
                    ' text of the message and stack trace, not the original exception object.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                End Try
            Else
                ' Every format other than QDBI lands here, and the HP slot widths apply: two
                ' characters for DiSsn and DiNo, and a single digit for Ssn0.
                Try
                    With sHPInt
                        If Not Me.DiSsn Is Nothing Then .DiSsn = VBStrToHPStr(Me.DiSsn.PadRight(2), 2) Else .DiSsn = VBStrToHPStr(Space(2), 2)
                        .Ssn0 = VarToHPUnsignedNum(Me.Ssn0, 1, 0)
                        .Ssn = VarToHPUnsignedNum(Me.Ssn, 9, 0) '9,0)
                        If Not Me.DiNo Is Nothing Then .DiNo = VBStrToHPStr(Me.DiNo.PadRight(2), 2) Else .DiNo = VBStrToHPStr(Space(2), 2)
                        .Institution = VarToHPUnsignedNum(Me.Institution, 6, 0) '6,0)
                        If Not Me.Degree Is Nothing Then .Degree = VBStrToHPStr(Me.Degree.PadRight(2), 2) Else .Degree = VBStrToHPStr(Space(2), 2)
                        ' The HP layout stores both dates and the audit time through the COMP
                        ' helpers, in four-character slots.
                        .DateStamp = VBDateToCOMP(Me.DateStamp)
                        If Not Me.Major Is Nothing Then .Major = VBStrToHPStr(Me.Major.PadRight(4), 4) Else .Major = VBStrToHPStr(Space(4), 4)
                        If Not Me.Minor Is Nothing Then .Minor = VBStrToHPStr(Me.Minor.PadRight(4), 4) Else .Minor = VBStrToHPStr(Space(4), 4)
                        .Units = VarToCOMP3(Me.Units, 5, 2)
                        ' AuditId is padded to four here, half the QDBI width.
                        If Not Me.AuditId Is Nothing Then .AuditId = VBStrToHPStr(Me.AuditId.PadRight(4), 4) Else .AuditId = VBStrToHPStr(Space(4), 4)
                        .AuditDate = VBDateToCOMP(Me.AuditDate)
                        .AuditTime = VarToCOMP(Me.AuditTime, 8, 0)

                        ' Serializes to 50 characters, one per byte of HPStruct.
                        retstr = sHPInt.AsString()
                    End With
                Catch expException As Exception
                    ' An error raised inside sHPInt.AsString has already shown its own box and
                    ' been rethrown as an ApplicationException. This catch then shows a second box
                    ' and wraps that text again.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                End Try
            End If
            ' Only reached when the chosen branch succeeded, since both catch blocks rethrow.
            Return retstr
        End Function

        ''' <summary>
        ''' Builds and returns a new D_EMP_DEGREE without reading the fields of Me, so the instance
        ''' it is called on is left unchanged; only the staging record is overwritten.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_DEGREE
            Dim retDB As D_EMP_DEGREE
            Dim strUCase As String

            Try
                retDB = New D_EMP_DEGREE
                strUCase = Trim(UCase(DataFormatString))
                ' The format string is normalised the same way as in AsString. A string written
                ' with one format must be read back with the same one, because the two layouts
                ' differ in length, 68 against 50.
                If strUCase = "QDBI" Then
                    ' The nested FromString uses its instance only for size and type, so the
                    ' staging record's old content does not affect the result; the record is
                    ' replaced whole.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The three-character QDBI slot is deflated to two characters with "0",
                    ' mirroring the InflateString call in AsString.
                    retDB.DiSsn = DeflateString(sQDBIInt.DiSsn, 2, "0", True)
                    ' Ssn0 is not read in this branch and keeps 0 from New D_EMP_DEGREE.
                    retDB.Ssn = HPUnsignedNumToVar(sQDBIInt.Ssn, 0)
                    ' DiNo is filled from the same DiSsn slot, since the QDBI layout has no DiNo
                    ' field.
                    retDB.DiNo = DeflateString(sQDBIInt.DiSsn, 2, "0", True)
                    retDB.Institution = HPUnsignedNumToVar(sQDBIInt.Institution, 0)
                    retDB.Degree = HPStrToVBStr(sQDBIInt.Degree)
                    retDB.DateStamp = HPUnsignedNumToVBDate(sQDBIInt.DateStamp)
                    retDB.Major = HPStrToVBStr(sQDBIInt.Major)
                    retDB.Minor = HPStrToVBStr(sQDBIInt.Minor)
                    ' Only the value 2 is passed here, while the HP branch passes both 5 and 2.
                    retDB.Units = QDBISignedNumToVar(sQDBIInt.Units, 2)
                    retDB.AuditId = HPStrToVBStr(sQDBIInt.AuditId)
                    retDB.AuditDate = HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                    retDB.AuditTime = HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                Else
                    ' Reads a 50-character HP record, and in this branch every field of retDB is
                    ' set from its own slot.
                    sHPInt = sHPInt.FromString(str)
                    retDB.DiSsn = HPStrToVBStr(sHPInt.DiSsn)
                    retDB.Ssn0 = HPUnsignedNumToVar(sHPInt.Ssn0, 0)
                    retDB.Ssn = HPUnsignedNumToVar(sHPInt.Ssn, 0)
                    retDB.DiNo = HPStrToVBStr(sHPInt.DiNo)
                    retDB.Institution = HPUnsignedNumToVar(sHPInt.Institution, 0)
                    retDB.Degree = HPStrToVBStr(sHPInt.Degree)
                    retDB.DateStamp = COMPToVBDate(sHPInt.DateStamp)
                    retDB.Major = HPStrToVBStr(sHPInt.Major)
                    retDB.Minor = HPStrToVBStr(sHPInt.Minor)
                    retDB.Units = COMP3ToVar(sHPInt.Units, 5, 2)
                    retDB.AuditId = HPStrToVBStr(sHPInt.AuditId)
                    retDB.AuditDate = COMPToVBDate(sHPInt.AuditDate)
                    retDB.AuditTime = COMPToVar(sHPInt.AuditTime, 0)
                End If
                Return retDB
            Catch expException As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used; the text always comes from Me.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, _
                ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, _
                    ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' The returned D_EMP_DEGREE is boxed to meet the interface return type, and Me is not
            ' changed.
            Return Me.FromString(str, DataFormatString)
        End Function


        ''' <summary>
        ''' Field order and sizeConst values fix the byte offsets of the 50-byte HP record: DiSsn
        ''' 0-1, Ssn0 2, Ssn 3-11, DiNo 12-13, Institution 14-19, Degree 20-21, DateStamp 22-25,
        ''' Major 26-29, Minor 30-33, Units 34-37, AuditId 38-41, AuditDate 42-45, AuditTime 46-49.
        ''' Reordering or resizing a field shifts every later one.
        ''' </summary>
        Private Structure HPStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2)> _
            Friend DiSsn() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=1)> _
            Friend Ssn0() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=9)> _
            Friend Ssn() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2)> _
            Friend DiNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=6)> _
            Friend Institution() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2)> _
            Friend Degree() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4)> _
            Friend DateStamp() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4)> _
            Friend Major() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4)> _
            Friend Minor() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4)> _
            Friend Units() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4)> _
            Friend AuditId() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4)> _
            Friend AuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4)> _
            Friend AuditTime() As Char

            ''' <summary>
            ''' Produces one character per byte of the marshalled record, so the result length
            ''' equals Marshal.SizeOf(Me), 50 characters.
            ''' </summary>
            Friend Function AsString() As String
                Dim byteArray() As Byte
                Dim StructureSize As Integer
                Dim buffer As IntPtr
                Dim retstr As String

                Try
                    StructureSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    buffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(StructureSize)
                    Try
                        ' StructureToPtr writes each Char array into its sizeConst slot in field
                        ' order, one byte per character, matching the 50-byte total.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, buffer, True)
                        System.Runtime.InteropServices.Marshal.Copy(buffer, byteArray, 0, StructureSize)
                        ' The unmanaged buffer is freed after Copy has taken all the bytes, or
                        ' when either call throws. Moving this line earlier would read freed
                        ' memory.
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
                    End Try
                    ' The bytes are turned into text only after the buffer is freed, working from
                    ' the managed copy.
                    retstr = ByteArrayToString(byteArray)
                Catch expException As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                End Try
                Return retstr
            End Function

            ''' <summary>
            ''' Returns a new HPStruct decoded from str; Me supplies only the size and type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As D_EMP_DEGREE.HPStruct
                Dim StructureSize As Integer
                Dim buffer As IntPtr
                Dim ReturnValue As D_EMP_DEGREE.HPStruct

                Try
                    StructureSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is turned into ANSI bytes here, and PtrToStructure reads a full
                    ' 50 bytes from that buffer. So a shorter str is first padded with spaces to
                    ' one whole HP record. Characters outside the ANSI code page do not survive
                    ' this step.
                    buffer = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(StructureSize)))
                    ' PtrToStructure fills the slots back in field order, so bytes 0-1 become
                    ' DiSsn, byte 2 becomes Ssn0, and so on through AuditTime at bytes 46-49. A
                    ' str longer than 50 characters is copied whole, but only its first 50 bytes
                    ' are read.
                    ReturnValue = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(buffer, Me.GetType), D_EMP_DEGREE.HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
                    Return ReturnValue
                Catch expException As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to a character with Chr, which uses the current code page for bytes
            ''' 128 to 255, while bytes below 128 keep the same code. A 50-byte array gives a
            ''' 50-character string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim StructureSize As Integer
                Dim sBuilder As System.Text.StringBuilder
                Dim b As Byte

                Try
                    ' The size is needed only for the Nothing case, which returns that many spaces
                    ' instead of failing.
                    StructureSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), StructureSize)
                    sBuilder = New System.Text.StringBuilder
                    For Each b In byteArray
                        sBuilder.Append(Chr(b))
                    Next
                    Return sBuilder.ToString
                Catch expException As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns UTF-16 little-endian bytes, two per character, so a 50-character string
            ''' gives 100 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As System.Text.UnicodeEncoding

                Try
                    encoding = New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch expException As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                End Try
            End Function

        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Field order and sizeConst values fix the byte offsets of the 68-byte QDBI record:
            ''' DiSsn 0-2, Ssn 3-11, Institution 12-17, Degree 18-19, DateStamp 20-27, Major 28-31,
            ''' Minor 32-35, Units 36-43, AuditId 44-51, AuditDate 52-59, AuditTime 60-67.
            ''' Reordering or resizing a field shifts every later one.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=3)> _
            Friend DiSsn() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=9)> _
            Friend Ssn() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=6)> _
            Friend Institution() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=2)> _
            Friend Degree() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8)> _
            Friend DateStamp() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4)> _
            Friend Major() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=4)> _
            Friend Minor() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8)> _
            Friend Units() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8)> _
            Friend AuditId() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8)> _
            Friend AuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeConst:=8)> _
            Friend AuditTime() As Char

            ''' <summary>
            ''' Works the same way as HPStruct.AsString and yields 68 characters, one per marshalled
            ''' byte. The buffer is freed in the Finally block whether or not marshalling throws.
            ''' </summary>
            Friend Function AsString() As String
                Dim byteArray() As Byte
                Dim StructureSize As Integer
                Dim buffer As IntPtr
                Dim retstr As String

                Try
                    StructureSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    buffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(StructureSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, buffer, True)
                        System.Runtime.InteropServices.Marshal.Copy(buffer, byteArray, 0, StructureSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
                    End Try
                    retstr = ByteArrayToString(byteArray)
                Catch expException As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                End Try
                Return retstr
            End Function

            Friend Function FromString(ByVal str As String) As D_EMP_DEGREE.QDBIStruct
                Dim StructureSize As Integer
                Dim buffer As IntPtr
                Dim ReturnValue As D_EMP_DEGREE.QDBIStruct

                Try
                    StructureSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is turned into ANSI bytes here, and PtrToStructure reads a full
                    ' 68 bytes from that buffer. So a shorter str is first padded with spaces to
                    ' one whole QDBI record.
                    buffer = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(StructureSize)))
                    ' A str longer than 68 characters is copied whole, but only its first 68 bytes
                    ' fill the slots, for example DateStamp from bytes 20-27 and AuditTime from
                    ' 60-67.
                    ReturnValue = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(buffer, Me.GetType), D_EMP_DEGREE.QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
                    Return ReturnValue
                Catch expException As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Each structure has its own private copy of this mapping. This one sizes its blank
            ''' result from sQDBIInt, returning 68 spaces when byteArray is Nothing.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim StructureSize As Integer
                Dim sBuilder As System.Text.StringBuilder
                Dim b As Byte

                Try
                    StructureSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), StructureSize)
                    sBuilder = New System.Text.StringBuilder
                    For Each b In byteArray
                        sBuilder.Append(Chr(b))
                    Next
                    Return sBuilder.ToString
                Catch expException As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_DEGREE.  message>" + expException.Message.ToString + "<stacktrace>" + expException.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

End Class
