' Converts a PCCREC record between its fields and fixed-width character strings in one of two
' layouts, chosen by a format name. AsString converts each field through the
' TELTANORNetBase.QSSHPNET helpers into either the 512-character QDBIStruct, which carries every
' field, or the 2-character HPStruct, which carries only PccDiNo, and then marshals that struct to
' text. FromString runs the same path backwards into a new PCCREC. The working structs sQDBIInt
' and sHPInt are not locals, so every call overwrites them and all conversions share them. Any
' failure shows a message box and is rethrown as an ApplicationException.
Partial Public Class PERPAY

    Partial Public Structure PCCREC
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds the record text from Me without changing Me's own fields: the values are
        ''' converted into the working struct for the chosen layout, and that struct is then
        ''' marshaled to a string whose length is its marshaled size.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            Dim fromstr As String
            ' The format name is compared after trimming and upper-casing, so " qdbi " selects the
            ' QDBI layout; any other value, including an empty one, falls through to the HP
            ' layout.
            Dim dataFormat As String = Trim(UCase(DataFormatString))

            If dataFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        ' PccDiNo is widened to 3 characters for the 3-character QDBI slot, with
                        ' "0" as the fill character; FromString reads it back through
                        ' DeflateString at width 2, the width the HP layout uses.
                        .PccDiNo = TELTANORNetBase.QSSHPNET.InflateString(Me.PccDiNo, 3, "0", False)
                        ' Unsigned numbers are given a digit count that matches their slot and
                        ' zero decimals: 9 for the two 9-character fields, 2 for the 2-character
                        ' ones.
                        .PccSsn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.PccSsn, 9, 0)
                        .PccRecNumber = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.PccRecNumber, 9, 0)
                        ' Each text field follows the same pattern: a Nothing value becomes spaces
                        ' of the slot width, otherwise the value is right-padded to that width.
                        ' PadRight never shortens, so a longer value reaches VBStrToHPStr at full
                        ' length and fitting it is left to that helper.
                        If Me.PccRecType IsNot Nothing Then
                            .PccRecType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.PccRecType.PadRight(2), 2)
                        Else
                            .PccRecType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .PccSeqNo = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.PccSeqNo, 2, 0)
                        If Me.PccVersion IsNot Nothing Then
                            .PccVersion = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.PccVersion.PadRight(1), 1)
                        Else
                            .PccVersion = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        .PccAcctSeqNo = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.PccAcctSeqNo, 2, 0)
                        If Me.PccAcctclass IsNot Nothing Then
                            .PccAcctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.PccAcctclass.PadRight(50), 50)
                        Else
                            .PccAcctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        ' Signed amounts pass a digit count and 2 decimals; the 5 here pairs with
                        ' the 8-character PccPercent slot, and each 7 below pairs with a
                        ' 10-character slot.
                        .PccPercent = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Me.PccPercent, 5, 2)
                        .PccUnits = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Me.PccUnits, 7, 2)
                        .PccFtdPaid = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Me.PccFtdPaid, 7, 2)
                        .PccFtdUnits = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Me.PccFtdUnits, 7, 2)
                        If Me.PccActive IsNot Nothing Then
                            .PccActive = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.PccActive.PadRight(1), 1)
                        Else
                            .PccActive = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.PccType IsNot Nothing Then
                            .PccType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.PccType.PadRight(1), 1)
                        Else
                            .PccType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.PccSui IsNot Nothing Then
                            .PccSui = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.PccSui.PadRight(1), 1)
                        Else
                            .PccSui = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.PccBen IsNot Nothing Then
                            .PccBen = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.PccBen.PadRight(1), 1)
                        Else
                            .PccBen = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.PccFicaGroup IsNot Nothing Then
                            .PccFicaGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.PccFicaGroup.PadRight(1), 1)
                        Else
                            .PccFicaGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.PccAdj IsNot Nothing Then
                            .PccAdj = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.PccAdj.PadRight(1), 1)
                        Else
                            .PccAdj = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.PccTwin IsNot Nothing Then
                            .PccTwin = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.PccTwin.PadRight(1), 1)
                        Else
                            .PccTwin = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.PccMf IsNot Nothing Then
                            .PccMf = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.PccMf.PadRight(13), 13)
                        Else
                            .PccMf = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(13), 13)
                        End If
                        .PccExtGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Me.PccExtGross, 7, 2)
                        .PccAdjAmt = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Me.PccAdjAmt, 7, 2)
                        .PccAdjGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Me.PccAdjGross, 7, 2)
                        .PccAccruedAmount = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Me.PccAccruedAmount, 7, 2)
                        .PccEarnedAmount = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Me.PccEarnedAmount, 7, 2)
                        If Me.PccAuditValidFlag IsNot Nothing Then
                            .PccAuditValidFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.PccAuditValidFlag.PadRight(1), 1)
                        Else
                            .PccAuditValidFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.PccAuditId IsNot Nothing Then
                            .PccAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.PccAuditId.PadRight(8), 8)
                        Else
                            .PccAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' The date has its own converter and no width argument; the result goes
                        ' into the 8-character PccAuditDate slot.
                        .PccAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Me.PccAuditDate)
                        If Me.PccRfu IsNot Nothing Then
                            ' PccRfu takes the last 309 characters of the record, with the same
                            ' Nothing-to-spaces rule.
                            .PccRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.PccRfu.PadRight(309), 309)
                        Else
                            .PccRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(309), 309)
                        End If
                    End With
                    ' The struct keeps these values after the call until the next conversion
                    ' overwrites it.
                    fromstr = sQDBIInt.AsString
                Catch ex As Exception
                    ' Each handler in this file shows a modal message box before rethrowing, so a
                    ' failure blocks until the dialog is closed; the new ApplicationException
                    ' carries the original message and stack trace only as text.
                    MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>PCCREC.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' resume the error
                    Throw New ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>PCCREC.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' The HP layout holds only PccDiNo, written as a 2-digit unsigned number; no other
                ' field of Me reaches the output.
                Try
                    With sHPInt
                        .PccDiNo = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.PccDiNo, 2, 0)
                    End With
                    fromstr = sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>PCCREC.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' resume the error
                    Throw New ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>PCCREC.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' fromstr is set on each path that gets here, because both catch blocks end by
            ' throwing.
            Return fromstr
        End Function

        ''' <summary>
        ''' Parses str in the chosen layout and returns a new PCCREC; Me itself is not changed,
        ''' though the working struct for that layout is overwritten with the parsed value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.PCCREC
            Try
                ' result starts from the one-argument constructor given Nothing, so fields the
                ' chosen layout does not carry keep whatever that constructor set.
                Dim result As New PERPAY.PCCREC(Nothing)
                Dim dataFormat As String = Trim(UCase(DataFormatString))

                If dataFormat = "QDBI" Then
                    ' The raw text is first marshaled into the QDBI struct, so every field below
                    ' is read from that struct's fixed positions rather than from str directly.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With result
                        ' Reverses the widening done in AsString: the 3-character slot is narrowed
                        ' back to 2 characters with "0" as the fill character.
                        .PccDiNo = TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.PccDiNo, 2, "0", True)
                        .PccSsn = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PccSsn, 0)
                        .PccRecNumber = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PccRecNumber, 0)
                        .PccRecType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PccRecType)
                        .PccSeqNo = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PccSeqNo, 0)
                        .PccVersion = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PccVersion)
                        .PccAcctSeqNo = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PccAcctSeqNo, 0)
                        .PccAcctclass = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PccAcctclass)
                        .PccPercent = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.PccPercent, 2))
                        .PccUnits = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.PccUnits, 2))
                        .PccFtdPaid = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.PccFtdPaid, 2))
                        .PccFtdUnits = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.PccFtdUnits, 2))
                        ' Text fields are taken as HPStrToVBStr returns them; this method applies
                        ' no trimming of its own.
                        .PccActive = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PccActive)
                        .PccType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PccType)
                        .PccSui = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PccSui)
                        .PccBen = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PccBen)
                        .PccFicaGroup = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PccFicaGroup)
                        .PccAdj = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PccAdj)
                        .PccTwin = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PccTwin)
                        .PccMf = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PccMf)
                        .PccExtGross = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.PccExtGross, 2))
                        .PccAdjAmt = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.PccAdjAmt, 2))
                        .PccAdjGross = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.PccAdjGross, 2))
                        .PccAccruedAmount = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.PccAccruedAmount, 2))
                        .PccEarnedAmount = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.PccEarnedAmount, 2))
                        .PccAuditValidFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PccAuditValidFlag)
                        .PccAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PccAuditId)
                        ' The date slot is read by the counterpart of the VBDateToHPUnsignedNum
                        ' call in AsString.
                        .PccAuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PccAuditDate)
                        .PccRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.PccRfu)
                    End With
                Else
                    ' For any format other than QDBI only PccDiNo is recovered, as a number with
                    ' zero decimals.
                    sHPInt = sHPInt.FromString(str)
                    With result
                        .PccDiNo = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.PccDiNo, 0)
                    End With
                End If
                Return result
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>" & "PERPAY" & " and structure>PCCREC.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' resume the error
                Throw New ApplicationException("Error in Public FromString.  Class>" & "PERPAY" & " and structure>PCCREC.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not used: the text always comes from the PCCREC this method is called on.
        ''' </summary>
        Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Because PCCREC is a structure, the returned interface holds a boxed copy of the new
        ''' record, and the instance this is called on stays unchanged.
        ''' </summary>
        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Sequential layout with the ANSI character set marshals each Char as one byte, in
        ''' declaration order, so the marshaled size is the sum of the SizeConst values: 2 for this
        ''' struct.
        ''' </summary>
        <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Ansi)>
        Private Structure HPStruct

            ''' <summary>
            ''' The same field name holds 3 characters in QDBIStruct but only 2 here.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PccDiNo() As Char ' number DC 2

            ''' <summary>
            ''' Copies the struct through unmanaged memory to read its marshaled bytes, then turns
            ''' each byte into one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' SizeOf measures the marshaled layout, 2 bytes here, and sizes both the
                    ' unmanaged block and the byte array.
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim b(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim p As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)

                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, p, True)

                        ' The Finally below frees the block even when marshaling or copying
                        ' throws.
                        Runtime.InteropServices.Marshal.Copy(p, b, 0, size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(p)
                    End Try

                    ' Bytes map to characters one for one, so a 2-byte struct gives a 2-character
                    ' string.
                    Return ByteArrayToString(b)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>PCCREC.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' resume the error
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>PCCREC.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct built from str; Me supplies only its type and marshaled size,
            ''' and the caller stores the result.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.PCCREC.HPStruct
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts with the system ANSI code page and appends a
                    ' terminating zero byte. PtrToStructure then reads SizeOf(Me) bytes, so a
                    ' shorter str is first padded with spaces to 2 characters. Characters the code
                    ' page cannot represent are replaced during the conversion.
                    Dim strg As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' For str "7" the buffer holds '7', a space and the terminating zero;
                    ' PtrToStructure reads the first 2 bytes into PccDiNo and does not touch the
                    ' terminator.
                    Dim ds1 As PERPAY.PCCREC.HPStruct = CType(
                        Runtime.InteropServices.Marshal.PtrToStructure(strg, Me.GetType), PERPAY.PCCREC.HPStruct)
                    ' The buffer can be released here because PtrToStructure has already built a
                    ' managed struct from it.
                    Runtime.InteropServices.Marshal.FreeHGlobal(strg)

                    Return ds1
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>PCCREC.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' resume the error
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>PCCREC.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Shared helper used by AsString; the HP size read from sHPInt matters only for the
            ''' fallback when the array is Nothing.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    Dim str As String = ""

                    ' A Nothing array yields spaces as long as the HP layout, 2 characters,
                    ' instead of throwing; New String uses the first character of Space(1) as its
                    ' fill character.
                    If byteArray Is Nothing Then Return New String(Space(1), size)
                    For Each ch As Byte In byteArray
                        ' Each byte becomes exactly one character, so the string is as long as the
                        ' array.
                        str += Chr(ch).ToString
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>PCCREC.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' resume the error
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>PCCREC.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ' ReSharper disable once UnusedMember.Local
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding gives two bytes per character in little-endian order, unlike
                    ' the one byte per character used by the marshaling in this struct.
                    Dim enc As Text.UnicodeEncoding = New Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>PCCREC.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' resume the error
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>PCCREC.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Ansi)>
        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' QDBIStruct uses the same sequential ANSI layout, so these slots follow one another
            ''' in this order; moving or resizing any field shifts every later field in the text.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
            Friend PccDiNo() As Char ' number DC 3
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)>
            Friend PccSsn() As Char ' number DC 9
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)>
            Friend PccRecNumber() As Char ' number DC 9
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PccRecType() As Char ' string DC 2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PccSeqNo() As Char ' number DC 2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PccVersion() As Char ' string DC 1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PccAcctSeqNo() As Char ' number DC 2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
            Friend PccAcctclass() As Char ' string DC 50
            ''' <summary>
            ''' Amount slots are 8 or 10 characters wide, 3 more than the digit count AsString
            ''' passes for them.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PccPercent() As Char ' number DC 8
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend PccUnits() As Char ' number DC 10
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend PccFtdPaid() As Char ' number DC 10
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend PccFtdUnits() As Char ' number DC 10
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PccActive() As Char ' string DC 1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PccType() As Char ' string DC 1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PccSui() As Char ' string DC 1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PccBen() As Char ' string DC 1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PccFicaGroup() As Char ' string DC 1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PccAdj() As Char ' string DC 1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PccTwin() As Char ' string DC 1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=13)>
            Friend PccMf() As Char ' string DC 13
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend PccExtGross() As Char ' number DC 10
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend PccAdjAmt() As Char ' number DC 10
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend PccAdjGross() As Char ' number DC 10
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend PccAccruedAmount() As Char ' number DC 10
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend PccEarnedAmount() As Char ' number DC 10
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PccAuditValidFlag() As Char ' string DC 1
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PccAuditId() As Char ' string DC 8
            ''' <summary>
            ''' AsString gives the date converter no width, so this 8 is the only width stated for
            ''' the date slot in this file.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PccAuditDate() As Char ' date  DC 8
            ''' <summary>
            ''' The slots up to here total 203 characters; these 309 bring the QDBI record to 512.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=309)>
            Friend PccRfu() As Char ' string DC 309

        End Structure

    End Structure

End Class
