' Converts BALANCE_POST records to and from fixed-width text records in one of two layouts, chosen
' by a format name. The name "QDBI" picks the wider QDBIStruct layout, and any other name picks
' HPStruct. The public AsString passes each field through a format-specific encoder into a shared
' staging structure. That structure's own AsString then marshals it to unmanaged memory and turns
' each byte into one character. FromString runs the reverse path: it pads the text, marshals it
' into the staging structure and decodes each char array into a new BALANCE_POST, while BATCH
' holds public fields and its own shared staging values.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class GLDSYS
    Partial Public Structure BALANCE_POST
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width layout for every format name other than QDBI. No CharSet is given, so each
        ''' Char in a ByValArray marshals as one byte, and the SizeConst values add up to the 96 in
        ''' the size note (2+4+2+2+6+5×8+40). Declaration order is byte order in the record, so
        ''' reordering or resizing a field shifts every later field and misreads existing records.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DatePaid() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TransType() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefType() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RefNo() As Char '--
            ''' <summary>
            ''' Each of the five 8-character amount slots is filled by VarToCOMP3 with 13 digits and
            ''' 2 decimals in the public AsString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ExpAmount() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EncAmount() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PreEncAmount() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PendAmount() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BdgAmount() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass() As Char '--
            'Size = 96
            Friend Function AsString() As String
                Dim Buffer() As Byte
                Try
                    ' Marshal.SizeOf gives the unmanaged size, 96 for this layout, and that size
                    ' sets both the managed buffer and the unmanaged block, one byte per record
                    ' position.
                    Dim Length As Integer = Marshal.SizeOf(Me)
                    ReDim Buffer(Marshal.SizeOf(Me) - 1)
                    Dim Temp As IntPtr = Marshal.AllocHGlobal(Length)
                    Try
                        ' StructureToPtr writes the char arrays into the block in declaration
                        ' order, and Copy then pulls exactly Length bytes back into Buffer.
                        Marshal.StructureToPtr(Me, Temp, True)
                        Marshal.Copy(Temp, Buffer, 0, Length)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when the write or
                        ' the copy throws.
                        Marshal.FreeHGlobal(Temp)
                    End Try
                    AsString = ByteArrayToString(Buffer)
                Catch xcpt As Exception
                    ' Every handler in this file shows the error in a message box, which blocks
                    ' until the user dismisses it. It then raises an ApplicationException whose
                    ' text carries the original message and stack trace; the original exception is
                    ' not attached as the inner exception.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As BALANCE_POST.HPStruct
                Try
                    Dim BufferLen As Integer = Marshal.SizeOf(Me)
                    ' Padding to the structure size makes the ANSI copy at least 96 characters
                    ' long, so PtrToStructure reads only bytes from the string itself. Example:
                    ' "01" becomes "01" plus 94 spaces, which fills DiNo and leaves every later
                    ' slot blank. Characters beyond position 96 in a longer string are ignored.
                    Dim Temp As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(BufferLen)))
                    ' PtrToStructure builds a new value from the block. The instance this is
                    ' called on supplies only its size and type, so the caller must store the
                    ' returned value.
                    Dim result As BALANCE_POST.HPStruct = CType(Marshal.PtrToStructure(Temp, Me.GetType()), BALANCE_POST.HPStruct)
                    Marshal.FreeHGlobal(Temp)
                    Return result
                Catch xcpt As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim Length As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing array gives spaces the length of the shared staging structure
                    ' rather than an empty string.
                    If IsNothing(byteArray) Then Return New String(CChar(Space(1)), Length)
                    Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr turns each byte into exactly one character, so the string length
                        ' equals the marshalled size and each field stays at a fixed offset.
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch xcpt As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch xcpt As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Layout used when the format name is QDBI. Its slots are wider than HPStruct's: a
        ''' 3-character DiNo, an 8-character date, 16-character amounts and a 50-character
        ''' Acctclass, totalling the 151 in the size note (3+8+2+2+6+5×16+50). Its methods follow
        ''' the same marshalling steps as HPStruct's.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DatePaid() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TransType() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefType() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RefNo() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend ExpAmount() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend EncAmount() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend PreEncAmount() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend PendAmount() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend BdgAmount() As Char '--
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass() As Char '--
            'Size = 151
            Friend Function AsString() As String
                Dim Buffer() As Byte
                Try
                    ' For this layout SizeOf returns 151, so the buffer and the resulting string
                    ' are 151 long.
                    Dim Length As Integer = Marshal.SizeOf(Me)
                    ReDim Buffer(Marshal.SizeOf(Me) - 1)
                    Dim Temp As IntPtr = Marshal.AllocHGlobal(Length)
                    Try
                        Marshal.StructureToPtr(Me, Temp, True)
                        Marshal.Copy(Temp, Buffer, 0, Length)
                    Finally
                        Marshal.FreeHGlobal(Temp)
                    End Try
                    AsString = ByteArrayToString(Buffer)
                Catch xcpt As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As BALANCE_POST.QDBIStruct
                Try
                    Dim BufferLen As Integer = Marshal.SizeOf(Me)
                    ' Same padding rule as in HPStruct, here to 151 characters, so a short or
                    ' empty string leaves the trailing slots as spaces.
                    Dim Temp As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(BufferLen)))
                    Dim result As BALANCE_POST.QDBIStruct = CType(Marshal.PtrToStructure(Temp, Me.GetType()), BALANCE_POST.QDBIStruct)
                    Marshal.FreeHGlobal(Temp)
                    Return result
                Catch xcpt As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The blank fallback uses the size of sQDBIInt, so it is 151 spaces.
                    Dim Length As Integer = Marshal.SizeOf(sQDBIInt)
                    If IsNothing(byteArray) Then Return New String(CChar(Space(1)), Length)
                    Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch xcpt As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch xcpt As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Builds the text record from the current field values. The format name is trimmed and
        ''' upper-cased, so " qdbi " selects the QDBI layout. Every other value, including an empty
        ''' string or a misspelling, falls through to the HP layout without error.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim IntFormatString As String
            IntFormatString = Trim(UCase(DataFormatString))
            If IntFormatString = "QDBI" Then
                Try
                    ' The shared sQDBIInt is filled and serialized in the same call, so after this
                    ' method it holds the last record converted in this layout.
                    With sQDBIInt
                        ' String fields are padded to their slot width before encoding, and
                        ' Nothing becomes spaces, so each slot receives the number of characters
                        ' its SizeConst declares. DiNo is padded to 3 in this branch but to 2 in
                        ' the HP branch.
                        If Not IsNothing(DiNo) Then
                            .DiNo = InflateString(DiNo.PadRight(3), 3, "0", False)
                        Else
                            .DiNo = InflateString(Space(3), 3, "0", False)
                        End If
                        ' The QDBI layout stores the date through VBDateToHPUnsignedNum in an
                        ' 8-character slot, and FromString reads it back with
                        ' HPUnsignedNumToVBDate.
                        .DatePaid = VBDateToHPUnsignedNum(DatePaid)
                        If Not IsNothing(TransType) Then
                            .TransType = VBStrToHPStr(TransType.PadRight(2), 2)
                        Else
                            .TransType = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not IsNothing(RefType) Then
                            .RefType = VBStrToHPStr(RefType.PadRight(2), 2)
                        Else
                            .RefType = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not IsNothing(RefNo) Then
                            .RefNo = VBStrToHPStr(RefNo.PadRight(6), 6)
                        Else
                            .RefNo = VBStrToHPStr(Space(6), 6)
                        End If
                        ' Amounts are encoded with 13 digits and 2 decimals into 16-character
                        ' slots. FromString decodes them with QDBISignedNumToVar using the same 2
                        ' decimals, so changing the scale means changing both sides together.
                        .ExpAmount = VarToQDBISignedNum(ExpAmount, 13, 2)
                        .EncAmount = VarToQDBISignedNum(EncAmount, 13, 2)
                        .PreEncAmount = VarToQDBISignedNum(PreEncAmount, 13, 2)
                        .PendAmount = VarToQDBISignedNum(PendAmount, 13, 2)
                        .BdgAmount = VarToQDBISignedNum(BdgAmount, 13, 2)
                        If Not IsNothing(Acctclass) Then
                            ' Acctclass is padded to 50 here, matching this layout's SizeConst,
                            ' against 40 in the HP branch.
                            .Acctclass = VBStrToHPStr(Acctclass.PadRight(50), 50)
                        Else
                            .Acctclass = VBStrToHPStr(Space(50), 50)
                        End If
                    End With
                    ' The serialized string is 151 characters, one per byte of QDBIStruct.
                    AsString = sQDBIInt.AsString
                Catch xcpt As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If Not IsNothing(DiNo) Then
                            .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = VBStrToHPStr(Space(2), 2)
                        End If
                        ' The HP layout stores the date through VBDateToCOMP in a 4-character
                        ' slot, and FromString reads it with COMPToVBDate.
                        .DatePaid = VBDateToCOMP(DatePaid)
                        If Not IsNothing(TransType) Then
                            .TransType = VBStrToHPStr(TransType.PadRight(2), 2)
                        Else
                            .TransType = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not IsNothing(RefType) Then
                            .RefType = VBStrToHPStr(RefType.PadRight(2), 2)
                        Else
                            .RefType = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not IsNothing(RefNo) Then
                            .RefNo = VBStrToHPStr(RefNo.PadRight(6), 6)
                        Else
                            .RefNo = VBStrToHPStr(Space(6), 6)
                        End If
                        ' VarToCOMP3 encodes each amount with 13 digits and 2 decimals into its
                        ' 8-character slot. COMP3ToVar in FromString reads it back with the same
                        ' pair, so the two calls must change together.
                        .ExpAmount = VarToCOMP3(ExpAmount, 13, 2)
                        .EncAmount = VarToCOMP3(EncAmount, 13, 2)
                        .PreEncAmount = VarToCOMP3(PreEncAmount, 13, 2)
                        .PendAmount = VarToCOMP3(PendAmount, 13, 2)
                        .BdgAmount = VarToCOMP3(BdgAmount, 13, 2)
                        If Not IsNothing(Acctclass) Then
                            .Acctclass = VBStrToHPStr(Acctclass.PadRight(40), 40)
                        Else
                            .Acctclass = VBStrToHPStr(Space(40), 40)
                        End If
                    End With
                    ' The resulting string is 96 characters, one per byte of HPStruct.
                    AsString = sHPInt.AsString
                Catch xcpt As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>BALANCE_POST.  message>" + xcpt.Message.ToString() + "<stacktrace>" + xcpt.StackTrace.ToString)
                End Try
            End If

        End Function
        ''' <summary>
        ''' Parses one text record in the named layout into a new BALANCE_POST and returns it. The
        ''' instance this is called on is left unchanged, but the shared staging structure for the
        ''' chosen layout is overwritten with the parsed value. Format names are matched the same
        ''' way as in AsString, so a record must be read with the same name it was written with.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As BALANCE_POST
            Dim IntFormatString As String
            Try
                Dim Temp As New BALANCE_POST(Nothing)
                IntFormatString = Trim(UCase(DataFormatString))
                If IntFormatString = "QDBI" Then
                    ' The parsed value replaces sQDBIInt before its fields are read, because the
                    ' internal FromString returns a new structure rather than filling the existing
                    ' one.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' DiNo fills 3 characters in this layout but is passed to DeflateString with
                    ' width 2 and fill "0", pairing with the InflateString call to width 3 in
                    ' AsString.
                    Temp.DiNo = DeflateString(CType(sQDBIInt.DiNo, String), 2, "0", True)
                    ' CType of a Char array to String gives a string of exactly the slot's
                    ' characters, padding included, and the decoders receive that string.
                    Temp.DatePaid = HPUnsignedNumToVBDate(CType(sQDBIInt.DatePaid, String))
                    Temp.TransType = HPStrToVBStr(CType(sQDBIInt.TransType, String))
                    Temp.RefType = HPStrToVBStr(CType(sQDBIInt.RefType, String))
                    Temp.RefNo = HPStrToVBStr(CType(sQDBIInt.RefNo, String))
                    ' QDBISignedNumToVar takes only the decimal count, and its result is converted
                    ' to Decimal here, while COMP3ToVar in the HP branch also receives the digit
                    ' count and is assigned directly.
                    Temp.ExpAmount = CType(QDBISignedNumToVar(CType(sQDBIInt.ExpAmount, String), 2), Decimal)
                    Temp.EncAmount = CType(QDBISignedNumToVar(CType(sQDBIInt.EncAmount, String), 2), Decimal)
                    Temp.PreEncAmount = CType(QDBISignedNumToVar(CType(sQDBIInt.PreEncAmount, String), 2), Decimal)
                    Temp.PendAmount = CType(QDBISignedNumToVar(CType(sQDBIInt.PendAmount, String), 2), Decimal)
                    Temp.BdgAmount = CType(QDBISignedNumToVar(CType(sQDBIInt.BdgAmount, String), 2), Decimal)
                    Temp.Acctclass = HPStrToVBStr(CType(sQDBIInt.Acctclass, String))
                Else
                    sHPInt = sHPInt.FromString(str)
                    ' In the HP branch DiNo is read as a plain 2-character string, without the
                    ' zero handling used in the QDBI branch.
                    Temp.DiNo = HPStrToVBStr(CType(sHPInt.DiNo, String))
                    Temp.DatePaid = COMPToVBDate(CType(sHPInt.DatePaid, String))
                    Temp.TransType = HPStrToVBStr(CType(sHPInt.TransType, String))
                    Temp.RefType = HPStrToVBStr(CType(sHPInt.RefType, String))
                    Temp.RefNo = HPStrToVBStr(CType(sHPInt.RefNo, String))
                    Temp.ExpAmount = COMP3ToVar(CType(sHPInt.ExpAmount, String), 13, 2)
                    Temp.EncAmount = COMP3ToVar(CType(sHPInt.EncAmount, String), 13, 2)
                    Temp.PreEncAmount = COMP3ToVar(CType(sHPInt.PreEncAmount, String), 13, 2)
                    Temp.PendAmount = COMP3ToVar(CType(sHPInt.PendAmount, String), 13, 2)
                    Temp.BdgAmount = COMP3ToVar(CType(sHPInt.BdgAmount, String), 13, 2)
                    Temp.Acctclass = HPStrToVBStr(CType(sHPInt.Acctclass, String))
                End If
                Return Temp


            Catch xcpt As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>BALANCE_POST.  message>" & xcpt.Message.ToString & "<stacktrace>" & xcpt.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>BALANCE_POST.  message>" & xcpt.Message.ToString & "<stacktrace>" & xcpt.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The obj argument is ignored, and the record is always built from the instance this
        ''' method is called on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns the parsed BALANCE_POST as the interface type, which boxes the structure; the
        ''' instance receiving the call keeps its own values.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
    Partial Public Structure BATCH
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Set to a new Object only by the constructor below. A BATCH created with its default
        ''' value leaves Tag and ExtraData as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        '#Start Section 6.SBAF *DO NOT REMOVE
        Public RefDist As String
        Public RefYear As String
        Public No As String
        Public DiNo As String
        Public YrNo As String
        Public Desc As String
        '#Start Section XDateCtl.Text *DO NOT REMOVE
        Public Kind As String
        Public Status As String
        Public DateOpen As Date
        Public DateClosed As Date
        Public DateReleased As Date
        Public DatePaid As Date
        Public DateHeld As Date
        Public AuditId As String
        Public AuditTime As Integer
        Public OverrideDd As String
        Public XDateCtl As String
        Public RfuFlag3 As String
        Public RfuFlag4 As String
        '#End Section XDateCtl.Text *DO NOT REMOVE
        Public XDueDateClosed As Date
        Public XDueDateLast As Date
        Public Rfu As String
        Public FlagRfu3 As String
        Public FlagRfu4 As String
        '#End Section 6.SBAF *DO NOT REMOVE
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so this one takes a
        ''' parameter it never reads. Calling it is the only path here that creates Tag and
        ''' ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
    End Structure
End Class
