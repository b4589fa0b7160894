Imports System
Imports System.Data.SqlClient

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class STRSYS

    Partial Public Structure STORES_RECEIPT
        Implements IMasterfileRetriever
        ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
        ' *** FD_END_[STORES_RECEIPT] *** //tag for figur

        ' *** FD_START_AS_STRING *** //tag for figur
        Public Function AsString( _
         ByVal DataFormatString As String _
         ) As String Implements IMasterfileRetriever.AsString
            ' The layout name is upper-cased and trimmed before the test, so " qdbi " and "QDBI"
            ' both select the QDBI layout.
            Dim DataFormat As String = Trim(UCase(DataFormatString))
            ' Only the exact text QDBI picks this branch. Every other value, including
            ' misspellings, falls through to the HP layout without any error.
            If DataFormat = "QDBI" Then
                Try
                    ' This branch sets only the fields assigned below. Zero, the second reference
                    ' block, DiNo to SkYrNo and Rfu are never assigned here. Any such field keeps
                    ' whatever an earlier call left in the shared buffer.
                    With sQDBIInt
                        ' copy values to structure
                        If Not IsNothing(Me.RefDiNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefDiNo = QSSHPNET.InflateString(Me.RefDiNo.PadRight(3), 3, "0", False) ' ALPHA(2) AT 1
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False) ' ALPHA(2) AT 1
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        ' PadRight only adds spaces and never shortens. A value longer than the
                        ' width reaches VBStrToHPStr whole, and fitting it is up to that call. An
                        ' empty string gives the same blanks as the Nothing branch.
                        If Not IsNothing(Me.RefWhNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefWhNo = QSSHPNET.VBStrToHPStr(Me.RefWhNo.PadRight(2), 2) ' ALPHA(2) AT 3
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2) ' ALPHA(2) AT 3
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        ' The QDBI layout writes RefYrNo at width 4, padding a two-character year
                        ' reference with two spaces. The HP branch writes it at width 2.
                        If Not IsNothing(Me.RefYrNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefYrNo = QSSHPNET.VBStrToHPStr(Me.RefYrNo.PadRight(4), 4) ' ALPHA(2) AT 5
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefYrNo = QSSHPNET.VBStrToHPStr(Space(4), 4) ' ALPHA(2) AT 5
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        ' SoNo has the same width of 6 in both layouts.
                        If Not IsNothing(Me.SoNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .SoNo = QSSHPNET.VBStrToHPStr(Me.SoNo.PadRight(6), 6) ' ALPHA(6) AT 7
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .SoNo = QSSHPNET.VBStrToHPStr(Space(6), 6) ' ALPHA(6) AT 7
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        ' LineNo is kept as text at width 4 in both layouts, so leading zeros or
                        ' spaces in the value are written as given.
                        If Not IsNothing(Me.LineNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .LineNo = QSSHPNET.VBStrToHPStr(Me.LineNo.PadRight(4), 4) ' ALPHA(4) AT 29
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4) ' ALPHA(4) AT 29
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        ' SkNo is the only stock-item key field written in the QDBI layout. Its
                        ' district, warehouse and year parts are HP-only.
                        If Not IsNothing(Me.SkNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .SkNo = QSSHPNET.VBStrToHPStr(Me.SkNo.PadRight(6), 6) ' ALPHA(6) AT 45
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .SkNo = QSSHPNET.VBStrToHPStr(Space(6), 6) ' ALPHA(6) AT 45
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                        .ReceiptAmt = QSSHPNET.VarToQDBISignedNum(Me.ReceiptAmt, 9, 2) ' UNSIGNED(6) AT 51
                        ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                        .Value = QSSHPNET.VarToQDBISignedNum(Me.Value, 9, 2) ' DECIMAL (9,2) AT 54
                        ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        .RatioUoo = QSSHPNET.VarToQDBISignedNum(Me.RatioUoo, 9, 2)
                        ' In this layout both ratios, the line above and this one, are written as
                        ' signed numbers with 9 digits and 2 decimals. In the HP layout they are
                        ' 6-digit whole numbers, so a ratio of 1.5 fits here but has no fraction
                        ' digits there.
                        .RatioUoi = QSSHPNET.VarToQDBISignedNum(Me.RatioUoi, 9, 2)
                        ' DamagedFlag is two characters in both layouts. A missing flag becomes
                        ' two spaces, not a default code.
                        If Not IsNothing(Me.DamagedFlag) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .DamagedFlag = QSSHPNET.VBStrToHPStr(Me.DamagedFlag.PadRight(2), 2) ' ALPHA(2) AT 65
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .DamagedFlag = QSSHPNET.VBStrToHPStr(Space(2), 2) ' ALPHA(2) AT 65
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                        .DateStamp = QSSHPNET.VBDateToHPUnsignedNum(Me.DateStamp) ' UNSIGNED-WHOLE AT 67
                        ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                        .DateAdded = QSSHPNET.VBDateToHPUnsignedNum(Me.DateAdded) ' UNSIGNED-WHOLE AT 70
                        ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                        .DateChged = QSSHPNET.VBDateToHPUnsignedNum(Me.DateChged) ' UNSIGNED-WHOLE AT 73
                        ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        If Not IsNothing(Me.OprIdAdd) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(Me.OprIdAdd.PadRight(8), 8) ' ALPHA(4) AT 76
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(8), 8) ' ALPHA(4) AT 76
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        ' Operator ids are written at width 8 in the QDBI layout and at width 4 in
                        ' the HP layout. A four-character id gains four trailing spaces here.
                        If Not IsNothing(Me.OprIdChg) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .OprIdChg = QSSHPNET.VBStrToHPStr(Me.OprIdChg.PadRight(8), 8) ' ALPHA(4) AT 80
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .OprIdChg = QSSHPNET.VBStrToHPStr(Space(8), 8) ' ALPHA(4) AT 80
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                        .TimeStamp = QSSHPNET.VarToHPUnsignedNum(Me.TimeStamp, 8, 0) ' UNSIGNED-WHOLE AT 84
                        ' *** FD_END_[STORES_RECEIPT] *** //tag for figur

                        AsString = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' A message box is shown before the rethrow, so the call waits until the box
                    ' is closed.
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' The new exception carries the original message and stack trace only as text.
                    ' The original exception is not attached as an inner exception.
                    Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                ' This is the default layout for any format name other than QDBI. Every field of
                ' the record is written here, including Rfu.
                Try
                    ' implement standard interface
                    With sHPInt

                        ' copy values to structure
                        If Not IsNothing(Me.RefDiNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefDiNo = QSSHPNET.VBStrToHPStr(Me.RefDiNo.PadRight(2), 2) ' ALPHA(2) AT 1
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2) ' ALPHA(2) AT 1
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        If Not IsNothing(Me.RefWhNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefWhNo = QSSHPNET.VBStrToHPStr(Me.RefWhNo.PadRight(2), 2) ' ALPHA(2) AT 3
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2) ' ALPHA(2) AT 3
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        ' Here RefYrNo is two characters wide, half the QDBI width.
                        If Not IsNothing(Me.RefYrNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefYrNo = QSSHPNET.VBStrToHPStr(Me.RefYrNo.PadRight(2), 2) ' ALPHA(2) AT 5
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2) ' ALPHA(2) AT 5
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        If Not IsNothing(Me.SoNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .SoNo = QSSHPNET.VBStrToHPStr(Me.SoNo.PadRight(6), 6) ' ALPHA(6) AT 7
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .SoNo = QSSHPNET.VBStrToHPStr(Space(6), 6) ' ALPHA(6) AT 7
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        ' Zero is a text field despite its name. A missing value becomes four
                        ' spaces, not zeros.
                        If Not IsNothing(Me.Zero) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .Zero = QSSHPNET.VBStrToHPStr(Me.Zero.PadRight(4), 4) ' ALPHA(4) AT 13
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .Zero = QSSHPNET.VBStrToHPStr(Space(4), 4) ' ALPHA(4) AT 13
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        ' The second reference block, RefDiNo1 to SoNo1, fills positions 17 to 28
                        ' and is written only in this layout.
                        If Not IsNothing(Me.RefDiNo1) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefDiNo1 = QSSHPNET.VBStrToHPStr(Me.RefDiNo1.PadRight(2), 2) ' ALPHA(2) AT 17
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefDiNo1 = QSSHPNET.VBStrToHPStr(Space(2), 2) ' ALPHA(2) AT 17
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        If Not IsNothing(Me.RefWhNo1) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefWhNo1 = QSSHPNET.VBStrToHPStr(Me.RefWhNo1.PadRight(2), 2) ' ALPHA(2) AT 19
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefWhNo1 = QSSHPNET.VBStrToHPStr(Space(2), 2) ' ALPHA(2) AT 19
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        If Not IsNothing(Me.RefYrNo1) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefYrNo1 = QSSHPNET.VBStrToHPStr(Me.RefYrNo1.PadRight(2), 2) ' ALPHA(2) AT 21
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .RefYrNo1 = QSSHPNET.VBStrToHPStr(Space(2), 2) ' ALPHA(2) AT 21
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        If Not IsNothing(Me.SoNo1) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .SoNo1 = QSSHPNET.VBStrToHPStr(Me.SoNo1.PadRight(6), 6) ' ALPHA(6) AT 23
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .SoNo1 = QSSHPNET.VBStrToHPStr(Space(6), 6) ' ALPHA(6) AT 23
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        If Not IsNothing(Me.LineNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .LineNo = QSSHPNET.VBStrToHPStr(Me.LineNo.PadRight(4), 4) ' ALPHA(4) AT 29
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4) ' ALPHA(4) AT 29
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        ' DiNo, WhNo and YrNo, and SkDiNo, SkWhNo and SkYrNo below, are written
                        ' only in the HP layout.
                        If Not IsNothing(Me.DiNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .DiNo = QSSHPNET.VBStrToHPStr(Me.DiNo.PadRight(2), 2) ' ALPHA(2) AT 33
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2) ' ALPHA(2) AT 33
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        If Not IsNothing(Me.WhNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .WhNo = QSSHPNET.VBStrToHPStr(Me.WhNo.PadRight(2), 2) ' ALPHA(2) AT 35
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .WhNo = QSSHPNET.VBStrToHPStr(Space(2), 2) ' ALPHA(2) AT 35
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        If Not IsNothing(Me.YrNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .YrNo = QSSHPNET.VBStrToHPStr(Me.YrNo.PadRight(2), 2) ' ALPHA(2) AT 37
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2) ' ALPHA(2) AT 37
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        If Not IsNothing(Me.SkDiNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .SkDiNo = QSSHPNET.VBStrToHPStr(Me.SkDiNo.PadRight(2), 2) ' ALPHA(2) AT 39
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .SkDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2) ' ALPHA(2) AT 39
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        If Not IsNothing(Me.SkWhNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .SkWhNo = QSSHPNET.VBStrToHPStr(Me.SkWhNo.PadRight(2), 2) ' ALPHA(2) AT 41
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .SkWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2) ' ALPHA(2) AT 41
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        If Not IsNothing(Me.SkYrNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .SkYrNo = QSSHPNET.VBStrToHPStr(Me.SkYrNo.PadRight(2), 2) ' ALPHA(2) AT 43
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .SkYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2) ' ALPHA(2) AT 43
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        If Not IsNothing(Me.SkNo) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .SkNo = QSSHPNET.VBStrToHPStr(Me.SkNo.PadRight(6), 6) ' ALPHA(6) AT 45
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .SkNo = QSSHPNET.VBStrToHPStr(Space(6), 6) ' ALPHA(6) AT 45
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                        .ReceiptAmt = QSSHPNET.VarToHPUnsignedNum(Me.ReceiptAmt, 6, 0) ' UNSIGNED(6) AT 51
                        ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                        .Value = QSSHPNET.VarToCOMP3(Me.Value, 9, 2) ' DECIMAL (9,2) AT 54
                        ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                        .RatioUoo = QSSHPNET.VarToCOMP(Me.RatioUoo, 6, 0) ' UNSIGNED-WHOLE (6) AT 59
                        ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                        .RatioUoi = QSSHPNET.VarToCOMP(Me.RatioUoi, 6, 0) ' UNSIGNED-WHOLE (6) AT 62
                        ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        If Not IsNothing(Me.DamagedFlag) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .DamagedFlag = QSSHPNET.VBStrToHPStr(Me.DamagedFlag.PadRight(2), 2) ' ALPHA(2) AT 65
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .DamagedFlag = QSSHPNET.VBStrToHPStr(Space(2), 2) ' ALPHA(2) AT 65
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                        .DateStamp = QSSHPNET.VBDateToCOMP(Me.DateStamp) ' UNSIGNED-WHOLE AT 67
                        ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                        .DateAdded = QSSHPNET.VBDateToCOMP(Me.DateAdded) ' UNSIGNED-WHOLE AT 70
                        ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                        .DateChged = QSSHPNET.VBDateToCOMP(Me.DateChged) ' UNSIGNED-WHOLE AT 73
                        ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        If Not IsNothing(Me.OprIdAdd) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(Me.OprIdAdd.PadRight(4), 4) ' ALPHA(4) AT 76
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(4), 4) ' ALPHA(4) AT 76
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        If Not IsNothing(Me.OprIdChg) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .OprIdChg = QSSHPNET.VBStrToHPStr(Me.OprIdChg.PadRight(4), 4) ' ALPHA(4) AT 80
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .OprIdChg = QSSHPNET.VBStrToHPStr(Space(4), 4) ' ALPHA(4) AT 80
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If
                        ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                        .TimeStamp = QSSHPNET.VarToCOMP(Me.TimeStamp, 8, 0) ' UNSIGNED-WHOLE AT 84
                        ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        If Not IsNothing(Me.Rfu) _
                        Then
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .Rfu = QSSHPNET.VBStrToHPStr(Me.Rfu.PadRight(40), 40) ' ALPHA(40) AT 88
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        Else
                            ' *** FD_START_[STORES_RECEIPT] *** //tag for figur
                            .Rfu = QSSHPNET.VBStrToHPStr(Space(40), 40) ' ALPHA(40) AT 88
                            ' *** FD_END_[STORES_RECEIPT] *** //tag for figur
                        End If

                        ' The result is read from the shared buffer right after the last field is
                        ' set. Another call that writes the buffer in between would change what is
                        ' returned.
                        AsString = sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' The HP branch reports failure the same way as the QDBI branch: a message box
                    ' followed by an ApplicationException with the same text.
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' Callers cannot tell from this exception which layout was being built,
                    ' because the text is identical in both branches.
                    Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>STORES_RECEIPT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ' *** FD_END_AS_STRING *** //tag for figur
    End Structure
    ' *** FD_END_PROGRAM_CODE *** //tag for figur
End Class
