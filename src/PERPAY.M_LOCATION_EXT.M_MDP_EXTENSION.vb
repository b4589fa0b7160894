' Converts fixed-width text records to and from the M_LOCATION_EXT and M_MDP_EXTENSION structures.
' To read a record, the text is copied into unmanaged memory and laid over a private structure of
' fixed-size Char arrays. Each raw array is then turned back into a String and converted into a
' typed public field through the QSSHPNET helpers. Writing a record runs the same path the other
' way. M_LOCATION_EXT picks one of two layouts by format name ("QDBI" or anything else), while
' M_MDP_EXTENSION accepts only the non-QDBI layout. Each keeps the raw layout in a Shared field
' that every call overwrites, and the interface methods forward to AsString and FromString.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure M_LOCATION_EXT

        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Raw non-QDBI location layout. Byte order follows declaration order, and with no layout
        ''' attribute the structure marshals sequentially at one byte per Char: 2+4+5×4+50+4+4+4 =
        ''' 88 bytes. Changing any SizeConst or reordering fields moves every later field and
        ''' changes the record size.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' Two chars wide here, against three in QDBIStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LoeDiNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LoeLoNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LoeOrgLevel_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LoeOrgLevel_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LoeOrgLevel_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LoeOrgLevel_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LoeOrgLevel_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend LoeRfu() As Char

            ''' <summary>
            ''' The three audit fields are four bytes each and are decoded with the COMP routines in
            ''' Public FromString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LoeAuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LoeAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LoeAuditTime() As Char

            ''' <summary>
            ''' Marshals the current arrays into a new unmanaged block of SizeOf bytes and copies
            ''' that block into a managed array. Each byte then becomes one Char, so the string
            ''' length equals the record size (88 here). The Finally frees the block even when
            ''' marshaling throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' Every failure is shown in a message box and then rethrown as
                    ' ApplicationException, so callers never see the original exception type.
                    Microsoft.VisualBasic.MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' The original exception is not attached as InnerException; only its message
                    ' and stack trace survive, as text.
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns a new structure and leaves Me unchanged; Me supplies only the size and type.
            ''' The text is padded with spaces to at least the record size. For example, a 10-char
            ''' string for the 88-byte layout gets 78 trailing spaces, so the later fields read as
            ''' blanks. Longer text is not cut, and only its first 88 bytes are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)

                    ' StringToHGlobalAnsi writes one ANSI byte per Char. A Nothing string is
                    ' passed on unpadded, and the Nothing check on result then falls back to a
                    ' default structure whose arrays are unset.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim result As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim strret As HPStruct = If(result Is Nothing, New HPStruct, CType(result, HPStruct))
                    ' Freed only after PtrToStructure has copied the bytes into managed arrays.
                    Marshal.FreeHGlobal(ptr)
                    Return strret

                Catch ex As Exception
                    Microsoft.VisualBasic.MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Maps each byte through Chr, one Char per byte, so length is preserved. A Nothing
            ''' array instead yields spaces, as many as the size of the matching Shared layout
            ''' value.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Microsoft.VisualBasic.Space(1), size)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each ch As Byte In byteArray
                            sb.Append(Microsoft.VisualBasic.Chr(ch))
                        Next
                        Return sb.ToString
                    End If

                Catch ex As Exception
                    Microsoft.VisualBasic.MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding gives two bytes per Char (UTF-16 little-endian), so a 4-char string
            ''' becomes 8 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    Microsoft.VisualBasic.MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function


        End Structure

        ''' <summary>
        ''' Raw QDBI layout. Fields come in the same order as HPStruct, but LoeDiNo is three chars
        ''' and the audit fields are eight chars each: 3+4+20+50+24 = 101 bytes. Keep it in step
        ''' with the QDBI branch of Public FromString.
        ''' </summary>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend LoeDiNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LoeLoNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LoeOrgLevel_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LoeOrgLevel_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LoeOrgLevel_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LoeOrgLevel_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LoeOrgLevel_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend LoeRfu() As Char

            ''' <summary>
            ''' These eight-char audit fields are decoded with the HPUnsignedNum routines, not COMP.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LoeAuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LoeAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LoeAuditTime() As Char

            ''' <summary>
            ''' Same marshaling as HPStruct.AsString, producing a 101-char string for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    Microsoft.VisualBasic.MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Same padding and overlay as HPStruct.FromString, padded to 101.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)

                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim result As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim strret As QDBIStruct = If(result Is Nothing, New QDBIStruct, CType(result, QDBIStruct))
                    Marshal.FreeHGlobal(ptr)
                    Return strret

                Catch ex As Exception
                    Microsoft.VisualBasic.MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    ' Uses the Shared QDBI value for the blank-record length, so a Nothing array
                    ' gives 101 spaces.
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Microsoft.VisualBasic.Space(1), size)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each ch As Byte In byteArray
                            sb.Append(Microsoft.VisualBasic.Chr(ch))
                        Next
                        Return sb.ToString
                    End If

                Catch ex As Exception
                    Microsoft.VisualBasic.MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    Microsoft.VisualBasic.MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function


        End Structure


        ''' <summary>
        ''' The format name is trimmed and upper-cased, so " qdbi" selects QDBI, while "HP", "" or
        ''' any other name selects the HP layout. The result is a new value and the instance called
        ''' on is not changed, so callers must use the return value.
        ''' </summary>
        Public Function FromString(ByVal str As String, DataFormatString As String) As M_LOCATION_EXT
            Try
                Dim ret As New M_LOCATION_EXT(Nothing)
                Dim ModeString As String = Trim(UCase(DataFormatString))
                If ModeString = "QDBI" Then

                    ' Overwrites the Shared sQDBIInt; the raw record stays there until the next
                    ' call.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ' LoeDiNo is the only field here passed through DeflateString, with the
                    ' arguments 2 and "0", while its QDBI array is three chars wide.
                    ret.LoeDiNo = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.LoeDiNo), 2, "0", True)
                    ret.LoeLoNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LoeLoNo))
                    ' LoeOrgLevel_1 to _5 fill indexes 0 to 4, so ret.LoeOrgLevel must already
                    ' have at least five slots; this method does not create the array.
                    ret.LoeOrgLevel(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LoeOrgLevel_1))
                    ret.LoeOrgLevel(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LoeOrgLevel_2))
                    ret.LoeOrgLevel(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LoeOrgLevel_3))
                    ret.LoeOrgLevel(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LoeOrgLevel_4))
                    ret.LoeOrgLevel(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LoeOrgLevel_5))
                    ret.LoeRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LoeRfu))
                    ret.LoeAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LoeAuditId))
                    ' QDBI audit date and time come from the eight-char fields through the
                    ' HPUnsignedNum routines. CType to Integer fails the call if the time value
                    ' lies outside Integer range.
                    ret.LoeAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.LoeAuditDate))
                    ret.LoeAuditTime = CType(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.LoeAuditTime), 0), Integer)

                    Return ret
                Else
                    'use the HPStructure to read the structure

                    sHPInt = sHPInt.FromString(str)

                    ' In the HP branch LoeDiNo goes through HPStrToVBStr like the other text
                    ' fields.
                    ret.LoeDiNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.LoeDiNo))
                    ret.LoeLoNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.LoeLoNo))
                    ret.LoeOrgLevel(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.LoeOrgLevel_1))
                    ret.LoeOrgLevel(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.LoeOrgLevel_2))
                    ret.LoeOrgLevel(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.LoeOrgLevel_3))
                    ret.LoeOrgLevel(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.LoeOrgLevel_4))
                    ret.LoeOrgLevel(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.LoeOrgLevel_5))
                    ret.LoeRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.LoeRfu))
                    ret.LoeAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.LoeAuditId))
                    ' HP audit date and time are the four-byte fields, decoded with the COMP
                    ' routines.
                    ret.LoeAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.LoeAuditDate))
                    ret.LoeAuditTime = CType(LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.LoeAuditTime), 0), Integer)

                    Return ret
                End If

            Catch ex As Exception
                ' Errors already reported by the inner FromString also land here, so one failure
                ' can show two message boxes, with the inner message nested inside the outer one.
                Microsoft.VisualBasic.MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_LOCATION_EXT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used; the instance this is called on is serialized through
        ''' AsString.
        ''' </summary>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the decoded value boxed as the interface; the instance called on is left
        ''' unchanged.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

    Partial Public Structure M_MDP_EXTENSION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Tag, ExtraData and IsDirty are not part of the record: AsString ignores them, and
        ''' FromString gives the result a fresh Tag and ExtraData and a False IsDirty.
        ''' </summary>
        Public Tag As Object

        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        ''' <summary>
        ''' Each Dpx field maps to one field of the Shared layout in AsString and FromString; the
        ''' order and widths there define the record.
        ''' </summary>
        Public DpxRefDi As Integer

        Public DpxRefYear As Integer

        Public DpxCode As Integer

        Public DpxComment As String

        Public DpxAbtLoc As Integer

        Public DpxRfu As String

        Public DpxAuditId As String

        ''' <summary>
        ''' An unset date is DateTime.MinValue, and AsString still converts it through VBDateToCOMP.
        ''' </summary>
        Public DpxAuditDate As DateTime

        Public DpxAuditTime As Integer

        ''' <summary>
        ''' One raw layout value is shared by all instances. GetSize reads its marshaled size, and
        ''' AsString and FromString overwrite its fields on every call.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing

        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' A VB structure cannot declare a parameterless Sub New, so the unused argument gives
        ''' callers a constructor that creates Tag and ExtraData. A plain New M_MDP_EXTENSION leaves
        ''' both Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            'gives a way to use a customized initializer
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' This comparison trims and upper-cases the name first, as AsString and FromString do.
        ''' Here, any value that is not then "QDBI" returns the HP record size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then

                Try
                    ' SizeOf measures the declared layout of the Shared value, not any record
                    ' content, so the result stays fixed however the fields were last filled.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    Microsoft.VisualBasic.MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else

                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    Microsoft.VisualBasic.MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' QDBI is rejected before the Try, so that exception reaches the caller directly, with no
        ''' message box and no rewrapping.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim ModeString As String = Trim(UCase(DataFormatString))

            If ModeString = "QDBI" Then
                Throw New System.ApplicationException("This Data format " & DataFormatString & " is not yet supported")
            End If
            Try

                With sHPInt
                    ' Numeric fields go through VarToHPUnsignedNum, each with its own fixed
                    ' arguments; they must match the HPUnsignedNumToVar calls in FromString.
                    .DpxRefDi = QSSHPNET.VarToHPUnsignedNum(DpxRefDi, 2, 0)
                    .DpxRefYear = QSSHPNET.VarToHPUnsignedNum(DpxRefYear, 2, 0)
                    .DpxCode = QSSHPNET.VarToHPUnsignedNum(DpxCode, 6, 0)
                    ' A Nothing comment becomes 50 spaces. Otherwise the comment is padded to at
                    ' least 50 before conversion, so "ABC" becomes "ABC" followed by 47 spaces.
                    ' PadRight does not shorten longer text.
                    If DpxComment Is Nothing Then
                        .DpxComment = QSSHPNET.VBStrToHPStr(Space(50), 50)
                    Else
                        .DpxComment = QSSHPNET.VBStrToHPStr(DpxComment.PadRight(50), 50)
                    End If
                    .DpxAbtLoc = QSSHPNET.VarToHPUnsignedNum(DpxAbtLoc, 4, 0)
                    ' Same rule as the comment, with a width of 96.
                    If DpxRfu Is Nothing Then
                        .DpxRfu = QSSHPNET.VBStrToHPStr(Space(96), 96)
                    Else
                        .DpxRfu = QSSHPNET.VBStrToHPStr(DpxRfu.PadRight(96), 96)
                    End If
                    ' Same rule again, with a width of 4.
                    If DpxAuditId Is Nothing Then
                        .DpxAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    Else
                        .DpxAuditId = QSSHPNET.VBStrToHPStr(DpxAuditId.PadRight(4), 4)
                    End If
                    ' Audit date and time are written with the COMP conversions, which FromString
                    ' reverses with COMPToVBDate and COMPToVar.
                    .DpxAuditDate = QSSHPNET.VBDateToCOMP(DpxAuditDate)
                    .DpxAuditTime = QSSHPNET.VarToCOMP(DpxAuditTime, 8, 0)
                End With

                ' Serializes the Shared layout just filled above, so the text holds exactly the
                ' values written in this call.
                Return sHPInt.AsString

            Catch ex As Exception
                Microsoft.VisualBasic.MsgBox("Error in public AsString.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        Public Function FromString(ByVal str As String, DataFormatString As String) As M_MDP_EXTENSION
            Try
                Dim ret As New M_MDP_EXTENSION(Nothing)
                Dim ModeString As String = Trim(UCase(DataFormatString))
                ' Unlike in AsString, this check sits inside the Try, so the "not yet supported"
                ' error is shown in a message box and rethrown as a Public FromString
                ' ApplicationException.
                If ModeString = "QDBI" Then
                    Throw New System.ApplicationException("This Data format " & DataFormatString & " is not yet supported")
                End If

                'use the HPStructure to read the structure

                sHPInt = sHPInt.FromString(str)

                ' Each unsigned-number field is converted with CType to Integer, which fails the
                ' whole call if a decoded value exceeds Integer range.
                ret.DpxRefDi = CType(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DpxRefDi), 0), Integer)
                ret.DpxRefYear = CType(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DpxRefYear), 0), Integer)
                ret.DpxCode = CType(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DpxCode), 0), Integer)
                ret.DpxComment = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DpxComment))
                ret.DpxAbtLoc = CType(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DpxAbtLoc), 0), Integer)
                ret.DpxRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DpxRfu))
                ret.DpxAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DpxAuditId))
                ' The audit date comes from the COMP-encoded array, the counterpart of
                ' VBDateToCOMP in AsString.
                ret.DpxAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.DpxAuditDate))
                ret.DpxAuditTime = CType(LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.DpxAuditTime), 0), Integer)

                Return ret
            Catch ex As Exception
                Microsoft.VisualBasic.MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_MDP_EXTENSION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function


    End Structure
End Class
