' Converts master-file records between .NET structure fields and fixed-width character records in
' two layouts. The layout is chosen by a format string: "QDBI" in any case, with surrounding
' spaces ignored, selects QDBI, and any other value selects HP. For M_CONTRACT_TYPE, the public
' AsString fills a Shared layout structure from the instance fields through the QSSHPNET
' converters. The nested AsString then marshals that structure to bytes and maps each byte to one
' character. FromString runs the reverse path: it marshals the padded string back into the Shared
' structure and decodes each field into a new instance.
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
    Partial Public Structure M_COMMENT_TYPE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Load From HP File Structure---------------------------------------------------------"
#Region "Internal Load From HP File Structure-----------------------------------------------"
        Partial Private Structure HPStruct
            ''' <summary>
            ''' Rebuilds a record from a string of its width. The text is padded with spaces to
            ''' SizeOf(Me), copied to unmanaged memory as ANSI and read back as the structure, so
            ''' characters past that width are never read. Me is used only for its size and runtime
            ''' type, so a Shared instance gives the same result as any other.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.M_COMMENT_TYPE.HPStruct
                Try
                    Dim StrSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(StrSize)))
                    Dim result As PERPAY.M_COMMENT_TYPE.HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), PERPAY.M_COMMENT_TYPE.HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    ' MsgBox blocks until the user dismisses it. The ApplicationException thrown
                    ' next carries the original message and stack trace only as text and sets no
                    ' inner exception, so callers cannot catch the original exception type.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_COMMENT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_COMMENT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, so the string has exactly one character
            ''' per byte. Chr reads bytes above 127 through the current ANSI code page, which
            ''' matches the ANSI conversion that FromString applies on the way back.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim Size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    Dim SB As System.Text.StringBuilder
                    If byteArray Is Nothing Then
                        ' Space(1) converts to its single space character, so a Nothing array
                        ' yields a blank string as wide as the marshaled sHPInt, not an empty
                        ' string.
                        ByteArrayToString = New String(Microsoft.VisualBasic.Space(1), Size)
                    Else
                        SB = New System.Text.StringBuilder()
                        For Each B As Byte In byteArray
                            SB.Append(Microsoft.VisualBasic.Chr(B))
                        Next
                        ByteArrayToString = SB.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_COMMENT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_COMMENT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so a 54-character string becomes 108
            ''' bytes. That differs from the one-byte-per-character ANSI path that AsString and
            ''' FromString use for records.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_COMMENT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_COMMENT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI layout of the comment record. Its seven character arrays total 3+2+30+8+8+8+8 = 67
        ''' characters, and VB structures marshal Char as one ANSI byte by default, so SizeOf gives
        ''' 67 bytes. The declaration order of the fields is the byte order of the record.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Writes the structure into an unmanaged buffer of SizeOf(Me) bytes, copies all of
            ''' them into byteArray and converts them to a string of the same length. The inner
            ''' Finally frees the buffer even when StructureToPtr or Copy throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim StrSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(StrSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, StrSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_COMMENT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_COMMENT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure and leaves Me unchanged, so callers must assign the result
            ''' back. M_CONTRACT_TYPE does this with sQDBIInt = sQDBIInt.FromString(str).
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.M_COMMENT_TYPE.QDBIStruct
                Try
                    Dim StrSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Example: a 10-character str is padded to 67 characters, 10 followed by 57
                    ' spaces. Every field after the first 10 characters therefore reads as blanks
                    ' rather than as leftover memory.
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(StrSize)))
                    Dim result As PERPAY.M_COMMENT_TYPE.QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), PERPAY.M_COMMENT_TYPE.QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_COMMENT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_COMMENT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' Uses the same byte-to-character mapping as the HP version. Only the blank width
            ''' returned for a Nothing array differs, because it is taken from sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim Size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    Dim SB As System.Text.StringBuilder
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Microsoft.VisualBasic.Space(1), Size)
                    Else
                        SB = New System.Text.StringBuilder()
                        For Each B As Byte In byteArray
                            SB.Append(Microsoft.VisualBasic.Chr(B))
                        Next
                        ByteArrayToString = SB.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_COMMENT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_COMMENT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_COMMENT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_COMMENT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
#End Region
#End Region

    End Structure
    Partial Public Structure M_CONTRACT_TYPE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' No record reads or writes Tag or ExtraData. The Sub New overload gives them fresh
        ''' objects, while a default-initialized structure leaves both Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' None of the conversions here set IsDirty, so a record built by FromString starts with it
        ''' False.
        ''' </summary>
        Public IsDirty As Boolean
        Public Dist As String
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public AuditId As String
        Public AuditDate As DateTime
        Public AuditTime As Integer

        ''' <summary>
        ''' Shared work buffers for the two layouts. AsString fills them field by field and
        ''' FromString replaces them, so after any call they hold the last record converted by any
        ''' instance. Conversions running at the same time all use these same two buffers.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' The argument is never read. A VB Structure cannot declare a parameterless Sub New, so
        ''' this overload is the way to get initialized Tag and ExtraData, and FromString calls it
        ''' with Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the record width for the chosen layout. "qdbi " and "QDBI" both select QDBI. Any
        ''' other text, including Nothing or an empty string, selects HP, whose fields below total
        ''' 54.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Each string field is padded with spaces to its width, or replaced by that many spaces
        ''' when it is Nothing, before a QSSHPNET converter stores it in the shared structure.
        ''' PadRight only lengthens, so a value longer than its field reaches the converter at full
        ''' length. The layouts differ in the widths of Dist (3 in QDBI, 2 in HP) and AuditId (8
        ''' against 4), and in how the date and time are encoded.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim FormatStr As String = Trim(UCase(DataFormatString))
            If FormatStr = "QDBI" Then
                Try
                    With sQDBIInt
                        If Dist IsNot Nothing Then
                            ' In the QDBI branch only, Dist goes through InflateString with "0"
                            ' into three characters. FromString reverses this with DeflateString
                            ' and a width of 2, matching the two-character Dist of the HP layout.
                            .Dist = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Dist.PadRight(3), 3, "0", False)
                        Else
                            .Dist = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If Code IsNot Nothing Then
                            .Code = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2)
                        Else
                            .Code = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Name IsNot Nothing Then
                            .Name = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                        Else
                            .Name = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If AuditId IsNot Nothing Then
                            .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' QDBI stores the date and time with the unsigned-number converters, and
                        ' the time uses the arguments 8 and 0. FromString must decode each value
                        ' with the matching HPUnsignedNum function.
                        .AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                    End With
                    ' The text comes from marshaling the shared structure that was just filled, so
                    ' every field must be set before this call. A field skipped above would keep
                    ' the value from the previous conversion by any instance.
                    AsString = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If Dist IsNot Nothing Then
                            .Dist = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2)
                        Else
                            .Dist = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Code IsNot Nothing Then
                            .Code = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2)
                        Else
                            .Code = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Name IsNot Nothing Then
                            .Name = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                        Else
                            .Name = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If AuditId IsNot Nothing Then
                            .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' HP stores the date and time with the COMP converters instead. FromString
                        ' decodes them with COMPToVBDate and COMPToVar.
                        .AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate)
                        .AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                    End With
                    ' Example: for Dist "1", Code "A" and Name "ABC", the record holds Dist in
                    ' characters 1 and 2, Code in 3 and 4, and the 30-character name field in 5
                    ' through 34.
                    AsString = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Returns a new M_CONTRACT_TYPE built through the Sub New overload, so Tag and ExtraData
        ''' are fresh and the fields of the instance it is called on are not read. The string is
        ''' first parsed into the shared structure for the chosen layout, which stays replaced
        ''' afterwards. Each field is then decoded from its character array.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.M_CONTRACT_TYPE
            Try
                Dim Result As PERPAY.M_CONTRACT_TYPE = New PERPAY.M_CONTRACT_TYPE(Nothing)
                Dim FormatStr As String = Trim(UCase(DataFormatString))
                If FormatStr = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    Result.Dist = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                    Result.Code = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
                    Result.Name = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                    Result.NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                    Result.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    Result.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    ' CInt narrows the decoded value. A value outside the Integer range raises
                    ' OverflowException, which the Catch below rethrows as an
                    ' ApplicationException.
                    Result.AuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                Else
                    sHPInt = sHPInt.FromString(str)
                    Result.Dist = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                    Result.Code = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
                    Result.Name = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                    Result.NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                    Result.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                    Result.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                    Result.AuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                End If
                Return Result
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not read. The string always comes from this instance's fields, so callers must
        ''' call the method on the record they want written.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed record boxed as IMasterfileRetriever. The instance it is called on is
        ''' unchanged because FromString builds a new one.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#Region "Load From HP File Structure---------------------------------------------------------"
#Region "Internal Load From HP File Structure - MPE-----------------------------------------"
        Partial Private Structure HPStruct
            ''' <summary>
            ''' HP layout of the contract record: 2+2+30+8+4+4+4 = 54 characters, one byte each, in
            ''' this field order. AuditDate and AuditTime each hold four characters of COMP data
            ''' produced by VBDateToCOMP and VarToCOMP.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' Marshals the structure into exactly 54 bytes and returns one character per byte. The
            ''' round trip relies on FromString reading the same bytes back through the ANSI code
            ''' page.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim StrSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(StrSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, StrSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As PERPAY.M_CONTRACT_TYPE.HPStruct
                Try
                    Dim StrSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts str to the system ANSI code page and adds a
                    ' zero terminator. PtrToStructure then reads SizeOf(Me) bytes from that
                    ' buffer, so a shorter str is first padded with spaces to the full HP record
                    ' width: 54 characters across the fields.
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(StrSize)))
                    ' Me.GetType gives the runtime HPStruct type, so PtrToStructure returns a
                    ' boxed HPStruct that CType unboxes. Characters past the 54th are never read.
                    Dim result As PERPAY.M_CONTRACT_TYPE.HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), PERPAY.M_CONTRACT_TYPE.HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_CONTRACT_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
#End Region

    End Structure
End Class
