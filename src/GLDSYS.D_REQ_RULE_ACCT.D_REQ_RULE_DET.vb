' Converts a required-rule detail record between its public fields and fixed-width text records in
' two layouts. A trimmed, case-insensitive format name of "QDBI" selects that layout, and any
' other name selects the HP layout. AsString copies each field into a shared layout structure,
' using spaces when a field is Nothing, then marshals that structure to bytes and then to one
' character per byte. FromString reverses this: it marshals the text back into the shared
' structure and decodes each field into a new record. GetSize reports the marshalled length of
' either layout. The two layout instances are Shared, so every record's conversion writes through
' the same scratch structures.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure D_REQ_RULE_ACCT

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Turns marshalled bytes into text, one character per byte through Chr, so the string
            ''' is as long as the array. A Nothing array instead yields a run of spaces as long as
            ''' the QDBI record measured from sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim str As String

                Try

                    Dim returnSize As Integer

                    returnSize = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), returnSize)

                    Dim sb As New System.Text.StringBuilder

                    For Each byt As Byte In byteArray
                        sb.Append(Chr(byt))
                    Next

                    str = sb.ToString

                Catch ex As Exception
                    ' This failure pattern is used throughout: the error is shown in a message
                    ' box, then rethrown as an ApplicationException whose text carries the
                    ' original message and stack trace.
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return str

            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding at two bytes per character, so "AB" gives four bytes.
            ''' This differs from the one-byte-per-character text that ByteArrayToString produces.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim enc = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_RULE_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure

    Partial Public Structure D_REQ_RULE_DET
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are created only by the String constructor; a structure made with the
        ''' default New leaves both Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Text fields are written in fixed widths: 12 for RqrdRule, 2 for RqrdSeq and
        ''' RqrdOperator, 6 for RqrdVariable and 30 for each value bound. RqrdDiRule and RqrdAuditId
        ''' are 3 and 8 wide in QDBI but 2 and 4 in the HP layout.
        ''' </summary>
        Public RqrdDiRule As String
        Public RqrdRule As String
        Public RqrdSeq As String
        Public RqrdVariable As String
        Public RqrdOperator As String
        Public RqrdLoValue As String
        Public RqrdHiValue As String
        Public RqrdAuditDate As Date
        Public RqrdAuditTime As Integer
        Public RqrdAuditId As String

        ''' <summary>
        ''' These are shared scratch layouts. AsString overwrites every field before marshalling and
        ''' FromString replaces the whole structure, so between calls their contents belong to
        ''' whichever record converted last.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' The argument is ignored. FromString calls this with Nothing so that a decoded record
        ''' starts with Tag and ExtraData created.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshalled record length for the layout; "QDBI" in any case and with
        ''' surrounding spaces selects the database size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim size As Integer

            ' The format is trimmed and upper-cased as in AsString and FromString, so a value
            ' such as "qdbi " picks the QDBI size here as it picks QDBI there.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    size = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any other format name, including an empty one or Nothing, reports the HP
                    ' layout size; its ten field widths add to 96.
                    size = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            Return size

        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim str As String

            ' This is the same trimmed, upper-cased test as in GetSize and FromString, so one
            ' format string selects the same layout across all three.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' Each Nothing field becomes its width of spaces rather than being
                            ' skipped, so every field of the shared structure is rewritten and no
                            ' value from a previous record remains. PadRight only lengthens: a
                            ' value longer than its width is passed whole, with the width given
                            ' separately to the conversion call.
                            If RqrdDiRule IsNot Nothing Then
                                ' In QDBI this field is three characters wide and goes through
                                ' InflateString with "0" rather than VBStrToHPStr. FromString
                                ' reverses it with DeflateString to width 2, which is the HP
                                ' width.
                                .RqrdDiRule = CType(InflateString(RqrdDiRule.PadRight(3), 3, "0", False), Char())
                            Else
                                .RqrdDiRule = CType(InflateString(Space(3), 3, "0", False), Char())
                            End If
                            If RqrdRule IsNot Nothing Then
                                .RqrdRule = CType(VBStrToHPStr(RqrdRule.PadRight(12), 12), Char())
                            Else
                                .RqrdRule = CType(VBStrToHPStr(Space(12), 12), Char())
                            End If
                            If RqrdSeq IsNot Nothing Then
                                .RqrdSeq = CType(VBStrToHPStr(RqrdSeq.PadRight(2), 2), Char())
                            Else
                                .RqrdSeq = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If RqrdVariable IsNot Nothing Then
                                .RqrdVariable = CType(VBStrToHPStr(RqrdVariable.PadRight(6), 6), Char())
                            Else
                                .RqrdVariable = CType(VBStrToHPStr(Space(6), 6), Char())
                            End If
                            If RqrdOperator IsNot Nothing Then
                                .RqrdOperator = CType(VBStrToHPStr(RqrdOperator.PadRight(2), 2), Char())
                            Else
                                .RqrdOperator = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If RqrdLoValue IsNot Nothing Then
                                .RqrdLoValue = CType(VBStrToHPStr(RqrdLoValue.PadRight(30), 30), Char())
                            Else
                                .RqrdLoValue = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If RqrdHiValue IsNot Nothing Then
                                .RqrdHiValue = CType(VBStrToHPStr(RqrdHiValue.PadRight(30), 30), Char())
                            Else
                                .RqrdHiValue = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' RqrdAuditDate and RqrdAuditTime are value types, so they need no
                            ' Nothing check; the default Date and 0 are encoded like any other
                            ' value. QDBI uses the HPUnsignedNum conversions, which FromString
                            ' undoes with the matching HPUnsignedNum readers.
                            .RqrdAuditDate = CType(VBDateToHPUnsignedNum(RqrdAuditDate), Char())
                            .RqrdAuditTime = CType(VarToHPUnsignedNum(RqrdAuditTime, 8, 0), Char())
                            If RqrdAuditId IsNot Nothing Then
                                ' The audit id is 8 wide here against 4 in the HP branch.
                                .RqrdAuditId = CType(VBStrToHPStr(RqrdAuditId.PadRight(8), 8), Char())
                            Else
                                .RqrdAuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                            End If
                        End With
                        ' Marshalling happens only after all ten fields are set;
                        ' QDBIStruct.AsString then turns the filled structure into the record
                        ' text.
                        str = sQDBIInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        With sHPInt
                            If RqrdDiRule IsNot Nothing Then
                                .RqrdDiRule = CType(VBStrToHPStr(RqrdDiRule.PadRight(2), 2), Char())
                            Else
                                .RqrdDiRule = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If RqrdRule IsNot Nothing Then
                                .RqrdRule = CType(VBStrToHPStr(RqrdRule.PadRight(12), 12), Char())
                            Else
                                .RqrdRule = CType(VBStrToHPStr(Space(12), 12), Char())
                            End If
                            If RqrdSeq IsNot Nothing Then
                                .RqrdSeq = CType(VBStrToHPStr(RqrdSeq.PadRight(2), 2), Char())
                            Else
                                .RqrdSeq = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If RqrdVariable IsNot Nothing Then
                                .RqrdVariable = CType(VBStrToHPStr(RqrdVariable.PadRight(6), 6), Char())
                            Else
                                .RqrdVariable = CType(VBStrToHPStr(Space(6), 6), Char())
                            End If
                            If RqrdOperator IsNot Nothing Then
                                .RqrdOperator = CType(VBStrToHPStr(RqrdOperator.PadRight(2), 2), Char())
                            Else
                                .RqrdOperator = CType(VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If RqrdLoValue IsNot Nothing Then
                                .RqrdLoValue = CType(VBStrToHPStr(RqrdLoValue.PadRight(30), 30), Char())
                            Else
                                .RqrdLoValue = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If RqrdHiValue IsNot Nothing Then
                                .RqrdHiValue = CType(VBStrToHPStr(RqrdHiValue.PadRight(30), 30), Char())
                            Else
                                .RqrdHiValue = CType(VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' The HP layout stores the audit date and time through the COMP
                            ' conversions, which COMPToVBDate and COMPToVar read back. Each takes
                            ' 4 characters in HPStruct.
                            .RqrdAuditDate = CType(VBDateToCOMP(RqrdAuditDate), Char())
                            .RqrdAuditTime = CType(VarToCOMP(RqrdAuditTime, 8, 0), Char())
                            If RqrdAuditId IsNot Nothing Then
                                .RqrdAuditId = CType(VBStrToHPStr(RqrdAuditId.PadRight(4), 4), Char())
                            Else
                                .RqrdAuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                            End If
                        End With
                        str = sHPInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

            Return str

        End Function

        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_REQ_RULE_DET
            Dim result As D_REQ_RULE_DET

            Try
                ' A new record receives the decoded fields, so the instance this is called on is
                ' neither read nor changed. IsDirty on the new record keeps its default False.
                Dim rec As New D_REQ_RULE_DET(Nothing)

                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Parsing replaces the shared sQDBIInt, and each field is then read from
                        ' it. If a decoder throws, the shared structure still holds this text.
                        sQDBIInt = sQDBIInt.FromString(str)
                        rec.RqrdDiRule = DeflateString(New String(sQDBIInt.RqrdDiRule), 2, "0", True)
                        rec.RqrdRule = HPStrToVBStr(New String(sQDBIInt.RqrdRule))
                        rec.RqrdSeq = HPStrToVBStr(New String(sQDBIInt.RqrdSeq))
                        rec.RqrdVariable = HPStrToVBStr(New String(sQDBIInt.RqrdVariable))
                        rec.RqrdOperator = HPStrToVBStr(New String(sQDBIInt.RqrdOperator))
                        rec.RqrdLoValue = HPStrToVBStr(New String(sQDBIInt.RqrdLoValue))
                        rec.RqrdHiValue = HPStrToVBStr(New String(sQDBIInt.RqrdHiValue))
                        rec.RqrdAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.RqrdAuditDate))
                        ' The time is decoded with 0 as the second argument and narrowed with
                        ' CInt, which throws OverflowException for values outside Integer range;
                        ' the Catch below handles it.
                        rec.RqrdAuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.RqrdAuditTime), 0))
                        rec.RqrdAuditId = HPStrToVBStr(New String(sQDBIInt.RqrdAuditId))
                    Case Else
                        ' The HP branch follows the same order: replace the shared sHPInt, then
                        ' decode each field from it.
                        sHPInt = sHPInt.FromString(str)
                        rec.RqrdDiRule = HPStrToVBStr(New String(sHPInt.RqrdDiRule))
                        rec.RqrdRule = HPStrToVBStr(New String(sHPInt.RqrdRule))
                        rec.RqrdSeq = HPStrToVBStr(New String(sHPInt.RqrdSeq))
                        rec.RqrdVariable = HPStrToVBStr(New String(sHPInt.RqrdVariable))
                        rec.RqrdOperator = HPStrToVBStr(New String(sHPInt.RqrdOperator))
                        rec.RqrdLoValue = HPStrToVBStr(New String(sHPInt.RqrdLoValue))
                        rec.RqrdHiValue = HPStrToVBStr(New String(sHPInt.RqrdHiValue))
                        rec.RqrdAuditDate = COMPToVBDate(New String(sHPInt.RqrdAuditDate))
                        rec.RqrdAuditTime = CInt(COMPToVar(New String(sHPInt.RqrdAuditTime), 0))
                        rec.RqrdAuditId = HPStrToVBStr(New String(sHPInt.RqrdAuditId))
                End Select

                result = rec

            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

            Return result

        End Function

        ''' <summary>
        ''' This is the interface entry point; layout choice, padding and width rules are those of
        ''' AsString on this instance.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The returned record is a structure, so it is boxed into the interface type and callers
        ''' get a copy, not this instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' HP record layout: ten fixed-length character fields marshalled in declaration order, so
        ''' a character's position in the text decides its field. At one byte per character the
        ''' positions are 1-2 RqrdDiRule, 3-14 RqrdRule, 15-16 RqrdSeq, 17-22 RqrdVariable, 23-24
        ''' RqrdOperator, 25-54 RqrdLoValue, 55-84 RqrdHiValue, 85-88 RqrdAuditDate, 89-92
        ''' RqrdAuditTime and 93-96 RqrdAuditId.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RqrdDiRule() As Char       'LTRL
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Friend RqrdRule() As Char         'LTRL
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RqrdSeq() As Char          'LTRL
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend RqrdVariable() As Char     'LTRL
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RqrdOperator() As Char     'LTRL
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend RqrdLoValue() As Char      'LTRL
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend RqrdHiValue() As Char      'LTRL
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend RqrdAuditDate() As Char    'DTUN
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend RqrdAuditTime() As Char    'UNumber
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend RqrdAuditId() As Char      'LTRL

            ''' <summary>
            ''' Copies the structure into an unmanaged block of Marshal.SizeOf bytes and copies
            ''' those bytes back into a managed array of the same length. It then turns them into
            ''' text at one character per byte. The outer AsString fills every field before this
            ''' runs.
            ''' </summary>
            Friend Function AsString() As String
                Dim str As String

                Try

                    Dim returnSize As Integer
                    Dim barray() As Byte

                    returnSize = Marshal.SizeOf(Me)
                    ReDim barray(Marshal.SizeOf(Me) - 1)

                    Dim pointer As IntPtr = Marshal.AllocHGlobal(returnSize)

                    Try
                        Marshal.StructureToPtr(Me, pointer, True)
                        Marshal.Copy(pointer, barray, 0, returnSize)

                        ' The Finally frees the unmanaged block after its bytes are in the
                        ' managed array, or when StructureToPtr or Copy throws.
                    Finally
                        Marshal.FreeHGlobal(pointer)
                    End Try

                    str = ByteArrayToString(barray)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return str

            End Function

            ''' <summary>
            ''' Returns a new HPStruct rather than changing Me; the outer FromString assigns the
            ''' result to sHPInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try
                    Dim returnSize As Integer
                    Dim readData As HPStruct

                    returnSize = Marshal.SizeOf(Me)

                    ' The string is copied one byte per character, and PtrToStructure then
                    ' reads the full record size from that copy, so a shorter str is first
                    ' padded with spaces to the record length.
                    Dim pointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(returnSize)))

                    ' Only the first Marshal.SizeOf characters are read, so text past the 96th
                    ' character is ignored. A 90-character input gains six spaces, which fill
                    ' characters 91-92 of RqrdAuditTime and all of RqrdAuditId.
                    readData = CType(Marshal.PtrToStructure(pointer, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(pointer)

                    Return readData
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Works like the QDBI version, except that a Nothing array yields spaces as long as
            ''' the HP record measured from sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim str As String

                Try

                    Dim returnSize As Integer

                    returnSize = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), returnSize)

                    Dim sb As New System.Text.StringBuilder

                    For Each byt As Byte In byteArray
                        sb.Append(Chr(byt))
                    Next

                    str = sb.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return str

            End Function

            ''' <summary>
            ''' Uses the same UTF-16 encoding as the QDBI version: two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim enc = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_RULE_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure

End Class
