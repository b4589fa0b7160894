' Converts code-table records between an object with plain string, date and integer fields and a
' fixed-width character record in one of two layouts. The layout is chosen by a format name:
' "QDBI" in any case, with surrounding spaces ignored, or any other value for the HP layout.
' AsString copies each public field into a shared scratch structure through the imported
' conversion helpers, padding or blank-filling it to its width. It then marshals that structure to
' unmanaged memory and turns its bytes into a string of one character per byte. FromString runs
' the reverse path: the string is padded, copied to unmanaged memory as ANSI bytes, marshaled back
' into the scratch structure, and each fixed field is converted into a new object. The two scratch
' structures are shared by every instance, so each call overwrites what the previous call left
' there.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class RETSYS

    Partial Public Structure M_RCA_PSEUDOCODE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Serializes this structure's marshaled layout. The bytes StructureToPtr lays out
            ''' become a string of one character per byte, and that string is what the outer
            ''' AsString returns for the QDBI format.
            ''' </summary>
            Friend Function AsString() As String
                Dim iLen As Integer
                Dim byteArray() As Byte
                Dim NextChunk As IntPtr
                Dim str As String
                Try

                    ' The marshaled size sets both the managed buffer and the unmanaged block, so
                    ' the byte copy covers exactly the whole layout.
                    iLen = Marshal.SizeOf(Me)
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)
                    NextChunk = Marshal.AllocHGlobal(iLen)
                    Try
                        ' The structure must be laid out in unmanaged memory before its bytes can
                        ' be read; Marshal.Copy then brings those bytes back into the managed
                        ' array.
                        Marshal.StructureToPtr(Me, NextChunk, True)
                        Marshal.Copy(NextChunk, byteArray, 0, iLen)
                    Finally
                        ' Freed in Finally so the unmanaged block is released even when marshaling
                        ' or copying throws.
                        Marshal.FreeHGlobal(NextChunk)
                    End Try
                    ' Each byte becomes one character, so the string length equals the marshaled
                    ' size.
                    str = ByteArrayToString(byteArray)

                Catch ex As Exception
                    ' The error is shown in a message box and then rethrown as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace. The original exception is not attached as the inner exception, and
                    ' every other handler here follows the same pattern.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return str
            End Function

            ''' <summary>
            ''' Rebuilds a structure from a record string of this layout. The instance it is called
            ''' on only supplies the size and type, and the result is a new value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim NextChunk As IntPtr = Nothing
                Dim qdbiOut As QDBIStruct
                Dim objInst As Object

                Try

                    Dim sLen As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads the full layout length from this copy, so a shorter
                    ' str is first padded with spaces to that many characters. Each char is
                    ' converted to one byte in the system ANSI code page.
                    NextChunk = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sLen)))
                    ' PtrToStructure copies the unmanaged bytes into new managed char arrays,
                    ' which is why the block can be freed right after.
                    objInst = Marshal.PtrToStructure(NextChunk, [GetType]())
                    ' When PtrToStructure yields Nothing, a default structure is returned instead,
                    ' so the caller always gets a value.
                    qdbiOut = If((objInst Is Nothing), New QDBIStruct(), CType(objInst, QDBIStruct))
                    Marshal.FreeHGlobal(NextChunk)
                    Return qdbiOut

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Turns marshaled bytes into text with Chr, one character per byte. A null array
            ''' yields a string of spaces as long as the shared QDBI layout, so the caller still
            ''' gets a full-width blank record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim str As String
                Dim sLen As Integer
                Try
                    ' Size of the outer structure's shared QDBI scratch value; it is used only in
                    ' the null case.
                    sLen = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), sLen)
                    End If

                    str = ""
                    For Each b As Byte In byteArray
                        ' Concatenation here and the StringBuilder in the HP version give the same
                        ' result: one character for each byte value.
                        str = str & Chr(b).ToString()
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                ' UnicodeEncoding gives two bytes per character, so this is not the inverse of
                ' ByteArrayToString, which reads one byte per character. For example, a
                ' 3-character string gives 6 bytes.
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure M_RCA_STRS_CODES
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty are neither written by AsString nor read by FromString; they
        ''' stay with the object only.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' CodeType through AuditId are stored as fixed-width text: 2, 4, 50, 8, 1 and 1
        ''' characters. AuditId takes 8 in the QDBI layout but 4 in the HP layout.
        ''' </summary>
        Public CodeType As String
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public PPPFlag As String
        Public UseCode As String
        Public AuditId As String
        ''' <summary>
        ''' AuditDate and AuditTime go through numeric conversion helpers rather than being padded
        ''' as text, and each format uses its own pair of helpers.
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer
        ''' <summary>
        ''' Scratch structures shared by every instance. AsString fills one and serializes it, and
        ''' FromString overwrites it with the parsed record, so consecutive calls replace each
        ''' other's contents.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' The argument is not read. Calling this constructor is what gives Tag and ExtraData real
        ''' instances; a structure made with its default constructor leaves both as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' As in AsString and FromString, the format is trimmed and upper-cased before it is
        ''' compared. "qdbi" or " QDBI" therefore returns the QDBI size here, matching the layout
        ''' the other methods use.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Any other format, including Nothing or an empty string, falls to the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' For the HP layout this is the marshaled size of the nine fixed char arrays,
                    ' whose declared widths add up to 78.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Serializes this object's fields into the record layout named by DataFormatString and
        ''' returns the record as a string. The layout is chosen the same way as in GetSize.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim format As String
            format = Trim(UCase(DataFormatString))
            If format = "QDBI" Then
                Try
                    With sQDBIInt
                            ' Each text field follows the same rule: a value is padded on the
                            ' right to its width, and Nothing becomes that many spaces. PadRight
                            ' never shortens, so a 6-character Code still reaches VBStrToHPStr 6
                            ' characters long, with 4 passed as the width.
                            If Not CodeType Is Nothing Then
                                .CodeType = VBStrToHPStr(CodeType.PadRight(2), 2)
                            Else
                                .CodeType = VBStrToHPStr(Space(2), 2)
                            End If
                            If Not Code Is Nothing Then
                                .Code = VBStrToHPStr(Code.PadRight(4), 4)
                            Else
                                .Code = VBStrToHPStr(Space(4), 4)
                            End If
                            If Not Name Is Nothing Then
                                .Name = VBStrToHPStr(Name.PadRight(50), 50)
                            Else
                                .Name = VBStrToHPStr(Space(50), 50)
                            End If
                            If Not NameAbbr Is Nothing Then
                                .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PPPFlag Is Nothing Then
                                .PPPFlag = VBStrToHPStr(PPPFlag.PadRight(1), 1)
                            Else
                                .PPPFlag = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not UseCode Is Nothing Then
                                .UseCode = VBStrToHPStr(UseCode.PadRight(1), 1)
                            Else
                                .UseCode = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not AuditId Is Nothing Then
                                .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                            Else
                                .AuditId = VBStrToHPStr(Space(8), 8)
                            End If
                        ' AuditTime is passed with 8 and 0, the same pair the HP branch passes to
                        ' its own helper.
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                    End With
                    ' The shared structure now holds this object's values, and its own AsString
                    ' does the marshaling.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP branch fills the other shared structure with the same padding rules;
                    ' only AuditId differs, at 4 characters instead of 8.
                    With sHPInt
                            If Not CodeType Is Nothing Then
                                .CodeType = VBStrToHPStr(CodeType.PadRight(2), 2)
                            Else
                                .CodeType = VBStrToHPStr(Space(2), 2)
                            End If
                            If Not Code Is Nothing Then
                                .Code = VBStrToHPStr(Code.PadRight(4), 4)
                            Else
                                .Code = VBStrToHPStr(Space(4), 4)
                            End If
                            If Not Name Is Nothing Then
                                .Name = VBStrToHPStr(Name.PadRight(50), 50)
                            Else
                                .Name = VBStrToHPStr(Space(50), 50)
                            End If
                            If Not NameAbbr Is Nothing Then
                                .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PPPFlag Is Nothing Then
                                .PPPFlag = VBStrToHPStr(PPPFlag.PadRight(1), 1)
                            Else
                                .PPPFlag = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not UseCode Is Nothing Then
                                .UseCode = VBStrToHPStr(UseCode.PadRight(1), 1)
                            Else
                                .UseCode = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not AuditId Is Nothing Then
                                .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
                            Else
                                .AuditId = VBStrToHPStr(Space(4), 4)
                            End If
                        ' This layout uses the COMP helpers for date and time instead of the
                        ' unsigned-number helpers used by the QDBI branch.
                        .AuditDate = VBDateToCOMP(AuditDate)
                        .AuditTime = VarToCOMP(AuditTime, 8, 0)
                    End With
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses a record string in the named layout into a new object. The instance it is called
        ''' on is not read; only its shared scratch structure is reused.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_RCA_STRS_CODES
            Try
                Dim objOut As M_RCA_STRS_CODES
                Dim format As String
                ' New(Nothing) runs the constructor that creates Tag and ExtraData, so the result
                ' has both ready, while IsDirty stays False.
                objOut = New M_RCA_STRS_CODES(Nothing)
                format = Trim(UCase(DataFormatString))
                If format = "QDBI" Then
                    ' The parsed record replaces the shared QDBI structure, and the fields are
                    ' then read back from it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With objOut
                        ' New String turns each fixed char array into a string of that field's
                        ' width, for example 50 characters for Name, before HPStrToVBStr converts
                        ' it.
                        .CodeType = HPStrToVBStr(New String(sQDBIInt.CodeType))
                        .Code = HPStrToVBStr(New String(sQDBIInt.Code))
                        .Name = HPStrToVBStr(New String(sQDBIInt.Name))
                        .NameAbbr = HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                        .PPPFlag = HPStrToVBStr(New String(sQDBIInt.PPPFlag))
                        .UseCode = HPStrToVBStr(New String(sQDBIInt.UseCode))
                        .AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' Date and time are rebuilt by the helpers that match those used in the
                        ' QDBI branch of AsString.
                        .AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        .AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                    End With
                Else
                    ' Same path for the HP layout, reading the other shared structure.
                    sHPInt = sHPInt.FromString(str)
                    With objOut
                        .CodeType = HPStrToVBStr(New String(sHPInt.CodeType))
                        .Code = HPStrToVBStr(New String(sHPInt.Code))
                        .Name = HPStrToVBStr(New String(sHPInt.Name))
                        .NameAbbr = HPStrToVBStr(New String(sHPInt.NameAbbr))
                        .PPPFlag = HPStrToVBStr(New String(sHPInt.PPPFlag))
                        .UseCode = HPStrToVBStr(New String(sHPInt.UseCode))
                        .AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                        ' COMPToVBDate and COMPToVar match VBDateToCOMP and VarToCOMP, which are
                        ' used when writing this layout.
                        .AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                        .AuditTime = COMPToVar(New String(sHPInt.AuditTime), 0)
                    End With
                End If
                Return objOut
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read; the record is built from the instance this method is
        ''' called on.
        ''' </summary>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new structure, boxed as the interface type, built from the record text.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fixed-width HP record. Each field's SizeConst sets its width in marshaled form, and the
        ''' fields follow declaration order, 78 characters in all.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CodeType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Code As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Name As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PPPFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UseCode As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime As Char()

            ''' <summary>
            ''' Same marshaling path as the QDBI AsString, applied to the HP layout.
            ''' </summary>
            Friend Function AsString() As String
                Dim iLen As Integer
                Dim byteArray() As Byte
                Dim NextChunk As IntPtr
                Dim str As String
                Try

                    iLen = Marshal.SizeOf(Me)
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)
                    NextChunk = Marshal.AllocHGlobal(iLen)
                    Try
                        Marshal.StructureToPtr(Me, NextChunk, True)
                        Marshal.Copy(NextChunk, byteArray, 0, iLen)
                    Finally
                        Marshal.FreeHGlobal(NextChunk)
                    End Try
                    str = ByteArrayToString(byteArray)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return str
            End Function

            ''' <summary>
            ''' Reverse of AsString for the HP layout, padding the input and handling a Nothing
            ''' result the same way as the QDBI version.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim NextChunk As IntPtr = Nothing
                Dim hpOut As HPStruct
                Dim objInst As Object

                Try

                    Dim sLen As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads the full layout length from this copy, so a shorter
                    ' str is first padded with spaces to that many characters. Each char is
                    ' converted to one byte in the system ANSI code page.
                    NextChunk = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sLen)))
                    objInst = Marshal.PtrToStructure(NextChunk, [GetType]())
                    hpOut = If((objInst Is Nothing), New HPStruct(), CType(objInst, HPStruct))
                    Marshal.FreeHGlobal(NextChunk)
                    Return hpOut

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Same conversion as the QDBI version, built with a StringBuilder. A null array yields
            ''' spaces as long as the shared HP layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim sb As System.Text.StringBuilder
                Dim sLen As Integer
                Try
                    sLen = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), sLen)
                    End If

                    sb = New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' As in the QDBI version, this yields two bytes per character, unlike the one byte per
            ''' character that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_STRS_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

End Class
