' Converts a stores order record between its in-memory fields and a fixed-width text record in one
' of two layouts, chosen by a format name: "QDBI", or the HP/VBQMS layout for any other name.
' AsString fills the matching layout buffer (sQDBIInt or sHPInt) field by field through QSSHPNET
' encoders and returns that buffer's string form. FromString goes the other way: it parses text
' into the buffer and decodes each field into a new STORES_ORDER. ObjectToString and
' StringToObject just forward to these two. Both directions must use the same format name, since
' field widths and numeric encodings differ between the layouts.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Math
Imports System.Runtime.InteropServices
Imports LorroZo.Databases.DBIO.DBIO

Partial Public Class STRSYS
    
    Partial Public Structure STORES_ORDER
        Implements IMasterfileRetriever

        'DataFormatString - this is the database type and version that the string is formatted in
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Every path that reaches the Return has assigned this, since both Catch blocks end by
            ' throwing.
            Dim FormattedString As String
            ' The format name is matched ignoring case and outer spaces, so " qdbi " selects the
            ' QDBI layout; any other text, including an unknown name, falls through to the HP
            ' layout.
            Dim DataFormatStr As String = Trim(UCase(DataFormatString))

            If (DataFormatStr = "QDBI") Then
                Try
                    ' Inside the With, a leading dot names a field of the QDBI layout buffer,
                    ' while a bare name such as RefDiNo is this structure's own field of the same
                    ' name.
                    With sQDBIInt
                        ' Each string field follows the same rule: a value is padded on the right
                        ' to a set width, and Nothing is replaced by that many spaces, so the
                        ' encoder always gets a string. PadRight never shortens, so a long value
                        ' reaches the encoder at full length: "Bolts" becomes "Bolts" plus 25
                        ' spaces for Desc, but a 35-character description stays 35.
                        If (Not (RefDiNo) Is Nothing) Then
                            ' In QDBI the district reference is built to 3 characters with
                            ' InflateString and "0"; FromString reads it back with DeflateString
                            ' to 2, while the HP layout stores it as a plain 2-character string.
                            .RefDiNo = QSSHPNET.InflateString(RefDiNo.PadRight(3), 3, "0", False).ToCharArray
                        Else
                            .RefDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                        End If

                        If (Not (RefWhNo) Is Nothing) Then
                            .RefWhNo = QSSHPNET.VBStrToHPStr(RefWhNo.PadRight(2), 2).ToCharArray
                        Else
                            .RefWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If

                        If (Not (RefYrNo) Is Nothing) Then
                            ' The year reference takes 4 characters in QDBI and is encoded with
                            ' VBStrToQDBIYear using the "XXXX" pattern; FromString decodes it with
                            ' the "XX" pattern, and the HP layout keeps a plain 2-character
                            ' string.
                            .RefYrNo = QSSHPNET.VBStrToQDBIYear(RefYrNo.PadRight(4), "XXXX").ToCharArray
                        Else
                            .RefYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX").ToCharArray
                        End If

                        If (Not (No) Is Nothing) Then
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(3), 6).ToCharArray
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(3), 6).ToCharArray
                        End If

                        If (Not (LineNo) Is Nothing) Then
                            .LineNo = QSSHPNET.VBStrToHPStr(LineNo.PadRight(4), 4).ToCharArray
                        Else
                            .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        If (Not (VeNo) Is Nothing) Then
                            .VeNo = QSSHPNET.VBStrToHPStr(VeNo.PadRight(6), 6).ToCharArray
                        Else
                            .VeNo = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If (Not (Desc) Is Nothing) Then
                            .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30).ToCharArray
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If

                        ' Dates in QDBI go through VBDateToHPUnsignedNum and come back with
                        ' HPUnsignedNumToVBDate; the HP layout uses the COMP pair instead.
                        .DateStamp = QSSHPNET.VBDateToHPUnsignedNum(DateStamp).ToCharArray

                        If (Not (PoNo) Is Nothing) Then
                            .PoNo = QSSHPNET.VBStrToHPStr(PoNo.PadRight(6), 6).ToCharArray
                        Else
                            .PoNo = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If

                        ' Money fields are QDBI signed numbers. The last argument is the scale
                        ' that FromString passes back to QDBISignedNumToVar (2 here, 4 for Taxp),
                        ' so writer and reader scales must be changed together.
                        .OrderAmt = QSSHPNET.VarToQDBISignedNum(OrderAmt, 9, 2).ToCharArray
                        .OrderRcv = QSSHPNET.VarToQDBISignedNum(OrderRcv, 9, 2).ToCharArray

                        .Cost = QSSHPNET.VarToQDBISignedNum(Cost, 9, 2).ToCharArray

                        .Taxp = QSSHPNET.VarToQDBISignedNum(Taxp, 3, 4).ToCharArray

                        .HndCharge = QSSHPNET.VarToQDBISignedNum(HndCharge, 5, 2).ToCharArray

                        If (Not (Status) Is Nothing) Then
                            .Status = QSSHPNET.VBStrToHPStr(Status.PadRight(2), 2).ToCharArray
                        Else
                            .Status = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If

                        .DateAdded = QSSHPNET.VBDateToHPUnsignedNum(DateAdded).ToCharArray

                        .DateChged = QSSHPNET.VBDateToHPUnsignedNum(DateChged).ToCharArray

                        'this is a 8 byte field in QDBI
                        If (Not (OprIdAdd) Is Nothing) Then
                            ' Operator ids are given 8 characters here and 4 in the HP branch, so
                            ' the two layouts carry ids of different widths.
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(8), 8).ToCharArray
                        Else
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If

                        If (Not (OprIdChg) Is Nothing) Then
                            .OprIdChg = QSSHPNET.VBStrToHPStr(OprIdChg.PadRight(8), 8).ToCharArray
                        Else
                            .OprIdChg = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        ' The timestamp is written as an unsigned number with 8 digits and no
                        ' decimals, unlike the signed money fields above.
                        .TimeStamp = QSSHPNET.VarToHPUnsignedNum(TimeStamp, 8, 0).ToCharArray

                        ' The QDBI layout has no DiNo, WhNo, YrNo or Rfu fields, so those members
                        ' of this structure are not written in this branch.
                        FormattedString = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' The error is shown in a message box, which blocks until dismissed, and then
                    ' rethrown as an ApplicationException whose text carries the original message
                    ' and stack trace; the original exception object itself is not attached.
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>STORES_ORDER.  message>" _
                    + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>STORES_ORDER.  message>" _
                    + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else 'assume VBQMS 
                ' The HP layout writes every member, including DiNo, WhNo, YrNo and the
                ' 40-character Rfu that QDBI omits.
                Try
                    With sHPInt
                        If (Not (RefDiNo) Is Nothing) Then
                            .RefDiNo = QSSHPNET.VBStrToHPStr(RefDiNo.PadRight(2), 2).ToCharArray
                        Else
                            .RefDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If

                        If (Not (RefWhNo) Is Nothing) Then
                            .RefWhNo = QSSHPNET.VBStrToHPStr(RefWhNo.PadRight(2), 2).ToCharArray
                        Else
                            .RefWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If (Not (RefYrNo) Is Nothing) Then
                            .RefYrNo = QSSHPNET.VBStrToHPStr(RefYrNo.PadRight(2), 2).ToCharArray
                        Else
                            .RefYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If (Not (No) Is Nothing) Then
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6).ToCharArray
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If (Not (LineNo) Is Nothing) Then
                            .LineNo = QSSHPNET.VBStrToHPStr(LineNo.PadRight(4), 4).ToCharArray
                        Else
                            .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        If (Not (DiNo) Is Nothing) Then
                            .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2).ToCharArray
                        Else
                            .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If (Not (WhNo) Is Nothing) Then
                            .WhNo = QSSHPNET.VBStrToHPStr(WhNo.PadRight(2), 2).ToCharArray
                        Else
                            .WhNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If (Not (YrNo) Is Nothing) Then
                            .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2).ToCharArray
                        Else
                            .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If (Not (VeNo) Is Nothing) Then
                            .VeNo = QSSHPNET.VBStrToHPStr(VeNo.PadRight(6), 6).ToCharArray
                        Else
                            .VeNo = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If (Not (Desc) Is Nothing) Then
                            .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30).ToCharArray
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                        End If
                        ' HP dates use the COMP encoding; FromString reverses it with
                        ' COMPToVBDate.
                        .DateStamp = QSSHPNET.VBDateToCOMP(DateStamp).ToCharArray
                        If (Not (PoNo) Is Nothing) Then
                            .PoNo = QSSHPNET.VBStrToHPStr(PoNo.PadRight(6), 6).ToCharArray
                        Else
                            .PoNo = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        ' Order and received amounts are written here as unsigned numbers with 6
                        ' digits and no decimals, while QDBI stores them as signed with 2
                        ' decimals; FromString reads them back with scale 0.
                        .OrderAmt = QSSHPNET.VarToHPUnsignedNum(OrderAmt, 6, 0).ToCharArray
                        .OrderRcv = QSSHPNET.VarToHPUnsignedNum(OrderRcv, 6, 0).ToCharArray
                        ' Cost, tax percentage and handling charge use COMP-3 with the same digit
                        ' and scale pairs as QDBI (9,2 / 3,4 / 5,2), and COMP3ToVar is called with
                        ' the same pairs when reading.
                        .Cost = QSSHPNET.VarToCOMP3(Cost, 9, 2).ToCharArray
                        .Taxp = QSSHPNET.VarToCOMP3(Taxp, 3, 4).ToCharArray
                        .HndCharge = QSSHPNET.VarToCOMP3(HndCharge, 5, 2).ToCharArray
                        If (Not (Status) Is Nothing) Then
                            .Status = QSSHPNET.VBStrToHPStr(Status.PadRight(2), 2).ToCharArray
                        Else
                            .Status = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        .DateAdded = QSSHPNET.VBDateToCOMP(DateAdded).ToCharArray
                        .DateChged = QSSHPNET.VBDateToCOMP(DateChged).ToCharArray
                        If (Not (OprIdAdd) Is Nothing) Then
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(4), 4).ToCharArray
                        Else
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        If (Not (OprIdChg) Is Nothing) Then
                            .OprIdChg = QSSHPNET.VBStrToHPStr(OprIdChg.PadRight(4), 4).ToCharArray
                        Else
                            .OprIdChg = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
                        End If
                        ' TimeStamp uses the COMP encoding here rather than the unsigned number
                        ' used in QDBI.
                        .TimeStamp = QSSHPNET.VarToCOMP(TimeStamp, 8, 0).ToCharArray
                        If (Not (Rfu) Is Nothing) Then
                            .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(40), 40).ToCharArray
                        Else
                            .Rfu = QSSHPNET.VBStrToHPStr(Space(40), 40).ToCharArray
                        End If

                        ' The returned text comes from the layout buffer, so its length and field
                        ' order are those of sHPInt, not of this structure.
                        FormattedString = sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>STORES_ORDER.  message>" _
                    + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>STORES_ORDER.  message>" _
                    + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
            ' Reached only when the chosen branch completed without throwing.
            Return FormattedString
        End Function

        ''' <summary>
        ''' Returns a new STORES_ORDER decoded from str. The fields of the instance it is called on
        ''' are not changed, although its layout buffer is replaced by the parsed one.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As STORES_ORDER
            Dim ThisOne As STORES_ORDER


            Try
                ' Starting from a fresh structure means a member that a branch does not set keeps
                ' its default; for example, Rfu stays Nothing after a QDBI read.
                ThisOne = New STORES_ORDER
                Dim DataFormatStr As String = Trim(UCase(DataFormatString))

                ' Uses the same trimmed, case-insensitive match as AsString, so text must be read
                ' with the format name it was written with.
                If (DataFormatStr = "QDBI") Then
                    ' The parsed layout is assigned back to sQDBIInt, overwriting whatever
                    ' AsString last left there, before its fields are decoded.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ThisOne.RefDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
                    ThisOne.RefWhNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefWhNo))
                    ThisOne.RefYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYrNo), "XX")
                    ThisOne.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
                    ThisOne.LineNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LineNo))
                    ' QDBI has no separate district, warehouse or year fields, so DiNo, WhNo and
                    ' YrNo are decoded from the reference fields and equal RefDiNo, RefWhNo and
                    ' RefYrNo after a QDBI read.
                    ThisOne.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
                    ThisOne.WhNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RefWhNo))
                    ThisOne.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYrNo), "XX")
                    ThisOne.VeNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeNo))
                    ThisOne.Desc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Desc))
                    ThisOne.DateStamp = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))
                    ThisOne.PoNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PoNo))
                    ' CDbl turns the decoded value into a Double; the scale 2 must match the third
                    ' argument used for this field in AsString.
                    ThisOne.OrderAmt = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OrderAmt), 2))
                    ThisOne.OrderRcv = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.OrderRcv), 2))
                    ThisOne.Cost = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Cost), 2))
                    ThisOne.Taxp = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Taxp), 4))
                    ThisOne.HndCharge = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.HndCharge), 2))
                    ThisOne.Status = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Status))
                    ThisOne.DateAdded = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateAdded))
                    ThisOne.DateChged = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateChged))
                    ThisOne.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OprIdAdd))
                    ThisOne.OprIdChg = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OprIdChg))
                    ' Decoded with scale 0, matching the 8,0 used when writing.
                    ThisOne.TimeStamp = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TimeStamp), 0)
                Else
                    ' As in the QDBI branch, sHPInt is overwritten by the parsed record.
                    sHPInt = sHPInt.FromString(str)

                    ThisOne.RefDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDiNo))
                    ThisOne.RefWhNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefWhNo))
                    ThisOne.RefYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYrNo))
                    ThisOne.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
                    ThisOne.LineNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.LineNo))
                    ThisOne.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                    ThisOne.WhNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.WhNo))
                    ThisOne.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
                    ThisOne.VeNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeNo))
                    ThisOne.Desc = QSSHPNET.HPStrToVBStr(New String(sHPInt.Desc))
                    ThisOne.DateStamp = QSSHPNET.COMPToVBDate(New String(sHPInt.DateStamp))
                    ThisOne.PoNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PoNo))
                    ' There is no CDbl here; with Option Strict Off the result is converted
                    ' implicitly on assignment.
                    ThisOne.OrderAmt = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.OrderAmt), 0)
                    ThisOne.OrderRcv = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.OrderRcv), 0)
                    ' CType to Double does the same job as CDbl in the QDBI branch.
                    ThisOne.Cost = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.Cost), 9, 2), Double)
                    ThisOne.Taxp = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.Taxp), 3, 4), Double)
                    ThisOne.HndCharge = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.HndCharge), 5, 2), Double)
                    ThisOne.Status = QSSHPNET.HPStrToVBStr(New String(sHPInt.Status))
                    ThisOne.DateAdded = QSSHPNET.COMPToVBDate(New String(sHPInt.DateAdded))
                    ThisOne.DateChged = QSSHPNET.COMPToVBDate(New String(sHPInt.DateChged))
                    ThisOne.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(sHPInt.OprIdAdd))
                    ThisOne.OprIdChg = QSSHPNET.HPStrToVBStr(New String(sHPInt.OprIdChg))
                    ThisOne.TimeStamp = QSSHPNET.COMPToVar(New String(sHPInt.TimeStamp), 0)
                    ' Rfu is read only in this branch.
                    ThisOne.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                End If

                Return ThisOne
            Catch ex As Exception
                ' Uses the same report-then-rethrow as AsString; the text names FromString, which
                ' shows whether a write or a read failed.
                MsgBox("Error in Public FromString.  Class>STRSYS and structure>STORES_ORDER.  message>" _
                + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>STRSYS and structure>STORES_ORDER.  message>" _
                + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, _
        ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The obj argument is not used; the string always comes from the instance this is
            ' called on.
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, _
                                ByVal DataFormatString As String) As IMasterfileRetriever _
                                Implements IMasterfileRetriever.StringToObject

            ' The new structure is boxed as IMasterfileRetriever; the receiver's own fields are
            ' untouched apart from its layout buffer.
            Return FromString(str, DataFormatString)
        End Function
    End Structure 'STRSYS.STORES_ORDER
End Class
