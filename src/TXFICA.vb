' Converts one record between its .NET field form and a fixed-width text record in one of two
' layouts, chosen by a format name: "QDBI" or any other value. AsString runs each public field
' through a conversion helper into the matching internal record buffer, then turns that buffer
' into a string. FromString goes the other way: it parses text into the buffer and converts each
' slot back into a new TXFICA. The non-QDBI layout is HPStruct, whose fixed-size character arrays
' are marshalled through unmanaged memory to form one contiguous byte record. ObjectToString and
' StringToObject forward to these two methods, and every method shows a message box before
' rethrowing a failure.
#Region "Imports"

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET

#End Region

Partial Public Class PERPAY

    Partial Public Structure TXFICA
      Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public TxficaEffDate As System.DateTime
        Public TxficaAuditDate As System.DateTime
        Public TxficaAuditId As String
        Public TxficaComment As String
        ''' <summary>
        ''' The rate fields are typed Object, so any value the Var* helpers accept can be stored;
        ''' FromString fills them with whatever HPUnsignedNumToVar or COMPToVar returns.
        ''' </summary>
        Public TxficaOasdiRateEe As Object
        Public TxficaOasdiRateEr As Object
        Public TxficaOasdiRateBo As Object
        Public TxficaOasdiGrossMax As Double
        Public TxficaMediRateEe As Object
        Public TxficaMediRateEr As Object
        Public TxficaMediRateBo As Object
        Public TxficaMediGrossMax As Double
        Public TxficaPlusMediFlag As String
        Public TxficaPlusMediBase As Double
        Public TxficaPlusMediRateEe As Object
        Public TxficaPlusMediRateEr As Object
        Public TxficaPlusMediRateBo As Object

