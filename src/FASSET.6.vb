' Converts an ASSET_UDF record of user-defined asset fields to and from a fixed-width string, in
' one of two layouts chosen by a format name. The name "QDBI" selects the sQDBIInt layout, and any
' other name selects the sHPInt layout. AsString pads each field to its width, writes it into the
' chosen layout value and returns that value's string form. FromString parses a string into the
' same layout value and copies the fields back into a new record. Only the QDBI layout carries a
' three-character RefDi and the audit date, time and id, and ObjectToString and StringToObject
' route the IMasterfileRetriever calls to these two methods.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class FASSET

    Partial Public Structure ASSET_UDF
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Serializes this record's current field values in the layout named by DataFormatString.
        ''' Errors from any field conversion are shown in a message box and then rethrown, so the
        ''' caller never gets a partial string.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim Str As String

            ' Matching is trimmed and case-insensitive, so " qdbi " selects the QDBI branch. Every
            ' other value, including an empty string, falls to Case Else.
            Select Case (Trim(UCase(DataFormatString)))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' "RefDi Is Nothing = False" evaluates left to right as (RefDi Is
                            ' Nothing) = False, so it is a not-null test. A null field is replaced
                            ' by blanks of the same width, so each slot is still written at full
                            ' width.
                            If RefDi Is Nothing = False Then
                                ' In the QDBI layout RefDi is padded to 3 characters and passed
                                ' through InflateString with "0". FromString reverses this with
                                ' DeflateString to 2 characters, so the two calls must be changed
                                ' together. PadRight only lengthens, for example "A" becomes "A
                                ' ", and never shortens a longer value.
                                .RefDi = QSSHPNET.InflateString(RefDi.PadRight(3), 3, "0", False)
                            Else
                                .RefDi = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If IdNo Is Nothing = False Then
                                ' IdNo has the same 10-character width in both layouts.
                                .IdNo = QSSHPNET.VBStrToHPStr(IdNo.PadRight(10), 10)
                            Else
                                .IdNo = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            ' Udf2 elements 0 to 4 map to slots Udf2_1 to Udf2_5, each 2
                            ' characters wide. The array must exist and hold at least five
                            ' elements. Otherwise the indexing throws, and the Catch below reports
                            ' and rethrows the error.
                            If Udf2(0) Is Nothing = False Then
                                .Udf2_1 = QSSHPNET.VBStrToHPStr(Udf2(0).PadRight(2), 2)
                            Else
                                .Udf2_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Udf2(1) Is Nothing = False Then
                                .Udf2_2 = QSSHPNET.VBStrToHPStr(Udf2(1).PadRight(2), 2)
                            Else
                                .Udf2_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Udf2(2) Is Nothing = False Then
                                .Udf2_3 = QSSHPNET.VBStrToHPStr(Udf2(2).PadRight(2), 2)
                            Else
                                .Udf2_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Udf2(3) Is Nothing = False Then
                                .Udf2_4 = QSSHPNET.VBStrToHPStr(Udf2(3).PadRight(2), 2)
                            Else
                                .Udf2_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Udf2(4) Is Nothing = False Then
                                .Udf2_5 = QSSHPNET.VBStrToHPStr(Udf2(4).PadRight(2), 2)
                            Else
                                .Udf2_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Udf6 elements 0 to 4 fill the 6-character slots Udf6_1 to Udf6_5,
                            ' with the same null-to-blanks rule.
                            If Udf6(0) Is Nothing = False Then
                                .Udf6_1 = QSSHPNET.VBStrToHPStr(Udf6(0).PadRight(6), 6)
                            Else
                                .Udf6_1 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Udf6(1) Is Nothing = False Then
                                .Udf6_2 = QSSHPNET.VBStrToHPStr(Udf6(1).PadRight(6), 6)
                            Else
                                .Udf6_2 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Udf6(2) Is Nothing = False Then
                                .Udf6_3 = QSSHPNET.VBStrToHPStr(Udf6(2).PadRight(6), 6)
                            Else
                                .Udf6_3 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Udf6(3) Is Nothing = False Then
                                .Udf6_4 = QSSHPNET.VBStrToHPStr(Udf6(3).PadRight(6), 6)
                            Else
                                .Udf6_4 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Udf6(4) Is Nothing = False Then
                                .Udf6_5 = QSSHPNET.VBStrToHPStr(Udf6(4).PadRight(6), 6)
                            Else
                                .Udf6_5 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Udf10 elements 0 to 4 fill the 10-character slots Udf10_1 to
                            ' Udf10_5. This mirrors the Udf2 and Udf6 groups with a wider pad.
                            If Udf10(0) Is Nothing = False Then
                                .Udf10_1 = QSSHPNET.VBStrToHPStr(Udf10(0).PadRight(10), 10)
                            Else
                                .Udf10_1 = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            If Udf10(1) Is Nothing = False Then
                                .Udf10_2 = QSSHPNET.VBStrToHPStr(Udf10(1).PadRight(10), 10)
                            Else
                                .Udf10_2 = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            If Udf10(2) Is Nothing = False Then
                                .Udf10_3 = QSSHPNET.VBStrToHPStr(Udf10(2).PadRight(10), 10)
                            Else
                                .Udf10_3 = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            If Udf10(3) Is Nothing = False Then
                                .Udf10_4 = QSSHPNET.VBStrToHPStr(Udf10(3).PadRight(10), 10)
                            Else
                                .Udf10_4 = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            If Udf10(4) Is Nothing = False Then
                                .Udf10_5 = QSSHPNET.VBStrToHPStr(Udf10(4).PadRight(10), 10)
                            Else
                                .Udf10_5 = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            ' Only the QDBI layout holds audit fields. The date goes through the
                            ' date conversion, and the time and id go through the unsigned-number
                            ' conversion with the same two extra arguments.
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                            .AuditId = QSSHPNET.VarToHPUnsignedNum(AuditId, 8, 0)
                            ' The string is read from the layout value just filled, so it reflects
                            ' every field assigned above.
                            Str = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The message box is shown before the exception leaves the method. The
                        ' original message and stack trace are carried only as text in the new
                        ' ApplicationException, not as its InnerException.
                        MsgBox("Error in public AsString.  Class>FASSET and structure>ASSET_UDF.  message>" &
                                ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>ASSET_UDF.  message>" &
                                ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' The non-QDBI layout takes the same fields minus the audit date, time and id.
                Case Else
                    Try
                        With sHPInt
                            If RefDi Is Nothing = False Then
                                ' Here RefDi is a plain 2-character string with no inflation. This
                                ' matches the plain HPStrToVBStr read in FromString's Case Else.
                                .RefDi = QSSHPNET.VBStrToHPStr(RefDi.PadRight(2), 2)
                            Else
                                .RefDi = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If IdNo Is Nothing = False Then
                                .IdNo = QSSHPNET.VBStrToHPStr(IdNo.PadRight(10), 10)
                            Else
                                .IdNo = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            ' As in the QDBI branch, the three Udf arrays must each hold at least
                            ' five elements. Their widths of 2, 6 and 10 are the same in both
                            ' layouts.
                            If Udf2(0) Is Nothing = False Then
                                .Udf2_1 = QSSHPNET.VBStrToHPStr(Udf2(0).PadRight(2), 2)
                            Else
                                .Udf2_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Udf2(1) Is Nothing = False Then
                                .Udf2_2 = QSSHPNET.VBStrToHPStr(Udf2(1).PadRight(2), 2)
                            Else
                                .Udf2_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Udf2(2) Is Nothing = False Then
                                .Udf2_3 = QSSHPNET.VBStrToHPStr(Udf2(2).PadRight(2), 2)
                            Else
                                .Udf2_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Udf2(3) Is Nothing = False Then
                                .Udf2_4 = QSSHPNET.VBStrToHPStr(Udf2(3).PadRight(2), 2)
                            Else
                                .Udf2_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Udf2(4) Is Nothing = False Then
                                .Udf2_5 = QSSHPNET.VBStrToHPStr(Udf2(4).PadRight(2), 2)
                            Else
                                .Udf2_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Udf6(0) Is Nothing = False Then
                                .Udf6_1 = QSSHPNET.VBStrToHPStr(Udf6(0).PadRight(6), 6)
                            Else
                                .Udf6_1 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Udf6(1) Is Nothing = False Then
                                .Udf6_2 = QSSHPNET.VBStrToHPStr(Udf6(1).PadRight(6), 6)
                            Else
                                .Udf6_2 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Udf6(2) Is Nothing = False Then
                                .Udf6_3 = QSSHPNET.VBStrToHPStr(Udf6(2).PadRight(6), 6)
                            Else
                                .Udf6_3 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Udf6(3) Is Nothing = False Then
                                .Udf6_4 = QSSHPNET.VBStrToHPStr(Udf6(3).PadRight(6), 6)
                            Else
                                .Udf6_4 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Udf6(4) Is Nothing = False Then
                                .Udf6_5 = QSSHPNET.VBStrToHPStr(Udf6(4).PadRight(6), 6)
                            Else
                                .Udf6_5 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Udf10(0) Is Nothing = False Then
                                .Udf10_1 = QSSHPNET.VBStrToHPStr(Udf10(0).PadRight(10), 10)
                            Else
                                .Udf10_1 = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            If Udf10(1) Is Nothing = False Then
                                .Udf10_2 = QSSHPNET.VBStrToHPStr(Udf10(1).PadRight(10), 10)
                            Else
                                .Udf10_2 = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            If Udf10(2) Is Nothing = False Then
                                .Udf10_3 = QSSHPNET.VBStrToHPStr(Udf10(2).PadRight(10), 10)
                            Else
                                .Udf10_3 = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            If Udf10(3) Is Nothing = False Then
                                .Udf10_4 = QSSHPNET.VBStrToHPStr(Udf10(3).PadRight(10), 10)
                            Else
                                .Udf10_4 = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            If Udf10(4) Is Nothing = False Then
                                .Udf10_5 = QSSHPNET.VBStrToHPStr(Udf10(4).PadRight(10), 10)
                            Else
                                .Udf10_5 = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            ' The result comes from sHPInt, so any audit values on this record are
                            ' not part of this layout's output.
                            Str = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>FASSET and structure>ASSET_UDF.  message>" &
                                ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>ASSET_UDF.  message>" &
                                ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            ' Str is always assigned before this point, because each branch either sets it or
            ' throws from its Catch.
            Return Str

        End Function

        ''' <summary>
        ''' Parses str in the named layout and returns a new record; this instance's own fields are
        ''' not changed. As a side effect, the parsed layout value is stored back into sQDBIInt or
        ''' sHPInt, replacing what a previous AsString or FromString left there.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As ASSET_UDF
            Dim rec As ASSET_UDF

            Try
                ' The record is created once before the Select, so both branches fill the same new
                ' instance.
                rec = New ASSET_UDF(Nothing)
                ' The format name is matched exactly as in AsString, so a string must be read back
                ' with the same format name it was written with.
                Select Case (Trim(UCase(DataFormatString)))
                    Case "QDBI"
                        ' FromString on the layout value does the actual splitting of str into
                        ' slots; the code below only converts each slot back.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With rec
                            ' This deflates the 3-character QDBI RefDi back to 2 characters,
                            ' reversing the InflateString step in AsString.
                            .RefDi = QSSHPNET.DeflateString(New String(sQDBIInt.RefDi), 2, "0", True)
                            ' Each layout slot is turned into a String first, and then converted
                            ' by HPStrToVBStr.
                            .IdNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IdNo))
                            ' Slots Udf2_1 to Udf2_5 return to Udf2 elements 0 to 4, mirroring the
                            ' index mapping used when writing.
                            .Udf2(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Udf2_1))
                            .Udf2(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Udf2_2))
                            .Udf2(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Udf2_3))
                            .Udf2(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Udf2_4))
                            .Udf2(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Udf2_5))
                            .Udf6(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Udf6_1))
                            .Udf6(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Udf6_2))
                            .Udf6(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Udf6_3))
                            .Udf6(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Udf6_4))
                            .Udf6(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Udf6_5))
                            .Udf10(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Udf10_1))
                            .Udf10(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Udf10_2))
                            .Udf10(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Udf10_3))
                            .Udf10(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Udf10_4))
                            .Udf10(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Udf10_5))
                            ' Audit fields are restored only in this branch. Records read in the
                            ' other layout keep whatever audit values the new record starts with.
                            .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                            ' AuditTime and AuditId are read back with the same second argument,
                            ' 0, mirroring how they were written.
                            .AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                            .AuditId = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditId), 0)
                        End With
                    Case Else
                        ' Parses str into sHPInt and overwrites its previous contents.
                        sHPInt = sHPInt.FromString(str)
                        With rec
                            ' RefDi is read back with a plain conversion, with no deflation,
                            ' matching the 2-character write in AsString.
                            .RefDi = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDi))
                            .IdNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.IdNo))
                            .Udf2(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Udf2_1))
                            .Udf2(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Udf2_2))
                            .Udf2(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Udf2_3))
                            .Udf2(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Udf2_4))
                            .Udf2(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Udf2_5))
                            .Udf6(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Udf6_1))
                            .Udf6(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Udf6_2))
                            .Udf6(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Udf6_3))
                            .Udf6(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Udf6_4))
                            .Udf6(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Udf6_5))
                            ' The Udf10 slots return to array elements 0 to 4, as in the QDBI
                            ' branch.
                            .Udf10(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Udf10_1))
                            .Udf10(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Udf10_2))
                            .Udf10(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Udf10_3))
                            .Udf10(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Udf10_4))
                            .Udf10(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Udf10_5))
                        End With
                End Select
                ' The return sits inside the Try, so a conversion failure on any field reaches the
                ' Catch instead of returning a half-filled record.
                Return rec

            Catch ex As Exception
                ' Same reporting pattern as AsString: a message box first, then an
                ' ApplicationException carrying the message and stack trace as text.
                MsgBox("Error in Public FromString.  Class>FASSET and structure>ASSET_UDF.  message>" &
                       ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>FASSET and structure>ASSET_UDF.  message>" &
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read. The result always describes this instance, in the layout
        ''' named by DataFormatString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new record from FromString, boxed as IMasterfileRetriever. This instance's
        ''' own field values stay as they were.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

End Class
