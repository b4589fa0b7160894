' Converts one fixed-width record between its in-memory fields and a packed string image, in one
' of two layouts picked by a format string: "QDBI" or, for any other value, the HP layout.
' AsString writes each field through a QSSHPNET converter into the layout buffer held on the
' instance (sQDBIInt or sHPInt), then packs that buffer into a string. FromString goes the other
' way: it unpacks the string into the same buffer and converts each field back into a freshly
' built record. ObjectToString and StringToObject expose this pair through IMasterfileRetriever,
' and HPStruct turns its fixed-size char arrays into bytes through unmanaged memory. Each call
' overwrites the instance buffer, so it holds only the latest conversion.
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure D_PO_REQ_CHG_HDR
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "VB6 Database class structures"

        ''' <summary>
        ''' Fields go out in the same order in both layouts, but widths and encodings differ: QDBI
        ''' writes the first field at 3 characters, the year at 4, two of the dates and the audit
        ''' time as HP unsigned numbers, and the last field at 8 characters. HP writes those at 2,
        ''' 2, COMP and 4. Every string field that is Nothing becomes blanks of its width, so no
        ''' field is left unset before packing.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Dim sFormat As String

            ' The check ignores case and surrounding blanks, so "  qdbi" becomes "QDBI" and takes
            ' the QDBI branch, while any other text, such as "HP", takes the HP branch.
            sFormat = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    ' The With block writes into the instance's sQDBIInt buffer, which the Return
                    ' below packs, so each field set here ends up in the output.
                    With sQDBIInt
                        If PociDiNo IsNot Nothing Then
                            ' PadRight only lengthens, so a value longer than the width reaches
                            ' the converter unshortened. The inflate call is given width 3 and
                            ' fill "0", while FromString deflates this field back to 2.
                            .PociDiNo = QSSHPNET.InflateString(PociDiNo.PadRight(3), 3, "0", False)
                        Else
                            .PociDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If PociYrNo IsNot Nothing Then
                            ' The year is padded to 4 and converted with the "XXXX" pattern here,
                            ' but FromString reads it back with "XX", so year text is converted
                            ' differently in each direction.
                            .PociYrNo = QSSHPNET.VBStrToQDBIYear(PociYrNo.PadRight(4), "XXXX")
                        Else
                            .PociYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If PociPoNo IsNot Nothing Then
                            ' Example: a value "12345" is padded to "12345 " before conversion at
                            ' width 6. Nothing is replaced by six blanks.
                            .PociPoNo = QSSHPNET.VBStrToHPStr(PociPoNo.PadRight(6), 6)
                        Else
                            .PociPoNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If PociSeqNo IsNot Nothing Then
                            .PociSeqNo = QSSHPNET.VBStrToHPStr(PociSeqNo.PadRight(2), 2)
                        Else
                            .PociSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Dates are passed straight to the converter with no null check, unlike
                        ' the string fields above.
                        .PociChgDate = QSSHPNET.VBDateToHPUnsignedNum(PociChgDate)
                        If PociChgType IsNot Nothing Then
                            .PociChgType = QSSHPNET.VBStrToHPStr(PociChgType.PadRight(6), 6)
                        Else
                            .PociChgType = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If PociChgUser IsNot Nothing Then
                            .PociChgUser = QSSHPNET.VBStrToHPStr(PociChgUser.PadRight(8), 8)
                        Else
                            .PociChgUser = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' The four entries of the PociDesc array map to the separate fields
                        ' PociDesc_1 to PociDesc_4, each padded to 30.
                        If PociDesc(0) IsNot Nothing Then
                            .PociDesc_1 = QSSHPNET.VBStrToHPStr(PociDesc(0).PadRight(30), 30)
                        Else
                            .PociDesc_1 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If PociDesc(1) IsNot Nothing Then
                            .PociDesc_2 = QSSHPNET.VBStrToHPStr(PociDesc(1).PadRight(30), 30)
                        Else
                            .PociDesc_2 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If PociDesc(2) IsNot Nothing Then
                            .PociDesc_3 = QSSHPNET.VBStrToHPStr(PociDesc(2).PadRight(30), 30)
                        Else
                            .PociDesc_3 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If PociDesc(3) IsNot Nothing Then
                            .PociDesc_4 = QSSHPNET.VBStrToHPStr(PociDesc(3).PadRight(30), 30)
                        Else
                            .PociDesc_4 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        .PociDatePrinted = QSSHPNET.VBDateToHPUnsignedNum(PociDatePrinted)
                        If PociVeCoNo IsNot Nothing Then
                            .PociVeCoNo = QSSHPNET.VBStrToHPStr(PociVeCoNo.PadRight(3), 3)
                        Else
                            .PociVeCoNo = QSSHPNET.VBStrToHPStr(Space(3), 3)
                        End If
                        If PociRfu IsNot Nothing Then
                            .PociRfu = QSSHPNET.VBStrToHPStr(PociRfu.PadRight(39), 39)
                        Else
                            .PociRfu = QSSHPNET.VBStrToHPStr(Space(39), 39)
                        End If
                        .PociAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PociAuditDate)
                        ' The audit time is boxed to Object for the variant converter and written
                        ' with width 8 and 0 as the last argument. The same arguments go to the
                        ' COMP converter in the HP branch.
                        .PociAuditTime = QSSHPNET.VarToHPUnsignedNum(CType(PociAuditTime, Object), 8, 0)
                        If PociAuditId IsNot Nothing Then
                            .PociAuditId = QSSHPNET.VBStrToHPStr(PociAuditId.PadRight(8), 8)
                        Else
                            .PociAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                    End With
                    ' The packed result has a fixed total length whatever the field values are,
                    ' because the buffer's layout sets every field width.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    ' A message box appears before the rethrow, so in an interactive session the
                    ' caller waits until it is dismissed. The new ApplicationException carries the
                    ' original message and stack trace only as text.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' The HP branch fills sHPInt using HPStruct's widths, which add up to 212
                    ' characters across the 17 fields.
                    With sHPInt
                        If PociDiNo IsNot Nothing Then
                            ' The first field is only 2 characters here and goes through the plain
                            ' string converter instead of the inflate call used for QDBI.
                            .PociDiNo = QSSHPNET.VBStrToHPStr(PociDiNo.PadRight(2), 2)
                        Else
                            .PociDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If PociYrNo IsNot Nothing Then
                            ' The year is a plain 2-character string here, with no year pattern
                            ' applied.
                            .PociYrNo = QSSHPNET.VBStrToHPStr(PociYrNo.PadRight(2), 2)
                        Else
                            .PociYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If PociPoNo IsNot Nothing Then
                            .PociPoNo = QSSHPNET.VBStrToHPStr(PociPoNo.PadRight(6), 6)
                        Else
                            .PociPoNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If PociSeqNo IsNot Nothing Then
                            .PociSeqNo = QSSHPNET.VBStrToHPStr(PociSeqNo.PadRight(2), 2)
                        Else
                            .PociSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' The change date uses COMP encoding in this layout, matching the
                        ' 4-character PociChgDate array in HPStruct.
                        .PociChgDate = QSSHPNET.VBDateToCOMP(PociChgDate)
                        If PociChgType IsNot Nothing Then
                            .PociChgType = QSSHPNET.VBStrToHPStr(PociChgType.PadRight(6), 6)
                        Else
                            .PociChgType = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If PociChgUser IsNot Nothing Then
                            .PociChgUser = QSSHPNET.VBStrToHPStr(PociChgUser.PadRight(8), 8)
                        Else
                            .PociChgUser = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If PociDesc(0) IsNot Nothing Then
                            .PociDesc_1 = QSSHPNET.VBStrToHPStr(PociDesc(0).PadRight(30), 30)
                        Else
                            .PociDesc_1 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If PociDesc(1) IsNot Nothing Then
                            .PociDesc_2 = QSSHPNET.VBStrToHPStr(PociDesc(1).PadRight(30), 30)
                        Else
                            .PociDesc_2 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If PociDesc(2) IsNot Nothing Then
                            .PociDesc_3 = QSSHPNET.VBStrToHPStr(PociDesc(2).PadRight(30), 30)
                        Else
                            .PociDesc_3 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If PociDesc(3) IsNot Nothing Then
                            .PociDesc_4 = QSSHPNET.VBStrToHPStr(PociDesc(3).PadRight(30), 30)
                        Else
                            .PociDesc_4 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' Even in the HP branch, the printed date uses the unsigned-number
                        ' converter rather than COMP, so this field fills 8 characters instead of
                        ' 4.
                        .PociDatePrinted = QSSHPNET.VBDateToHPUnsignedNum(PociDatePrinted)
                        If PociVeCoNo IsNot Nothing Then
                            .PociVeCoNo = QSSHPNET.VBStrToHPStr(PociVeCoNo.PadRight(3), 3)
                        Else
                            .PociVeCoNo = QSSHPNET.VBStrToHPStr(Space(3), 3)
                        End If
                        If PociRfu IsNot Nothing Then
                            .PociRfu = QSSHPNET.VBStrToHPStr(PociRfu.PadRight(39), 39)
                        Else
                            .PociRfu = QSSHPNET.VBStrToHPStr(Space(39), 39)
                        End If
                        .PociAuditDate = QSSHPNET.VBDateToCOMP(PociAuditDate)
                        ' The audit time becomes a COMP value that fits the 4-character
                        ' PociAuditTime array.
                        .PociAuditTime = QSSHPNET.VarToCOMP(CType(PociAuditTime, Object), 8, 0)
                        If PociAuditId IsNot Nothing Then
                            ' The HP width for the audit id is 4 against 8 for QDBI, so an
                            ' 8-character id such as "ABCDEFGH" still goes to the converter at
                            ' full length with width 4.
                            .PociAuditId = QSSHPNET.VBStrToHPStr(PociAuditId.PadRight(4), 4)
                        Else
                            .PociAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                    End With
                    ' HPStruct.AsString marshals the buffer's char arrays to bytes and turns them
                    ' into the returned string.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses a string made by AsString with the same format string. The format must match on
        ''' both sides, because each layout reads different widths at different offsets. The result
        ''' is a new record, and the instance's own buffer is overwritten along the way.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PO_REQ_CHG_HDR
            Try
                Dim rec As D_PO_REQ_CHG_HDR
                Dim sFormat As String

                ' The record is built fresh, so no field values from this instance carry into the
                ' result.
                rec = New D_PO_REQ_CHG_HDR(Nothing)
                sFormat = Trim(UCase(DataFormatString))
                If sFormat = "QDBI" Then
                    ' The buffer's own FromString splits the input into its fixed-width char
                    ' arrays. Each field below then wraps its array with New String before
                    ' converting it back.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Reverses the width-3 inflate in AsString by deflating to 2 with the same "0"
                    ' fill. The True flag here is the opposite of the False used on the way out.
                    rec.PociDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.PociDiNo), 2, "0", True)
                    ' The year goes back through the "XX" pattern, not the "XXXX" one used when
                    ' writing.
                    rec.PociYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.PociYrNo), "XX")
                    rec.PociPoNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PociPoNo))
                    rec.PociSeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PociSeqNo))
                    ' All three QDBI dates are read with the unsigned-number converter, matching
                    ' how AsString wrote them.
                    rec.PociChgDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PociChgDate))
                    rec.PociChgType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PociChgType))
                    rec.PociChgUser = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PociChgUser))
                    ' The four description fields go back into array slots 0 to 3, the reverse of
                    ' the mapping in AsString.
                    rec.PociDesc(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PociDesc_1))
                    rec.PociDesc(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PociDesc_2))
                    rec.PociDesc(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PociDesc_3))
                    rec.PociDesc(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PociDesc_4))
                    rec.PociDatePrinted = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PociDatePrinted))
                    rec.PociVeCoNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PociVeCoNo))
                    rec.PociRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PociRfu))
                    rec.PociAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PociAuditDate))
                    ' The audit time comes back as a variant, with 0 as the second argument,
                    ' matching the 0 passed when it was written.
                    rec.PociAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PociAuditTime), 0)
                    rec.PociAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PociAuditId))
                Else
                    ' The HP branch parses into sHPInt using HPStruct's fixed widths.
                    sHPInt = sHPInt.FromString(str)
                    rec.PociDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PociDiNo))
                    rec.PociYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PociYrNo))
                    rec.PociPoNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PociPoNo))
                    rec.PociSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PociSeqNo))
                    ' The change date and audit date are decoded from COMP here, matching how the
                    ' HP branch of AsString wrote them.
                    rec.PociChgDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PociChgDate))
                    rec.PociChgType = QSSHPNET.HPStrToVBStr(New String(sHPInt.PociChgType))
                    rec.PociChgUser = QSSHPNET.HPStrToVBStr(New String(sHPInt.PociChgUser))
                    rec.PociDesc(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PociDesc_1))
                    rec.PociDesc(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PociDesc_2))
                    rec.PociDesc(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PociDesc_3))
                    rec.PociDesc(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PociDesc_4))
                    ' The printed date is decoded as an unsigned number here as well, matching the
                    ' converter AsString uses for it in both layouts.
                    rec.PociDatePrinted = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.PociDatePrinted))
                    rec.PociVeCoNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PociVeCoNo))
                    rec.PociRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.PociRfu))
                    rec.PociAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PociAuditDate))
                    ' The audit time is read back from COMP into a variant.
                    rec.PociAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.PociAuditTime), 0)
                    rec.PociAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.PociAuditId))
                End If
                ' The record is returned by value, so the caller gets its own copy.
                Return (rec)
            Catch ex As Exception
                ' The failure is reported the same way as in AsString: a message box first, then
                ' an ApplicationException holding the original message and stack trace as text.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function

        ' Remember that Binary data may be coming in and out of this function as a string.
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The obj argument is never read. The result is always this instance's own encoding in
            ' the requested format.
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The returned structure is boxed into the interface type, so callers receive a copy
            ' of the parsed record.
            Return FromString(str, DataFormatString)
        End Function
