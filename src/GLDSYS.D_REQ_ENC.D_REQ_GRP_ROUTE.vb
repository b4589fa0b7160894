' Converts group-and-route request records between field values and fixed-width character records
' in one of two layouts, chosen by a format name: "QDBI" or any other value, which selects the
' HPStruct layout. On the way out, AsString pushes each field through a QSSHPNET converter into a
' shared layout buffer. The nested AsString then marshals that buffer to unmanaged memory and
' turns each byte back into one character. FromString reverses the path: it pads the text, copies
' it into unmanaged memory as ANSI, rebuilds the layout with PtrToStructure and converts each char
' array back into a field. Each layout buffer is a Shared field reused by every call, and every
' failure is shown in a message box and then rethrown as ApplicationException.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

#Region "D_REQ_ENC"
    Partial Public Structure D_REQ_ENC
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Marshals Me into an unmanaged block of Marshal.SizeOf bytes and copies those bytes
            ''' back into a managed array. It then maps each byte to one character, so the result is
            ''' exactly as long as the marshalled size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(0 To Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

                    ' The Finally frees the unmanaged block even when StructureToPtr or Copy
                    ' throws.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' Each Catch in this file follows this pattern: it shows a message box, then
                    ' throws an ApplicationException whose text names the method and structure and
                    ' carries the original message and stack trace as text.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses a record string into a new QDBIStruct. Me supplies only the size and the
            ''' type, and its own fields are left unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    ' Padding to at least Size characters makes the ANSI buffer as long as the
                    ' layout, so PtrToStructure does not run past its end on short input. For
                    ' example, a 10-character string against a 20-byte layout gets 10 trailing
                    ' spaces. Longer input is not cut, and only its first Size bytes are read. A
                    ' Nothing string is passed through without padding.
                    Dim Ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))

                    Dim Result As Object = Marshal.PtrToStructure(Ptr, Me.GetType())
                    ' Falls back to a default structure when PtrToStructure yields Nothing, as it
                    ' does for the zero pointer that StringToHGlobalAnsi returns for a Nothing
                    ' string.
                    Dim Res As QDBIStruct = If(Result Is Nothing, New QDBIStruct, CType(Result, QDBIStruct))

                    ' The buffer is released only after PtrToStructure has copied its contents
                    ' into the managed result.
                    Marshal.FreeHGlobal(Ptr)

                    Return Res
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Appends Chr of each byte, so the string holds one character per byte. A Nothing
            ''' array instead gives a run of spaces as long as the marshalled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim Size As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then Return New String(" "c, Size)

                    Dim stringBuilder As New Text.StringBuilder()

                    For Each bytex As Byte In byteArray
                        stringBuilder.Append(Chr(bytex))
                    Next

                    Return stringBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so a 5-character string gives 10
            ''' bytes. This is not the inverse of ByteArrayToString, which makes one character per
            ''' byte. A Nothing string makes GetBytes throw, which lands in the Catch.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim UE As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()

                    StringToByteArray = UE.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

#End Region

#Region "D_REQ_GRP_ROUTE"
    Partial Public Structure D_REQ_GRP_ROUTE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are never written by AsString. FromString gives them only fresh empty
        ''' objects, so any data they hold lives only in memory.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Records returned by FromString have IsDirty False, because it is never set here.
        ''' </summary>
        Public IsDirty As Boolean
        Public RqgrDiGroup As String
        Public RqgrGroup As String
        Public RqgrDiRoute As String
        Public RqgrRoute As String
        Public RqgrSeq As String
        Public RqgrRfu As String
        Public RqgrAuditDate As Date
        ''' <summary>
        ''' Stored as an Integer, and AsString passes it to the numeric converters with 8 and 0 as
        ''' the extra arguments.
        ''' </summary>
        Public RqgrAuditTime As Integer
        Public RqgrAuditId As String

        ''' <summary>
        ''' One buffer per layout, shared by every instance and every call. AsString and FromString
        ''' overwrite the buffer each time and read out what they need before returning. Two calls
        ''' running at once would write into the same buffer.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct


        ''' <summary>
        ''' The parameter is never read. Every field starts at its default, so only Tag and
        ''' ExtraData end up non-empty.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' A structure always has its parameterless default as well, so a record made without
            ' this constructor has Tag and ExtraData as Nothing.
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
        End Sub


        ''' <summary>
        ''' Any value other than "QDBI" gives the host layout size. As in AsString and FromString,
        ''' the name is trimmed and upper-cased first.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' This is the same byte count that the nested AsString allocates and that the
                    ' nested FromString pads to, so callers can use it as the record length.
                    Return (Marshal.SizeOf(sQDBIInt))
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return (Marshal.SizeOf(sHPInt))
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Fills the shared buffer for the chosen layout field by field, then returns that buffer's
        ''' marshalled string. Fields of Me are only read.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim DFS As String = Trim(UCase(DataFormatString))

            If DFS = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each text field is padded to its width first, and a Nothing field
                        ' becomes that many spaces, so every converter gets at least the full
                        ' width. For example, RqgrSeq "7" becomes "7 " and Nothing becomes "  ".
                        ' RqgrDiGroup alone goes through InflateString, with width 3 and "0".
                        If RqgrDiGroup IsNot Nothing Then .RqgrDiGroup = CType(QSSHPNET.InflateString(RqgrDiGroup.PadRight(3), 3, "0", False), Char()) Else .RqgrDiGroup = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        If RqgrGroup IsNot Nothing Then .RqgrGroup = CType(QSSHPNET.VBStrToHPStr(RqgrGroup.PadRight(12), 12), Char()) Else .RqgrGroup = CType(QSSHPNET.VBStrToHPStr(Space(12), 12), Char())
                        If RqgrRoute IsNot Nothing Then .RqgrRoute = CType(QSSHPNET.VBStrToHPStr(RqgrRoute.PadRight(12), 12), Char()) Else .RqgrRoute = CType(QSSHPNET.VBStrToHPStr(Space(12), 12), Char())
                        If RqgrSeq IsNot Nothing Then .RqgrSeq = CType(QSSHPNET.VBStrToHPStr(RqgrSeq.PadRight(2), 2), Char()) Else .RqgrSeq = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        If RqgrRfu IsNot Nothing Then .RqgrRfu = CType(QSSHPNET.VBStrToHPStr(RqgrRfu.PadRight(50), 50), Char()) Else .RqgrRfu = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        ' The date and time fields get no padding, so their width comes from the
                        ' converter's output.
                        .RqgrAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(RqgrAuditDate), Char())
                        .RqgrAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(RqgrAuditTime, 8, 0), Char())
                        ' The audit id is padded to 8 in this layout and to 4 in the HP layout.
                        If RqgrAuditId IsNot Nothing Then .RqgrAuditId = CType(QSSHPNET.VBStrToHPStr(RqgrAuditId.PadRight(8), 8), Char()) Else .RqgrAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())

                    End With
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Each width passed in this branch matches the SizeConst of the HPStruct field
                    ' it fills (2, 12, 2, 12, 2, 50, 4), so the padded values line up with the
                    ' marshalled arrays.
                    With sHPInt
                        If RqgrDiGroup IsNot Nothing Then .RqgrDiGroup = CType(QSSHPNET.VBStrToHPStr(RqgrDiGroup.PadRight(2), 2), Char()) Else .RqgrDiGroup = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        If RqgrGroup IsNot Nothing Then .RqgrGroup = CType(QSSHPNET.VBStrToHPStr(RqgrGroup.PadRight(12), 12), Char()) Else .RqgrGroup = CType(QSSHPNET.VBStrToHPStr(Space(12), 12), Char())
                        If RqgrDiRoute IsNot Nothing Then .RqgrDiRoute = CType(QSSHPNET.VBStrToHPStr(RqgrDiRoute.PadRight(2), 2), Char()) Else .RqgrDiRoute = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        If RqgrRoute IsNot Nothing Then .RqgrRoute = CType(QSSHPNET.VBStrToHPStr(RqgrRoute.PadRight(12), 12), Char()) Else .RqgrRoute = CType(QSSHPNET.VBStrToHPStr(Space(12), 12), Char())
                        If RqgrSeq IsNot Nothing Then .RqgrSeq = CType(QSSHPNET.VBStrToHPStr(RqgrSeq.PadRight(2), 2), Char()) Else .RqgrSeq = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        If RqgrRfu IsNot Nothing Then .RqgrRfu = CType(QSSHPNET.VBStrToHPStr(RqgrRfu.PadRight(50), 50), Char()) Else .RqgrRfu = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        ' The date and time use the COMP converters here instead of the
                        ' unsigned-number ones in the QDBI branch. Their results go into fields
                        ' declared with SizeConst 4.
                        .RqgrAuditDate = CType(QSSHPNET.VBDateToCOMP(RqgrAuditDate), Char())
                        .RqgrAuditTime = CType(QSSHPNET.VarToCOMP(RqgrAuditTime, 8, 0), Char())
                        If RqgrAuditId IsNot Nothing Then .RqgrAuditId = CType(QSSHPNET.VBStrToHPStr(RqgrAuditId.PadRight(4), 4), Char()) Else .RqgrAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())

                    End With
                    Return sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Builds a new record and leaves Me unchanged. res starts from New(Nothing), so Tag and
        ''' ExtraData are fresh empty objects and every other field has its default until it is
        ''' filled below.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_REQ_GRP_ROUTE
            Try
                Dim res As New D_REQ_GRP_ROUTE(Nothing)

                Dim DFS As String = Trim(UCase(DataFormatString))

                If DFS = "QDBI" Then
                    ' The input is parsed into the shared buffer, replacing its previous contents,
                    ' before each char array is read back through the matching QSSHPNET converter.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With sQDBIInt
                        ' DeflateString with width 2 and "0" is the counterpart of the
                        ' InflateString call that AsString uses for this field.
                        res.RqgrDiGroup = QSSHPNET.DeflateString(New String(.RqgrDiGroup), 2, "0", True)
                        res.RqgrGroup = QSSHPNET.HPStrToVBStr(New String(.RqgrGroup))
                        res.RqgrDiRoute = QSSHPNET.DeflateString(New String(.RqgrDiGroup), 2, "0", True)
                        res.RqgrRoute = QSSHPNET.HPStrToVBStr(New String(.RqgrRoute))
                        res.RqgrSeq = QSSHPNET.HPStrToVBStr(New String(.RqgrSeq))
                        res.RqgrRfu = QSSHPNET.HPStrToVBStr(New String(.RqgrRfu))
                        res.RqgrAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.RqgrAuditDate))
                        ' CType to Integer throws if the converted value lies outside Integer
                        ' range, and that failure ends in the Catch.
                        res.RqgrAuditTime = CType(QSSHPNET.HPUnsignedNumToVar(New String(.RqgrAuditTime), 0), Integer)
                        res.RqgrAuditId = QSSHPNET.HPStrToVBStr(New String(.RqgrAuditId))

                    End With
                Else
                    ' Same steps as the QDBI branch, but with the HP layout and its string and
                    ' COMP converters.
                    sHPInt = sHPInt.FromString(str)
                    With sHPInt
                        res.RqgrDiGroup = QSSHPNET.HPStrToVBStr(New String(.RqgrDiGroup))
                        res.RqgrGroup = QSSHPNET.HPStrToVBStr(New String(.RqgrGroup))
                        res.RqgrDiRoute = QSSHPNET.HPStrToVBStr(New String(.RqgrDiRoute))
                        res.RqgrRoute = QSSHPNET.HPStrToVBStr(New String(.RqgrRoute))
                        res.RqgrSeq = QSSHPNET.HPStrToVBStr(New String(.RqgrSeq))
                        res.RqgrRfu = QSSHPNET.HPStrToVBStr(New String(.RqgrRfu))
                        ' COMPToVBDate and COMPToVar read back the 4-character arrays that
                        ' AsString filled with VBDateToCOMP and VarToCOMP.
                        res.RqgrAuditDate = QSSHPNET.COMPToVBDate(New String(.RqgrAuditDate))
                        res.RqgrAuditTime = CType(QSSHPNET.COMPToVar(New String(.RqgrAuditTime), 0), Integer)
                        res.RqgrAuditId = QSSHPNET.HPStrToVBStr(New String(.RqgrAuditId))

                    End With
                End If

                ' Assigning to the function name sets the value returned at End Function.
                FromString = res
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Serialises this instance by delegating to AsString with the same format name.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Casting the structure to the interface boxes it, so the caller gets a copy that later
        ''' changes to this structure do not reach.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return CType(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

        Partial Private Structure HPStruct
            ''' <summary>
            ''' The SizeConst values of the fields add up to 92 characters (2+12+2+12+2+50+4+4+4).
            ''' The widths used in the HP branch of AsString follow these values.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RqgrDiGroup As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend RqgrGroup As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RqgrDiRoute As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend RqgrRoute As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RqgrSeq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend RqgrRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RqgrAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RqgrAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RqgrAuditId As Char()
            ''' <summary>
            ''' Same marshalling steps as QDBIStruct.AsString, here applied to the HP layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(0 To Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Same parsing as QDBIStruct.FromString: the input is padded to the marshalled size,
            ''' and a Nothing result falls back to a new HPStruct.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim Ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))

                    Dim Result As Object = Marshal.PtrToStructure(Ptr, Me.GetType())
                    Dim Res As HPStruct = If(Result Is Nothing, New HPStruct, CType(Result, HPStruct))

                    Marshal.FreeHGlobal(Ptr)

                    Return Res
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The fallback length is taken from the shared sHPInt buffer, which gives the
                    ' same size as Me.
                    Dim Size As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then Return New String(" "c, Size)

                    Dim stringBuilder As New Text.StringBuilder()

                    For Each bytex As Byte In byteArray
                        stringBuilder.Append(Chr(bytex))
                    Next

                    Return stringBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

#End Region

End Class
