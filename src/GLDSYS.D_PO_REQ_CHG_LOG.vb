' Converts a change-log record between its .NET fields and a fixed-width text image in one of two
' layouts, chosen by a format name: "QDBI", or any other value, which selects the HP layout.
' AsString pads each field and converts it with QSSHPNET helpers into a layout record, then
' marshals that record into a string. FromString works the other way: it marshals the string into
' the layout record and converts each slot back into a fresh record. Both directions overwrite the
' working records sQDBIInt and sHPInt before reading them. ObjectToString and StringToObject
' expose the pair through IMasterfileRetriever.
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure D_PO_REQ_CHG_LOG
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Trim and UCase make the format match ignore case and surrounding spaces, so " qdbi "
        ''' picks the QDBI layout and every other value falls to the HP layout. A field that is
        ''' Nothing is replaced by spaces of its slot's width, so every slot receives a value.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' Each field is padded to its QDBI width before conversion. PadRight only
                        ' lengthens, so a longer value reaches the helper at full length and the
                        ' width argument decides what is stored.
                        With sQDBIInt
                            If PochDiNo IsNot Nothing Then
                                ' The division number gets a 3-character slot here but only 2 in
                                ' the HP layout; for example "7" becomes "7  " and is then
                                ' inflated with the "0" fill character.
                                .PochDiNo = CType(QSSHPNET.InflateString(PochDiNo.PadRight(3), 3, "0", False), Char())
                            Else
                                .PochDiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            End If
                            If PochYrNo IsNot Nothing Then
                                ' The year is built by VBStrToQDBIYear with the "XXXX" pattern
                                ' into 4 characters, whereas the HP layout stores a plain
                                ' 2-character string; FromString reads it back with the "XX"
                                ' pattern.
                                .PochYrNo = CType(QSSHPNET.VBStrToQDBIYear(PochYrNo.PadRight(4), "XXXX"), Char())
                            Else
                                .PochYrNo = CType(QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                            End If
                            If PochPoNo IsNot Nothing Then
                                .PochPoNo = CType(QSSHPNET.VBStrToHPStr(PochPoNo.PadRight(6), 6), Char())
                            Else
                                .PochPoNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If
                            If PochSeqNo IsNot Nothing Then
                                .PochSeqNo = CType(QSSHPNET.VBStrToHPStr(PochSeqNo.PadRight(2), 2), Char())
                            Else
                                .PochSeqNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If PochChgType IsNot Nothing Then
                                .PochChgType = CType(QSSHPNET.VBStrToHPStr(PochChgType.PadRight(6), 6), Char())
                            Else
                                .PochChgType = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If
                            If PochItemNo IsNot Nothing Then
                                .PochItemNo = CType(QSSHPNET.VBStrToHPStr(PochItemNo.PadRight(4), 4), Char())
                            Else
                                .PochItemNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If PochLineNo IsNot Nothing Then
                                .PochLineNo = CType(QSSHPNET.VBStrToHPStr(PochLineNo.PadRight(4), 4), Char())
                            Else
                                .PochLineNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If PochFromVal IsNot Nothing Then
                                ' From and to values take 60 characters in QDBI against 40 in HP,
                                ' so a 50-character value fits this slot but exceeds the HP one.
                                .PochFromVal = CType(QSSHPNET.VBStrToHPStr(PochFromVal.PadRight(60), 60), Char())
                            Else
                                .PochFromVal = CType(QSSHPNET.VBStrToHPStr(Space(60), 60), Char())
                            End If
                            If PochToVal IsNot Nothing Then
                                .PochToVal = CType(QSSHPNET.VBStrToHPStr(PochToVal.PadRight(60), 60), Char())
                            Else
                                .PochToVal = CType(QSSHPNET.VBStrToHPStr(Space(60), 60), Char())
                            End If
                            If PochChgUser IsNot Nothing Then
                                .PochChgUser = CType(QSSHPNET.VBStrToHPStr(PochChgUser.PadRight(8), 8), Char())
                            Else
                                .PochChgUser = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' Date and time have no Nothing check and go straight to the
                            ' unsigned-numeric helpers, the time with 8 digits and 0 decimals.
                            .PochAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(PochAuditDate), Char())
                            .PochAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(PochAuditTime, 8, 0), Char())
                            If PochAuditId IsNot Nothing Then
                                ' The audit id is 8 characters wide here but 4 in the HP layout.
                                .PochAuditId = CType(QSSHPNET.VBStrToHPStr(PochAuditId.PadRight(8), 8), Char())
                            Else
                                .PochAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                        End With

                        ' The filled layout record is marshalled to its fixed-width string; the
                        ' working record keeps these values until the next call overwrites them.
                        AsString = sQDBIInt.AsString()

                    Catch ex As Exception
                        ' Errors are shown in a modal message box, which blocks until it is
                        ' dismissed. They are then rethrown as ApplicationException, carrying the
                        ' message and stack trace only as text, with no InnerException attached.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  " _
                                & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  " _
                                        & "Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  " _
                                        & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                Case Else
                    Try
                        ' The HP layout uses the same padding rule as the QDBI branch, but with
                        ' its own widths, which must match the SizeConst values in HPStruct.
                        With sHPInt
                            If PochDiNo IsNot Nothing Then
                                ' Unlike the QDBI branch, the division number here is a plain
                                ' 2-character string with no inflate step; "7" becomes "7 ".
                                .PochDiNo = CType(QSSHPNET.VBStrToHPStr(PochDiNo.PadRight(2), 2), Char())
                            Else
                                .PochDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If PochYrNo IsNot Nothing Then
                                .PochYrNo = CType(QSSHPNET.VBStrToHPStr(PochYrNo.PadRight(2), 2), Char())
                            Else
                                .PochYrNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If PochPoNo IsNot Nothing Then
                                .PochPoNo = CType(QSSHPNET.VBStrToHPStr(PochPoNo.PadRight(6), 6), Char())
                            Else
                                .PochPoNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If
                            If PochSeqNo IsNot Nothing Then
                                .PochSeqNo = CType(QSSHPNET.VBStrToHPStr(PochSeqNo.PadRight(2), 2), Char())
                            Else
                                .PochSeqNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If PochChgType IsNot Nothing Then
                                .PochChgType = CType(QSSHPNET.VBStrToHPStr(PochChgType.PadRight(6), 6), Char())
                            Else
                                .PochChgType = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If
                            If PochItemNo IsNot Nothing Then
                                .PochItemNo = CType(QSSHPNET.VBStrToHPStr(PochItemNo.PadRight(4), 4), Char())
                            Else
                                .PochItemNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If PochLineNo IsNot Nothing Then
                                .PochLineNo = CType(QSSHPNET.VBStrToHPStr(PochLineNo.PadRight(4), 4), Char())
                            Else
                                .PochLineNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If PochFromVal IsNot Nothing Then
                                .PochFromVal = CType(QSSHPNET.VBStrToHPStr(PochFromVal.PadRight(40), 40), Char())
                            Else
                                .PochFromVal = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                            End If
                            If PochToVal IsNot Nothing Then
                                .PochToVal = CType(QSSHPNET.VBStrToHPStr(PochToVal.PadRight(40), 40), Char())
                            Else
                                .PochToVal = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                            End If
                            If PochChgUser IsNot Nothing Then
                                .PochChgUser = CType(QSSHPNET.VBStrToHPStr(PochChgUser.PadRight(8), 8), Char())
                            Else
                                .PochChgUser = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' COMP helpers replace the unsigned-numeric ones, and each of date and
                            ' time fills a 4-character slot of HPStruct.
                            .PochAuditDate = CType(QSSHPNET.VBDateToCOMP(PochAuditDate), Char())
                            .PochAuditTime = CType(QSSHPNET.VarToCOMP(PochAuditTime, 8, 0), Char())
                            If PochAuditId IsNot Nothing Then
                                .PochAuditId = CType(QSSHPNET.VBStrToHPStr(PochAuditId.PadRight(4), 4), Char())
                            Else
                                .PochAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                        End With

                        ' The result's length is the marshalled size of HPStruct, one character
                        ' per byte.
                        AsString = sHPInt.AsString()

                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  " _
                                & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  " _
                                        & "Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  " _
                                        & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

        End Function

        ''' <summary>
        ''' Builds a new record from str instead of changing the current one; the only side effect
        ''' is that the working layout record of the chosen format is replaced. The format name is
        ''' matched the same way as in AsString, so a string must be read with the format it was
        ''' written with.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PO_REQ_CHG_LOG
            Try

                ' Starts from a record made by the constructor with a Nothing argument. Each of
                ' the thirteen fields that AsString writes is then assigned in either branch, so
                ' no field value from this starting record survives.
                Dim recStruct As New D_PO_REQ_CHG_LOG(Nothing)

                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The QDBI working record is reparsed from str before any of its slots are
                        ' read.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DeflateString is the counterpart of the InflateString call in AsString;
                        ' it narrows the 3-character slot to width 2 with the "0" fill.
                        recStruct.PochDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.PochDiNo), 2, "0", True)
                        recStruct.PochYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.PochYrNo), "XX")
                        recStruct.PochPoNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PochPoNo))
                        recStruct.PochSeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PochSeqNo))
                        recStruct.PochChgType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PochChgType))
                        recStruct.PochItemNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PochItemNo))
                        recStruct.PochLineNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PochLineNo))
                        recStruct.PochFromVal = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PochFromVal))
                        recStruct.PochToVal = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PochToVal))
                        recStruct.PochChgUser = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PochChgUser))
                        recStruct.PochAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PochAuditDate))
                        ' The time is converted with 0 decimals and narrowed with CInt, which
                        ' rounds and throws OverflowException outside the Integer range; the catch
                        ' below turns that into an ApplicationException.
                        recStruct.PochAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PochAuditTime), 0))
                        recStruct.PochAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PochAuditId))
                    Case Else
                        ' The HP working record is reparsed from str, then each slot is turned
                        ' back into a string, date or integer.
                        sHPInt = sHPInt.FromString(str)
                        recStruct.PochDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PochDiNo))
                        recStruct.PochYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PochYrNo))
                        recStruct.PochPoNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PochPoNo))
                        recStruct.PochSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PochSeqNo))
                        recStruct.PochChgType = QSSHPNET.HPStrToVBStr(New String(sHPInt.PochChgType))
                        recStruct.PochItemNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PochItemNo))
                        recStruct.PochLineNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PochLineNo))
                        recStruct.PochFromVal = QSSHPNET.HPStrToVBStr(New String(sHPInt.PochFromVal))
                        recStruct.PochToVal = QSSHPNET.HPStrToVBStr(New String(sHPInt.PochToVal))
                        recStruct.PochChgUser = QSSHPNET.HPStrToVBStr(New String(sHPInt.PochChgUser))
                        ' COMPToVBDate and COMPToVar read the 4-character COMP slots written by
                        ' VBDateToCOMP and VarToCOMP.
                        recStruct.PochAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PochAuditDate))
                        recStruct.PochAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.PochAuditTime), 0))
                        recStruct.PochAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.PochAuditId))
                End Select

                ' The returned record is a separate value; the fields of the instance this method
                ' runs on are left as they were.
                FromString = recStruct

            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  " _
                        & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  " _
                                & "Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  " _
                                & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' The obj argument is ignored, so the record serialized is always the one the method is
        ''' called on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The new record is returned boxed as IMasterfileRetriever, so the caller holds a copy of
        ''' the structure rather than a view of this instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fixed-width HP layout with the slots in declaration order, each sized by its SizeConst;
        ''' the sizes add up to 126 characters. Changing a SizeConst or the field order changes the
        ''' string format that AsString writes and FromString reads.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=2)> 
            Friend PochDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=2)> 
            Friend PochYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=6)> 
            Friend PochPoNo() As Char
            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=2)> 
            Friend PochSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=6)> 
            Friend PochChgType() As Char
            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=4)> 
            Friend PochItemNo() As Char
            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=4)> 
            Friend PochLineNo() As Char
            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=40)> 
            Friend PochFromVal() As Char
            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=40)> 
            Friend PochToVal() As Char
            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=8)> 
            Friend PochChgUser() As Char
            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=4)> 
            Friend PochAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=4)> 
            Friend PochAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray,SizeConst:=4)> 
            Friend PochAuditId() As Char

            ''' <summary>
            ''' Marshals this record into unmanaged memory and copies the raw bytes back into a
            ''' string, one character per byte.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim iLen As Integer
                    Dim byteArray As Byte()
                    Dim pStruct As IntPtr

                    iLen = Marshal.SizeOf(Me)

                    ' The byte array is sized to exactly the marshalled size, which keeps it the
                    ' same length as the unmanaged block copied into it.
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)

                    ' The block holds one marshalled copy. It is freed in Finally, so it is
                    ' released even when StructureToPtr or Copy throws.
                    pStruct = Marshal.AllocHGlobal(iLen)
                    Try
                        ' StructureToPtr writes each Char array into its fixed-size slot of the
                        ' block, using the layout given by the MarshalAs attributes.
                        Marshal.StructureToPtr(Me, pStruct, True)
                        Marshal.Copy(pStruct, byteArray, 0, iLen)
                    Finally
                        Marshal.FreeHGlobal(pStruct)
                    End Try

                    ' ByteArrayToString rebuilds the string byte by byte, so the string holds the
                    ' same bytes the structure had in memory.
                    AsString = ByteArrayToString(byteArray)

                Catch ex As Exception
                    ' When this runs under the public AsString, a failure shows two message boxes,
                    ' because the outer catch wraps this exception's text again.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  " _
                            & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  " _
                                    & "Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  " _
                                    & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Parses a layout record from str, which should hold at least the marshalled size in
            ''' characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    ' Padding to the marshalled size makes the ANSI buffer at least as long as the
                    ' structure, so PtrToStructure never reads beyond it; a string 10 characters
                    ' short gets 10 trailing spaces. Characters past that size are ignored.
                    Dim pStruct As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    ' PtrToStructure copies the buffer into a new HPStruct, filling each Char
                    ' array with its SizeConst characters.
                    Dim recStruct As HPStruct = CType(Marshal.PtrToStructure(pStruct, Me.GetType), HPStruct)
                    ' The buffer can be freed at this point because the new record holds its own
                    ' arrays and does not point into it.
                    Marshal.FreeHGlobal(pStruct)

                    FromString = recStruct

                Catch ex As Exception
                    ' As with the internal AsString, a failure here surfaces a second time through
                    ' the catch in the public FromString.
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  " _
                            & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  " _
                                    & "Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  " _
                                    & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into one character with Chr, which maps bytes above 127 through the
            ''' system ANSI code page, so the string is as long as the array.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    ' sHPInt is reached from a Shared method, so it belongs to no single instance;
                    ' only its marshalled size is used here, and only when the array is Nothing.
                    Dim iLen As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        ' A Nothing array yields a string of spaces as long as the marshalled
                        ' record, so callers still get a full-width result.
                        Return New String(CType(Space(1), Char), iLen)
                    Else
                        Dim arrByte As Byte
                        Dim sValue As New StringBuilder

                        ' StringBuilder collects the characters so the string is built once, not
                        ' once per byte.
                        For Each arrByte In byteArray
                            sValue.Append(Chr(arrByte))
                        Next

                        Return sValue.ToString
                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  " _
                            & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  " _
                                    & "Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  " _
                                    & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Encodes str as UTF-16 little-endian, two bytes per character. The result is
            ''' therefore twice as long as the string and does not match the one-byte-per-character
            ''' strings that the other methods produce.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Dim encoding As New UnicodeEncoding
                    ' GetBytes throws ArgumentNullException for Nothing, which the catch below
                    ' rethrows as an ApplicationException.
                    StringToByteArray = encoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  " _
                            & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  " _
                                    & "Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  " _
                                    & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


        End Structure

    End Structure

End Class
