' Converts a D_ABS_BATCH_DET record between its in-memory fields and one fixed-width character
' record, in one of two layouts chosen by a format name. "QDBI" selects the layout held in
' sQDBIInt, and every other name selects the HPStruct layout held in sHPInt. Outbound, the public
' AsString pads each field, passes it to a per-type conversion helper, stores the result in the
' matching buffer structure, and that structure's AsString marshals it out as one character per
' byte. Inbound, FromString marshals the string into the same buffer and converts each field back
' into a new D_ABS_BATCH_DET. The buffers are reused, so each call overwrites what the previous
' call left in them, and ObjectToString and StringToObject expose the same pair through
' IMasterfileRetriever.
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    Partial Public Structure D_ABS_BATCH_DET
        Implements IMasterfileRetriever
        <StructLayout(LayoutKind.Sequential)>
        Partial Private Structure HPStruct                              'HP file format
            ''' <summary>
            ''' Sequential layout with no CharSet given marshals each Char as one ANSI byte, so the
            ''' record is 78 bytes. The offsets are DabDiNo 0–1, DabBatch 2–9, DabDiSsn 10–11,
            ''' DabSsn0 12, DabSsn 13–21, DabSeqNo 22–25 and DabArNo 26–27. Field order and
            ''' sizeconst values fix those offsets, so changing either moves every later field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DabDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DabBatch() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DabDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend DabSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
            Friend DabSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DabSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DabArNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DabHoursAbsent() As Char
            ''' <summary>
            ''' The four bytes at offsets 28–31 hold whatever VarToCOMP3 returns for five digits
            ''' with two decimals, not readable text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DabDateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DabDateEnd() As Char
            ''' <summary>
            ''' DabDateStart, DabDateEnd and DabAuditDate are filled by VBDateToCOMP on output and
            ''' read by COMPToVBDate on input, so these four-byte fields carry that helper's
            ''' encoding.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend DabCatEntry() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DabPosted() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DabRfuFlag2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DabAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DabAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DabAuditTime() As Char
            ''' <summary>
            ''' DabRemark is the last field, at offsets 62–77, and ends the 78-byte record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)>
            Friend DabRemark() As Char
            ''' <summary>
            ''' Serializes the structure as it stands into a string whose length equals SizeOf(Me),
            ''' one character per marshaled byte.
            ''' </summary>
            Friend Function AsString() As String         'Convert to printable string
                Dim struct_size As Integer                              'get the size of the structure in bytes
                Dim bytearray() As Byte                                 'use bytes as interface to printable character string
                Try
                    struct_size = SizeOf(Me)
                    ' SizeOf(Me) is called a second time here rather than reusing struct_size, but
                    ' both calls give the same value, so the byte array matches the allocation
                    ' exactly.
                    ReDim bytearray(SizeOf(Me) - 1)                     'array for copy of structure
                    Dim struct_ptr As IntPtr = AllocHGlobal(struct_size)    'get pointer to structure
                    Try
                        ' StructureToPtr writes the ByValArray fields into the unmanaged block.
                        ' The Finally below frees that block even when the copy fails.
                        StructureToPtr(Me, struct_ptr, True)                'copy structure to pointer
                        Copy(struct_ptr, bytearray, 0, struct_size)         'copy pointer to byte array
                    Finally
                        FreeHGlobal(struct_ptr)                             'free the pointer
                    End Try
                    ' ByteArrayToString is reached only after the unmanaged block has been
                    ' released, because the bytes already live in the managed array.
                    AsString = ByteArrayToString(bytearray)             'convert bytes to string 
                Catch ex As Exception
                    ' Every method in this file shows a message box and then rethrows an
                    ' ApplicationException. That exception carries the original message and stack
                    ' trace as text but does not attach the original exception object.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_ABS_BATCH_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_ABS_BATCH_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new HPStruct and leaves Me untouched. Callers must assign the result, as
            ''' the public FromString does with sHPInt = sHPInt.FromString(str).
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct     'Parse a string into the structure
                Dim struct_size As Integer                              'variables to hold the conversion process
                Dim struct_ptr As IntPtr
                Dim ct As Object
                Try
                    struct_size = SizeOf(Me)                            'get size of structure in bytes
                    ' StringToHGlobalAnsi turns each character into one ANSI byte. PtrToStructure
                    ' then reads the full structure size from that copy, so a shorter string
                    ' passed in is first padded with spaces to one record.
                    struct_ptr = StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(struct_size)))               'get a pointer to the string
                    ' PtrToStructure reads exactly SizeOf(Me) bytes and splits them at the fixed
                    ' offsets. For example, the ANSI bytes at positions 2–9 become DabBatch.
                    ct = PtrToStructure(struct_ptr, Me.GetType)         'copy pointer contents to correct structure type
                    ' If PtrToStructure yields Nothing, a default HPStruct is returned instead, so
                    ' callers always get a value.
                    FromString = If(ct Is Nothing, New HPStruct, CType(ct, HPStruct))
                    FreeHGlobal(struct_ptr)                             'free the pointer
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_ABS_BATCH_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_ABS_BATCH_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Copies the elements of the bytearray parameter to a String
            ''' </summary>
            ''' <param name="byteArray">The byte array to convert.</param>
            ''' <returns>The string.</returns>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String    'Convert bytes to Unicode characters
                Try
                    ' The fallback width comes from the sHPInt layout, so a Nothing array produces
                    ' a string of spaces as long as one HP record.
                    Dim struct_size As Integer = SizeOf(sHPInt)         'get the size of the structure in bytes

                    If byteArray Is Nothing Then                        'if no bytes passed, return spaces
                        ByteArrayToString = New String(Space(1), struct_size)
                        Exit Function
                    End If
                    Dim buff As New System.Text.StringBuilder           'otherwise build the string
                    ' Each byte maps through Chr. Values from 0 to 127 come back unchanged, and
                    ' values above 127 are interpreted in the system ANSI code page.
                    For Each b As Byte In byteArray
                        buff.Append(Chr(b))
                    Next
                    ByteArrayToString = buff.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_ABS_BATCH_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_ABS_BATCH_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' The format name decides both which buffer structure is filled and which helpers encode
        ''' numbers and dates. Any name other than QDBI, including an empty one, takes the Case Else
        ''' layout.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String _
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trimming and upper-casing the name means " qdbi" and "QDBI" select the same branch.
            Dim DataFormat As String = Trim(UCase(DataFormatString))
            Select Case DataFormat
                Case "QDBI"
                    Try
                        ' The fields of sQDBIInt are filled one by one before its AsString runs.
                        ' Each call therefore overwrites the buffer, and any field left unassigned
                        ' would keep the value from the previous call.
                        With sQDBIInt
                            If DabDiNo IsNot Nothing Then
                                ' DabDiNo is padded to three characters for InflateString with
                                ' width 3 and filler "0", while the Case Else branch pads it to
                                ' two for VBStrToHPStr.
                                .DabDiNo = InflateString(DabDiNo.PadRight(3), 3, "0", False)
                            Else
                                .DabDiNo = InflateString(Space(3), 3, "0", False)
                            End If
                            ' PadRight only lengthens a string. A value shorter than eight
                            ' characters gains trailing spaces, and a longer one reaches
                            ' VBStrToHPStr at its full length.
                            If DabBatch IsNot Nothing Then
                                .DabBatch = VBStrToHPStr(DabBatch.PadRight(8), 8)
                            Else
                                .DabBatch = VBStrToHPStr(Space(8), 8)
                            End If
                            ' This branch writes no DabSsn0 or DabDiSsn. DabSsn goes through
                            ' VarToHPUnsignedNum as nine digits with zero decimals.
                            .DabSsn = VarToHPUnsignedNum(DabSsn, 9, 0)
                            If DabSeqNo IsNot Nothing Then
                                .DabSeqNo = VBStrToHPStr(DabSeqNo.PadRight(4), 4)
                            Else
                                .DabSeqNo = VBStrToHPStr(Space(4), 4)
                            End If
                            If DabArNo IsNot Nothing Then
                                .DabArNo = VBStrToHPStr(DabArNo.PadRight(2), 2)
                            Else
                                .DabArNo = VBStrToHPStr(Space(2), 2)
                            End If
                            ' In this layout, hours absent uses the signed QDBI numeric helper
                            ' with five digits and two decimals, where the other layout uses
                            ' VarToCOMP3.
                            .DabHoursAbsent = VarToQDBISignedNum(DabHoursAbsent, 5, 2)
                            .DabDateStart = VBDateToHPUnsignedNum(DabDateStart)
                            .DabDateEnd = VBDateToHPUnsignedNum(DabDateEnd)
                            If DabCatEntry IsNot Nothing Then
                                .DabCatEntry = VBStrToHPStr(DabCatEntry.PadRight(6), 6)
                            Else
                                .DabCatEntry = VBStrToHPStr(Space(6), 6)
                            End If
                            If DabPosted IsNot Nothing Then
                                .DabPosted = VBStrToHPStr(DabPosted.PadRight(2), 2)
                            Else
                                .DabPosted = VBStrToHPStr(Space(2), 2)
                            End If
                            If DabRfuFlag2 IsNot Nothing Then
                                .DabRfuFlag2 = VBStrToHPStr(DabRfuFlag2.PadRight(2), 2)
                            Else
                                .DabRfuFlag2 = VBStrToHPStr(Space(2), 2)
                            End If
                            If DabAuditId IsNot Nothing Then
                                .DabAuditId = VBStrToHPStr(DabAuditId.PadRight(8), 8)
                            Else
                                .DabAuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            .DabAuditDate = VBDateToHPUnsignedNum(DabAuditDate)
                            ' Audit time is encoded here as an eight-digit unsigned number with no
                            ' decimals, and the other branch uses VarToCOMP for the same field.
                            .DabAuditTime = VarToHPUnsignedNum(DabAuditTime, 8, 0)
                            If DabRemark IsNot Nothing Then
                                .DabRemark = VBStrToHPStr(DabRemark.PadRight(16), 16)
                            Else
                                .DabRemark = VBStrToHPStr(Space(16), 16)
                            End If
                            ' The serialized text comes from the buffer just filled, so its layout
                            ' is the one declared for sQDBIInt.
                            AsString = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_ABS_BATCH_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_ABS_BATCH_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Each string field follows the same rule: pad to the field width, or pass
                ' Space(width) when the value is Nothing. The padded value then goes to
                ' VBStrToHPStr with that width.
                Case Else
                    Try
                        With sHPInt
                            If DabDiNo IsNot Nothing Then
                                .DabDiNo = VBStrToHPStr(DabDiNo.PadRight(2), 2)
                            Else
                                .DabDiNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If DabBatch IsNot Nothing Then
                                .DabBatch = VBStrToHPStr(DabBatch.PadRight(8), 8)
                            Else
                                .DabBatch = VBStrToHPStr(Space(8), 8)
                            End If
                            If DabDiSsn IsNot Nothing Then
                                .DabDiSsn = VBStrToHPStr(DabDiSsn.PadRight(2), 2)
                            Else
                                .DabDiSsn = VBStrToHPStr(Space(2), 2)
                            End If
                            ' DabSsn0 is written as a one-digit unsigned number into the single
                            ' byte at offset 12, just before the nine-digit DabSsn.
                            .DabSsn0 = VarToHPUnsignedNum(DabSsn0, 1, 0)
                            .DabSsn = VarToHPUnsignedNum(DabSsn, 9, 0)
                            If DabSeqNo IsNot Nothing Then
                                .DabSeqNo = VBStrToHPStr(DabSeqNo.PadRight(4), 4)
                            Else
                                .DabSeqNo = VBStrToHPStr(Space(4), 4)
                            End If
                            If DabArNo IsNot Nothing Then
                                .DabArNo = VBStrToHPStr(DabArNo.PadRight(2), 2)
                            Else
                                .DabArNo = VBStrToHPStr(Space(2), 2)
                            End If
                            ' VarToCOMP3 receives five digits and two decimals. The result is
                            ' stored in the four-byte DabHoursAbsent array.
                            .DabHoursAbsent = VarToCOMP3(DabHoursAbsent, 5, 2)
                            .DabDateStart = VBDateToCOMP(DabDateStart)
                            .DabDateEnd = VBDateToCOMP(DabDateEnd)
                            If DabCatEntry IsNot Nothing Then
                                .DabCatEntry = VBStrToHPStr(DabCatEntry.PadRight(6), 6)
                            Else
                                .DabCatEntry = VBStrToHPStr(Space(6), 6)
                            End If
                            If DabPosted IsNot Nothing Then
                                .DabPosted = VBStrToHPStr(DabPosted.PadRight(2), 2)
                            Else
                                .DabPosted = VBStrToHPStr(Space(2), 2)
                            End If
                            If DabRfuFlag2 IsNot Nothing Then
                                .DabRfuFlag2 = VBStrToHPStr(DabRfuFlag2.PadRight(2), 2)
                            Else
                                .DabRfuFlag2 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' AuditId is padded to four characters here to match the four-byte
                            ' HPStruct field, while the QDBI branch pads it to eight.
                            If DabAuditId IsNot Nothing Then
                                .DabAuditId = VBStrToHPStr(DabAuditId.PadRight(4), 4)
                            Else
                                .DabAuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            .DabAuditDate = VBDateToCOMP(DabAuditDate)
                            ' AuditTime goes to VarToCOMP as eight digits with zero decimals, and
                            ' the result fills the four-byte field at offsets 58–61.
                            .DabAuditTime = VarToCOMP(DabAuditTime, 8, 0)
                            If DabRemark IsNot Nothing Then
                                .DabRemark = VBStrToHPStr(DabRemark.PadRight(16), 16)
                            Else
                                .DabRemark = VBStrToHPStr(Space(16), 16)
                            End If
                            ' sHPInt.AsString marshals the filled buffer. The returned string is
                            ' 78 characters long, one per byte of the layout.
                            AsString = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_ABS_BATCH_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_ABS_BATCH_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
        ''' <summary>
        ''' Parses one record in the layout named by DataFormatString and returns a new
        ''' D_ABS_BATCH_DET. The caller's own fields are not changed, but the matching buffer
        ''' structure is overwritten.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_ABS_BATCH_DET
            Try
                ' Fields that a branch does not assign keep whatever this constructor set. For
                ' example, the QDBI branch never assigns DabSsn0.
                Dim f As New D_ABS_BATCH_DET(Nothing)
                Dim DataFormat As String = Trim(UCase(DataFormatString))
                Select Case DataFormat
                    Case "QDBI"
                        ' The parsed value must be assigned back, because the structure's
                        ' FromString returns a copy rather than filling sQDBIInt in place.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With f
                            ' DeflateString takes DabDiNo down to two characters with "0" as the
                            ' filler. This is the inverse direction of the InflateString call used
                            ' when writing QDBI.
                            .DabDiNo = DeflateString(sQDBIInt.DabDiNo, 2, "0", True)
                            .DabBatch = HPStrToVBStr(sQDBIInt.DabBatch)
                            .DabDiSsn = DeflateString(sQDBIInt.DabDiNo, 2, "0", True)
                            .DabSsn = HPUnsignedNumToVar(sQDBIInt.DabSsn, 0)
                            .DabSeqNo = HPStrToVBStr(sQDBIInt.DabSeqNo)
                            .DabArNo = HPStrToVBStr(sQDBIInt.DabArNo)
                            ' QDBISignedNumToVar uses two decimals, which mirrors the
                            ' five-digits-two-decimals encoding in AsString.
                            .DabHoursAbsent = QDBISignedNumToVar(sQDBIInt.DabHoursAbsent, 2)
                            .DabDateStart = HPUnsignedNumToVBDate(sQDBIInt.DabDateStart)
                            .DabDateEnd = HPUnsignedNumToVBDate(sQDBIInt.DabDateEnd)
                            .DabCatEntry = HPStrToVBStr(sQDBIInt.DabCatEntry)
                            .DabPosted = HPStrToVBStr(sQDBIInt.DabPosted)
                            .DabRfuFlag2 = HPStrToVBStr(sQDBIInt.DabRfuFlag2)
                            .DabAuditId = HPStrToVBStr(sQDBIInt.DabAuditId)
                            .DabAuditDate = HPUnsignedNumToVBDate(sQDBIInt.DabAuditDate)
                            .DabAuditTime = HPUnsignedNumToVar(sQDBIInt.DabAuditTime, 0)
                            .DabRemark = HPStrToVBStr(sQDBIInt.DabRemark)
                        End With
                    ' Every other format name parses with the HPStruct layout. Each field is
                    ' decoded by the inverse of the helper AsString used to write it.
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        With f
                            .DabDiNo = HPStrToVBStr(sHPInt.DabDiNo)
                            .DabBatch = HPStrToVBStr(sHPInt.DabBatch)
                            .DabDiSsn = HPStrToVBStr(sHPInt.DabDiSsn)
                            ' DabSsn0 and DabSsn are decoded separately from offsets 12 and 13–21,
                            ' each with zero decimals.
                            .DabSsn0 = HPUnsignedNumToVar(sHPInt.DabSsn0, 0)
                            .DabSsn = HPUnsignedNumToVar(sHPInt.DabSsn, 0)
                            .DabSeqNo = HPStrToVBStr(sHPInt.DabSeqNo)
                            .DabArNo = HPStrToVBStr(sHPInt.DabArNo)
                            ' COMP3ToVar receives the same five digits and two decimals used when
                            ' encoding, so a value written by AsString reads back on the same
                            ' scale.
                            .DabHoursAbsent = COMP3ToVar(sHPInt.DabHoursAbsent, 5, 2)
                            .DabDateStart = COMPToVBDate(sHPInt.DabDateStart)
                            .DabDateEnd = COMPToVBDate(sHPInt.DabDateEnd)
                            .DabCatEntry = HPStrToVBStr(sHPInt.DabCatEntry)
                            .DabPosted = HPStrToVBStr(sHPInt.DabPosted)
                            .DabRfuFlag2 = HPStrToVBStr(sHPInt.DabRfuFlag2)
                            .DabAuditId = HPStrToVBStr(sHPInt.DabAuditId)
                            .DabAuditDate = COMPToVBDate(sHPInt.DabAuditDate)
                            .DabAuditTime = COMPToVar(sHPInt.DabAuditTime, 0)
                            .DabRemark = HPStrToVBStr(sHPInt.DabRemark)
                        End With
                End Select
                ' The same path is taken for both formats. The result is a fresh structure built
                ' in f, not the buffer used for parsing.
                FromString = f
            Catch ex As Exception
                ' A failure anywhere in either branch, including inside the buffer's own
                ' FromString, ends up here and is rethrown as ApplicationException.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_ABS_BATCH_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_ABS_BATCH_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Serializes this instance by calling AsString with the given format, so it takes the same
        ''' branches and reuses the same buffer.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ObjectToString = AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns the new D_ABS_BATCH_DET built by FromString, boxed as IMasterfileRetriever. The
        ''' instance this is called on keeps its own fields.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            StringToObject = FromString(str, DataFormatString)
        End Function

    End Structure


End Class