#End Region

#Region "QDB Structures / classes"
        <Serializable()> Private Partial Structure HPStruct
            ''' <summary>
            ''' Each SizeConst sets a fixed number of elements in the marshaled layout, so the
            ''' packed size does not depend on the values stored.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PociDiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PociYrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PociPoNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PociSeqNo() As Char
            ''' <summary>
            ''' The change date takes 4 characters as COMP, while the printed date below takes 8 as
            ''' an unsigned number.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PociChgDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PociChgType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PociChgUser() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend PociDesc_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend PociDesc_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend PociDesc_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend PociDesc_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PociDatePrinted() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend PociVeCoNo() As Char
            ''' <summary>
            ''' At 39 characters, this is the widest single field after the four 30-character
            ''' descriptions.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=39)> Friend PociRfu() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PociAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PociAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PociAuditId() As Char

            ''' <summary>
            ''' Gets the struct's raw byte image by copying it through a temporary unmanaged block,
            ''' then passes the bytes to ByteArrayToString.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim structSize As Integer
                    Dim tbyte() As Byte
                    ' The marshaled size comes from the layout attributes, not from the lengths of
                    ' the managed arrays, and it sizes both the byte array and the unmanaged
                    ' block.
                    structSize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim tbyte(Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    Dim ptr As IntPtr
                    ' AllocHGlobal hands back unmanaged memory that the garbage collector does not
                    ' track. The Finally below has to release it.
                    ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(structSize)
                    Try
                        ' StructureToPtr lays out each char array at its declared size in the
                        ' unmanaged block.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        ' Copies exactly structSize bytes, which fills tbyte completely because it
                        ' was sized to the same value.
                        System.Runtime.InteropServices.Marshal.Copy(ptr, tbyte, 0, structSize)
                    Finally
                        ' The block is freed even when marshaling or copying throws, so a failure
                        ' does not leak it.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Conversion to a string happens only after the memory is freed, and the bytes
                    ' come from the managed copy.
                    Return ByteArrayToString(tbyte)
                Catch ex As Exception
                    ' This handler has the same behavior as the public methods: a message box,
                    ' then a rethrow with the details as text.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

        End Structure
#End Region

    End Structure

End Class
