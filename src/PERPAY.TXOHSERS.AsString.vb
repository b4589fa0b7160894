' Converts the twelve-slot TXOHSERS data into one string, in one of two layouts chosen by a format
' name. AsString copies each member of the structure into a staging value. It fills sQDBIInt for
' the name "QDBI" and sHPInt for every other name, converts dates, rates and text through QSSHPNET
' helpers, and pads each text slot to a fixed width. It then returns the staging value's own
' AsString. The chosen staging value is overwritten on each call and keeps those values
' afterwards, while the other one is left as it was. Any failure is shown in a message box and
' then rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

   Partial Public Structure TXOHSERS
      Implements IMasterfileRetriever

#Region " Structure Implementation "

      ''' <summary>
      ''' AsString fulfils IMasterfileRetriever.AsString, so callers holding only the interface
      ''' reach this code. The format name is the only input, and all record data comes from the
      ''' structure's own members.
      ''' </summary>
      Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
         ' SourceString holds the normalised format name, so the branch test does not depend on
         ' letter case or on surrounding spaces.
         Dim SourceString As String

         ' Trim(UCase(...)) turns " qdbi " into "QDBI", which takes the first branch. A name such
         ' as "QDB", "QDBI2" or an empty string compares unequal and falls to the second layout,
         ' so an unknown format name raises no error.
         SourceString = Trim(UCase(DataFormatString))

         ' Only the exact text QDBI, after normalising, selects this layout. Every other value
         ' goes to the Else branch, which fills sHPInt instead.
         If SourceString = "QDBI" Then

            ' The Try covers every conversion and the final AsString call. A failure in any single
            ' member therefore aborts the whole result rather than returning a partly built
            ' string.
            Try
               ' Each leading dot below writes into sQDBIInt. Nothing is cleared first, so the
               ' members assigned here are replaced on each QDBI call and stay in sQDBIInt
               ' afterwards.
               With sQDBIInt
                  ' In this layout both dates pass through VBDateToHPUnsignedNum. The second
                  ' layout uses VBDateToCOMP for the same two members, so the same date is stored
                  ' in a different form depending on the format name.
                  .TxohsersEffDate = QSSHPNET.VBDateToHPUnsignedNum(TxohsersEffDate)
                  .TxohsersAuditDate = QSSHPNET.VBDateToHPUnsignedNum(TxohsersAuditDate)

                  ' A Nothing audit id is replaced by Space(8), so a missing value and an empty
                  ' string both end up as eight blanks. PadRight(8) turns "AB" into "AB" followed
                  ' by six spaces, giving the same eight-character width.
                  If TxohsersAuditId IsNot Nothing Then
                     ' PadRight only lengthens a string, so an id longer than eight characters
                     ' reaches VBStrToHPStr at full length. Any shortening to the width argument 8
                     ' is left to that call. The QDBI layout uses width 8 here, while the other
                     ' layout uses 4.
                     .TxohsersAuditId = (QSSHPNET.VBStrToHPStr(TxohsersAuditId.PadRight(8), 8))
                  Else
                     .TxohsersAuditId = (QSSHPNET.VBStrToHPStr((Space(8)), 8))
                  End If

                  ' The comment slot is 30 wide in both layouts. Nothing becomes 30 spaces, and
                  ' "PAID" becomes "PAID" plus 26 spaces.
                  If TxohsersComment IsNot Nothing Then
                     .TxohsersComment = (QSSHPNET.VBStrToHPStr(TxohsersComment.PadRight(30), 30))
                  Else
                     .TxohsersComment = (QSSHPNET.VBStrToHPStr((Space(30)), 30))
                  End If

                  ' The rate goes through VarToHPUnsignedNum with the arguments 0 and 6. The same
                  ' pair is used for every employee and employer rate below and, with VarToCOMP,
                  ' in the other layout.
                  .TxohsersErRate = QSSHPNET.VarToHPUnsignedNum(TxohsersErRate, 0, 6)

                  ' The Ac slots at indexes 0 through 11 map to members TxohsersAc_1 through
                  ' TxohsersAc_12, so array index n lands in member n+1. Each slot is two
                  ' characters wide: a single "A" becomes "A " and Nothing becomes two spaces.
                  If TxohsersAc(0) IsNot Nothing Then
                     .TxohsersAc_1 = QSSHPNET.VBStrToHPStr(TxohsersAc(0).PadRight(2), 2)
                  Else
                     .TxohsersAc_1 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(1) IsNot Nothing Then
                     .TxohsersAc_2 = QSSHPNET.VBStrToHPStr(TxohsersAc(1).PadRight(2), 2)
                  Else
                     .TxohsersAc_2 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(2) IsNot Nothing Then
                     .TxohsersAc_3 = QSSHPNET.VBStrToHPStr(TxohsersAc(2).PadRight(2), 2)
                  Else
                     .TxohsersAc_3 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(3) IsNot Nothing Then
                     .TxohsersAc_4 = QSSHPNET.VBStrToHPStr(TxohsersAc(3).PadRight(2), 2)
                  Else
                     .TxohsersAc_4 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(4) IsNot Nothing Then
                     .TxohsersAc_5 = QSSHPNET.VBStrToHPStr(TxohsersAc(4).PadRight(2), 2)
                  Else
                     .TxohsersAc_5 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(5) IsNot Nothing Then
                     .TxohsersAc_6 = QSSHPNET.VBStrToHPStr(TxohsersAc(5).PadRight(2), 2)
                  Else
                     .TxohsersAc_6 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(6) IsNot Nothing Then
                     .TxohsersAc_7 = QSSHPNET.VBStrToHPStr(TxohsersAc(6).PadRight(2), 2)
                  Else
                     .TxohsersAc_7 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(7) IsNot Nothing Then
                     .TxohsersAc_8 = QSSHPNET.VBStrToHPStr(TxohsersAc(7).PadRight(2), 2)
                  Else
                     .TxohsersAc_8 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(8) IsNot Nothing Then
                     .TxohsersAc_9 = QSSHPNET.VBStrToHPStr(TxohsersAc(8).PadRight(2), 2)
                  Else
                     .TxohsersAc_9 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(9) IsNot Nothing Then
                     .TxohsersAc_10 = QSSHPNET.VBStrToHPStr(TxohsersAc(9).PadRight(2), 2)
                  Else
                     .TxohsersAc_10 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(10) IsNot Nothing Then
                     .TxohsersAc_11 = QSSHPNET.VBStrToHPStr(TxohsersAc(10).PadRight(2), 2)
                  Else
                     .TxohsersAc_11 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  ' TxohsersAc(11) is the highest index read, so the array needs at least twelve
                  ' elements. A shorter array, or a Nothing array, raises an exception here or
                  ' earlier. The Catch then shows a message box and throws an ApplicationException
                  ' instead of returning a result.
                  If TxohsersAc(11) IsNot Nothing Then
                     .TxohsersAc_12 = QSSHPNET.VBStrToHPStr(TxohsersAc(11).PadRight(2), 2)
                  Else
                     .TxohsersAc_12 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  ' The Ts slots follow the same index-to-member mapping but are one character
                  ' wide, so Nothing or an empty string becomes a single space. A longer value
                  ' such as "XY" is passed whole, because PadRight(1) does not cut it.
                  If TxohsersTs(0) IsNot Nothing Then
                     .TxohsersTs_1 = QSSHPNET.VBStrToHPStr(TxohsersTs(0).PadRight(1), 1)
                  Else
                     .TxohsersTs_1 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(1) IsNot Nothing Then
                     .TxohsersTs_2 = QSSHPNET.VBStrToHPStr(TxohsersTs(1).PadRight(1), 1)
                  Else
                     .TxohsersTs_2 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(2) IsNot Nothing Then
                     .TxohsersTs_3 = QSSHPNET.VBStrToHPStr(TxohsersTs(2).PadRight(1), 1)
                  Else
                     .TxohsersTs_3 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(3) IsNot Nothing Then
                     .TxohsersTs_4 = QSSHPNET.VBStrToHPStr(TxohsersTs(3).PadRight(1), 1)
                  Else
                     .TxohsersTs_4 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(4) IsNot Nothing Then
                     .TxohsersTs_5 = QSSHPNET.VBStrToHPStr(TxohsersTs(4).PadRight(1), 1)
                  Else
                     .TxohsersTs_5 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(5) IsNot Nothing Then
                     .TxohsersTs_6 = QSSHPNET.VBStrToHPStr(TxohsersTs(5).PadRight(1), 1)
                  Else
                     .TxohsersTs_6 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(6) IsNot Nothing Then
                     .TxohsersTs_7 = QSSHPNET.VBStrToHPStr(TxohsersTs(6).PadRight(1), 1)
                  Else
                     .TxohsersTs_7 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(7) IsNot Nothing Then
                     .TxohsersTs_8 = QSSHPNET.VBStrToHPStr(TxohsersTs(7).PadRight(1), 1)
                  Else
                     .TxohsersTs_8 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(8) IsNot Nothing Then
                     .TxohsersTs_9 = QSSHPNET.VBStrToHPStr(TxohsersTs(8).PadRight(1), 1)
                  Else
                     .TxohsersTs_9 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(9) IsNot Nothing Then
                     .TxohsersTs_10 = QSSHPNET.VBStrToHPStr(TxohsersTs(9).PadRight(1), 1)
                  Else
                     .TxohsersTs_10 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(10) IsNot Nothing Then
                     .TxohsersTs_11 = QSSHPNET.VBStrToHPStr(TxohsersTs(10).PadRight(1), 1)
                  Else
                     .TxohsersTs_11 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(11) IsNot Nothing Then
                     .TxohsersTs_12 = QSSHPNET.VBStrToHPStr(TxohsersTs(11).PadRight(1), 1)
                  Else
                     .TxohsersTs_12 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  ' The Ic slots repeat the Ts pattern: twelve one-character members filled from
                  ' indexes 0 to 11, with Nothing written as one space. Index 11 must exist or the
                  ' Catch path runs.
                  If TxohsersIc(0) IsNot Nothing Then
                     .TxohsersIc_1 = QSSHPNET.VBStrToHPStr(TxohsersIc(0).PadRight(1), 1)
                  Else
                     .TxohsersIc_1 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(1) IsNot Nothing Then
                     .TxohsersIc_2 = QSSHPNET.VBStrToHPStr(TxohsersIc(1).PadRight(1), 1)
                  Else
                     .TxohsersIc_2 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(2) IsNot Nothing Then
                     .TxohsersIc_3 = QSSHPNET.VBStrToHPStr(TxohsersIc(2).PadRight(1), 1)
                  Else
                     .TxohsersIc_3 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(3) IsNot Nothing Then
                     .TxohsersIc_4 = QSSHPNET.VBStrToHPStr(TxohsersIc(3).PadRight(1), 1)
                  Else
                     .TxohsersIc_4 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(4) IsNot Nothing Then
                     .TxohsersIc_5 = QSSHPNET.VBStrToHPStr(TxohsersIc(4).PadRight(1), 1)
                  Else
                     .TxohsersIc_5 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(5) IsNot Nothing Then
                     .TxohsersIc_6 = QSSHPNET.VBStrToHPStr(TxohsersIc(5).PadRight(1), 1)
                  Else
                     .TxohsersIc_6 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(6) IsNot Nothing Then
                     .TxohsersIc_7 = QSSHPNET.VBStrToHPStr(TxohsersIc(6).PadRight(1), 1)
                  Else
                     .TxohsersIc_7 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(7) IsNot Nothing Then
                     .TxohsersIc_8 = QSSHPNET.VBStrToHPStr(TxohsersIc(7).PadRight(1), 1)
                  Else
                     .TxohsersIc_8 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(8) IsNot Nothing Then
                     .TxohsersIc_9 = QSSHPNET.VBStrToHPStr(TxohsersIc(8).PadRight(1), 1)
                  Else
                     .TxohsersIc_9 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(9) IsNot Nothing Then
                     .TxohsersIc_10 = QSSHPNET.VBStrToHPStr(TxohsersIc(9).PadRight(1), 1)
                  Else
                     .TxohsersIc_10 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(10) IsNot Nothing Then
                     .TxohsersIc_11 = QSSHPNET.VBStrToHPStr(TxohsersIc(10).PadRight(1), 1)
                  Else
                     .TxohsersIc_11 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(11) IsNot Nothing Then
                     .TxohsersIc_12 = QSSHPNET.VBStrToHPStr(TxohsersIc(11).PadRight(1), 1)
                  Else
                     .TxohsersIc_12 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  ' The employee rates are passed straight to VarToHPUnsignedNum with no Nothing
                  ' test in this method, so how an empty element is stored rests on that call.
                  ' Index n again lands in member n+1, and all twelve use the same 0 and 6
                  ' arguments.
                  .TxohsersEmpeRate_1 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmpeRate(0), 0, 6)
                  .TxohsersEmpeRate_2 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmpeRate(1), 0, 6)
                  .TxohsersEmpeRate_3 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmpeRate(2), 0, 6)
                  .TxohsersEmpeRate_4 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmpeRate(3), 0, 6)
                  .TxohsersEmpeRate_5 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmpeRate(4), 0, 6)
                  .TxohsersEmpeRate_6 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmpeRate(5), 0, 6)
                  .TxohsersEmpeRate_7 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmpeRate(6), 0, 6)
                  .TxohsersEmpeRate_8 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmpeRate(7), 0, 6)
                  .TxohsersEmpeRate_9 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmpeRate(8), 0, 6)
                  .TxohsersEmpeRate_10 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmpeRate(9), 0, 6)
                  .TxohsersEmpeRate_11 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmpeRate(10), 0, 6)
                  .TxohsersEmpeRate_12 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmpeRate(11), 0, 6)
                  ' The employer rates mirror the employee rates, with twelve elements mapped to
                  ' TxohsersEmprRate_1 through _12. Both rate arrays need at least twelve
                  ' elements, or the Catch path runs.
                  .TxohsersEmprRate_1 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmprRate(0), 0, 6)
                  .TxohsersEmprRate_2 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmprRate(1), 0, 6)
                  .TxohsersEmprRate_3 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmprRate(2), 0, 6)
                  .TxohsersEmprRate_4 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmprRate(3), 0, 6)
                  .TxohsersEmprRate_5 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmprRate(4), 0, 6)
                  .TxohsersEmprRate_6 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmprRate(5), 0, 6)
                  .TxohsersEmprRate_7 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmprRate(6), 0, 6)
                  .TxohsersEmprRate_8 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmprRate(7), 0, 6)
                  .TxohsersEmprRate_9 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmprRate(8), 0, 6)
                  .TxohsersEmprRate_10 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmprRate(9), 0, 6)
                  .TxohsersEmprRate_11 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmprRate(10), 0, 6)
                  .TxohsersEmprRate_12 = QSSHPNET.VarToHPUnsignedNum(TxohsersEmprRate(11), 0, 6)

                  ' sQDBIInt's own parameterless AsString builds the returned text only after
                  ' every member above is set. The output's field order and layout therefore come
                  ' from that type, not from this method. Returning from inside the With and Try
                  ' exits the function directly.
                  Return sQDBIInt.AsString
               End With

            Catch ex As Exception
               ' MsgBox waits until the user dismisses it, so on a failure the caller does not
               ' receive the exception until then. The box shows the original message and stack
               ' trace.
               MsgBox("Error in public AsString.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               ' The new ApplicationException is built from a string alone, so the original
               ' exception is not attached as InnerException. Its message and stack trace survive
               ' only as text inside the new message.
               Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

         Else

            ' The second layout is built the same way but into sHPInt. It uses VBDateToCOMP and
            ' VarToCOMP for dates and rates and a narrower audit id, and sQDBIInt is not touched
            ' on this path.
            Try
               ' As with sQDBIInt, the assignments stay in sHPInt between calls, and each call
               ' with a non-QDBI name overwrites the members set here.
               With sHPInt
                  ' Both dates use VBDateToCOMP here instead of VBDateToHPUnsignedNum. The date
                  ' conversion is the first difference between the two branches.
                  .TxohsersEffDate = QSSHPNET.VBDateToCOMP(TxohsersEffDate)
                  .TxohsersAuditDate = QSSHPNET.VBDateToCOMP(TxohsersAuditDate)

                  ' The audit id is four wide here, against eight in the QDBI layout. "AB" becomes
                  ' "AB" plus two spaces, Nothing becomes four spaces, and a six-character id
                  ' passes unshortened to VBStrToHPStr with width 4.
                  If TxohsersAuditId IsNot Nothing Then
                     .TxohsersAuditId = (QSSHPNET.VBStrToHPStr(TxohsersAuditId.PadRight(4), 4))
                  Else
                     .TxohsersAuditId = (QSSHPNET.VBStrToHPStr((Space(4)), 4))
                  End If

                  ' The comment width matches the QDBI branch at 30 characters. The two branches
                  ' set it separately, so changing one leaves the other as it is.
                  If TxohsersComment IsNot Nothing Then
                     .TxohsersComment = (QSSHPNET.VBStrToHPStr(TxohsersComment.PadRight(30), 30))
                  Else
                     .TxohsersComment = (QSSHPNET.VBStrToHPStr((Space(30)), 30))
                  End If

                  ' VarToCOMP takes the same 0 and 6 arguments that VarToHPUnsignedNum took in the
                  ' QDBI branch. Only the conversion applied to the rate differs between the
                  ' layouts.
                  .TxohsersErRate = QSSHPNET.VarToCOMP(TxohsersErRate, 0, 6)

                  ' The Ac, Ts and Ic blocks that follow repeat the QDBI branch line for line,
                  ' with identical widths of 2, 1 and 1 and the same index n to member n+1
                  ' mapping. Only the receiving value, sHPInt, differs.
                  If TxohsersAc(0) IsNot Nothing Then
                     .TxohsersAc_1 = QSSHPNET.VBStrToHPStr(TxohsersAc(0).PadRight(2), 2)
                  Else
                     .TxohsersAc_1 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(1) IsNot Nothing Then
                     .TxohsersAc_2 = QSSHPNET.VBStrToHPStr(TxohsersAc(1).PadRight(2), 2)
                  Else
                     .TxohsersAc_2 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(2) IsNot Nothing Then
                     .TxohsersAc_3 = QSSHPNET.VBStrToHPStr(TxohsersAc(2).PadRight(2), 2)
                  Else
                     .TxohsersAc_3 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(3) IsNot Nothing Then
                     .TxohsersAc_4 = QSSHPNET.VBStrToHPStr(TxohsersAc(3).PadRight(2), 2)
                  Else
                     .TxohsersAc_4 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(4) IsNot Nothing Then
                     .TxohsersAc_5 = QSSHPNET.VBStrToHPStr(TxohsersAc(4).PadRight(2), 2)
                  Else
                     .TxohsersAc_5 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(5) IsNot Nothing Then
                     .TxohsersAc_6 = QSSHPNET.VBStrToHPStr(TxohsersAc(5).PadRight(2), 2)
                  Else
                     .TxohsersAc_6 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(6) IsNot Nothing Then
                     .TxohsersAc_7 = QSSHPNET.VBStrToHPStr(TxohsersAc(6).PadRight(2), 2)
                  Else
                     .TxohsersAc_7 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(7) IsNot Nothing Then
                     .TxohsersAc_8 = QSSHPNET.VBStrToHPStr(TxohsersAc(7).PadRight(2), 2)
                  Else
                     .TxohsersAc_8 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(8) IsNot Nothing Then
                     .TxohsersAc_9 = QSSHPNET.VBStrToHPStr(TxohsersAc(8).PadRight(2), 2)
                  Else
                     .TxohsersAc_9 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(9) IsNot Nothing Then
                     .TxohsersAc_10 = QSSHPNET.VBStrToHPStr(TxohsersAc(9).PadRight(2), 2)
                  Else
                     .TxohsersAc_10 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(10) IsNot Nothing Then
                     .TxohsersAc_11 = QSSHPNET.VBStrToHPStr(TxohsersAc(10).PadRight(2), 2)
                  Else
                     .TxohsersAc_11 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  If TxohsersAc(11) IsNot Nothing Then
                     .TxohsersAc_12 = QSSHPNET.VBStrToHPStr(TxohsersAc(11).PadRight(2), 2)
                  Else
                     .TxohsersAc_12 = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                  End If

                  ' Each Ts member is one character: "Y" stays "Y" and Nothing becomes a single
                  ' space, exactly as in the QDBI branch.
                  If TxohsersTs(0) IsNot Nothing Then
                     .TxohsersTs_1 = QSSHPNET.VBStrToHPStr(TxohsersTs(0).PadRight(1), 1)
                  Else
                     .TxohsersTs_1 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(1) IsNot Nothing Then
                     .TxohsersTs_2 = QSSHPNET.VBStrToHPStr(TxohsersTs(1).PadRight(1), 1)
                  Else
                     .TxohsersTs_2 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(2) IsNot Nothing Then
                     .TxohsersTs_3 = QSSHPNET.VBStrToHPStr(TxohsersTs(2).PadRight(1), 1)
                  Else
                     .TxohsersTs_3 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(3) IsNot Nothing Then
                     .TxohsersTs_4 = QSSHPNET.VBStrToHPStr(TxohsersTs(3).PadRight(1), 1)
                  Else
                     .TxohsersTs_4 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(4) IsNot Nothing Then
                     .TxohsersTs_5 = QSSHPNET.VBStrToHPStr(TxohsersTs(4).PadRight(1), 1)
                  Else
                     .TxohsersTs_5 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(5) IsNot Nothing Then
                     .TxohsersTs_6 = QSSHPNET.VBStrToHPStr(TxohsersTs(5).PadRight(1), 1)
                  Else
                     .TxohsersTs_6 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(6) IsNot Nothing Then
                     .TxohsersTs_7 = QSSHPNET.VBStrToHPStr(TxohsersTs(6).PadRight(1), 1)
                  Else
                     .TxohsersTs_7 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(7) IsNot Nothing Then
                     .TxohsersTs_8 = QSSHPNET.VBStrToHPStr(TxohsersTs(7).PadRight(1), 1)
                  Else
                     .TxohsersTs_8 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(8) IsNot Nothing Then
                     .TxohsersTs_9 = QSSHPNET.VBStrToHPStr(TxohsersTs(8).PadRight(1), 1)
                  Else
                     .TxohsersTs_9 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(9) IsNot Nothing Then
                     .TxohsersTs_10 = QSSHPNET.VBStrToHPStr(TxohsersTs(9).PadRight(1), 1)
                  Else
                     .TxohsersTs_10 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(10) IsNot Nothing Then
                     .TxohsersTs_11 = QSSHPNET.VBStrToHPStr(TxohsersTs(10).PadRight(1), 1)
                  Else
                     .TxohsersTs_11 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersTs(11) IsNot Nothing Then
                     .TxohsersTs_12 = QSSHPNET.VBStrToHPStr(TxohsersTs(11).PadRight(1), 1)
                  Else
                     .TxohsersTs_12 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  ' Ic is the last of the text arrays to be filled. As with Ac and Ts, index 11
                  ' must exist or the Catch below runs.
                  If TxohsersIc(0) IsNot Nothing Then
                     .TxohsersIc_1 = QSSHPNET.VBStrToHPStr(TxohsersIc(0).PadRight(1), 1)
                  Else
                     .TxohsersIc_1 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(1) IsNot Nothing Then
                     .TxohsersIc_2 = QSSHPNET.VBStrToHPStr(TxohsersIc(1).PadRight(1), 1)
                  Else
                     .TxohsersIc_2 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(2) IsNot Nothing Then
                     .TxohsersIc_3 = QSSHPNET.VBStrToHPStr(TxohsersIc(2).PadRight(1), 1)
                  Else
                     .TxohsersIc_3 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(3) IsNot Nothing Then
                     .TxohsersIc_4 = QSSHPNET.VBStrToHPStr(TxohsersIc(3).PadRight(1), 1)
                  Else
                     .TxohsersIc_4 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(4) IsNot Nothing Then
                     .TxohsersIc_5 = QSSHPNET.VBStrToHPStr(TxohsersIc(4).PadRight(1), 1)
                  Else
                     .TxohsersIc_5 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(5) IsNot Nothing Then
                     .TxohsersIc_6 = QSSHPNET.VBStrToHPStr(TxohsersIc(5).PadRight(1), 1)
                  Else
                     .TxohsersIc_6 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(6) IsNot Nothing Then
                     .TxohsersIc_7 = QSSHPNET.VBStrToHPStr(TxohsersIc(6).PadRight(1), 1)
                  Else
                     .TxohsersIc_7 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(7) IsNot Nothing Then
                     .TxohsersIc_8 = QSSHPNET.VBStrToHPStr(TxohsersIc(7).PadRight(1), 1)
                  Else
                     .TxohsersIc_8 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(8) IsNot Nothing Then
                     .TxohsersIc_9 = QSSHPNET.VBStrToHPStr(TxohsersIc(8).PadRight(1), 1)
                  Else
                     .TxohsersIc_9 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(9) IsNot Nothing Then
                     .TxohsersIc_10 = QSSHPNET.VBStrToHPStr(TxohsersIc(9).PadRight(1), 1)
                  Else
                     .TxohsersIc_10 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(10) IsNot Nothing Then
                     .TxohsersIc_11 = QSSHPNET.VBStrToHPStr(TxohsersIc(10).PadRight(1), 1)
                  Else
                     .TxohsersIc_11 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  If TxohsersIc(11) IsNot Nothing Then
                     .TxohsersIc_12 = QSSHPNET.VBStrToHPStr(TxohsersIc(11).PadRight(1), 1)
                  Else
                     .TxohsersIc_12 = QSSHPNET.VBStrToHPStr((Space(1)), 1)
                  End If

                  ' The employee rates use VarToCOMP here, with index n going to member n+1 across
                  ' twelve members. Elements are not checked for Nothing in this method.
                  .TxohsersEmpeRate_1 = QSSHPNET.VarToCOMP(TxohsersEmpeRate(0), 0, 6)
                  .TxohsersEmpeRate_2 = QSSHPNET.VarToCOMP(TxohsersEmpeRate(1), 0, 6)
                  .TxohsersEmpeRate_3 = QSSHPNET.VarToCOMP(TxohsersEmpeRate(2), 0, 6)
                  .TxohsersEmpeRate_4 = QSSHPNET.VarToCOMP(TxohsersEmpeRate(3), 0, 6)
                  .TxohsersEmpeRate_5 = QSSHPNET.VarToCOMP(TxohsersEmpeRate(4), 0, 6)
                  .TxohsersEmpeRate_6 = QSSHPNET.VarToCOMP(TxohsersEmpeRate(5), 0, 6)
                  .TxohsersEmpeRate_7 = QSSHPNET.VarToCOMP(TxohsersEmpeRate(6), 0, 6)
                  .TxohsersEmpeRate_8 = QSSHPNET.VarToCOMP(TxohsersEmpeRate(7), 0, 6)
                  .TxohsersEmpeRate_9 = QSSHPNET.VarToCOMP(TxohsersEmpeRate(8), 0, 6)
                  .TxohsersEmpeRate_10 = QSSHPNET.VarToCOMP(TxohsersEmpeRate(9), 0, 6)
                  .TxohsersEmpeRate_11 = QSSHPNET.VarToCOMP(TxohsersEmpeRate(10), 0, 6)
                  .TxohsersEmpeRate_12 = QSSHPNET.VarToCOMP(TxohsersEmpeRate(11), 0, 6)
                  ' The employer rates finish the assignments. After this block, every member this
                  ' method sets in sHPInt has been written.
                  .TxohsersEmprRate_1 = QSSHPNET.VarToCOMP(TxohsersEmprRate(0), 0, 6)
                  .TxohsersEmprRate_2 = QSSHPNET.VarToCOMP(TxohsersEmprRate(1), 0, 6)
                  .TxohsersEmprRate_3 = QSSHPNET.VarToCOMP(TxohsersEmprRate(2), 0, 6)
                  .TxohsersEmprRate_4 = QSSHPNET.VarToCOMP(TxohsersEmprRate(3), 0, 6)
                  .TxohsersEmprRate_5 = QSSHPNET.VarToCOMP(TxohsersEmprRate(4), 0, 6)
                  .TxohsersEmprRate_6 = QSSHPNET.VarToCOMP(TxohsersEmprRate(5), 0, 6)
                  .TxohsersEmprRate_7 = QSSHPNET.VarToCOMP(TxohsersEmprRate(6), 0, 6)
                  .TxohsersEmprRate_8 = QSSHPNET.VarToCOMP(TxohsersEmprRate(7), 0, 6)
                  .TxohsersEmprRate_9 = QSSHPNET.VarToCOMP(TxohsersEmprRate(8), 0, 6)
                  .TxohsersEmprRate_10 = QSSHPNET.VarToCOMP(TxohsersEmprRate(9), 0, 6)
                  .TxohsersEmprRate_11 = QSSHPNET.VarToCOMP(TxohsersEmprRate(10), 0, 6)
                  .TxohsersEmprRate_12 = QSSHPNET.VarToCOMP(TxohsersEmprRate(11), 0, 6)

                  ' sHPInt's own AsString turns the filled members into the returned string, so
                  ' that type defines this branch's output layout.
                  Return sHPInt.AsString
               End With

            Catch ex As Exception
               ' The wording is identical to the QDBI branch, so the message text alone does not
               ' show which layout was being built when the failure occurred.
               MsgBox("Error in public AsString.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               ' Rethrowing as ApplicationException gives callers of either branch the same
               ' exception type. The original detail is flattened into its message string.
               Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

         End If

      End Function

#End Region

   End Structure 'TXOHSERS

End Class 'PERPAY
