' Converts skill-code records between their in-memory fields and fixed-width text records in one
' of two layouts, chosen by a format name: "QDBI" selects one layout and any other value selects
' the HP layout. The public AsString pads and converts each field into a shared private layout
' structure, then marshals that structure to unmanaged memory and reads it back as one character
' per byte. FromString runs the reverse path: it marshals a padded ANSI string into the same
' shared structure and converts each array back into a field of a new record. Because both
' directions write to the shared layout instances, every record and every call uses the same
' scratch state. The interface methods only delegate to these two. A second record type holds
' SMF-code fields and reports the marshalled size of a layout chosen by the same format name.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure M_SKILL_CODE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' HP layout: seven fixed-size character arrays totalling 56 characters, in declaration
        ''' order, so Dist occupies positions 0-1, Code 2-5, Name 6-35, NameAbbr 36-43, AuditId
        ''' 44-47, AuditDate 48-51 and AuditTime 52-55.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' SizeConst fixes each array's marshalled length, and the public AsString pads each
            ''' value to the same width. Changing one without the other shifts every later field in
            ''' the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=2)>
            Friend Dist() As Char 'The Skill Code Dist

            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=4)>
            Friend Code() As Char 'The Skill Code

            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=30)>
            Friend Name() As Char 'The Skill Name

            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=8)>
            Friend NameAbbr() As Char 'The Abbreviated Skill Name

            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=4)>
            Friend AuditId() As Char 'The Audit Id

            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=4)>
            Friend AuditDate() As Char 'The Audit Date

            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=4)>
            Friend AuditTime() As Char 'The Audit Time


            ''' <summary>
            ''' Serializes the structure by marshalling it into a freshly allocated unmanaged buffer
            ''' of SizeOf bytes, copying those bytes into a managed array and turning each byte into
            ''' one character, so the result is as long as the marshalled size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim strSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(strSize)

                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, strSize)
                    Finally
                        ' Freed in Finally so the buffer is released even when StructureToPtr or
                        ' Copy throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch ex As System.Exception
                    ' Shows a message box, then throws an ApplicationException that carries the
                    ' original message and stack trace only as text, not as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Builds and returns a new structure from str; Me supplies only its size and type, and
            ''' its own arrays are left as they were. Example: a 10-character string is padded with
            ''' 46 spaces to 56, so every field after position 9 comes back as spaces. Characters
            ''' past the record size reach the buffer but are not read into any field.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim strSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A Nothing string is passed on unpadded, which avoids calling PadRight on
                    ' Nothing.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(strSize)))
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    ' If PtrToStructure yields Nothing, a default structure whose arrays are
                    ' Nothing is returned instead.
                    Dim retStruct As HPStruct = If(obj Is Nothing, New HPStruct(), CType(obj, HPStruct))
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = retStruct
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to the character with that code through Chr, one character per byte.
            ''' A Nothing array instead yields spaces as long as the marshalled size of the shared
            ''' HP-layout instance.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim intSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), intSize)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each convertedByte As Byte In byteArray
                            sb.Append(Chr(convertedByte))
                        Next
                        Return sb.ToString()
                    End If
                Catch caught As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & caught.Message.ToString & "<stacktrace>" & caught.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & caught.Message.ToString & "<stacktrace>" & caught.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding, which gives two bytes per character in little-endian
            ''' order.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim _encoding As New System.Text.UnicodeEncoding
                    Return _encoding.GetBytes(str)
                Catch caught As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & caught.Message.ToString & "<stacktrace>" & caught.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & caught.Message.ToString & "<stacktrace>" & caught.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI layout: same field order as the HP layout but 69 characters, with Dist one
        ''' character wider (3) and AuditId, AuditDate and AuditTime eight each. Positions are Dist
        ''' 0-2, Code 3-6, Name 7-36, NameAbbr 37-44, AuditId 45-52, AuditDate 53-60 and AuditTime
        ''' 61-68.
        ''' </summary>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=3)>
            Friend Dist() As Char 'The Skill Code Dist

            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=4)>
            Friend Code() As Char 'The Skill Code

            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=30)>
            Friend Name() As Char 'The Skill Name

            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=8)>
            Friend NameAbbr() As Char 'The Abbreviated Skill Name

            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=8)>
            Friend AuditId() As Char 'The Audit Id

            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=8)>
            Friend AuditDate() As Char 'The Audit Date

            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=8)>
            Friend AuditTime() As Char 'The Audit Time


            ''' <summary>
            ''' Same marshalling path as the HP layout's AsString, so the string is as long as this
            ''' layout's marshalled size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim strSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(strSize)

                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, strSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Same parsing path as the HP layout's FromString, except that short input is padded
            ''' to this layout's larger size.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim strSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(strSize)))
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    Dim retStruct As QDBIStruct = If(obj Is Nothing, New QDBIStruct(), CType(obj, QDBIStruct))
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = retStruct
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Identical to the HP version, except that the Nothing case sizes its spaces by the
            ''' shared QDBI instance.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim intSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), intSize)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each convertedByte As Byte In byteArray
                            sb.Append(Chr(convertedByte))
                        Next
                        Return sb.ToString()
                    End If
                Catch caught As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & caught.Message.ToString & "<stacktrace>" & caught.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & caught.Message.ToString & "<stacktrace>" & caught.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim _encoding As New System.Text.UnicodeEncoding
                    Return _encoding.GetBytes(str)
                Catch caught As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & caught.Message.ToString & "<stacktrace>" & caught.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & caught.Message.ToString & "<stacktrace>" & caught.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' The format name is trimmed and upper-cased, so "qdbi " selects the QDBI layout; every
        ''' other value, including an empty one, selects the HP layout. The chosen shared layout
        ''' instance is overwritten field by field and then serialized, so what it holds afterwards
        ''' is the last record written by any caller.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim DataFormat As String = Trim(UCase(DataFormatString))
            If DataFormat = "QDBI" Then
                'Start of Structure Level 1 - I2
                Try
                    With sQDBIInt

                        ' A Nothing field becomes spaces of the field width, and a set value is
                        ' right-padded to that width first. For example, Dist "7" becomes "7  "
                        ' before InflateString receives it with width 3 and fill "0".
                        If Not Dist Is Nothing Then
                            .Dist = InflateString(Dist.PadRight(3), 3, "0", False)
                        Else
                            .Dist = InflateString(Space(3), 3, "0", False)
                        End If

                        If Not Code Is Nothing Then
                            .Code = VBStrToHPStr(Code.PadRight(4), 4)
                        Else
                            .Code = VBStrToHPStr(Space(4), 4)
                        End If

                        If Not Name Is Nothing Then
                            .Name = VBStrToHPStr(Name.PadRight(30), 30)
                        Else
                            .Name = VBStrToHPStr(Space(30), 30)
                        End If

                        If Not NameAbbr Is Nothing Then
                            .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = VBStrToHPStr(Space(8), 8)
                        End If

                        If Not AuditId Is Nothing Then
                            ' AuditId is eight characters wide in this layout but four in the HP
                            ' layout.
                            .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = VBStrToHPStr(Space(8), 8)
                        End If

                        ' AuditDate and AuditTime go through the unsigned-number converters here,
                        ' with AuditTime given 8 digits and 0 decimals, instead of the COMP
                        ' converters used for the HP layout.
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                    End With
                    AsString = sQDBIInt.AsString()

                Catch ex As System.Exception
                    ' Failures inside the layout's own AsString arrive here already wrapped, so
                    ' one failure shows two message boxes and the final message is wrapped twice.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                'End of structure Level 1 - I2
            Else
                'Start of Structure Level 1 - I2
                Try
                    With sHPInt

                        If Not Dist Is Nothing Then
                            ' HP Dist is two wide and goes straight through VBStrToHPStr, without
                            ' the InflateString step used for QDBI.
                            .Dist = VBStrToHPStr(Dist.PadRight(2), 2)
                        Else
                            .Dist = VBStrToHPStr(Space(2), 2)
                        End If

                        If Not Code Is Nothing Then
                            .Code = VBStrToHPStr(Code.PadRight(4), 4)
                        Else
                            .Code = VBStrToHPStr(Space(4), 4)
                        End If

                        If Not Name Is Nothing Then
                            .Name = VBStrToHPStr(Name.PadRight(30), 30)
                        Else
                            .Name = VBStrToHPStr(Space(30), 30)
                        End If

                        If Not NameAbbr Is Nothing Then
                            .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = VBStrToHPStr(Space(8), 8)
                        End If

                        If Not AuditId Is Nothing Then
                            .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = VBStrToHPStr(Space(4), 4)
                        End If

                        ' The COMP converters take the same date value and the same width and
                        ' decimal arguments as the QDBI branch.
                        .AuditDate = VBDateToCOMP(AuditDate)
                        .AuditTime = VarToCOMP(AuditTime, 8, 0)
                    End With
                    AsString = sHPInt.AsString()

                Catch ex As System.Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                'End of structure Level 1 - I2
            End If

        End Function


        ''' <summary>
        ''' Returns a new record built from str and leaves the record it is called on unchanged, so
        ''' the caller must use the return value. As a side effect, the shared layout instance for
        ''' the chosen format is overwritten with the parsed arrays.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_SKILL_CODE


            Try
                Dim retSkillCode As New M_SKILL_CODE(Nothing)
                Dim DataFormat As String = Trim(UCase(DataFormatString))

                If DataFormat = "QDBI" Then
                    'Start of Structure Level 1 - I2
                    sQDBIInt = sQDBIInt.FromString(str)

                    With retSkillCode

                        ' DeflateString takes the three-character QDBI Dist with width 2, fill "0"
                        ' and True, mirroring the InflateString call in AsString. The other text
                        ' fields go through HPStrToVBStr.
                        .Dist = DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                        .Code = HPStrToVBStr(New String(sQDBIInt.Code))
                        .Name = HPStrToVBStr(New String(sQDBIInt.Name))
                        .NameAbbr = HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                        .AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' Date and time are read back with the unsigned-number converters,
                        ' matching the ones AsString uses for QDBI.
                        .AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        .AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                    End With
                    'End of structure Level 1 - I2
                Else
                    'Start of Structure Level 1 - I2
                    sHPInt = sHPInt.FromString(str)

                    With retSkillCode

                        ' In the HP layout, Dist is converted like any other text field.
                        .Dist = HPStrToVBStr(New String(sHPInt.Dist))
                        .Code = HPStrToVBStr(New String(sHPInt.Code))
                        .Name = HPStrToVBStr(New String(sHPInt.Name))
                        .NameAbbr = HPStrToVBStr(New String(sHPInt.NameAbbr))
                        .AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                        ' COMP converters mirror those AsString uses for the HP layout.
                        .AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                        .AuditTime = COMPToVar(New String(sHPInt.AuditTime), 0)
                    End With
                    'End of structure Level 1 - I2
                End If

                FromString = retSkillCode
            Catch ex As System.Exception
                ' Exceptions from the layout's FromString are already wrapped, so they are wrapped
                ' again here, as in the public AsString.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_SKILL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes the instance it is called on, with the same format selection as AsString; obj
        ''' is not read, so passing a different record does not change the result.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed record boxed as the interface type; the instance it is called on is
        ''' unchanged.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure
    Partial Public Structure M_SMF_CODE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are Nothing after default construction; only New(dummy) allocates
        ''' them.
        ''' </summary>
        Dim Tag As Object
        Dim ExtraData As Dictionary(Of String, Object)
        Dim IsDirty As Boolean
        Dim SmfDiNo As String
        Dim SmfCode As String
        Dim SmfName As String
        Dim SmfAbbr As String
        Dim SmfRetSys As String
        Dim SmfAuditId As String
        Dim SmfAuditDate As Date
        Dim SmfAuditTime As Int32

        ''' <summary>
        ''' The dummy argument is not read. Me.New() first sets every field to its default, so
        ''' IsDirty is False, the strings are Nothing, SmfAuditDate holds Date's default and
        ''' SmfAuditTime is 0; then Tag and ExtraData are allocated.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.New()
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Shared by every instance of the structure; GetSize measures these instances, and SizeOf
        ''' depends only on their layout, not on their values.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct

        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' Record size in bytes of the chosen layout. The name is trimmed and upper-cased first, as
        ''' in AsString and FromString of M_SKILL_CODE, so "qdbi" or " QDBI" selects the QDBI layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Int32
            ' Format selection is the same as in M_SKILL_CODE, so any name other than QDBI,
            ' including Nothing or an empty one, gets the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As System.Exception
                    ' GetSizeQDBI and GetSizeMPE in the two messages label the QDBI and non-QDBI
                    ' branches of this one method.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_SMF_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_SMF_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_SMF_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_SMF_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
