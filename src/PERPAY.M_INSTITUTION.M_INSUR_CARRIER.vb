' Converts fixed-width record strings, in a "QDBI" layout or a default HP layout, to and from the
' public fields of PERPAY record structures. Each layout is a private nested structure whose
' marshaling attributes fix every field's width at one byte per character. Serialising copies such
' a structure through unmanaged memory into bytes; parsing copies an ANSI string into unmanaged
' memory and reads it back with PtrToStructure. M_INSTITUTION.FromString parses text through
' sQDBIInt or sHPInt into a new M_INSTITUTION, while M_INSUR_CARRIER.AsString fills its shared
' sQDBIInt or sHPInt from its own fields and then serialises that buffer. Each Try block in the
' file shows a message box and then rethrows as an ApplicationException.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSNETShared
Partial Public Class PERPAY

    Partial Public Structure M_INSTITUTION
        Implements TELTANORNetBase.IMasterfileRetriever

        ' Local data structure used to define the record "instance" in memory

        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_INSTITUTION
            Try
                ' A fresh record is filled and returned, so the instance FromString is called on
                ' keeps its own values.
                Dim ReturnVal As New PERPAY.M_INSTITUTION("")
                ' The format name is trimmed and upper-cased, so " qdbi" picks the QDBI branch.
                ' Every other value, including an empty string, falls to Case Else and is read as
                ' an HP record.
                Select Case LTrim(RTrim(UCase(DataFormatString)))
                    Case "QDBI"
                        ' Pass the string to the QDBI structure
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' Copy the internal structure to the OOP variables for this structure
                        ReturnVal.Dist = TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.Dist, 2, "0")
                        ReturnVal.Code = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Code, 0)
                        ReturnVal.Name = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Name)
                        ReturnVal.NameAbbr = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.NameAbbr)
                        ReturnVal.Kind = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.Kind)
                        ReturnVal.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                        ' QDBI keeps the audit date and time in eight-character fields read as
                        ' unsigned numbers, whereas the HP branch reads four-character fields with
                        ' the COMP converters.
                        ReturnVal.AuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        ReturnVal.AuditTime = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)

                    ' HP is the default layout: 60 characters, the sum of the field widths
                    ' 2+6+30+8+2+4+4+4.
                    Case Else
                        ' Pass the string to the HP structure
                        sHPInt = sHPInt.FromString(str)

                        ' Copy the internal structure to the OOP variables for this structure
                        ReturnVal.Dist = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Dist)
                        ReturnVal.Code = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.Code, 0)
                        ReturnVal.Name = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Name)
                        ReturnVal.NameAbbr = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.NameAbbr)
                        ReturnVal.Kind = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.Kind)
                        ReturnVal.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                        ' The HP date and time go through COMPToVBDate and COMPToVar instead of
                        ' the unsigned-number converters used for QDBI.
                        ReturnVal.AuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                        ReturnVal.AuditTime = TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
                End Select

                FromString = ReturnVal

            Catch ex As Exception
                ' The error is shown to the user first and then rethrown. The new
                ' ApplicationException carries the original message and stack trace only as text,
                ' not as InnerException, so callers cannot catch the original exception type.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function ' Public FromString(ByVal str as string) as M_INSTITUTION

        ''' <summary>
        ''' The text is built from this instance through AsString with the same format name; obj
        ''' does not affect it.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses through FromString, so the result is a new M_INSTITUTION returned as
        ''' IMasterfileRetriever, and the format name follows the same QDBI-or-HP rule.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' HP record layout, 60 bytes in field order: Dist 2, Code 6, Name 30, NameAbbr 8, Kind 2,
        ''' AuditId 4, AuditDate 4, AuditTime 4. The order of the fields here is the order of the
        ''' characters in the record text, so moving or resizing one shifts every later field.
        ''' </summary>
        Private Structure HPStruct
            ' Local data structure used to define the record "instance" in memory

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Dist As Char()

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Code As Char()

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Name As Char()

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NameAbbr As Char()

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Kind As Char()

            ''' <summary>
            ''' AuditId, AuditDate and AuditTime are four characters each here, against eight each
            ''' in QDBIStruct.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId As Char()

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate As Char()

            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime As Char()

            ''' <summary>
            ''' Serialises the structure by marshaling it into an unmanaged block of its own size,
            ''' copying that block into a byte array of the same size and turning each byte into one
            ''' character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim MyStrLength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    ' The block is released in the Finally, so it is freed even when
                    ' StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(MyStrLength)
                    Try
                        ' StructureToPtr writes each Char array into its fixed slot as one byte
                        ' per character, which is why the array is sized with SizeOf rather than
                        ' from the field lengths.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, MyStrLength)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try

                    ' For HPStruct the 60 bytes become a 60-character string, one character per
                    ' byte.
                    AsString = ByteArrayToString(arr)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function ' Friend Function AsString() As String

            ''' <summary>
            ''' PtrToStructure reads the full record length from the ANSI copy of str whatever the
            ''' string's length, so a shorter str is first padded with spaces to one whole record.
            ''' Characters past the record are ignored. Characters outside the ANSI code page are
            ''' altered by StringToHGlobalAnsi.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim MyStrLength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(MyStrLength)))
                    ' Bytes are read back in field order. Characters 1-2 fill Dist, 3-8 Code, 9-38
                    ' Name, 39-46 NameAbbr, 47-48 Kind, 49-52 AuditId, 53-56 AuditDate and 57-60
                    ' AuditTime.
                    Dim MyObject As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' The ANSI copy is released once PtrToStructure has built the structure's own
                    ' arrays from it.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = MyObject
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps every byte through Chr, so the string has exactly as many characters as the
            ''' array has bytes. A Nothing array yields a string of spaces as long as the marshaled
            ''' size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim MyLen As Integer
                    MyLen = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Chr(32), MyLen)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        Dim b As Byte
                        For Each b In byteArray
                            ' Chr maps 0 to 127 as ASCII and 128 to 255 through the current ANSI
                            ' code page, matching the ANSI copy that FromString reads.
                            sb.Append(Chr(b))
                        Next
                        ByteArrayToString = sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so a 60-character string gives 120
            ''' bytes. That is twice the one-byte-per-character size that the marshaling in this
            ''' structure uses.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                ' Function to convert a string to a byte array (for later conversion to a
                ' structure).
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    ' First we convert the string to a byte array.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure ' Private Structure HPStruct

        ''' <summary>
        ''' QDBI record layout, 73 bytes in field order: Dist 3, Code 6, Name 30, NameAbbr 8, Kind
        ''' 2, AuditId 8, AuditDate 8, AuditTime 8. Dist and the three audit fields are wider than
        ''' in HPStruct, so the same record has a different length in each format.
        ''' </summary>
        Private Structure QDBIStruct
            ' Local data structure used to define the record "instance" in memory

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend Dist As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Code As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Name As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NameAbbr As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Kind As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditId As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditTime As Char()

            ''' <summary>
            ''' Uses the same marshal-and-copy steps as HPStruct.AsString and yields a 73-character
            ''' string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim MyStrLength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(MyStrLength)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, MyStrLength)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try

                    AsString = ByteArrayToString(arr)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function ' Friend Function AsString() As String

            ''' <summary>
            ''' As with HPStruct, a shorter str is first padded with spaces to the 73
            ''' characters of a QDBI record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim MyStrLength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(MyStrLength)))
                    ' Characters 1-3 fill Dist, 4-9 Code, 10-39 Name, 40-47 NameAbbr, 48-49 Kind,
                    ' 50-57 AuditId, 58-65 AuditDate and 66-73 AuditTime.
                    Dim MyObject As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    ' The ANSI copy is released after PtrToStructure has produced the structure.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = MyObject
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A Nothing array yields spaces as long as the marshaled size of sQDBIInt, 73.
            ''' Otherwise each byte becomes one character.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim MyLen As Integer
                    MyLen = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Chr(32), MyLen)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        Dim b As Byte
                        For Each b In byteArray
                            sb.Append(Chr(b))
                        Next
                        ByteArrayToString = sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' As in HPStruct, this gives two bytes per character, so 73 characters become 146
            ''' bytes rather than the 73-byte record size.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                ' Function to convert a string to a byte array (for later conversion to a
                ' structure).
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    ' First we convert the string to a byte array.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_INSTITUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure ' Private Structure QDBIStruct

    End Structure ' Public Structure M_INSTITUTION

    Partial Public Structure M_INSUR_CARRIER
        Implements IMasterfileRetriever

        Public Tag As Object
        ''' <summary>
        ''' ExtraData and Tag have no slot in either record layout, so AsString never writes them.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' Dist through AuditTime mirror the record fields written by AsString. This structure has
        ''' no Kind field.
        ''' </summary>
        Public Dist As String
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public AuditId As String
        ''' <summary>
        ''' AuditDate and AuditTime become numeric record fields in AsString. The string fields are
        ''' padded text.
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer

        ''' <summary>
        ''' Both buffers are shared by every M_INSUR_CARRIER instance. Each AsString call overwrites
        ''' the buffer for its format before serialising it, so the contents reflect only the latest
        ''' call.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless Sub New, so the unused string
        ''' argument is what lets this constructor run. It creates Tag and
        ''' ExtraData. Both stay Nothing when the structure is made with New M_INSUR_CARRIER().
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' As in AsString, the format name is trimmed and upper-cased before it is compared. So
        ''' "qdbi" or " QDBI" returns the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Returns 73 for QDBI, the total of QDBIStruct's field widths.
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Every other name, including an empty one, gives the HP size of 60.
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function ' Public Shared Function GetSize() as Integer

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Uses the same format rule as FromString, so anything other than a trimmed,
            ' upper-cased "QDBI" writes an HP record.
            Select Case LTrim(RTrim(UCase(DataFormatString)))

                Case "QDBI"
                    Try
                        ' With writes straight into the shared sQDBIInt, field by field, and the
                        ' buffer is serialised only after the last field is set.
                        With sQDBIInt
                            If Me.Dist IsNot Nothing Then
                                ' Dist is padded to three characters and passed to InflateString
                                ' with width 3 and "0". A Nothing Dist becomes three spaces with
                                ' the same call.
                                .Dist = TELTANORNetBase.QSSHPNET.InflateString(Me.Dist.PadRight(3), 3, "0", False)
                            Else
                                .Dist = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If Me.Code IsNot Nothing Then
                                ' Code is padded to four characters and passed with width 4.
                                .Code = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Code.PadRight(4), 4)
                            Else
                                .Code = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Me.Name IsNot Nothing Then
                                ' PadRight only lengthens. A 10-character Name becomes 30
                                ' characters with trailing spaces, while a 35-character Name
                                ' reaches VBStrToHPStr at full length with width 30. A Nothing
                                ' Name is sent as 30 spaces.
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
                                ' AuditId takes eight characters in QDBI, against four in the HP
                                ' branch.
                                .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(8), 8)
                            Else
                                .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' The date goes through VBDateToHPUnsignedNum and the time through
                            ' VarToHPUnsignedNum with width 8, matching the eight-character QDBI
                            ' audit fields.
                            .AuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate)
                            .AuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8)
                            ' The result is serialised from the freshly filled shared buffer,
                            ' giving the 73-character QDBI record.
                            AsString = sQDBIInt.AsString()
                        End With
                    Catch ex As Exception
                        ' This reports and rethrows in the same way as FromString, so only the
                        ' text of the original error reaches the caller.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        With sHPInt
                            If Me.Dist IsNot Nothing Then
                                ' HP Dist is two characters and goes through plain VBStrToHPStr
                                ' with width 2, not the InflateString used for the three-character
                                ' QDBI field.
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
                                ' AuditId is padded to four characters here, the HP width.
                                .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(4), 4)
                            Else
                                .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' AuditDate here is the same member as Me.AuditDate. The HP date and
                            ' time use the COMP converters, the time with width 8.
                            .AuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate)
                            .AuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(Me.AuditTime, 8)
                            ' The result is serialised from the filled sHPInt, giving the
                            ' 60-character HP record.
                            AsString = sHPInt.AsString()
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_INSUR_CARRIER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select


        End Function ' Public Function AsString(DataFormatString as string) As String

    End Structure ' Public Structure M_INSUR_CARRIER

End Class 'PERPAY
