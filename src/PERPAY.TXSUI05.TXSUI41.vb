' Converts a TXSUI41 record between its .NET fields and a fixed-width string with one character
' per byte, in one of two layouts picked by a format name: "QDBI" (72 characters) or any other
' name, which selects the HP layout (54 characters). AsString encodes each field with a QSSHPNET
' helper into a layout structure, marshals that structure into unmanaged memory and reads the
' bytes back as characters. FromString does the reverse: it pads the text, copies it into
' unmanaged memory as ANSI, lets PtrToStructure split it into fixed-width fields, and decodes each
' field with the matching helper. Both layout buffers are Shared, so every call on any instance
' reuses the same two buffers. The IMasterfileRetriever members forward to AsString and
' FromString, and TXSUI05 declares a QDBIStruct part with the same marshalling methods.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure TXSUI05 : Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Copies the structure into a new unmanaged block of exactly Marshal.SizeOf(Me) bytes,
            ''' then copies those bytes into a managed array of the same length and turns each byte
            ''' into one character. The string length therefore equals the marshalled size. The
            ''' Finally frees the block even when StructureToPtr or Copy throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Int32
                    size = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr
                    ptr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The error is shown to the user and then rethrown as an ApplicationException
                    ' that carries the message and stack trace, so callers never see the original
                    ' exception type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A shorter str is first padded with spaces to Marshal.SizeOf(Me) characters, since
            ''' PtrToStructure reads that many bytes from the ANSI copy. The decoded value is
            ''' returned, and Me is not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim i As Int32
                    i = Marshal.SizeOf(Me)
                    Dim rtrn As QDBIStruct

                    Dim ptr As IntPtr

                    ' StringToHGlobalAnsi converts with the system ANSI code page and adds a
                    ' terminating zero byte. PadRight only lengthens, so a string longer than the
                    ' size is not cut, and PtrToStructure reads only its first Marshal.SizeOf(Me)
                    ' bytes.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(i)))
                    rtrn = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return rtrn
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Appends one character per byte, so an array of n bytes gives a string of length n.
            ''' size is used only when the array is Nothing, which gives a string of that many
            ''' spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Int32
                    size = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), size)
                    Else
                        Dim ch As New StringBuilder()
                        For Each by As Byte In byteArray
                            ch.Append(Chr(by))
                        Next
                        Return ch.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns UTF-16 little-endian bytes, two per character, unlike the
            ''' one-byte-per-character form that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure TXSUI41 : Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' A free slot for the caller, set to a new Object by the constructor. FromString returns a
        ''' record with a fresh Tag, not one copied from Me.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Like Tag, this is created by the constructor and never written by AsString or
        ''' FromString, so its contents are lost when a record is rebuilt from a string.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' No shown code sets this, so records returned by FromString carry the default False.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' Stored as an HP unsigned number of 8 characters in QDBI, or as COMP of 4 characters in
        ''' HP.
        ''' </summary>
        Public Txsui41EffDate As Date

        Public Txsui41AuditDate As Date

        ''' <summary>
        ''' Padded with spaces to 8 characters (QDBI) or 4 (HP) before encoding, and Nothing becomes
        ''' all spaces. For example, "AB" goes out as "AB" followed by 6 spaces in QDBI.
        ''' </summary>
        Public Txsui41AuditId As String

        ''' <summary>
        ''' Always 30 characters in both layouts, padded with spaces, with Nothing encoded as 30
        ''' spaces.
        ''' </summary>
        Public Txsui41Comment As String

        ''' <summary>
        ''' Typed Object so it can hold whatever the QSSHPNET numeric helpers accept and return. All
        ''' three rates use the same arguments and fill 6 characters in QDBI or 4 in HP.
        ''' </summary>
        Public Txsui41Rate1 As Object

        Public Txsui41Rate2 As Object

        Public Txsui41Rate3 As Object

        ''' <summary>
        ''' Encode/decode buffer for the HP layout, shared by every instance. AsString overwrites
        ''' its fields and FromString replaces it whole, so it keeps whatever record passed through
        ''' it last.
        ''' </summary>
        Private Shared sHPInt As HPStruct

        ''' <summary>
        ''' Buffer for the QDBI layout, shared and overwritten the same way as sHPInt.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct


        ''' <summary>
        ''' VB structures can't declare a parameterless Sub New, so this one takes a parameter only
        ''' to run the initialization, and never reads it. A TXSUI41 made with Dim alone leaves Tag
        ''' and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' As in AsString and FromString, the name is trimmed and upper-cased here, so
        ''' "qdbi" or " QDBI" gets the QDBI size. Sizes are QDBI 8+8+8+30+6+6+6 = 72 and HP
        ''' 4+4+4+30+4+4+4 = 54.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trimming and upper-casing make case and surrounding spaces irrelevant. Any other
            ' name, including an empty one, selects the HP branch.
            Dim fmt As String = Trim(UCase(DataFormatString))
            If fmt = "QDBI" Then
                Try
                    ' With on the Shared field writes straight into sQDBIInt rather than into a
                    ' copy, so the AsString call below marshals exactly these values.
                    With sQDBIInt
                        .Txsui41EffDate = CType(QSSHPNET.VBDateToHPUnsignedNum(Me.Txsui41EffDate), Char())
                        .Txsui41AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(Me.Txsui41AuditDate), Char())
                        If Me.Txsui41AuditId IsNot Nothing Then
                            ' The padded text and the width 8 both go to VBStrToHPStr. The result
                            ' fills the 8-character AuditId field of QDBIStruct.
                            .Txsui41AuditId = CType(QSSHPNET.VBStrToHPStr(Me.Txsui41AuditId.PadRight(8), 8), Char())
                        Else
                            .Txsui41AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Me.Txsui41Comment IsNot Nothing Then
                            .Txsui41Comment = CType(QSSHPNET.VBStrToHPStr(Me.Txsui41Comment.PadRight(30), 30), Char())
                        Else
                            .Txsui41Comment = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        ' Each rate passes the same arguments 0 and 6, and the result fills a
                        ' field of SizeConst characters, which is 6 in QDBIStruct.
                        .Txsui41Rate1 = CType(QSSHPNET.VarToHPUnsignedNum(Me.Txsui41Rate1, 0, 6), Char())
                        .Txsui41Rate2 = CType(QSSHPNET.VarToHPUnsignedNum(Me.Txsui41Rate2, 0, 6), Char())
                        .Txsui41Rate3 = CType(QSSHPNET.VarToHPUnsignedNum(Me.Txsui41Rate3, 0, 6), Char())
                    End With
                    ' Marshals the buffer just filled and yields 72 characters, one per byte, in
                    ' field order.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' The HP branch encodes dates and rates as COMP into 4-character fields and pads
                ' the audit id to 4 instead of 8.
                Try
                    With sHPInt
                        .Txsui41EffDate = CType(QSSHPNET.VBDateToCOMP(Me.Txsui41EffDate), Char())
                        .Txsui41AuditDate = CType(QSSHPNET.VBDateToCOMP(Me.Txsui41AuditDate), Char())
                        If Me.Txsui41AuditId IsNot Nothing Then
                            .Txsui41AuditId = CType(QSSHPNET.VBStrToHPStr(Me.Txsui41AuditId.PadRight(4), 4), Char())
                        Else
                            .Txsui41AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If Me.Txsui41Comment IsNot Nothing Then
                            .Txsui41Comment = CType(QSSHPNET.VBStrToHPStr(Me.Txsui41Comment.PadRight(30), 30), Char())
                        Else
                            .Txsui41Comment = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        .Txsui41Rate1 = CType(QSSHPNET.VarToCOMP(Me.Txsui41Rate1, 0, 6), Char())
                        .Txsui41Rate2 = CType(QSSHPNET.VarToCOMP(Me.Txsui41Rate2, 0, 6), Char())
                        .Txsui41Rate3 = CType(QSSHPNET.VarToCOMP(Me.Txsui41Rate3, 0, 6), Char())
                    End With
                    ' Produces 54 characters laid out in the HP field order.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Returns a new record and leaves Me unchanged. The input first replaces the shared buffer
        ''' for the chosen layout, and each field is then decoded from that buffer.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXSUI41
            Try
                ' Goes through the one-argument constructor so the result has a Tag and an empty
                ' ExtraData dictionary.
                Dim rtrn As New TXSUI41(Nothing)
                Dim fmt As String = Trim(UCase(DataFormatString))
                If fmt = "QDBI" Then
                    ' The inner FromString returns the decoded structure rather than filling the
                    ' buffer in place, so the result must be assigned back before its fields are
                    ' read.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With rtrn
                        ' New String rebuilds each fixed-width field as text for the decoders. For
                        ' example, the comment always arrives as 30 characters, including its
                        ' trailing spaces, and HPStrToVBStr receives it that way.
                        .Txsui41EffDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.Txsui41EffDate))
                        .Txsui41AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.Txsui41AuditDate))
                        .Txsui41AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsui41AuditId))
                        .Txsui41Comment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsui41Comment))
                        .Txsui41Rate1 = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsui41Rate1), 6)
                        .Txsui41Rate2 = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsui41Rate2), 6)
                        .Txsui41Rate3 = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsui41Rate3), 6)
                    End With
                Else
                    ' Same flow for HP, but the input is padded to 54 characters and dates and
                    ' rates are decoded as COMP.
                    sHPInt = sHPInt.FromString(str)
                    With rtrn
                        .Txsui41EffDate = QSSHPNET.COMPToVBDate(New String(sHPInt.Txsui41EffDate))
                        .Txsui41AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.Txsui41AuditDate))
                        .Txsui41AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsui41AuditId))
                        .Txsui41Comment = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsui41Comment))
                        .Txsui41Rate1 = QSSHPNET.COMPToVar(New String(sHPInt.Txsui41Rate1), 6)
                        .Txsui41Rate2 = QSSHPNET.COMPToVar(New String(sHPInt.Txsui41Rate2), 6)
                        .Txsui41Rate3 = QSSHPNET.COMPToVar(New String(sHPInt.Txsui41Rate3), 6)
                    End With
                End If
                Return rtrn
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not read. The result is Me encoded in the given format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new record boxed as the interface, and the value the call is made on stays
        ''' unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        <StructLayout(LayoutKind.Sequential)> _
        Private Structure HPStruct

            ''' <summary>
            ''' Sequential ByValArray Char fields with the default ANSI character set take one byte
            ''' per character, so the HP string runs: EffDate 0–3, AuditDate 4–7, AuditId 8–11,
            ''' Comment 12–41, Rate1 42–45, Rate2 46–49, Rate3 50–53.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Txsui41EffDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Txsui41AuditDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Txsui41AuditId As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Txsui41Comment As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Txsui41Rate1 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Txsui41Rate2 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Txsui41Rate3 As Char()
            ''' <summary>
            ''' Same marshalling as the QDBI version. The block is 54 bytes, so the result is 54
            ''' characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Int32
                    size = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr
                    ptr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A shorter str is first padded with spaces to 54 characters, since PtrToStructure
            ''' reads that many bytes from the ANSI copy. The result is returned, not
            ''' stored in Me, so callers assign it back to sHPInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim i As Int32
                    i = Marshal.SizeOf(Me)
                    Dim rtrn As HPStruct

                    Dim ptr As IntPtr
                    ' A 40-character input, for example, gets 14 spaces so that the 54 bytes
                    ' PtrToStructure reads all come from the string.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(i)))
                    rtrn = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return rtrn
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' The size of sHPInt is used only to build 54 spaces when the array is Nothing.
            ''' Otherwise the length follows the array.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Int32
                    size = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), size)
                    Else
                        Dim ch As New StringBuilder()
                        For Each by As Byte In byteArray
                            ch.Append(Chr(by))
                        Next
                        Return ch.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns UTF-16 bytes, two per character, not the one-byte form the marshalling
            ''' methods produce.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure


        <StructLayout(LayoutKind.Sequential)> _
        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' QDBI string offsets: EffDate 0–7, AuditDate 8–15, AuditId 16–23, Comment 24–53,
            ''' Rate1 54–59, Rate2 60–65, Rate3 66–71.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsui41EffDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsui41AuditDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsui41AuditId As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Txsui41Comment As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Txsui41Rate1 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Txsui41Rate2 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Txsui41Rate3 As Char()
            ''' <summary>
            ''' Marshals the 72-byte layout the same way as HPStruct.AsString, and the Finally frees
            ''' the unmanaged block on every path.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Int32
                    size = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr
                    ptr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A shorter str is first padded with spaces to 72 characters, for the same reason as in
            ''' HPStruct.FromString. Callers assign the returned value back to sQDBIInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim i As Int32
                    i = Marshal.SizeOf(Me)
                    Dim rtrn As QDBIStruct

                    Dim ptr As IntPtr

                    ' PadRight only adds, so a 60-character string gets 12 spaces and a
                    ' 72-character one gets none.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(i)))
                    rtrn = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    ' The unmanaged copy has already been freed here, and rtrn holds managed
                    ' arrays filled by PtrToStructure.
                    Return rtrn
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSUI41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

End Class
