Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class FASSET

        Partial Public Structure ACQ_REASON
            Implements IMasterfileRetriever

            ''' <summary>
            ''' HP layout: 2+2+30+8 = 42 character positions, with no audit fields. Each array must
            ''' hold exactly SizeConst characters when marshalled, or StructureToPtr throws.
            ''' </summary>
            Private Structure HPStruct
                ''' <summary>
                ''' Fields are laid out in declaration order, so Dist takes positions 0 to 1, Code 2
                ''' to 3, Name 4 to 33 and NameAbbr 34 to 41.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                Friend Dist() As Char
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                Friend Code() As Char
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
                Friend Name() As Char
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                Friend NameAbbr() As Char

                ''' <summary>
                ''' Gets the record text in three steps: StructureToPtr writes the fixed layout into
                ''' unmanaged memory, Marshal.Copy pulls that block into a byte array, and
                ''' ByteArrayToString turns each byte into one character.
                ''' </summary>
                Friend Function AsString() As String
                    Try
                        ' NumBytes is the size of the marshalled layout, not of the managed
                        ' arrays. It is used both to allocate the block and to copy from it.
                        Dim NumBytes As Integer = Marshal.SizeOf(Me)
                        ' The upper bound is NumBytes - 1, so the array holds exactly NumBytes
                        ' bytes. For a 42-byte record the indices run from 0 to 41.
                        Dim bytehp(Marshal.SizeOf(Me) - 1) As Byte

                        Dim ptr As IntPtr = Marshal.AllocHGlobal(NumBytes)
                        ' The unmanaged block exists only to copy the marshalled layout into
                        ' bytehp. It is freed right after the copy.
                        Try
                            Marshal.StructureToPtr(Me, ptr, True)
                            Marshal.Copy(ptr, bytehp, 0, NumBytes)
                        Finally
                            Marshal.FreeHGlobal(ptr)
                        End Try

                        ' bytehp is always allocated above, so the blank-record branch in
                        ' ByteArrayToString is not reached from this call.
                        Return ByteArrayToString(bytehp)
                    Catch ex As Exception
                        ' A failure is shown here and then shown again by each enclosing catch.
                        ' For example, an error inside HPStruct.AsString raises one box here and a
                        ' second in the public AsString. MsgBox blocks until it is dismissed.
                        MsgBox("Error in Internal AsString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The original exception is not attached as InnerException. Only its
                        ' message and stack trace text survive in the new message.
                        Throw New System.ApplicationException _
                            ("Error in Internal AsString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function

                ''' <summary>
                ''' Only the layout of Me is used here, for its size and its type. Its field
                ''' contents are ignored, and a new HPStruct is returned instead of changing Me.
                ''' </summary>
                Friend Function FromString(ByVal str As String) As HPStruct
                    Try
                        ' NumBytes also serves as the padding width in characters for the text
                        ' below.
                        Dim NumBytes As Integer = Marshal.SizeOf(Me)

                        ' A shorter string is first padded with spaces to the record length.
                        ' PtrToStructure reads a record-sized block from the start of the ANSI copy,
                        ' and characters past that block are ignored.
                        Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(NumBytes)))
                        ' PtrToStructure copies the bytes into new managed arrays. For example,
                        ' "01AB" is padded to 42 characters, so Dist becomes "01", Code becomes
                        ' "AB", and Name and NameAbbr are all spaces.
                        Dim result As HPStruct = CType _
                            (Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)

                        ' The unmanaged copy can be released here because result already holds its
                        ' own arrays.
                        Marshal.FreeHGlobal(ptr)

                        Return result
                    Catch ex As Exception
                        MsgBox("Error in Internal FromString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException _
                            ("Error in Internal FromString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function


                ''' <summary>
                ''' Shared, so it reads no instance state. Its only outside input is the shared
                ''' sHPInt, which is used for the blank-record width.
                ''' </summary>
                Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                    Try
                        ' ssize is used only when byteArray is Nothing. For HPStruct that width is
                        ' 42.
                        Dim ssize As Integer = Marshal.SizeOf(sHPInt)

                        '...bounce out if nothing...
                        If byteArray Is Nothing Then
                            ' With no bytes, a blank record of the full width is returned so
                            ' fixed-width callers still get the right length.
                            Return (New String(CType(Space(1), Char), ssize))
                        End If
                        ' The builder gathers one character per byte, in order.
                        Dim objBuild As New StringBuilder

                        For Each Ch As Byte In byteArray
                            ' Each byte becomes one character, so the returned text is as long as
                            ' the record in bytes.
                            objBuild.Append(Chr(Ch))
                        Next

                        ' The result length equals the input length. For example, 42 bytes give 42
                        ' characters.
                        Return (objBuild.ToString)
                    Catch ex As Exception
                        MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException _
                            ("Error in ByteArrayToString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function

                ''' <summary>
                ''' Produces UTF-16 bytes, two for each character, so a 42-character string gives 84
                ''' bytes. This is not the inverse of ByteArrayToString, which maps one byte to one
                ''' character.
                ''' </summary>
                Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                    Try
                        Dim encoding As New System.Text.UnicodeEncoding
                        ' GetBytes works on the whole string, so the byte count is always twice
                        ' its length.
                        Return encoding.GetBytes(str)
                    Catch ex As Exception
                        MsgBox("Error in StringToByteArray.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException _
                            ("Error in StringToByteArray.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function
            End Structure

            ''' <summary>
            ''' QDBI layout: 3+2+30+8+8+8+8 = 67 character positions. The three audit values are
            ''' stored as 8-character text fields, not as binary numbers.
            ''' </summary>
            Private Structure QDBIStruct
                ''' <summary>
                ''' Dist is three positions wide here, against two in HPStruct. Every later field
                ''' starts one position further on: Code at 3, Name at 5, NameAbbr at 35, AuditDate
                ''' at 43, AuditTime at 51 and AuditId at 59.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
                Friend Dist() As Char
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                Friend Code() As Char
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
                Friend Name() As Char
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                Friend NameAbbr() As Char
                ''' <summary>
                ''' The audit text comes from the QSSHPNET conversions in the public AsString. When
                ''' marshalled, it must fill all eight positions.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                Friend AuditDate() As Char
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                Friend AuditTime() As Char
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                Friend AuditId() As Char

                ''' <summary>
                ''' Works the same way as HPStruct.AsString but produces the 67-position QDBI
                ''' record. The unmanaged block is freed in the Finally whether or not the copy
                ''' succeeds.
                ''' </summary>
                Friend Function AsString() As String
                    Try
                        ' For this layout NumBytes is 67, so bytehp runs from index 0 to 66.
                        Dim NumBytes As Integer = Marshal.SizeOf(Me)
                        Dim bytehp(Marshal.SizeOf(Me) - 1) As Byte

                        ' The block exists only during the copy below.
                        Dim ptr As IntPtr = Marshal.AllocHGlobal(NumBytes)
                        Try
                            Marshal.StructureToPtr(Me, ptr, True)
                            Marshal.Copy(ptr, bytehp, 0, NumBytes)
                        Finally
                            Marshal.FreeHGlobal(ptr)
                        End Try

                        ' As in HPStruct, bytehp is never Nothing here.
                        Return ByteArrayToString(bytehp)
                    Catch ex As Exception
                        MsgBox("Error in Internal AsString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException _
                            ("Error in Internal AsString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function

                ''' <summary>
                ''' Like HPStruct.FromString, this ignores the contents of Me and returns a new
                ''' QDBIStruct.
                ''' </summary>
                Friend Function FromString(ByVal str As String) As QDBIStruct
                    Try
                        Dim NumBytes As Integer = Marshal.SizeOf(Me)

                        ' Text shorter than 67 characters is padded with spaces. For example, a
                        ' 42-character HP record read here leaves the last 25 positions blank,
                        ' which covers all three audit fields and one position of NameAbbr.
                        Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(NumBytes)))
                        ' The same offsets as the field layout apply. Characters 0 to 2 go to
                        ' Dist, 3 to 4 to Code, and so on up to AuditId at 59 to 66.
                        Dim result As QDBIStruct = CType _
                            (Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)

                        ' Freed only after PtrToStructure has copied the data into result.
                        Marshal.FreeHGlobal(ptr)

                        ' The caller assigns this value back into the shared sQDBIInt.
                        Return result
                    Catch ex As Exception
                        MsgBox("Error in Internal FromString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException _
                            ("Error in Internal FromString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function


                ''' <summary>
                ''' Same byte-per-character mapping as the HP version, but the blank-record width
                ''' comes from sQDBIInt, which is 67.
                ''' </summary>
                Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                    Try
                        ' The QDBI layout has 67 positions, so a Nothing input gives 67 spaces.
                        Dim ssize As Integer = Marshal.SizeOf(sQDBIInt)

                        '...bounce out if nothing...
                        If byteArray Is Nothing Then
                            Return (New String(CType(Space(1), Char), ssize))
                        End If
                        Dim objBuild As New StringBuilder

                        ' Each byte becomes one character, so the output length equals the record
                        ' size.
                        For Each Ch As Byte In byteArray
                            objBuild.Append(Chr(Ch))
                        Next

                        Return (objBuild.ToString)
                    Catch ex As Exception
                        MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException _
                            ("Error in ByteArrayToString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function

                ''' <summary>
                ''' Same UTF-16 encoding as the HP version, giving two bytes per character.
                ''' </summary>
                Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                    Try
                        Dim encoding As New System.Text.UnicodeEncoding
                        Return encoding.GetBytes(str)
                    Catch ex As Exception
                        MsgBox("Error in StringToByteArray.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException _
                            ("Error in StringToByteArray.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function
            End Structure

            ''' <summary>
            ''' Fills one of the two shared layout buffers from this value's fields and then
            ''' serialises that buffer. The result text comes from the shared buffer, not from a
            ''' local copy.
            ''' </summary>
            Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
                ' The format name is trimmed and upper-cased before the test. Any value other than
                ' QDBI selects the HP layout.
                Dim dfs As String = Trim(UCase(DataFormatString))
                ' The comparison is exact after trimming and upper-casing, so "qdbi " matches but
                ' "QDB" falls through to HP.
                If dfs = "QDBI" Then
                    Try
                        ' Every field of sQDBIInt is assigned below, so nothing from an earlier
                        ' call is left in the record.
                        With sQDBIInt
                            ' A Nothing Dist is sent through the same InflateString call as three
                            ' spaces, so the field is still filled.
                            If Me.Dist IsNot Nothing Then
                                ' Dist goes through InflateString into a 3-wide field but is read
                                ' back through DeflateString with 2. A change to either side must
                                ' be matched on the other.
                                .Dist = QSSHPNET.InflateString(Me.Dist.PadRight(3), 3, "0", False)
                            Else
                                ' Space(3) already has the field width, so no PadRight is needed.
                                .Dist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If Me.Code IsNot Nothing Then
                                ' PadRight only widens and never shortens. Code is padded to 1
                                ' here but to 2 in the HP branch, and a value longer than the
                                ' field is passed whole to VBStrToHPStr.
                                .Code = QSSHPNET.VBStrToHPStr(Me.Code.PadRight(1), 2)
                            Else
                                .Code = QSSHPNET.VBStrToHPStr(Space(1), 2)
                            End If
                            ' A Nothing Name becomes 30 spaces, matching the field width.
                            If Me.Name IsNot Nothing Then
                                .Name = QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30)
                            Else
                                .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' NameAbbr follows the same rule with a width of eight.
                            If Me.NameAbbr IsNot Nothing Then
                                .NameAbbr = QSSHPNET.VBStrToHPStr(Me.NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' Audit values are written only in the QDBI format. The HP branch
                            ' below drops them.
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate)
                            ' The width argument of 8 matches the SizeConst of AuditTime and
                            ' AuditId in QDBIStruct.
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8, 0)
                            .AuditId = QSSHPNET.VarToHPUnsignedNum(Me.AuditId, 8, 0)
                            ' The record is built from sQDBIInt after all seven fields have been
                            ' set in the With block.
                            Return sQDBIInt.AsString()
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException _
                            ("Error in public AsString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Else
                    Try
                        ' The HP branch assigns all four fields of sHPInt, so every position of
                        ' the 42-character record is rewritten on each call.
                        With sHPInt
                            If Me.Dist IsNot Nothing Then
                                ' Dist uses the plain string conversion at width 2 here, not
                                ' InflateString as in the QDBI branch.
                                .Dist = QSSHPNET.VBStrToHPStr(Me.Dist.PadRight(2), 2)
                            Else
                                .Dist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.Code IsNot Nothing Then
                                .Code = QSSHPNET.VBStrToHPStr(Me.Code.PadRight(2), 2)
                            Else
                                .Code = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.Name IsNot Nothing Then
                                .Name = QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30)
                            Else
                                .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Me.NameAbbr IsNot Nothing Then
                                .NameAbbr = QSSHPNET.VBStrToHPStr(Me.NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' The result has the HP record width of 42 characters.
                            Return sHPInt.AsString()
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException _
                            ("Error in public AsString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End If
            End Function

            ''' <summary>
            ''' Builds a new ACQ_REASON from record text. The only state it changes is the shared
            ''' parse buffer, sQDBIInt or sHPInt, which keeps the last record parsed.
            ''' </summary>
            Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As ACQ_REASON
                Try
                    ' A fresh value is filled field by field. Fields that this format does not
                    ' carry keep whatever the constructor gives them.
                    Dim instance As New ACQ_REASON(Nothing)
                    Dim dfs As String = Trim(UCase(DataFormatString))
                    If dfs = "QDBI" Then
                        ' The returned struct is stored back into the shared field, and the reads
                        ' below use that stored copy.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' This is the counterpart of InflateString in AsString. Dist is not read
                        ' through HPStrToVBStr here.
                        instance.Dist = QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                        ' New String turns each fixed char array into text before the field
                        ' conversion.
                        instance.Code = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
                        instance.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                        instance.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                        instance.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        ' The converted value is narrowed to Integer. A value that cannot become
                        ' an Integer raises an exception, which the catch below reports.
                        instance.AuditTime = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0), Integer)
                        instance.AuditId = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditId), 0), Integer)
                    Else
                        ' The HP record carries no audit fields, so AuditDate, AuditTime and
                        ' AuditId are not set from the text.
                        sHPInt = sHPInt.FromString(str)
                        ' In the HP format Dist is two positions wide and goes through
                        ' HPStrToVBStr, unlike the DeflateString path used for QDBI.
                        instance.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                        instance.Code = QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
                        instance.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                        instance.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                    End If
                    ' The instance goes back as a copy of the structure.
                    Return instance
                Catch ex As Exception
                    MsgBox("Error in Public FromString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                           & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException _
                        ("Error in Public FromString.  Class>FASSET and structure>ACQ_REASON.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' obj is not used. The record written is always this instance.
            ''' </summary>
            Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
                ' The format name is passed on unchanged. AsString does the trimming and
                ' upper-casing.
                Return AsString(DataFormatString)
            End Function

            ''' <summary>
            ''' The returned structure is boxed as IMasterfileRetriever, so a caller must cast it
            ''' back to ACQ_REASON to read its fields.
            ''' </summary>
            Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
                ' A new ACQ_REASON is returned and this instance is not changed.
                Return CType(FromString(str, DataFormatString), IMasterfileRetriever)
            End Function

        End Structure

        Partial Public Structure APY_X_REF
            Implements IMasterfileRetriever

            ''' <summary>
            ''' Set to a new Object only by the constructor. In a default value it is Nothing.
            ''' </summary>
            Public Tag As Object
            ''' <summary>
            ''' Like Tag, this is Nothing unless the constructor ran. Copies of the structure share
            ''' the same dictionary, because only the reference is copied.
            ''' </summary>
            Public ExtraData As Dictionary(Of String, Object)
            Public IsDirty As Boolean
            ''' <summary>
            ''' The string fields are Nothing until they are assigned.
            ''' </summary>
            Public FaRefDi As String
            Public FaIdNo As String
            Public PoNo As String
            ''' <summary>
            ''' The Date fields keep the type's default value until they are assigned.
            ''' </summary>
            Public DateEnt As Date
            Public AuditDate As Date
            ''' <summary>
            ''' AuditTime and AuditId are stored as Integer values.
            ''' </summary>
            Public AuditTime As Integer
            Public AuditId As Integer

            ''' <summary>
            ''' The argument is not used. A default APY_X_REF (declared without New) leaves Tag and
            ''' ExtraData as Nothing.
            ''' </summary>
            Public Sub New(ByVal dummy As String)
                ' Each constructed value gets its own Tag object.
                Tag = New Object
                ' Starts empty. Adding to it through one copy of the structure is seen through
                ' every copy that shares the reference.
                ExtraData = New Dictionary(Of String, Object)
            End Sub

            ''' <summary>
            ''' Shared by all APY_X_REF values. In the code shown, these buffers are used only for
            ''' Marshal.SizeOf in GetSize.
            ''' </summary>
            Private Shared sHPInt As HPStruct = New HPStruct
            Private Shared sQDBIInt As QDBIStruct = New QDBIStruct
            ''' <summary>
            ''' Returns the marshalled byte size of the layout that the format name selects. It does
            ''' not depend on any instance.
            ''' </summary>
            Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
                ' The name is trimmed and upper-cased first, as in ACQ_REASON, so " qdbi" or
                ' "qdbi" returns the QDBI size.
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    Try
                        ' SizeOf depends only on the layout attributes, not on the contents of the
                        ' shared instance.
                        Return Marshal.SizeOf(sQDBIInt)
                    Catch ex As Exception
                        ' The message text names this branch GetSizeQDBI, so search for that text
                        ' when tracing a failure here.
                        MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>APY_X_REF.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException _
                            ("Error in GetSizeQDBI.  Class>FASSET and structure>APY_X_REF.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Else
                    Try
                        ' Any name other than QDBI after trimming and upper-casing, including an
                        ' empty one, returns the HP size.
                        Return Marshal.SizeOf(sHPInt)
                    Catch ex As Exception
                        ' The HP branch reports itself as GetSizeMPE in the message text.
                        MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>APY_X_REF.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException _
                            ("Error in GetSizeMPE.  Class>FASSET and structure>APY_X_REF.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End If
            End Function
        End Structure

End Class
