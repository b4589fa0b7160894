' Converts D_EMP_SKILLS between its public typed fields and a fixed-width character record in one
' of two layouts: QDBI when the format string trims and upper-cases to "QDBI", and the HPStruct
' layout for anything else. AsString encodes each field through QSSHPNET into a Char array of its
' slot width and stores it in a shared layout instance. That instance's AsString then marshals
' itself to unmanaged memory and reads the bytes back as one character each. FromString runs the
' reverse path: the layout pads and marshals the text into its slots, and QSSHPNET decodes each
' slot onto a new D_EMP_SKILLS. The shared sHPInt and sQDBIInt instances are scratch buffers
' reused by every instance and call, and the D_EMP_SITE_PREF.QDBIStruct helpers follow the same
' marshal-and-copy pattern.
Imports System.Text
Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure D_EMP_SITE_PREF
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Parses str into a new structure; Me supplies only the layout size and type, so the
            ''' instance it is called on is not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As D_EMP_SITE_PREF.QDBIStruct
                Try
                    Dim strsize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' As in HPStruct.FromString, a shorter str is space-padded to the QDBI record.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(strsize)))
                    Dim obj As Object = Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim retValue As D_EMP_SITE_PREF.QDBIStruct
                    ' A Nothing str gives a zero pointer, for which PtrToStructure returns
                    ' Nothing, so callers get a default structure instead of an exception.
                    If obj Is Nothing Then
                        retValue = New D_EMP_SITE_PREF.QDBIStruct
                    Else
                        retValue = DirectCast(obj, D_EMP_SITE_PREF.QDBIStruct)
                    End If
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return retValue
                Catch ex As Exception
                    ' On failure this shows a message box and then throws an ApplicationException
                    ' whose text carries the original message and stack trace; the original
                    ' exception is not attached as InnerException.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_SITE_PREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_SITE_PREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim strSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array still yields a full-width record of spaces, as long as
                        ' the shared QDBI layout instance.
                        Return New String(Space(1), strSize)
                    End If
                    Dim sb As New StringBuilder
                    ' Each byte becomes exactly one character, so the string length equals the
                    ' byte count; bytes above 127 map through the current ANSI code page.
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_SITE_PREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_SITE_PREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Produces UTF-16 bytes, two per character, so it is not the inverse of
            ''' ByteArrayToString: "AB" gives four bytes, which ByteArrayToString would turn back
            ''' into four characters.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_SITE_PREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_SITE_PREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
    Partial Public Structure D_EMP_SKILLS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag, ExtraData and IsDirty are never read or written by AsString or FromString; only the
        ''' constructor sets Tag and ExtraData.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        'these are fields defined in the masterfile copybook
        Public DiSsn As String
        ''' <summary>
        ''' Ssn0 is written and read only by the HP layout, as a one-digit number; after a QDBI
        ''' FromString it stays 0.
        ''' </summary>
        Public Ssn0 As Integer
        Public Ssn As Integer
        Public DiNo As String
        Public Skill As String
        ''' <summary>
        ''' Dates are stored as COMP values in the HP layout and as HP unsigned numbers in QDBI,
        ''' both converted by QSSHPNET.
        ''' </summary>
        Public DateAwarded As Date
        Public DateExpires As Date
        Public CertNumber As String
        Public CertType As String
        ''' <summary>
        ''' AuditId is padded to 4 characters for the HP layout but to 8 for QDBI.
        ''' </summary>
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer

        ''' <summary>
        ''' The record layout follows declaration order. The twelve slot widths add up to 50
        ''' characters, and AsString and FromString depend on that order and on these widths.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' StructureToPtr rejects an embedded array whose length differs from its SizeConst,
            ''' which is why AsString pads every value to exactly its slot width before encoding it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Ssn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Skill() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DateAwarded() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DateExpires() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend CertNumber() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend CertType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditTime() As Char
            ''' <summary>
            ''' Serializes the current slot contents to a string with one character per marshalled
            ''' byte, for example 50 characters for the HP layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim strSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The Finally releases the unmanaged buffer even if StructureToPtr or Copy
                    ' throws.
                    Dim ptrBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(strSize)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrBuffer, True)
                        Runtime.InteropServices.Marshal.Copy(ptrBuffer, byteArray, 0, strSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptrBuffer)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct; Me is used only for its size and type, so callers must keep
            ''' the returned value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As D_EMP_SKILLS.HPStruct
                Try
                    Dim strsize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PtrToStructure reads the full record length from this buffer, so a shorter str
                    ' is first padded with spaces to GetSize characters of the
                    ' matching layout.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(strsize)))
                    ' PadRight never truncates, so a str longer than the record is passed whole
                    ' and only its leading record-length characters are read. For example, a
                    ' 30-character str gains 20 spaces, and the trailing slots read as blanks.
                    Dim obj As Object = Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim retValue As D_EMP_SKILLS.HPStruct
                    ' A Nothing str reaches here as a zero pointer, and the result is a default
                    ' HPStruct whose arrays are Nothing.
                    If obj Is Nothing Then
                        retValue = New D_EMP_SKILLS.HPStruct
                    Else
                        retValue = DirectCast(obj, D_EMP_SKILLS.HPStruct)
                    End If
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return retValue
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim strSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) supplies the fill character, so a Nothing array becomes a blank
                        ' string as long as the HP record.
                        Return New String(Space(1), strSize)
                    End If
                    Dim sb As New StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' These two shared instances are working buffers. Every AsString and FromString call on
        ''' any D_EMP_SKILLS overwrites them, so concurrent calls share one set of slots.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' A VB structure cannot declare a parameterless Sub New, so the unused parameter selects
        ''' this constructor. A plain New D_EMP_SKILLS() leaves Tag and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Like AsString and FromString, this trims and upper-cases DataFormatString first, so
        ''' "qdbi" or " QDBI" returns the QDBI size, and anything else returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            'Returns the size in bytes of the structure in the the specified format.
            'MAKE SURE THAT THE COMPILER DIRECTIVES BELOW MATCH THOSE IN ASSOCIATED STRUCTURES TO PREVENT AN ERROR!!!
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' SizeOf depends only on the layout type, not on the current contents of the
                ' shared instance.
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' For the HP layout this is the sum of the declared widths, 50.
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' The format string is matched after trimming and upper-casing, and the encoded fields are
        ''' written into the shared layout instance before it is serialized.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim retValue As String
            ' Nothing or any unrecognised format falls through to Case Else, so retValue is
            ' assigned on every path that returns.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' A Nothing field is encoded as spaces of the slot width. Otherwise
                            ' PadRight lifts short values to the width; for example, Skill "AB"
                            ' becomes "AB  " before VBStrToHPStr sees it.
                            If Me.DiSsn IsNot Nothing Then
                                .DiSsn = CType(QSSHPNET.InflateString(Me.DiSsn.PadRight(3), 3, "0", False), Char())
                            Else
                                .DiSsn = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            End If
                            ' In the QDBI branch Ssn is written with 9 digits and 0 decimals, and
                            ' Ssn0 and DiNo are not written at all.
                            .Ssn = CType(QSSHPNET.VarToHPUnsignedNum(Me.Ssn, 9, 0), Char())
                            If Me.Skill IsNot Nothing Then
                                .Skill = CType(QSSHPNET.VBStrToHPStr(Me.Skill.PadRight(4), 4), Char())
                            Else
                                .Skill = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            .DateAwarded = CType(QSSHPNET.VBDateToHPUnsignedNum(Me.DateAwarded), Char())
                            .DateExpires = CType(QSSHPNET.VBDateToHPUnsignedNum(Me.DateExpires), Char())
                            If Me.CertNumber IsNot Nothing Then
                                .CertNumber = CType(QSSHPNET.VBStrToHPStr(Me.CertNumber.PadRight(10), 10), Char())
                            Else
                                .CertNumber = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
                            End If
                            If Me.CertType IsNot Nothing Then
                                .CertType = CType(QSSHPNET.VBStrToHPStr(Me.CertType.PadRight(2), 2), Char())
                            Else
                                .CertType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.AuditId IsNot Nothing Then
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(8), 8), Char())
                            Else
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate), Char())
                            .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8, 0), Char())
                        End With
                        ' Serializes whatever the shared QDBI instance now holds.
                        retValue = sQDBIInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        With sHPInt
                            ' The HP branch assigns all twelve HP slots, so no value left by an
                            ' earlier call on any instance reaches this output.
                            If Me.DiSsn IsNot Nothing Then
                                .DiSsn = CType(QSSHPNET.VBStrToHPStr(Me.DiSsn.PadRight(2), 2), Char())
                            Else
                                .DiSsn = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            .Ssn0 = CType(QSSHPNET.VarToHPUnsignedNum(Me.Ssn0, 1, 0), Char())
                            .Ssn = CType(QSSHPNET.VarToHPUnsignedNum(Me.Ssn, 9, 0), Char())
                            If Me.DiNo IsNot Nothing Then
                                .DiNo = CType(QSSHPNET.VBStrToHPStr(Me.DiNo.PadRight(2), 2), Char())
                            Else
                                .DiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.Skill IsNot Nothing Then
                                .Skill = CType(QSSHPNET.VBStrToHPStr(Me.Skill.PadRight(4), 4), Char())
                            Else
                                .Skill = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' The HP branch encodes dates with VBDateToCOMP into 4-character
                            ' slots, where the QDBI branch uses VBDateToHPUnsignedNum.
                            .DateAwarded = CType(QSSHPNET.VBDateToCOMP(Me.DateAwarded), Char())
                            .DateExpires = CType(QSSHPNET.VBDateToCOMP(Me.DateExpires), Char())
                            If Me.CertNumber IsNot Nothing Then
                                .CertNumber = CType(QSSHPNET.VBStrToHPStr(Me.CertNumber.PadRight(10), 10), Char())
                            Else
                                .CertNumber = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
                            End If
                            If Me.CertType IsNot Nothing Then
                                .CertType = CType(QSSHPNET.VBStrToHPStr(Me.CertType.PadRight(2), 2), Char())
                            Else
                                .CertType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.AuditId IsNot Nothing Then
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(4), 4), Char())
                            Else
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            .AuditDate = CType(QSSHPNET.VBDateToCOMP(Me.AuditDate), Char())
                            ' AuditTime goes through VarToCOMP with 8 digits and 0 decimals into
                            ' its 4-character slot, where QDBI uses VarToHPUnsignedNum.
                            .AuditTime = CType(QSSHPNET.VarToCOMP(Me.AuditTime, 8, 0), Char())
                        End With
                        ' If HPStruct.AsString fails it shows its own message box first; this
                        ' Catch then shows a second box and wraps the error again.
                        retValue = sHPInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            Return retValue
        End Function

        ''' <summary>
        ''' The result depends only on str and the format, not on Me's fields. Me is left unchanged,
        ''' but the shared layout instance for the chosen format is replaced.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_SKILLS
            Try
                ' Passing Nothing selects the constructor that gives Tag a new object and
                ' ExtraData an empty dictionary.
                Dim retValue As New D_EMP_SKILLS(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record replaces the shared QDBI buffer, and each slot is then
                        ' decoded from it as a string.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With retValue
                            .DiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0")
                            .Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0)
                            .DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0")
                            .Skill = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Skill))
                            .DateAwarded = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateAwarded))
                            .DateExpires = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateExpires))
                            .CertNumber = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CertNumber))
                            .CertType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CertType))
                            .AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                            .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                            .AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                        End With

                    ' Every format other than QDBI is parsed with the HP layout, which mirrors the
                    ' encoders in AsString's Case Else.
                    Case Else
                        ' The parsed record replaces the shared HP buffer. A Nothing str leaves
                        ' its arrays as Nothing, and New String then yields empty strings for the
                        ' decoders.
                        sHPInt = sHPInt.FromString(str)
                        With retValue
                            .DiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiSsn))
                            ' Ssn0 comes from the single-character slot and Ssn from the
                            ' nine-character slot, both decoded with 0 decimals.
                            .Ssn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn0), 0)
                            .Ssn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn), 0)
                            .DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                            .Skill = QSSHPNET.HPStrToVBStr(New String(sHPInt.Skill))
                            .DateAwarded = QSSHPNET.COMPToVBDate(New String(sHPInt.DateAwarded))
                            .DateExpires = QSSHPNET.COMPToVBDate(New String(sHPInt.DateExpires))
                            .CertNumber = QSSHPNET.HPStrToVBStr(New String(sHPInt.CertNumber))
                            .CertType = QSSHPNET.HPStrToVBStr(New String(sHPInt.CertType))
                            .AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                            .AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                            ' AuditTime is decoded with COMPToVar, the counterpart of the
                            ' VarToCOMP call that wrote it.
                            .AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                        End With
                End Select
                Return retValue
            Catch ex As Exception
                ' The ApplicationException carries the original message and stack trace as text,
                ' so callers can match failures only by exception type and message.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_SKILLS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes Me in the requested format; the obj argument is not read.
        ''' </summary>
        Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString:=DataFormatString)
        End Function
        ''' <summary>
        ''' Returns the new structure built by FromString boxed as IMasterfileRetriever; Me is not
        ''' changed.
        ''' </summary>
        Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str:=str, DataFormatString:=DataFormatString)
        End Function
    End Structure
End Class
