' Turns one STOCK_EXT record into a fixed-layout string, in one of two record formats picked by a
' format name. "QDBI" fills the sQDBIInt record and any other name fills sHPInt. In each case the
' structure's fields are copied into slots of set widths: null strings become spaces, and numbers
' and dates go through conversion helpers. The filled record's own AsString gives the result. The
' two branches read the same fields but differ in slot widths, in which helper each field goes
' through, and in whether an Rfu slot is written. A failure shows a message box and is then
' rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase
Imports System.Data.OleDb
Imports System.Exception

Partial Public Class STRSYS

    ' Place STRSYS  TYPE changes here
    ' ------------------------------------------------------------------------------------------------
    ' logical file QSSA
    Partial Public Structure STOCK_EXT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Fills one of two record members from this structure's fields and returns that record's
        ''' AsString. The format name is matched after trimming and upper-casing, so " qdbi " picks
        ''' the same layout as "QDBI". This implements IMasterfileRetriever.AsString, so callers
        ''' that hold only the interface reach this code.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Every path that returns normally sets RetVal, because each branch either assigns it
            ' after building its record or throws from its Catch.
            Dim RetVal As String
            'Select the IMFS picture for data
            Select Case Trim(UCase(DataFormatString))
                ' QDBI layout: wider district (3) and year (4) slots, an 8-character operator slot
                ' and no Rfu slot. The sequence number, date and time stamp go through the HP
                ' unsigned-number helpers instead of the COMP ones.
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' Each text field follows one pattern: Nothing becomes spaces of the
                            ' slot width, and any other value is extended to that width by
                            ' PadRight. PadRight never shortens, so a longer value reaches the
                            ' helper at its own length, and fitting it into the slot is left to
                            ' the helper. Example: DiNo "7" is passed as "7" plus two spaces, with
                            ' width 3 and fill "0".
                            If DiNo IsNot Nothing Then .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0") Else .DiNo = QSSHPNET.InflateString(Space(3), 3, "0")
                            If WhNo IsNot Nothing Then .WhNo = VBStrToHPStr(WhNo.PadRight(2), 2) Else .WhNo = VBStrToHPStr(Space(2), 2)
                            ' The year goes through VBStrToQDBIYear, with a value padded to four
                            ' characters and the pattern "XXXX", instead of the plain string
                            ' helper used for the other text slots.
                            If YrNo IsNot Nothing Then .YrNo = VBStrToQDBIYear(YrNo.PadRight(4), "XXXX") Else .YrNo = VBStrToQDBIYear(Space(4), "XXXX")
                            If SkNo IsNot Nothing Then .SkNo = VBStrToHPStr(SkNo.PadRight(6), 6) Else .SkNo = VBStrToHPStr(Space(6), 6)
                            ' SeqNo is passed unchanged with 4 and 0. The other branch passes the
                            ' same arguments to VarToCOMP, so only the encoding helper differs
                            ' between the layouts.
                            .SeqNo = VarToHPUnsignedNum(SeqNo, 4, 0)
                            ' AddWlNo is read at indexes 0 through 29 into slots AddWlNo_1 through
                            ' AddWlNo_30, each padded to 8. The array must exist and hold at least
                            ' 30 elements. If it does not, the indexing throws inside this Try and
                            ' ends in the Catch below.
                            If AddWlNo(0) IsNot Nothing Then .AddWlNo_1 = VBStrToHPStr(AddWlNo(0).PadRight(8), 8) Else .AddWlNo_1 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(1) IsNot Nothing Then .AddWlNo_2 = VBStrToHPStr(AddWlNo(1).PadRight(8), 8) Else .AddWlNo_2 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(2) IsNot Nothing Then .AddWlNo_3 = VBStrToHPStr(AddWlNo(2).PadRight(8), 8) Else .AddWlNo_3 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(3) IsNot Nothing Then .AddWlNo_4 = VBStrToHPStr(AddWlNo(3).PadRight(8), 8) Else .AddWlNo_4 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(4) IsNot Nothing Then .AddWlNo_5 = VBStrToHPStr(AddWlNo(4).PadRight(8), 8) Else .AddWlNo_5 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(5) IsNot Nothing Then .AddWlNo_6 = VBStrToHPStr(AddWlNo(5).PadRight(8), 8) Else .AddWlNo_6 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(6) IsNot Nothing Then .AddWlNo_7 = VBStrToHPStr(AddWlNo(6).PadRight(8), 8) Else .AddWlNo_7 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(7) IsNot Nothing Then .AddWlNo_8 = VBStrToHPStr(AddWlNo(7).PadRight(8), 8) Else .AddWlNo_8 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(8) IsNot Nothing Then .AddWlNo_9 = VBStrToHPStr(AddWlNo(8).PadRight(8), 8) Else .AddWlNo_9 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(9) IsNot Nothing Then .AddWlNo_10 = VBStrToHPStr(AddWlNo(9).PadRight(8), 8) Else .AddWlNo_10 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(10) IsNot Nothing Then .AddWlNo_11 = VBStrToHPStr(AddWlNo(10).PadRight(8), 8) Else .AddWlNo_11 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(11) IsNot Nothing Then .AddWlNo_12 = VBStrToHPStr(AddWlNo(11).PadRight(8), 8) Else .AddWlNo_12 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(12) IsNot Nothing Then .AddWlNo_13 = VBStrToHPStr(AddWlNo(12).PadRight(8), 8) Else .AddWlNo_13 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(13) IsNot Nothing Then .AddWlNo_14 = VBStrToHPStr(AddWlNo(13).PadRight(8), 8) Else .AddWlNo_14 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(14) IsNot Nothing Then .AddWlNo_15 = VBStrToHPStr(AddWlNo(14).PadRight(8), 8) Else .AddWlNo_15 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(15) IsNot Nothing Then .AddWlNo_16 = VBStrToHPStr(AddWlNo(15).PadRight(8), 8) Else .AddWlNo_16 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(16) IsNot Nothing Then .AddWlNo_17 = VBStrToHPStr(AddWlNo(16).PadRight(8), 8) Else .AddWlNo_17 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(17) IsNot Nothing Then .AddWlNo_18 = VBStrToHPStr(AddWlNo(17).PadRight(8), 8) Else .AddWlNo_18 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(18) IsNot Nothing Then .AddWlNo_19 = VBStrToHPStr(AddWlNo(18).PadRight(8), 8) Else .AddWlNo_19 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(19) IsNot Nothing Then .AddWlNo_20 = VBStrToHPStr(AddWlNo(19).PadRight(8), 8) Else .AddWlNo_20 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(20) IsNot Nothing Then .AddWlNo_21 = VBStrToHPStr(AddWlNo(20).PadRight(8), 8) Else .AddWlNo_21 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(21) IsNot Nothing Then .AddWlNo_22 = VBStrToHPStr(AddWlNo(21).PadRight(8), 8) Else .AddWlNo_22 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(22) IsNot Nothing Then .AddWlNo_23 = VBStrToHPStr(AddWlNo(22).PadRight(8), 8) Else .AddWlNo_23 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(23) IsNot Nothing Then .AddWlNo_24 = VBStrToHPStr(AddWlNo(23).PadRight(8), 8) Else .AddWlNo_24 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(24) IsNot Nothing Then .AddWlNo_25 = VBStrToHPStr(AddWlNo(24).PadRight(8), 8) Else .AddWlNo_25 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(25) IsNot Nothing Then .AddWlNo_26 = VBStrToHPStr(AddWlNo(25).PadRight(8), 8) Else .AddWlNo_26 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(26) IsNot Nothing Then .AddWlNo_27 = VBStrToHPStr(AddWlNo(26).PadRight(8), 8) Else .AddWlNo_27 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(27) IsNot Nothing Then .AddWlNo_28 = VBStrToHPStr(AddWlNo(27).PadRight(8), 8) Else .AddWlNo_28 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(28) IsNot Nothing Then .AddWlNo_29 = VBStrToHPStr(AddWlNo(28).PadRight(8), 8) Else .AddWlNo_29 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(29) IsNot Nothing Then .AddWlNo_30 = VBStrToHPStr(AddWlNo(29).PadRight(8), 8) Else .AddWlNo_30 = VBStrToHPStr(Space(8), 8)
                            ' DateChged is converted with no null check here, so the helper alone
                            ' decides what an unset date becomes.
                            .DateChged = VBDateToHPUnsignedNum(DateChged)
                            ' Example: OprIdChg "OP1" is passed as "OP1" followed by five spaces
                            ' for this 8-wide slot, while the other layout pads it to only 4.
                            If OprIdChg IsNot Nothing Then .OprIdChg = VBStrToHPStr(OprIdChg.PadRight(8), 8) Else .OprIdChg = VBStrToHPStr(Space(8), 8)
                            ' TimeStamp uses the arguments 8 and 0 in both layouts; only the
                            ' helper changes.
                            .TimeStamp = VarToHPUnsignedNum(TimeStamp, 8, 0)
                        End With
                        ' The returned text comes from the filled record's own AsString, so the
                        ' final layout is set by that record type, not by this method.
                        RetVal = sQDBIInt.AsString
                    Catch ex As Exception
                        ' The message box blocks until it is dismissed, so the exception below is
                        ' raised only after the user responds.
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>STOCK_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The new ApplicationException carries the original message and stack
                        ' trace only as text. The original exception object is not attached, so
                        ' callers cannot catch the failure by its own type.
                        Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>STOCK_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Any format name other than QDBI, after trimming and upper-casing, uses this
                ' layout. It has 2-character district and year slots, a 4-character operator slot,
                ' COMP helpers for the numbers and the date, and a trailing 40-character Rfu slot.
                Case Else
                    Try
                        ' Unlike the QDBI branch, DiNo here is a plain 2-wide string with no "0"
                        ' fill, so "7" is passed as "7" and one space.
                        With sHPInt
                            'SEE QSSA FILE FOR VARIABLE DECLARATIONS
                            If DiNo IsNot Nothing Then .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2) Else .DiNo = VBStrToHPStr(Space(2), 2)

                            If WhNo IsNot Nothing Then .WhNo = VBStrToHPStr(WhNo.PadRight(2), 2) Else .WhNo = VBStrToHPStr(Space(2), 2)
                            ' Here the year is treated like any text field: two characters, with
                            ' no year helper.
                            If YrNo IsNot Nothing Then .YrNo = VBStrToHPStr(YrNo.PadRight(2), 2) Else .YrNo = VBStrToHPStr(Space(2), 2)
                            If SkNo IsNot Nothing Then .SkNo = VBStrToHPStr(SkNo.PadRight(6), 6) Else .SkNo = VBStrToHPStr(Space(6), 6)
                            ' The sequence number keeps the arguments 4 and 0 from the QDBI branch
                            ' but is encoded by VarToCOMP.
                            .SeqNo = VarToCOMP(SeqNo, 4, 0)
                            ' This is the same 30-slot mapping as in the QDBI branch, so AddWlNo
                            ' again needs at least 30 elements, or the Catch below is reached.
                            If AddWlNo(0) IsNot Nothing Then .AddWlNo_1 = VBStrToHPStr(AddWlNo(0).PadRight(8), 8) Else .AddWlNo_1 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(1) IsNot Nothing Then .AddWlNo_2 = VBStrToHPStr(AddWlNo(1).PadRight(8), 8) Else .AddWlNo_2 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(2) IsNot Nothing Then .AddWlNo_3 = VBStrToHPStr(AddWlNo(2).PadRight(8), 8) Else .AddWlNo_3 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(3) IsNot Nothing Then .AddWlNo_4 = VBStrToHPStr(AddWlNo(3).PadRight(8), 8) Else .AddWlNo_4 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(4) IsNot Nothing Then .AddWlNo_5 = VBStrToHPStr(AddWlNo(4).PadRight(8), 8) Else .AddWlNo_5 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(5) IsNot Nothing Then .AddWlNo_6 = VBStrToHPStr(AddWlNo(5).PadRight(8), 8) Else .AddWlNo_6 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(6) IsNot Nothing Then .AddWlNo_7 = VBStrToHPStr(AddWlNo(6).PadRight(8), 8) Else .AddWlNo_7 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(7) IsNot Nothing Then .AddWlNo_8 = VBStrToHPStr(AddWlNo(7).PadRight(8), 8) Else .AddWlNo_8 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(8) IsNot Nothing Then .AddWlNo_9 = VBStrToHPStr(AddWlNo(8).PadRight(8), 8) Else .AddWlNo_9 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(9) IsNot Nothing Then .AddWlNo_10 = VBStrToHPStr(AddWlNo(9).PadRight(8), 8) Else .AddWlNo_10 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(10) IsNot Nothing Then .AddWlNo_11 = VBStrToHPStr(AddWlNo(10).PadRight(8), 8) Else .AddWlNo_11 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(11) IsNot Nothing Then .AddWlNo_12 = VBStrToHPStr(AddWlNo(11).PadRight(8), 8) Else .AddWlNo_12 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(12) IsNot Nothing Then .AddWlNo_13 = VBStrToHPStr(AddWlNo(12).PadRight(8), 8) Else .AddWlNo_13 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(13) IsNot Nothing Then .AddWlNo_14 = VBStrToHPStr(AddWlNo(13).PadRight(8), 8) Else .AddWlNo_14 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(14) IsNot Nothing Then .AddWlNo_15 = VBStrToHPStr(AddWlNo(14).PadRight(8), 8) Else .AddWlNo_15 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(15) IsNot Nothing Then .AddWlNo_16 = VBStrToHPStr(AddWlNo(15).PadRight(8), 8) Else .AddWlNo_16 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(16) IsNot Nothing Then .AddWlNo_17 = VBStrToHPStr(AddWlNo(16).PadRight(8), 8) Else .AddWlNo_17 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(17) IsNot Nothing Then .AddWlNo_18 = VBStrToHPStr(AddWlNo(17).PadRight(8), 8) Else .AddWlNo_18 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(18) IsNot Nothing Then .AddWlNo_19 = VBStrToHPStr(AddWlNo(18).PadRight(8), 8) Else .AddWlNo_19 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(19) IsNot Nothing Then .AddWlNo_20 = VBStrToHPStr(AddWlNo(19).PadRight(8), 8) Else .AddWlNo_20 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(20) IsNot Nothing Then .AddWlNo_21 = VBStrToHPStr(AddWlNo(20).PadRight(8), 8) Else .AddWlNo_21 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(21) IsNot Nothing Then .AddWlNo_22 = VBStrToHPStr(AddWlNo(21).PadRight(8), 8) Else .AddWlNo_22 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(22) IsNot Nothing Then .AddWlNo_23 = VBStrToHPStr(AddWlNo(22).PadRight(8), 8) Else .AddWlNo_23 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(23) IsNot Nothing Then .AddWlNo_24 = VBStrToHPStr(AddWlNo(23).PadRight(8), 8) Else .AddWlNo_24 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(24) IsNot Nothing Then .AddWlNo_25 = VBStrToHPStr(AddWlNo(24).PadRight(8), 8) Else .AddWlNo_25 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(25) IsNot Nothing Then .AddWlNo_26 = VBStrToHPStr(AddWlNo(25).PadRight(8), 8) Else .AddWlNo_26 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(26) IsNot Nothing Then .AddWlNo_27 = VBStrToHPStr(AddWlNo(26).PadRight(8), 8) Else .AddWlNo_27 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(27) IsNot Nothing Then .AddWlNo_28 = VBStrToHPStr(AddWlNo(27).PadRight(8), 8) Else .AddWlNo_28 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(28) IsNot Nothing Then .AddWlNo_29 = VBStrToHPStr(AddWlNo(28).PadRight(8), 8) Else .AddWlNo_29 = VBStrToHPStr(Space(8), 8)
                            If AddWlNo(29) IsNot Nothing Then .AddWlNo_30 = VBStrToHPStr(AddWlNo(29).PadRight(8), 8) Else .AddWlNo_30 = VBStrToHPStr(Space(8), 8)
                            ' The date goes through VBDateToCOMP, with no null check, as the
                            ' counterpart of VBDateToHPUnsignedNum in the QDBI branch.
                            .DateChged = VBDateToCOMP(DateChged)
                            ' In this four-wide slot, "OP1" becomes "OP1" and one space. A value
                            ' longer than 4 reaches VBStrToHPStr unshortened.
                            If OprIdChg IsNot Nothing Then .OprIdChg = VBStrToHPStr(OprIdChg.PadRight(4), 4) Else .OprIdChg = VBStrToHPStr(Space(4), 4)
                            .TimeStamp = VarToCOMP(TimeStamp, 8, 0)
                            ' Rfu is written only in this layout, and a null Rfu becomes 40
                            ' spaces.
                            If Rfu IsNot Nothing Then .Rfu = VBStrToHPStr(Rfu.PadRight(40), 40) Else .Rfu = VBStrToHPStr(Space(40), 40)
                        End With
                        ' The result comes from sHPInt's own AsString, so the width and helper
                        ' differences between the branches show up in the returned text.
                        RetVal = sHPInt.AsString
                    Catch ex As Exception
                        ' The handling matches the QDBI branch: the message box is shown first,
                        ' then the failure is rethrown with only its message and stack trace as
                        ' text.
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>STOCK_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>STOCK_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            ' Assigning to the function name returns RetVal. This line is reached only when one
            ' branch finished, because both Catch blocks throw.
            AsString = RetVal
        End Function
    End Structure

End Class