#Region "Record Buffer"

        ''' <summary>
        ''' Builds the record text by filling sQDBIInt or sHPInt from this instance's fields and
        ''' serializing that buffer. The format name given here must match the one later passed to
        ''' FromString, because the two layouts differ in field widths and encodings.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Dim AsStringValue As String

            ' The name is upper-cased and trimmed, so " qdbi " selects the QDBI layout; every
            ' other value, including an empty string, falls through to the HPStruct layout.
            Select Case Trim(UCase(DataFormatString))

                Case "QDBI"

                    Try
                        With sQDBIInt

                            .TxficaEffDate = VBDateToHPUnsignedNum(TxficaEffDate)
                            .TxficaAuditDate = VBDateToHPUnsignedNum(TxficaAuditDate)
                            ' A Nothing string becomes a blank field of the full width. PadRight
                            ' only lengthens, so a longer value reaches VBStrToHPStr unshortened,
                            ' together with the width.
                            If Not TxficaAuditId Is Nothing Then
                                ' The QDBI layout pads the audit id to 8 characters, while the
                                ' other layout uses 4. The two branches cannot share this code.
                                .TxficaAuditId = VBStrToHPStr(TxficaAuditId.PadRight(8), 8)
                            Else
                                .TxficaAuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not TxficaComment Is Nothing Then
                                .TxficaComment = VBStrToHPStr(TxficaComment.PadRight(30), 30)
                            Else
                                .TxficaComment = VBStrToHPStr(Space(30), 30)
                            End If
                            ' The Ee and Er rates are passed 0 and 6, and the Bo rates 0 and 8.
                            ' The same pairs recur for the Medi and PlusMedi rates and must stay
                            ' aligned with the counts FromString passes back.
                            .TxficaOasdiRateEe = VarToHPUnsignedNum(TxficaOasdiRateEe, 0, 6)
                            .TxficaOasdiRateEr = VarToHPUnsignedNum(TxficaOasdiRateEr, 0, 6)
                            .TxficaOasdiRateBo = VarToHPUnsignedNum(TxficaOasdiRateBo, 0, 8)
                            .TxficaOasdiGrossMax = VarToQDBISignedNum(TxficaOasdiGrossMax, 9, 2)
                            .TxficaMediRateEe = VarToHPUnsignedNum(TxficaMediRateEe, 0, 6)
                            .TxficaMediRateEr = VarToHPUnsignedNum(TxficaMediRateEr, 0, 6)
                            .TxficaMediRateBo = VarToHPUnsignedNum(TxficaMediRateBo, 0, 8)
                            .TxficaMediGrossMax = VarToQDBISignedNum(TxficaMediGrossMax, 9, 2)
                            If Not TxficaPlusMediFlag Is Nothing Then
                                .TxficaPlusMediFlag = VBStrToHPStr(TxficaPlusMediFlag.PadRight(2), 2)
                            Else
                                .TxficaPlusMediFlag = VBStrToHPStr(Space(2), 2)
                            End If
                            .TxficaPlusMediBase = VarToQDBISignedNum(TxficaPlusMediBase, 9, 2)
                            .TxficaPlusMediRateEe = VarToHPUnsignedNum(TxficaPlusMediRateEe, 0, 6)
                            .TxficaPlusMediRateEr = VarToHPUnsignedNum(TxficaPlusMediRateEr, 0, 6)
                            .TxficaPlusMediRateBo = VarToHPUnsignedNum(TxficaPlusMediRateBo, 0, 8)

                            ' The buffer is a member rather than a local, so after this call it
                            ' still holds this record's converted slots.
                            AsStringValue = sQDBIInt.AsString()

                        End With

                    Catch ex As Exception

                        ' The error is shown to the user first. It is then rethrown as an
                        ' ApplicationException whose message embeds the original message and stack
                        ' trace text.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    End Try

                Case Else

                    Try
                        With sHPInt

                            .TxficaEffDate = VBDateToCOMP(TxficaEffDate)
                            .TxficaAuditDate = VBDateToCOMP(TxficaAuditDate)
                            If Not TxficaAuditId Is Nothing Then
                                ' The width 4 here matches SizeConst:=4 on HPStruct.TxficaAuditId.
                                ' The comment (30) and flag (2) widths likewise match their
                                ' SizeConst values, so changing one requires changing the other.
                                .TxficaAuditId = VBStrToHPStr(TxficaAuditId.PadRight(4), 4)
                            Else
                                .TxficaAuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            If Not TxficaComment Is Nothing Then
                                .TxficaComment = VBStrToHPStr(TxficaComment.PadRight(30), 30)
                            Else
                                .TxficaComment = VBStrToHPStr(Space(30), 30)
                            End If
                            .TxficaOasdiRateEe = VarToCOMP(TxficaOasdiRateEe, 0, 6)
                            .TxficaOasdiRateEr = VarToCOMP(TxficaOasdiRateEr, 0, 6)
                            .TxficaOasdiRateBo = VarToCOMP(TxficaOasdiRateBo, 0, 8)
                            ' Money maximums and the PlusMedi base go through VarToCOMP3 with 9
                            ' and 2, while the rates use VarToCOMP. Each result must fit its
                            ' HPStruct slot: 6 characters for COMP3 fields, 4 for COMP fields.
                            .TxficaOasdiGrossMax = VarToCOMP3(TxficaOasdiGrossMax, 9, 2)
                            .TxficaMediRateEe = VarToCOMP(TxficaMediRateEe, 0, 6)
                            .TxficaMediRateEr = VarToCOMP(TxficaMediRateEr, 0, 6)
                            .TxficaMediRateBo = VarToCOMP(TxficaMediRateBo, 0, 8)
                            .TxficaMediGrossMax = VarToCOMP3(TxficaMediGrossMax, 9, 2)
                            If Not TxficaPlusMediFlag Is Nothing Then
                                .TxficaPlusMediFlag = VBStrToHPStr(TxficaPlusMediFlag.PadRight(2), 2)
                            Else
                                .TxficaPlusMediFlag = VBStrToHPStr(Space(2), 2)
                            End If
                            .TxficaPlusMediBase = VarToCOMP3(TxficaPlusMediBase, 9, 2)
                            .TxficaPlusMediRateEe = VarToCOMP(TxficaPlusMediRateEe, 0, 6)
                            .TxficaPlusMediRateEr = VarToCOMP(TxficaPlusMediRateEr, 0, 6)
                            .TxficaPlusMediRateBo = VarToCOMP(TxficaPlusMediRateBo, 0, 8)

                            ' Serializes the whole HPStruct as one contiguous record through the
                            ' internal AsString below.
                            AsStringValue = sHPInt.AsString()

                        End With

                    Catch ex As Exception

                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    End Try

            End Select

            ' Reached only after a successful branch, since both catch blocks rethrow.
            Return AsStringValue

        End Function

        ''' <summary>
        ''' Returns a new TXFICA built from the text and leaves this instance's public fields
        ''' untouched, so callers must use the return value. As a side effect, sQDBIInt or sHPInt is
        ''' replaced with the parsed buffer.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXFICA

            Dim hpStruc As New TXFICA(Nothing)

            Try

                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"

                        ' Parses the whole record into the QDBI buffer first; each field
                        ' conversion below then reads one slot of it.
                        sQDBIInt = sQDBIInt.FromString(str)

                        With hpStruc

                            ' Each slot is a Char array, so New String turns it into text before
                            ' the conversion helper reads it.
                            .TxficaEffDate = HPUnsignedNumToVBDate(New String(sQDBIInt.TxficaEffDate))
                            .TxficaAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.TxficaAuditDate))
                            .TxficaAuditId = HPStrToVBStr(New String(sQDBIInt.TxficaAuditId))
                            .TxficaComment = HPStrToVBStr(New String(sQDBIInt.TxficaComment))
                            ' The counts 6 and 8 mirror the second numeric argument AsString
                            ' passes for the same fields, which keeps a round trip consistent.
                            .TxficaOasdiRateEe = HPUnsignedNumToVar(New String(sQDBIInt.TxficaOasdiRateEe), 6)
                            .TxficaOasdiRateEr = HPUnsignedNumToVar(New String(sQDBIInt.TxficaOasdiRateEr), 6)
                            .TxficaOasdiRateBo = HPUnsignedNumToVar(New String(sQDBIInt.TxficaOasdiRateBo), 8)
                            ' In the QDBI branch the signed money fields get only the scale 2,
                            ' whereas the COMP3 branch below passes both 9 and 2.
                            .TxficaOasdiGrossMax = QDBISignedNumToVar(New String(sQDBIInt.TxficaOasdiGrossMax), 2)
                            .TxficaMediRateEe = HPUnsignedNumToVar(New String(sQDBIInt.TxficaMediRateEe), 6)
                            .TxficaMediRateEr = HPUnsignedNumToVar(New String(sQDBIInt.TxficaMediRateEr), 6)
                            .TxficaMediRateBo = HPUnsignedNumToVar(New String(sQDBIInt.TxficaMediRateBo), 8)
                            .TxficaMediGrossMax = QDBISignedNumToVar(New String(sQDBIInt.TxficaMediGrossMax), 2)
                            .TxficaPlusMediFlag = HPStrToVBStr(New String(sQDBIInt.TxficaPlusMediFlag))
                            .TxficaPlusMediBase = QDBISignedNumToVar(New String(sQDBIInt.TxficaPlusMediBase), 2)
                            .TxficaPlusMediRateEe = HPUnsignedNumToVar(New String(sQDBIInt.TxficaPlusMediRateEe), 6)
                            .TxficaPlusMediRateEr = HPUnsignedNumToVar(New String(sQDBIInt.TxficaPlusMediRateEr), 6)
                            .TxficaPlusMediRateBo = HPUnsignedNumToVar(New String(sQDBIInt.TxficaPlusMediRateBo), 8)

                        End With

                    Case Else

                        ' Marshals the text into HPStruct through the internal FromString. The
                        ' text is expected in the layout produced by the non-QDBI branch of
                        ' AsString.
                        sHPInt = sHPInt.FromString(str)

                        With hpStruc

                            ' Dates come back through COMPToVBDate, the reverse of VBDateToCOMP in
                            ' AsString.
                            .TxficaEffDate = COMPToVBDate(New String(sHPInt.TxficaEffDate))
                            .TxficaAuditDate = COMPToVBDate(New String(sHPInt.TxficaAuditDate))
                            .TxficaAuditId = HPStrToVBStr(New String(sHPInt.TxficaAuditId))
                            .TxficaComment = HPStrToVBStr(New String(sHPInt.TxficaComment))
                            .TxficaOasdiRateEe = COMPToVar(New String(sHPInt.TxficaOasdiRateEe), 6)
                            .TxficaOasdiRateEr = COMPToVar(New String(sHPInt.TxficaOasdiRateEr), 6)
                            .TxficaOasdiRateBo = COMPToVar(New String(sHPInt.TxficaOasdiRateBo), 8)
                            .TxficaOasdiGrossMax = COMP3ToVar(New String(sHPInt.TxficaOasdiGrossMax), 9, 2)
                            .TxficaMediRateEe = COMPToVar(New String(sHPInt.TxficaMediRateEe), 6)
                            .TxficaMediRateEr = COMPToVar(New String(sHPInt.TxficaMediRateEr), 6)
                            .TxficaMediRateBo = COMPToVar(New String(sHPInt.TxficaMediRateBo), 8)
                            .TxficaMediGrossMax = COMP3ToVar(New String(sHPInt.TxficaMediGrossMax), 9, 2)
                            .TxficaPlusMediFlag = HPStrToVBStr(New String(sHPInt.TxficaPlusMediFlag))
                            .TxficaPlusMediBase = COMP3ToVar(New String(sHPInt.TxficaPlusMediBase), 9, 2)
                            .TxficaPlusMediRateEe = COMPToVar(New String(sHPInt.TxficaPlusMediRateEe), 6)
                            .TxficaPlusMediRateEr = COMPToVar(New String(sHPInt.TxficaPlusMediRateEr), 6)
                            .TxficaPlusMediRateBo = COMPToVar(New String(sHPInt.TxficaPlusMediRateBo), 8)

                        End With

                End Select

            Catch ex As Exception

                ' The error is wrapped the same way as in AsString, so the caller receives an
                ' ApplicationException rather than the original exception type.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

            End Try

            Return hpStruc

        End Function

        ''' <summary>
        ''' Fulfils the interface by serializing this instance. The obj argument does not enter into
        ''' the result.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever,
                                       ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString

            Return AsString(DataFormatString)

        End Function

        Public Function StringToObject(ByVal str As String,
                                       ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject

            ' The returned structure is boxed into the interface type, so callers work with a copy
            ' held in the box.
            Return CType(FromString(str, DataFormatString), LorroZo.TELTANORNetBase.IMasterfileRetriever)

        End Function


#End Region

#Region "Internal structure - do not modify!"

        ''' <summary>
        ''' Lays out the non-QDBI record as fixed-size character arrays in declaration order. With
        ''' the default ANSI marshalling each Char is one byte, so the record is
        ''' 4+4+4+30+4+4+4+6+4+4+4+6+2+6+4+4+4 = 98 bytes. Field order and sizes define the record
        ''' format.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxficaEffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxficaAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxficaAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxficaComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxficaOasdiRateEe() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxficaOasdiRateEr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxficaOasdiRateBo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxficaOasdiGrossMax() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxficaMediRateEe() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxficaMediRateEr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxficaMediRateBo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxficaMediGrossMax() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxficaPlusMediFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxficaPlusMediBase() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxficaPlusMediRateEe() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxficaPlusMediRateEr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxficaPlusMediRateBo() As Char

            ''' <summary>
            ''' Copies the structure into unmanaged memory, reads it back as bytes and maps those
            ''' bytes to a string, giving one character per byte.
            ''' </summary>
            Friend Function AsString() As String

                Dim AsStringValue As String

                Try

                    ' Marshal.SizeOf measures the marshalled size from the SizeConst values, so
                    ' the byte array and the allocation both cover exactly one record.
                    Dim hpStrucLen As Integer = Marshal.SizeOf(Me)
                    Dim hpStrucAsByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pStruc As IntPtr = Marshal.AllocHGlobal(hpStrucLen)

                    Try
                        ' StructureToPtr writes each ByValArray field into its fixed slot. Copy
                        ' then reads the complete block, padding included, into the managed array.
                        Marshal.StructureToPtr(Me, pStruc, True)
                        Marshal.Copy(pStruc, hpStrucAsByteArray, 0, hpStrucLen)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when the
                        ' marshalling or the copy throws.
                        Marshal.FreeHGlobal(pStruc)
                    End Try

                    ' Each byte becomes one character, so a 98-byte record yields a 98-character
                    ' string.
                    AsStringValue = ByteArrayToString(hpStrucAsByteArray)

                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

                Return AsStringValue

            End Function

            ''' <summary>
            ''' Reverses AsString: the text is written to unmanaged memory as ANSI, one byte per
            ''' character, and PtrToStructure rebuilds the character arrays from consecutive slices
            ''' of it.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Dim hpStruc As HPStruct

                Try

                    Dim hpStrucLen As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies str as ANSI text, and PtrToStructure then reads
                    ' one full record from that buffer, so a shorter str is first padded with
                    ' spaces to the record length.
                    Dim pStruc As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(hpStrucLen)))
                    ' Me.GetType supplies the HPStruct layout, so the slices follow the SizeConst
                    ' values in order. For example, the comment is taken from bytes 12 through 41.
                    hpStruc = CType(Marshal.PtrToStructure(pStruc, Me.GetType), HPStruct)

                    ' The ANSI copy is only needed while PtrToStructure reads it, so it is
                    ' released immediately afterwards.
                    Marshal.FreeHGlobal(pStruc)

                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

                Return hpStruc

            End Function

            ''' <summary>
            ''' Turns the marshalled bytes into a string, with the length equal to the byte count.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Dim StrArrayValue As String

                Try

                    ' The record length is read from sHPInt only to size the blank result returned
                    ' for a Nothing array.
                    Dim hpStrucLen As Integer = Marshal.SizeOf(sHPInt)

                    ' For a Nothing array, the result is a string of spaces of record length, for
                    ' example 98 spaces, instead of an empty string.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), hpStrucLen)

                    Dim tempStr As String = ""
                    Dim b As Byte

                    ' Chr maps each byte value to one character, so no multi-byte decoding takes
                    ' place and the string length equals the array length.
                    For Each b In byteArray
                        tempStr = tempStr & Chr(b).ToString
                    Next b

                    StrArrayValue = tempStr

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

                Return StrArrayValue

            End Function

            ''' <summary>
            ''' Encodes text as UTF-16 through UnicodeEncoding, giving two bytes per character; "AB"
            ''' becomes 4 bytes. This is not the inverse of ByteArrayToString, which reads one byte
            ''' per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try

                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)

                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXFICA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

        End Structure

#End Region

    End Structure

End Class
