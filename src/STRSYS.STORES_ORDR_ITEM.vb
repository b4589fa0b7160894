' Converts one stores order item between its in-memory members and a fixed-width record string, in
' one of two layouts picked by a format name: "QDBI", or a default HP layout for any other name.
' AsString fills one of two record buffers held on the instance, sQDBIInt or sHPInt, field by
' field through QSSHPNET encoders, then serializes that buffer. FromString runs the reverse path:
' it parses the text into the same buffer and decodes each field into a new item. ObjectToString
' and StringToObject expose these two methods through IMasterfileRetriever. Both layouts share the
' buffers, so a call overwrites what an earlier call left there.
Option Strict Off
Imports LorroZo.TELTANORNetBase
Partial Public Class STRSYS

    Partial Public Structure STORES_ORDR_ITEM
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Encodes the members of this instance, not of any argument. Each text member is padded
        ''' with PadRight to its layout width, or replaced by that many spaces when it is Nothing,
        ''' so an encoder never receives a null. PadRight never shortens a string, so a member
        ''' longer than its width reaches the encoder at full length.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' RetStr gets no initial value, but each branch either assigns it or throws, so the
            ' Return at the end only ever sees an assigned string.
            Dim RetStr As String
            ' The format name is upper-cased and trimmed before matching, so "qdbi " selects the
            ' QDBI layout. Every other value, including an empty string, falls to the HP layout in
            ' Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' sQDBIInt is a member of this structure and is filled in place. Fields
                        ' that the QDBI layout lacks (Zero, the "1" references, DiNo/WhNo/YrNo,
                        ' the Sk references other than SkNo, and Rfu) are not written here.
                        With sQDBIInt
                            ' RefDiNo is widened to three characters and passed through
                            ' InflateString with fill "0", unlike the plain two-character copy in
                            ' the HP layout. FromString uses DeflateString to bring it back to two
                            ' characters.
                            If RefDiNo IsNot Nothing Then
                                .RefDiNo = QSSHPNET.InflateString(
                                    RefDiNo.PadRight(3), 3, "0", False)
                            Else
                                .RefDiNo = QSSHPNET.InflateString(
                                    Space(3), 3, "0", False)
                            End If
                            If RefWhNo IsNot Nothing Then
                                .RefWhNo = QSSHPNET.VBStrToHPStr(
                                    RefWhNo.PadRight(2), 2)
                            Else
                                .RefWhNo = QSSHPNET.VBStrToHPStr(
                                    Space(2), 2)
                            End If
                            ' The year goes through VBStrToQDBIYear at width 4 with pattern
                            ' "XXXX". FromString reads it back with QDBIYearToVBStr and pattern
                            ' "XX", so the member holds the short form.
                            If RefYrNo IsNot Nothing Then
                                .RefYrNo = QSSHPNET.VBStrToQDBIYear(
                                    RefYrNo.PadRight(4), "XXXX")
                            Else
                                .RefYrNo = QSSHPNET.VBStrToQDBIYear(
                                    Space(4), "XXXX")
                            End If
                            ' For example, SoNo "A12" becomes "A12   " (six characters) before
                            ' encoding, and a Nothing SoNo becomes six spaces.
                            If SoNo IsNot Nothing Then
                                .SoNo = QSSHPNET.VBStrToHPStr(
                                    SoNo.PadRight(6), 6)
                            Else
                                .SoNo = QSSHPNET.VBStrToHPStr(
                                    Space(6), 6)
                            End If
                            If LineNo IsNot Nothing Then
                                .LineNo = QSSHPNET.VBStrToHPStr(
                                    LineNo.PadRight(4), 4)
                            Else
                                .LineNo = QSSHPNET.VBStrToHPStr(
                                    Space(4), 4)
                            End If
                            If SkNo IsNot Nothing Then
                                .SkNo = QSSHPNET.VBStrToHPStr(
                                    SkNo.PadRight(6), 6)
                            Else
                                .SkNo = QSSHPNET.VBStrToHPStr(
                                    Space(6), 6)
                            End If
                            ' OrderAmt is encoded as a signed number with arguments 9 and 2.
                            ' FromString decodes it with 2 decimal places, so this layout keeps
                            ' cents and negative amounts.
                            .OrderAmt = QSSHPNET.VarToQDBISignedNum(
                                OrderAmt, 9, 2)
                            ' UnitPrice uses the same signed QDBI encoding with arguments 7 and 4.
                            ' FromString reads it back with 4 decimal places.
                            .UnitPrice = QSSHPNET.VarToQDBISignedNum(
                                UnitPrice, 7, 4)
                            If Status IsNot Nothing Then
                                .Status = QSSHPNET.VBStrToHPStr(
                                    Status.PadRight(2), 2)
                            Else
                                .Status = QSSHPNET.VBStrToHPStr(
                                    Space(2), 2)
                            End If
                            ' Both dates are stored as unsigned numbers in this layout. FromString
                            ' uses HPUnsignedNumToVBDate for the reverse step.
                            .DateAdded = QSSHPNET.VBDateToHPUnsignedNum(
                                DateAdded)
                            .DateChged = QSSHPNET.VBDateToHPUnsignedNum(
                                DateChged)
                            ' Operator ids are eight characters wide here but only four in the HP
                            ' layout, so the same member value pads differently depending on the
                            ' format.
                            If OprIdAdd IsNot Nothing Then
                                .OprIdAdd = QSSHPNET.VBStrToHPStr(
                                    OprIdAdd.PadRight(8), 8)
                            Else
                                .OprIdAdd = QSSHPNET.VBStrToHPStr(
                                    Space(8), 8)
                            End If
                            If OprIdChg IsNot Nothing Then
                                .OprIdChg = QSSHPNET.VBStrToHPStr(
                                    OprIdChg.PadRight(8), 8)
                            Else
                                .OprIdChg = QSSHPNET.VBStrToHPStr(
                                    Space(8), 8)
                            End If
                            ' TimeStamp is written as an unsigned number with arguments 8 and 0.
                            ' FromString later narrows the decoded value to Integer with CInt.
                            .TimeStamp = QSSHPNET.VarToHPUnsignedNum(
                                TimeStamp, 8, 0)
                        End With
                        ' Only reached when every field encoded without throwing, so the string
                        ' always reflects all of the assignments above.
                        RetStr = sQDBIInt.AsString
                    Catch ex As Exception
                        ' A message box is shown before the exception propagates, so the call
                        ' blocks until it is dismissed.
                        MsgBox("Error in public AsString. " +
                               " Class>" + "STRSYS" +
                               " and structure>" + "STORES_ORDR_ITEM" +
                               ".  message>" + ex.Message.ToString +
                               "<stacktrace>" + ex.StackTrace.ToString)
                        ' The new exception carries the original message and stack trace only as
                        ' text. The caught exception is not passed on as InnerException, so
                        ' callers cannot catch the original type.
                        Throw New System.ApplicationException(
                            "Error in public AsString. " +
                            " Class>" + "STRSYS" +
                            " and structure>" + "STORES_ORDR_ITEM" +
                            ".  message>" + ex.Message.ToString +
                            "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                ' The HP layout is the default for any other format name. It has more fields than
                ' QDBI: Zero, a second set of reference fields, the DiNo/WhNo/YrNo and Sk
                ' references, and a 40-character Rfu.
                Case Else
                    Try
                        ' sHPInt is the second buffer held on the instance. It is overwritten
                        ' field by field and then serialized.
                        With sHPInt
                            ' In this layout RefDiNo is a plain two-character string with no fill
                            ' step. Compare the three-character inflated form in the QDBI branch.
                            If RefDiNo IsNot Nothing Then
                                .RefDiNo = QSSHPNET.VBStrToHPStr(
                                    RefDiNo.PadRight(2), 2)
                            Else
                                .RefDiNo = QSSHPNET.VBStrToHPStr(
                                    Space(2), 2)
                            End If
                            If RefWhNo IsNot Nothing Then
                                .RefWhNo = QSSHPNET.VBStrToHPStr(
                                    RefWhNo.PadRight(2), 2)
                            Else
                                .RefWhNo = QSSHPNET.VBStrToHPStr(
                                    Space(2), 2)
                            End If
                            ' The year is copied as two plain characters here, with no year
                            ' conversion as in the QDBI layout.
                            If RefYrNo IsNot Nothing Then
                                .RefYrNo = QSSHPNET.VBStrToHPStr(
                                    RefYrNo.PadRight(2), 2)
                            Else
                                .RefYrNo = QSSHPNET.VBStrToHPStr(
                                    Space(2), 2)
                            End If
                            If SoNo IsNot Nothing Then
                                .SoNo = QSSHPNET.VBStrToHPStr(
                                    SoNo.PadRight(6), 6)
                            Else
                                .SoNo = QSSHPNET.VBStrToHPStr(
                                    Space(6), 6)
                            End If
                            ' Zero is handled like the other text members: padded to four
                            ' characters, or four spaces when Nothing.
                            If Zero IsNot Nothing Then
                                .Zero = QSSHPNET.VBStrToHPStr(
                                    Zero.PadRight(4), 4)
                            Else
                                .Zero = QSSHPNET.VBStrToHPStr(
                                    Space(4), 4)
                            End If
                            ' The "1" reference fields are written from their own members here. In
                            ' the QDBI branch of FromString they are copied from the primary
                            ' references instead.
                            If RefDiNo1 IsNot Nothing Then
                                .RefDiNo1 = QSSHPNET.VBStrToHPStr(
                                    RefDiNo1.PadRight(2), 2)
                            Else
                                .RefDiNo1 = QSSHPNET.VBStrToHPStr(
                                    Space(2), 2)
                            End If
                            If RefWhNo1 IsNot Nothing Then
                                .RefWhNo1 = QSSHPNET.VBStrToHPStr(
                                    RefWhNo1.PadRight(2), 2)
                            Else
                                .RefWhNo1 = QSSHPNET.VBStrToHPStr(
                                    Space(2), 2)
                            End If
                            If RefYrNo1 IsNot Nothing Then
                                .RefYrNo1 = QSSHPNET.VBStrToHPStr(
                                    RefYrNo1.PadRight(2), 2)
                            Else
                                .RefYrNo1 = QSSHPNET.VBStrToHPStr(
                                    Space(2), 2)
                            End If
                            If SoNo1 IsNot Nothing Then
                                .SoNo1 = QSSHPNET.VBStrToHPStr(
                                    SoNo1.PadRight(6), 6)
                            Else
                                .SoNo1 = QSSHPNET.VBStrToHPStr(
                                    Space(6), 6)
                            End If
                            If LineNo IsNot Nothing Then
                                .LineNo = QSSHPNET.VBStrToHPStr(
                                    LineNo.PadRight(4), 4)
                            Else
                                .LineNo = QSSHPNET.VBStrToHPStr(
                                    Space(4), 4)
                            End If
                            ' DiNo, WhNo and YrNo each take two characters. They exist as separate
                            ' fields only in this layout.
                            If DiNo IsNot Nothing Then
                                .DiNo = QSSHPNET.VBStrToHPStr(
                                    DiNo.PadRight(2), 2)
                            Else
                                .DiNo = QSSHPNET.VBStrToHPStr(
                                    Space(2), 2)
                            End If
                            If WhNo IsNot Nothing Then
                                .WhNo = QSSHPNET.VBStrToHPStr(
                                    WhNo.PadRight(2), 2)
                            Else
                                .WhNo = QSSHPNET.VBStrToHPStr(
                                    Space(2), 2)
                            End If
                            If YrNo IsNot Nothing Then
                                .YrNo = QSSHPNET.VBStrToHPStr(
                                    YrNo.PadRight(2), 2)
                            Else
                                .YrNo = QSSHPNET.VBStrToHPStr(
                                    Space(2), 2)
                            End If
                            ' The Sk district, warehouse and year fields exist only in this
                            ' layout. SkNo is written in both.
                            If SkDiNo IsNot Nothing Then
                                .SkDiNo = QSSHPNET.VBStrToHPStr(
                                    SkDiNo.PadRight(2), 2)
                            Else
                                .SkDiNo = QSSHPNET.VBStrToHPStr(
                                    Space(2), 2)
                            End If
                            If SkWhNo IsNot Nothing Then
                                .SkWhNo = QSSHPNET.VBStrToHPStr(
                                    SkWhNo.PadRight(2), 2)
                            Else
                                .SkWhNo = QSSHPNET.VBStrToHPStr(
                                    Space(2), 2)
                            End If
                            If SkYrNo IsNot Nothing Then
                                .SkYrNo = QSSHPNET.VBStrToHPStr(
                                    SkYrNo.PadRight(2), 2)
                            Else
                                .SkYrNo = QSSHPNET.VBStrToHPStr(
                                    Space(2), 2)
                            End If
                            If SkNo IsNot Nothing Then
                                .SkNo = QSSHPNET.VBStrToHPStr(
                                    SkNo.PadRight(6), 6)
                            Else
                                .SkNo = QSSHPNET.VBStrToHPStr(
                                    Space(6), 6)
                            End If
                            ' OrderAmt is written unsigned with arguments 6 and 0. FromString
                            ' reads it back with 0 decimal places, so this layout holds no
                            ' fractional part, unlike the 9,2 signed QDBI form.
                            .OrderAmt = QSSHPNET.VarToHPUnsignedNum(
                                OrderAmt, 6, 0)
                            ' UnitPrice uses the COMP3 encoder with arguments 7 and 4, and
                            ' COMP3ToVar reverses it with the same 7 and 4.
                            .UnitPrice = QSSHPNET.VarToCOMP3(
                                UnitPrice, 7, 4)
                            If Status IsNot Nothing Then
                                .Status = QSSHPNET.VBStrToHPStr(
                                    Status.PadRight(2), 2)
                            Else
                                .Status = QSSHPNET.VBStrToHPStr(
                                    Space(2), 2)
                            End If
                            ' Dates use the COMP encoder in this layout, reversed by COMPToVBDate
                            ' in FromString.
                            .DateAdded = QSSHPNET.VBDateToCOMP(
                                DateAdded)
                            .DateChged = QSSHPNET.VBDateToCOMP(
                                DateChged)
                            ' Operator ids are four wide here. For example, "AB" becomes "AB  ",
                            ' while an eight-character id set for the QDBI layout stays eight
                            ' characters because PadRight does not truncate.
                            If OprIdAdd IsNot Nothing Then
                                .OprIdAdd = QSSHPNET.VBStrToHPStr(
                                    OprIdAdd.PadRight(4), 4)
                            Else
                                .OprIdAdd = QSSHPNET.VBStrToHPStr(
                                    Space(4), 4)
                            End If
                            If OprIdChg IsNot Nothing Then
                                .OprIdChg = QSSHPNET.VBStrToHPStr(
                                    OprIdChg.PadRight(4), 4)
                            Else
                                .OprIdChg = QSSHPNET.VBStrToHPStr(
                                    Space(4), 4)
                            End If
                            ' TimeStamp uses the COMP encoder with arguments 8 and 0. The QDBI
                            ' layout uses an unsigned number instead.
                            .TimeStamp = QSSHPNET.VarToCOMP(
                                TimeStamp, 8, 0)
                            ' Rfu is padded to 40 characters, or 40 spaces when Nothing. It is the
                            ' last field and exists only in this layout.
                            If Rfu IsNot Nothing Then
                                .Rfu = QSSHPNET.VBStrToHPStr(
                                    Rfu.PadRight(40), 40)
                            Else
                                .Rfu = QSSHPNET.VBStrToHPStr(
                                    Space(40), 40)
                            End If
                        End With
                        RetStr = sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString. " +
                               " Class>" + "STRSYS" +
                               " and structure>" + "STORES_ORDR_ITEM" +
                               ".  message>" + ex.Message.ToString +
                               "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New System.ApplicationException(
                            "Error in public AsString. " +
                            " Class>" + "STRSYS" +
                            " and structure>" + "STORES_ORDR_ITEM" +
                            ".  message>" + ex.Message.ToString +
                            "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select
            ' The result is the serialized text of whichever buffer the format selected.
            Return RetStr
        End Function

        ''' <summary>
        ''' Builds and returns a new item rather than changing this one's members. It still
        ''' reassigns this instance's sQDBIInt or sHPInt buffer, because the parse result is stored
        ''' there before decoding. Any failure is reported in the Catch below.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As STORES_ORDR_ITEM
            Try
                ' Members that the chosen branch never assigns keep whatever this constructor,
                ' called with Nothing, gives them. In the QDBI branch that applies to Zero and
                ' Rfu.
                Dim RetVal As New STORES_ORDR_ITEM(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record replaces this instance's buffer. Every decode below
                        ' reads from that buffer.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DeflateString shrinks the three-character inflated form back to two
                        ' characters with fill "0", the reverse of the InflateString step in
                        ' AsString.
                        RetVal.RefDiNo = QSSHPNET.DeflateString(
                            New String(sQDBIInt.RefDiNo), 2, "0", True)
                        RetVal.RefWhNo = QSSHPNET.HPStrToVBStr(
                            New String(sQDBIInt.RefWhNo))
                        ' The year comes back through QDBIYearToVBStr with pattern "XX", giving
                        ' the short form held by the member.
                        RetVal.RefYrNo = QSSHPNET.QDBIYearToVBStr(
                            New String(sQDBIInt.RefYrNo), "XX")
                        RetVal.SoNo = QSSHPNET.HPStrToVBStr(
                            New String(sQDBIInt.SoNo))
                        ' The QDBI record has no separate secondary references, so RefDiNo1,
                        ' RefWhNo1, RefYrNo1 and SoNo1 are decoded from the primary RefDiNo,
                        ' RefWhNo, RefYrNo and SoNo. A record with district "01" therefore yields
                        ' "01" in both RefDiNo and RefDiNo1.
                        RetVal.RefDiNo1 = QSSHPNET.DeflateString(
                            New String(sQDBIInt.RefDiNo), 2, "0", True)
                        RetVal.RefWhNo1 = QSSHPNET.HPStrToVBStr(
                            New String(sQDBIInt.RefWhNo))
                        RetVal.RefYrNo1 = QSSHPNET.QDBIYearToVBStr(
                            New String(sQDBIInt.RefYrNo), "XX")
                        RetVal.SoNo1 = QSSHPNET.HPStrToVBStr(
                            New String(sQDBIInt.SoNo))
                        RetVal.LineNo = QSSHPNET.HPStrToVBStr(
                            New String(sQDBIInt.LineNo))
                        ' DiNo, WhNo and YrNo are likewise decoded from the primary reference
                        ' fields, so they always match RefDiNo, RefWhNo and RefYrNo after a QDBI
                        ' parse.
                        RetVal.DiNo = QSSHPNET.DeflateString(
                            New String(sQDBIInt.RefDiNo), 2, "0", True)
                        RetVal.WhNo = QSSHPNET.HPStrToVBStr(
                            New String(sQDBIInt.RefWhNo))
                        RetVal.YrNo = QSSHPNET.QDBIYearToVBStr(
                            New String(sQDBIInt.RefYrNo), "XX")
                        ' The Sk district, warehouse and year are also taken from the primary
                        ' references. Only SkNo below has its own field in the QDBI record.
                        RetVal.SkDiNo = QSSHPNET.DeflateString(
                            New String(sQDBIInt.RefDiNo), 2, "0", True)
                        RetVal.SkWhNo = QSSHPNET.HPStrToVBStr(
                            New String(sQDBIInt.RefWhNo))
                        RetVal.SkYrNo = QSSHPNET.QDBIYearToVBStr(
                            New String(sQDBIInt.RefYrNo), "XX")
                        RetVal.SkNo = QSSHPNET.HPStrToVBStr(
                            New String(sQDBIInt.SkNo))
                        ' Decoded with 2 decimal places and converted to Double, matching the 9,2
                        ' signed encoding in AsString.
                        RetVal.OrderAmt = CType(QSSHPNET.QDBISignedNumToVar(
                            New String(sQDBIInt.OrderAmt), 2), Double)
                        RetVal.UnitPrice = CType(QSSHPNET.QDBISignedNumToVar(
                            New String(sQDBIInt.UnitPrice), 4), Double)
                        RetVal.Status = QSSHPNET.HPStrToVBStr(
                            New String(sQDBIInt.Status))
                        ' Both dates are decoded from unsigned numbers, the reverse of
                        ' VBDateToHPUnsignedNum.
                        RetVal.DateAdded = QSSHPNET.HPUnsignedNumToVBDate(
                            New String(sQDBIInt.DateAdded))
                        RetVal.DateChged = QSSHPNET.HPUnsignedNumToVBDate(
                            New String(sQDBIInt.DateChged))
                        RetVal.OprIdAdd = QSSHPNET.HPStrToVBStr(
                            New String(sQDBIInt.OprIdAdd))
                        RetVal.OprIdChg = QSSHPNET.HPStrToVBStr(
                            New String(sQDBIInt.OprIdChg))
                        ' CInt narrows the decoded value to Integer. A value beyond Integer range
                        ' throws, and the Catch below turns that into an ApplicationException.
                        RetVal.TimeStamp = CInt(QSSHPNET.HPUnsignedNumToVar(
                            New String(sQDBIInt.TimeStamp), 0))
                    ' The HP branch reads every member, including Zero, the secondary references
                    ' and Rfu, from its own field, so no copying between fields happens here.
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        RetVal.RefDiNo = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.RefDiNo))
                        RetVal.RefWhNo = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.RefWhNo))
                        RetVal.RefYrNo = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.RefYrNo))
                        RetVal.SoNo = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.SoNo))
                        ' Zero is only filled by this branch. After a QDBI parse it keeps the
                        ' constructor's value.
                        RetVal.Zero = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.Zero))
                        RetVal.RefDiNo1 = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.RefDiNo1))
                        RetVal.RefWhNo1 = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.RefWhNo1))
                        RetVal.RefYrNo1 = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.RefYrNo1))
                        RetVal.SoNo1 = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.SoNo1))
                        RetVal.LineNo = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.LineNo))
                        RetVal.DiNo = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.DiNo))
                        RetVal.WhNo = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.WhNo))
                        RetVal.YrNo = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.YrNo))
                        RetVal.SkDiNo = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.SkDiNo))
                        RetVal.SkWhNo = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.SkWhNo))
                        RetVal.SkYrNo = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.SkYrNo))
                        RetVal.SkNo = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.SkNo))
                        ' Decoded with 0 decimal places and converted to Double, matching the 6,0
                        ' unsigned encoding.
                        RetVal.OrderAmt = CType(QSSHPNET.HPUnsignedNumToVar(
                            New String(sHPInt.OrderAmt), 0), Double)
                        ' The COMP3 result is assigned without an explicit conversion. Option
                        ' Strict Off lets the compiler accept this, and the conversion happens at
                        ' run time.
                        RetVal.UnitPrice = QSSHPNET.COMP3ToVar(
                            New String(sHPInt.UnitPrice), 7, 4)
                        RetVal.Status = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.Status))
                        ' Both dates are decoded from COMP values, the reverse of VBDateToCOMP in
                        ' AsString.
                        RetVal.DateAdded = QSSHPNET.COMPToVBDate(
                            New String(sHPInt.DateAdded))
                        RetVal.DateChged = QSSHPNET.COMPToVBDate(
                            New String(sHPInt.DateChged))
                        RetVal.OprIdAdd = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.OprIdAdd))
                        RetVal.OprIdChg = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.OprIdChg))
                        ' As in the QDBI branch, CInt throws if the decoded timestamp does not fit
                        ' in an Integer.
                        RetVal.TimeStamp = CInt(QSSHPNET.COMPToVar(
                            New String(sHPInt.TimeStamp), 0))
                        ' Rfu is only filled by this branch.
                        RetVal.Rfu = QSSHPNET.HPStrToVBStr(
                            New String(sHPInt.Rfu))
                End Select
                ' The new item is returned. Its encoding buffers are separate from this
                ' instance's, which now hold the parsed record.
                Return RetVal
            Catch ex As Exception
                ' As in AsString, the message box appears before the exception propagates.
                MsgBox("Error in Public FromString." +
                       "  Class>" + "STRSYS" +
                       " and structure>" + "STORES_ORDR_ITEM" +
                       ".  message>" + ex.Message.ToString +
                       "<stacktrace>" + ex.StackTrace.ToString)
                ' The original exception survives only as message and stack-trace text in this
                ' message, not as InnerException.
                Throw New System.ApplicationException(
                    "Error in Public FromString." +
                    "  Class>" + "STRSYS" +
                    " and structure>" + "STORES_ORDR_ITEM" +
                    ".  message>" + ex.Message.ToString +
                    "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used: the text is always built from this instance's members.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever,
             ByVal DataFormatString As String) As String _
             Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' Passes the format name through unchanged, so the same trimming and case rules apply.
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a boxed copy of the structure built by FromString. The call still overwrites
        ''' this instance's encoding buffer.
        ''' </summary>
        Public Function StringToObject(ByVal str As String,
            ByVal DataFormatString As String) As IMasterfileRetriever _
            Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
