' Converts a PERPAY record between this structure's fields and a fixed-width text record, in one
' of two layouts chosen by a format string. "QDBI" goes through the sQDBIInt buffer, and any other
' value goes through the HPStruct layout declared at the end of the file. Writing fills every
' buffer field from the matching structure field through QSSHPNET converters and then turns the
' buffer into text. Reading parses the text into the same buffer and converts each field back into
' a new structure. Both directions overwrite the buffer on every call, and sHPInt must be Shared
' because a Shared method reads it.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Structure TXI_D_W2_NOPRT_AUTH
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Builds the record text from this instance's fields and leaves the fields themselves
        ''' unchanged. ObjectToString calls it for the interface.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format is compared without surrounding spaces and case, so " qdbi " selects
            ' QDBI. An empty or unrecognised format falls through to the HP layout.
            Dim sTrimmedBuf As String = Trim(UCase(DataFormatString))
            If sTrimmedBuf = "QDBI" Then
                Try
                    ' The QDBI layout has no Filler, W2npDiNo or W2npRfu50 field, so those values
                    ' are not written in this branch.
                    With sQDBIInt
                        ' Calling PadRight on Nothing would throw, so each string field falls back
                        ' to blanks of the field width. W2npDiSsn is 3 wide here but 2 wide in the
                        ' HP layout.
                        If W2npDiSsn IsNot Nothing Then
                            .W2npDiSsn = CType(QSSHPNET.InflateString(W2npDiSsn.PadRight(3), 3, "0", False), Char())
                        Else
                            .W2npDiSsn = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If

                        ' The SSN is written as a 9-character unsigned number. FromString reads it
                        ' back with HPUnsignedNumToVar, which also takes 0 as its last argument.
                        .W2npSsn = CType(QSSHPNET.VarToHPUnsignedNum(W2npSsn, 9, 0), Char())
                        If W2npAuditId IsNot Nothing Then
                            ' PadRight only pads: a 3-character id becomes 8 characters, but a
                            ' longer value reaches VBStrToHPStr at its full length.
                            .W2npAuditId = CType(QSSHPNET.VBStrToHPStr(W2npAuditId.PadRight(8), 8), Char())
                        Else
                            .W2npAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If

                        ' The audit date is stored as an 8-character string, while the consent and
                        ' rescind dates use the unsigned-number date form.
                        .W2npAuditDate = CType(QSSHPNET.VBDateToHPStr(W2npAuditDate, 8), Char())
                        If W2npAuditTime IsNot Nothing Then
                            .W2npAuditTime = CType(QSSHPNET.VBStrToHPStr(W2npAuditTime.PadRight(8), 8), Char())
                        Else
                            .W2npAuditTime = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If

                        If W2npAuditSource IsNot Nothing Then
                            .W2npAuditSource = CType(QSSHPNET.VBStrToHPStr(W2npAuditSource.PadRight(8), 8), Char())
                        Else
                            .W2npAuditSource = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If

                        ' Read back with HPUnsignedNumToVBDate. W2npRescindDate uses the same pair
                        ' of converters.
                        .W2npConsentDate = CType(QSSHPNET.VBDateToHPUnsignedNum(W2npConsentDate), Char())
                        If W2npConsentEffYr IsNot Nothing Then
                            .W2npConsentEffYr = CType(QSSHPNET.VBStrToHPStr(W2npConsentEffYr.PadRight(4), 4), Char())
                        Else
                            .W2npConsentEffYr = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If

                        If W2npConsentComment IsNot Nothing Then
                            .W2npConsentComment = CType(QSSHPNET.VBStrToHPStr(W2npConsentComment.PadRight(30), 30), Char())
                        Else
                            .W2npConsentComment = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If

                        .W2npRescindDate = CType(QSSHPNET.VBDateToHPUnsignedNum(W2npRescindDate), Char())
                        If W2npRescindEffYr IsNot Nothing Then
                            .W2npRescindEffYr = CType(QSSHPNET.VBStrToHPStr(W2npRescindEffYr.PadRight(4), 4), Char())
                        Else
                            .W2npRescindEffYr = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If

                        If W2npRescindComment IsNot Nothing Then
                            .W2npRescindComment = CType(QSSHPNET.VBStrToHPStr(W2npRescindComment.PadRight(30), 30), Char())
                        Else
                            .W2npRescindComment = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If

                        If W2npMiscFlags IsNot Nothing Then
                            .W2npMiscFlags = CType(QSSHPNET.VBStrToHPStr(W2npMiscFlags.PadRight(20), 20), Char())
                        Else
                            .W2npMiscFlags = CType(QSSHPNET.VBStrToHPStr(Space(20), 20), Char())
                        End If

                        ' The text comes from the QDBI buffer's own AsString, so its layout is set
                        ' by that structure and not by HPStruct.
                        AsString = sQDBIInt.AsString()
                    End With
                Catch except As Exception
                    ' The error is shown in a message box and then rethrown as
                    ' ApplicationException. Callers therefore see that type, with the original
                    ' message and stack trace embedded only as text.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & except.Message.ToString() & "<stacktrace>" & except.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & except.Message.ToString() & "<stacktrace>" & except.StackTrace.ToString())
                End Try

            Else
                Try
                    ' The fields are filled in the declaration order of HPStruct, which matches
                    ' the order of the record text.
                    With sHPInt
                        If W2npDiSsn IsNot Nothing Then
                            .W2npDiSsn = CType(QSSHPNET.VBStrToHPStr(W2npDiSsn.PadRight(2), 2), Char())
                        Else
                            .W2npDiSsn = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        ' Filler exists only in the HP layout. It is written from the field value,
                        ' so a value read by FromString comes back out unchanged.
                        If Filler IsNot Nothing Then
                            .Filler = CType(QSSHPNET.VBStrToHPStr(Filler.PadRight(1), 1), Char())
                        Else
                            .Filler = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        End If

                        .W2npSsn = CType(QSSHPNET.VarToHPUnsignedNum(W2npSsn, 9, 0), Char())
                        If W2npDiNo IsNot Nothing Then
                            .W2npDiNo = CType(QSSHPNET.VBStrToHPStr(W2npDiNo.PadRight(2), 2), Char())
                        Else
                            .W2npDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If W2npAuditId IsNot Nothing Then
                            .W2npAuditId = CType(QSSHPNET.VBStrToHPStr(W2npAuditId.PadRight(8), 8), Char())
                        Else
                            .W2npAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If

                        .W2npAuditDate = CType(QSSHPNET.VBDateToHPStr(W2npAuditDate, 8), Char())
                        If W2npAuditTime IsNot Nothing Then
                            .W2npAuditTime = CType(QSSHPNET.VBStrToHPStr(W2npAuditTime.PadRight(8), 8), Char())
                        Else
                            .W2npAuditTime = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If

                        If W2npAuditSource IsNot Nothing Then
                            .W2npAuditSource = CType(QSSHPNET.VBStrToHPStr(W2npAuditSource.PadRight(8), 8), Char())
                        Else
                            .W2npAuditSource = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If

                        .W2npConsentDate = CType(QSSHPNET.VBDateToHPUnsignedNum(W2npConsentDate), Char())
                        If W2npConsentEffYr IsNot Nothing Then
                            .W2npConsentEffYr = CType(QSSHPNET.VBStrToHPStr(W2npConsentEffYr.PadRight(4), 4), Char())
                        Else
                            .W2npConsentEffYr = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If

                        If W2npConsentComment IsNot Nothing Then
                            .W2npConsentComment = CType(QSSHPNET.VBStrToHPStr(W2npConsentComment.PadRight(30), 30), Char())
                        Else
                            .W2npConsentComment = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If

                        .W2npRescindDate = CType(QSSHPNET.VBDateToHPUnsignedNum(W2npRescindDate), Char())
                        If W2npRescindEffYr IsNot Nothing Then
                            .W2npRescindEffYr = CType(QSSHPNET.VBStrToHPStr(W2npRescindEffYr.PadRight(4), 4), Char())
                        Else
                            .W2npRescindEffYr = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If

                        If W2npRescindComment IsNot Nothing Then
                            .W2npRescindComment = CType(QSSHPNET.VBStrToHPStr(W2npRescindComment.PadRight(30), 30), Char())
                        Else
                            .W2npRescindComment = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If

                        If W2npMiscFlags IsNot Nothing Then
                            .W2npMiscFlags = CType(QSSHPNET.VBStrToHPStr(W2npMiscFlags.PadRight(20), 20), Char())
                        Else
                            .W2npMiscFlags = CType(QSSHPNET.VBStrToHPStr(Space(20), 20), Char())
                        End If

                        ' W2npRfu50 is the last and widest field. HPStruct's widths add up to 200
                        ' characters: 2+1+9+2+8+8+8+8+8+4+30+8+4+30+20+50.
                        If W2npRfu50 IsNot Nothing Then
                            .W2npRfu50 = CType(QSSHPNET.VBStrToHPStr(W2npRfu50.PadRight(50), 50), Char())
                        Else
                            .W2npRfu50 = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If

                        ' The internal AsString marshals the filled sHPInt into bytes and then
                        ' into one character per byte.
                        AsString = sHPInt.AsString()
                    End With
                Catch except As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & except.Message.ToString() & "<stacktrace>" & except.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & except.Message.ToString() & "<stacktrace>" & except.StackTrace.ToString())
                End Try

            End If
        End Function
        ''' <summary>
        ''' Returns a new structure parsed from str and leaves this instance's fields untouched.
        ''' Text must be read with the same format it was written with, because the two layouts
        ''' differ in width and field set.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXI_D_W2_NOPRT_AUTH
            Try
                Dim retVal As New TXI_D_W2_NOPRT_AUTH
                ' The format is selected the same way as in AsString: trimmed, upper-cased, and
                ' only "QDBI" picks the QDBI layout.
                Dim sTrimmedBuf As String = Trim(UCase(DataFormatString))
                If sTrimmedBuf = "QDBI" Then

                    ' The parsed QDBI buffer replaces sQDBIInt, so the buffer keeps the last
                    ' record read.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The 3-character QDBI field is brought back to 2 characters with
                    ' DeflateString, the counterpart of the InflateString call used when writing.
                    retVal.W2npDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.W2npDiSsn), 2, "0", True)
                    retVal.W2npSsn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.W2npSsn), 0)
                    retVal.W2npDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.W2npDiSsn), 2, "0", True)
                    ' HPStrToVBStr is the reading counterpart of VBStrToHPStr. It is applied to
                    ' every plain text field in both branches.
                    retVal.W2npAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.W2npAuditId))
                    retVal.W2npAuditDate = QSSHPNET.HPStrToVBDate(New String(sQDBIInt.W2npAuditDate))
                    retVal.W2npAuditTime = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.W2npAuditTime))
                    retVal.W2npAuditSource = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.W2npAuditSource))
                    retVal.W2npConsentDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.W2npConsentDate))
                    retVal.W2npConsentEffYr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.W2npConsentEffYr))
                    retVal.W2npConsentComment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.W2npConsentComment))
                    retVal.W2npRescindDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.W2npRescindDate))
                    retVal.W2npRescindEffYr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.W2npRescindEffYr))
                    retVal.W2npRescindComment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.W2npRescindComment))
                    ' Filler and W2npRfu50 are not set in this branch, so they keep the default
                    ' values of a new structure.
                    retVal.W2npMiscFlags = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.W2npMiscFlags))

                Else
                    ' The internal FromString pads a short str to the full record and copies it
                    ' into the HPStruct fields by position.
                    sHPInt = sHPInt.FromString(str)
                    retVal.W2npDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.W2npDiSsn))
                    retVal.Filler = QSSHPNET.HPStrToVBStr(New String(sHPInt.Filler))
                    retVal.W2npSsn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.W2npSsn), 0)
                    retVal.W2npDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.W2npDiNo))
                    retVal.W2npAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.W2npAuditId))
                    retVal.W2npAuditDate = QSSHPNET.HPStrToVBDate(New String(sHPInt.W2npAuditDate))
                    retVal.W2npAuditTime = QSSHPNET.HPStrToVBStr(New String(sHPInt.W2npAuditTime))
                    retVal.W2npAuditSource = QSSHPNET.HPStrToVBStr(New String(sHPInt.W2npAuditSource))
                    retVal.W2npConsentDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.W2npConsentDate))
                    retVal.W2npConsentEffYr = QSSHPNET.HPStrToVBStr(New String(sHPInt.W2npConsentEffYr))
                    retVal.W2npConsentComment = QSSHPNET.HPStrToVBStr(New String(sHPInt.W2npConsentComment))
                    retVal.W2npRescindDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.W2npRescindDate))
                    retVal.W2npRescindEffYr = QSSHPNET.HPStrToVBStr(New String(sHPInt.W2npRescindEffYr))
                    retVal.W2npRescindComment = QSSHPNET.HPStrToVBStr(New String(sHPInt.W2npRescindComment))
                    retVal.W2npMiscFlags = QSSHPNET.HPStrToVBStr(New String(sHPInt.W2npMiscFlags))
                    retVal.W2npRfu50 = QSSHPNET.HPStrToVBStr(New String(sHPInt.W2npRfu50))
                End If

                ' retVal is returned only when every conversion succeeds. Any failure goes to the
                ' catch, which shows and rethrows.
                Return retVal
            Catch except As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & except.Message.ToString() & "<stacktrace>" & except.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & except.Message.ToString() & "<stacktrace>" & except.StackTrace.ToString())
            End Try

        End Function
        ''' <summary>
        ''' Serializes this instance by delegating to AsString with the same format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' The parsed structure is returned through the interface, so the caller receives a boxed
        ''' copy.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Each ByValArray SizeConst fixes a field's width in the marshalled record. Changing a
            ''' width or the field order shifts every later field in both AsString and FromString.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend W2npDiSsn As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Filler As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend W2npSsn As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend W2npDiNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend W2npAuditId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend W2npAuditDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend W2npAuditTime As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend W2npAuditSource As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend W2npConsentDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend W2npConsentEffYr As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend W2npConsentComment As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend W2npRescindDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend W2npRescindEffYr As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend W2npRescindComment As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
            Friend W2npMiscFlags As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend W2npRfu50 As Char()
            ''' <summary>
            ''' Marshals the structure's char arrays into unmanaged memory, copies them out as
            ''' bytes, and returns one character per byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The size is measured from the marshalled layout, so it follows the SizeConst
                    ' widths and the structure's character set.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        ' StructureToPtr writes the ByValArray fields back to back into the
                        ' unmanaged buffer in declaration order.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' The unmanaged buffer is freed in Finally, so an error during the copy
                        ' does not leave it allocated.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The bytes become text in ByteArrayToString, and FromString reverses this
                    ' through StringToHGlobalAnsi.
                    Return ByteArrayToString(arr)
                Catch except As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & except.Message.ToString() & "<stacktrace>" & except.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & except.Message.ToString() & "<stacktrace>" & except.StackTrace.ToString())
                End Try

            End Function
            ''' <summary>
            ''' Reads a full record from the start of str. A shorter input is padded with spaces to
            ''' the whole layout, then converted to the system ANSI code page.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As TXI_D_W2_NOPRT_AUTH.HPStruct
                Try
                    ' The size is the marshalled width of the whole layout. Padding str to this
                    ' length lets PtrToStructure read a full record.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    Dim retval As TXI_D_W2_NOPRT_AUTH.HPStruct
                    Dim i As IntPtr
                    ' A Nothing str is passed on unpadded instead of calling PadRight on it. An
                    ' input longer than size is not cut, and characters after the record width are
                    ' simply not read.
                    i = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure fills each ByValArray field from consecutive bytes, so field
                    ' boundaries are set purely by position.
                    Dim obj As Object = (System.Runtime.InteropServices.Marshal.PtrToStructure(i, Me.GetType))
                    retval = CType(obj, TXI_D_W2_NOPRT_AUTH.HPStruct)
                    ' The ANSI copy is freed here once the structure has been read from it.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(i)
                    Return retval
                Catch except As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & except.Message.ToString() & "<stacktrace>" & except.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & except.Message.ToString() & "<stacktrace>" & except.StackTrace.ToString())
                End Try

            End Function
            ''' <summary>
            ''' Turns marshalled bytes into a string with one character per byte. FromString depends
            ''' on this to rebuild the same bytes through the ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The width is taken from sHPInt, not from the array, and is used only when
                    ' the array is Nothing.
                    Dim iLength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' With Option Strict Off, the one-space string converts to a Char, so the
                        ' result is iLength spaces: a blank record of full width.
                        Return New String(Space(1), iLength)
                    End If

                    Dim hps As String = ""
                    Dim b As Byte
                    For Each b In byteArray
                        ' Chr maps bytes 0 to 127 to ASCII and bytes above that through the
                        ' current ANSI code page. This matches the ANSI conversion in FromString
                        ' when both run under the same code page.
                        hps = hps & Chr(b).ToString()
                    Next
                    Return hps
                Catch except As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & except.Message.ToString() & "<stacktrace>" & except.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_D_W2_NOPRT_AUTH.  message>" & except.Message.ToString() & "<stacktrace>" & except.StackTrace.ToString())
                End Try

            End Function
        End Structure
    End Structure
End Class
