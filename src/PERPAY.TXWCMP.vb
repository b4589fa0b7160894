' Converts a TXWCMP record between its in-memory fields and a fixed-width string, in one of two
' layouts chosen by a format name. AsString copies each field into one of the structure's buffer
' fields, sQDBIInt for "QDBI" and sHPInt for any other name, and returns that buffer's string.
' FromString runs the same path in reverse: it parses the string into the matching buffer, then
' converts each slot into a new TXWCMP. The rate, cap-flag and maximum-amount fields each need at
' least six array elements. ObjectToString and StringToObject satisfy IMasterfileRetriever by
' delegating to these two methods.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
  Partial Public Structure TXWCMP
    Implements IMasterfileRetriever

    ''' <summary>
    ''' Serializes this instance's own fields, not any argument, so the chosen buffer field is
    ''' overwritten as a side effect. Each branch either assigns sret or throws, so the value
    ''' returned is always a fully built layout string.
    ''' </summary>
    Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
      Dim sret As String

      ' The format name is matched after trimming and uppercasing, so " qdbi " and "Qdbi" both
      ' select the QDBI layout.
      Select Case Trim(UCase(DataFormatString))
        Case "QDBI"
          Try
            ' Every slot of the buffer is assigned below, so nothing left from an earlier call
            ' reaches the output.
            With sQDBIInt
              .TxwcmpEffDate = VBDateToHPUnsignedNum(TxwcmpEffDate)
              .TxwcmpAuditDate = VBDateToHPUnsignedNum(TxwcmpAuditDate)
              ' A Nothing string becomes blanks of the field width, so the fixed-width layout
              ' keeps its length instead of throwing.
              If TxwcmpAuditId Is Nothing Then
                .TxwcmpAuditId = VBStrToHPStr(Space(8), 8)
              Else
                ' PadRight only lengthens a value: "AB" becomes "AB" plus six spaces for this
                ' 8-wide slot. A longer value is passed on unshortened, and the width argument
                ' given to VBStrToHPStr applies to it.
                .TxwcmpAuditId = VBStrToHPStr(TxwcmpAuditId.PadRight(8), 8)
              End If
              If TxwcmpComment Is Nothing Then
                .TxwcmpComment = VBStrToHPStr(Space(30), 30)
              Else
                .TxwcmpComment = VBStrToHPStr(TxwcmpComment.PadRight(30), 30)
              End If
              ' The six rate elements go to six numbered slots, so TxwcmpRate must have at least
              ' six entries. Fewer raise an index error, which the Catch below reports and
              ' rethrows. Both branches give the rate converter the same 2 and 4.
              .TxwcmpRate_1 = VarToHPUnsignedNum(TxwcmpRate(0), 2, 4)
              .TxwcmpRate_2 = VarToHPUnsignedNum(TxwcmpRate(1), 2, 4)
              .TxwcmpRate_3 = VarToHPUnsignedNum(TxwcmpRate(2), 2, 4)
              .TxwcmpRate_4 = VarToHPUnsignedNum(TxwcmpRate(3), 2, 4)
              .TxwcmpRate_5 = VarToHPUnsignedNum(TxwcmpRate(4), 2, 4)
              .TxwcmpRate_6 = VarToHPUnsignedNum(TxwcmpRate(5), 2, 4)
              ' Each flag is one character wide. An empty string pads to a single space, the same
              ' as Nothing.
              If TxwcmpCapFlag(0) Is Nothing Then
                .TxwcmpCapFlag_1 = VBStrToHPStr(Space(1), 1)
              Else
                .TxwcmpCapFlag_1 = VBStrToHPStr(TxwcmpCapFlag(0).PadRight(1), 1)
              End If
              If TxwcmpCapFlag(1) Is Nothing Then
                .TxwcmpCapFlag_2 = VBStrToHPStr(Space(1), 1)
              Else
                .TxwcmpCapFlag_2 = VBStrToHPStr(TxwcmpCapFlag(1).PadRight(1), 1)
              End If
              If TxwcmpCapFlag(2) Is Nothing Then
                .TxwcmpCapFlag_3 = VBStrToHPStr(Space(1), 1)
              Else
                .TxwcmpCapFlag_3 = VBStrToHPStr(TxwcmpCapFlag(2).PadRight(1), 1)
              End If
              If TxwcmpCapFlag(3) Is Nothing Then
                .TxwcmpCapFlag_4 = VBStrToHPStr(Space(1), 1)
              Else
                .TxwcmpCapFlag_4 = VBStrToHPStr(TxwcmpCapFlag(3).PadRight(1), 1)
              End If
              If TxwcmpCapFlag(4) Is Nothing Then
                .TxwcmpCapFlag_5 = VBStrToHPStr(Space(1), 1)
              Else
                .TxwcmpCapFlag_5 = VBStrToHPStr(TxwcmpCapFlag(4).PadRight(1), 1)
              End If
              If TxwcmpCapFlag(5) Is Nothing Then
                .TxwcmpCapFlag_6 = VBStrToHPStr(Space(1), 1)
              Else
                .TxwcmpCapFlag_6 = VBStrToHPStr(TxwcmpCapFlag(5).PadRight(1), 1)
              End If
              ' Maximum amounts use a signed converter with 9 and 2, unlike the unsigned rates, so
              ' they can hold negative values.
              .TxwcmpMaxAmt_1 = VarToQDBISignedNum(TxwcmpMaxAmt(0), 9, 2)
              .TxwcmpMaxAmt_2 = VarToQDBISignedNum(TxwcmpMaxAmt(1), 9, 2)
              .TxwcmpMaxAmt_3 = VarToQDBISignedNum(TxwcmpMaxAmt(2), 9, 2)
              .TxwcmpMaxAmt_4 = VarToQDBISignedNum(TxwcmpMaxAmt(3), 9, 2)
              .TxwcmpMaxAmt_5 = VarToQDBISignedNum(TxwcmpMaxAmt(4), 9, 2)
              .TxwcmpMaxAmt_6 = VarToQDBISignedNum(TxwcmpMaxAmt(5), 9, 2)
              sret = sQDBIInt.AsString
            End With
          Catch ex As Exception
            ' Any conversion failure first shows a modal message box, then throws an
            ' ApplicationException. That exception carries the message and stack trace as text
            ' only; the original exception is not attached as its inner exception.
            MsgBox("Error in public AsString.  Class>PERPAY and structure>TXWCMP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXWCMP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          End Try
        ' Every name other than "QDBI", including an empty one, selects this layout.
        Case Else
          Try
            With sHPInt
              .TxwcmpEffDate = VBDateToCOMP(TxwcmpEffDate)
              .TxwcmpAuditDate = VBDateToCOMP(TxwcmpAuditDate)
              If TxwcmpAuditId Is Nothing Then
                ' The audit id is 4 characters here against 8 in the QDBI layout, so "ABCD" fills
                ' this slot exactly but gets four trailing spaces under QDBI.
                .TxwcmpAuditId = VBStrToHPStr(Space(4), 4)
              Else
                .TxwcmpAuditId = VBStrToHPStr(TxwcmpAuditId.PadRight(4), 4)
              End If
              If TxwcmpComment Is Nothing Then
                .TxwcmpComment = VBStrToHPStr(Space(30), 30)
              Else
                .TxwcmpComment = VBStrToHPStr(TxwcmpComment.PadRight(30), 30)
              End If
              ' Rates use the same 2 and 4 as the QDBI branch but a different converter, so equal
              ' values give different text in the two layouts.
              .TxwcmpRate_1 = VarToCOMP(TxwcmpRate(0), 2, 4)
              .TxwcmpRate_2 = VarToCOMP(TxwcmpRate(1), 2, 4)
              .TxwcmpRate_3 = VarToCOMP(TxwcmpRate(2), 2, 4)
              .TxwcmpRate_4 = VarToCOMP(TxwcmpRate(3), 2, 4)
              .TxwcmpRate_5 = VarToCOMP(TxwcmpRate(4), 2, 4)
              .TxwcmpRate_6 = VarToCOMP(TxwcmpRate(5), 2, 4)
              If TxwcmpCapFlag(0) Is Nothing Then
                .TxwcmpCapFlag_1 = VBStrToHPStr(Space(1), 1)
              Else
                .TxwcmpCapFlag_1 = VBStrToHPStr(TxwcmpCapFlag(0).PadRight(1), 1)
              End If
              If TxwcmpCapFlag(1) Is Nothing Then
                .TxwcmpCapFlag_2 = VBStrToHPStr(Space(1), 1)
              Else
                .TxwcmpCapFlag_2 = VBStrToHPStr(TxwcmpCapFlag(1).PadRight(1), 1)
              End If
              If TxwcmpCapFlag(2) Is Nothing Then
                .TxwcmpCapFlag_3 = VBStrToHPStr(Space(1), 1)
              Else
                .TxwcmpCapFlag_3 = VBStrToHPStr(TxwcmpCapFlag(2).PadRight(1), 1)
              End If
              If TxwcmpCapFlag(3) Is Nothing Then
                .TxwcmpCapFlag_4 = VBStrToHPStr(Space(1), 1)
              Else
                .TxwcmpCapFlag_4 = VBStrToHPStr(TxwcmpCapFlag(3).PadRight(1), 1)
              End If
              If TxwcmpCapFlag(4) Is Nothing Then
                .TxwcmpCapFlag_5 = VBStrToHPStr(Space(1), 1)
              Else
                .TxwcmpCapFlag_5 = VBStrToHPStr(TxwcmpCapFlag(4).PadRight(1), 1)
              End If
              If TxwcmpCapFlag(5) Is Nothing Then
                .TxwcmpCapFlag_6 = VBStrToHPStr(Space(1), 1)
              Else
                .TxwcmpCapFlag_6 = VBStrToHPStr(TxwcmpCapFlag(5).PadRight(1), 1)
              End If
              ' Maximum amounts keep the same 9 and 2 used by the QDBI branch.
              .TxwcmpMaxAmt_1 = VarToCOMP3(TxwcmpMaxAmt(0), 9, 2)
              .TxwcmpMaxAmt_2 = VarToCOMP3(TxwcmpMaxAmt(1), 9, 2)
              .TxwcmpMaxAmt_3 = VarToCOMP3(TxwcmpMaxAmt(2), 9, 2)
              .TxwcmpMaxAmt_4 = VarToCOMP3(TxwcmpMaxAmt(3), 9, 2)
              .TxwcmpMaxAmt_5 = VarToCOMP3(TxwcmpMaxAmt(4), 9, 2)
              .TxwcmpMaxAmt_6 = VarToCOMP3(TxwcmpMaxAmt(5), 9, 2)
              sret = sHPInt.AsString
            End With
          Catch ex As Exception
            MsgBox("Error in public AsString.  Class>PERPAY and structure>TXWCMP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXWCMP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          End Try
      End Select
      ' sret is always assigned at this point, because any failure leaves through a Throw.
      Return sret
    End Function
    ''' <summary>
    ''' Builds and returns a new TXWCMP from a layout string. The instance it is called on changes
    ''' only in its buffer field, which receives the parsed string.
    ''' </summary>
    Public Function FromString(str As String, DataFormatString As String) As TXWCMP
      Dim mStr As TXWCMP
      Dim sDataFormat As String

      Try
        ' Called with True, the constructor must leave the rate, flag and amount arrays able to
        ' take index 5, because the slots below are written straight into them.
        mStr = New TXWCMP(True)
        ' Normalized the same way as in AsString, so a name accepted by one method picks the same
        ' layout in the other.
        sDataFormat = Trim(UCase(DataFormatString))

        Select Case sDataFormat
          Case "QDBI"
            ' The parsed buffer replaces this instance's sQDBIInt, so a later AsString call on
            ' this instance starts from it.
            sQDBIInt = sQDBIInt.FromString(str)

            ' Each slot's contents are wrapped as a String before conversion, because the helper
            ' converters take strings.
            mStr.TxwcmpEffDate = HPUnsignedNumToVBDate(New String(sQDBIInt.TxwcmpEffDate))
            mStr.TxwcmpAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.TxwcmpAuditDate))
            mStr.TxwcmpAuditId = HPStrToVBStr(New String(sQDBIInt.TxwcmpAuditId))
            mStr.TxwcmpComment = HPStrToVBStr(New String(sQDBIInt.TxwcmpComment))
            ' Rates are read back with 4, matching the 4 used when they were written.
            mStr.TxwcmpRate(0) = HPUnsignedNumToVar(New String(sQDBIInt.TxwcmpRate_1), 4)
            mStr.TxwcmpRate(1) = HPUnsignedNumToVar(New String(sQDBIInt.TxwcmpRate_2), 4)
            mStr.TxwcmpRate(2) = HPUnsignedNumToVar(New String(sQDBIInt.TxwcmpRate_3), 4)
            mStr.TxwcmpRate(3) = HPUnsignedNumToVar(New String(sQDBIInt.TxwcmpRate_4), 4)
            mStr.TxwcmpRate(4) = HPUnsignedNumToVar(New String(sQDBIInt.TxwcmpRate_5), 4)
            mStr.TxwcmpRate(5) = HPUnsignedNumToVar(New String(sQDBIInt.TxwcmpRate_6), 4)
            mStr.TxwcmpCapFlag(0) = HPStrToVBStr(New String(sQDBIInt.TxwcmpCapFlag_1))
            mStr.TxwcmpCapFlag(1) = HPStrToVBStr(New String(sQDBIInt.TxwcmpCapFlag_2))
            mStr.TxwcmpCapFlag(2) = HPStrToVBStr(New String(sQDBIInt.TxwcmpCapFlag_3))
            mStr.TxwcmpCapFlag(3) = HPStrToVBStr(New String(sQDBIInt.TxwcmpCapFlag_4))
            mStr.TxwcmpCapFlag(4) = HPStrToVBStr(New String(sQDBIInt.TxwcmpCapFlag_5))
            mStr.TxwcmpCapFlag(5) = HPStrToVBStr(New String(sQDBIInt.TxwcmpCapFlag_6))
            ' Decoding passes only the 2, while encoding also passed 9; the slot text alone
            ' carries the length.
            mStr.TxwcmpMaxAmt(0) = QDBISignedNumToVar(New String(sQDBIInt.TxwcmpMaxAmt_1), 2)
            mStr.TxwcmpMaxAmt(1) = QDBISignedNumToVar(New String(sQDBIInt.TxwcmpMaxAmt_2), 2)
            mStr.TxwcmpMaxAmt(2) = QDBISignedNumToVar(New String(sQDBIInt.TxwcmpMaxAmt_3), 2)
            mStr.TxwcmpMaxAmt(3) = QDBISignedNumToVar(New String(sQDBIInt.TxwcmpMaxAmt_4), 2)
            mStr.TxwcmpMaxAmt(4) = QDBISignedNumToVar(New String(sQDBIInt.TxwcmpMaxAmt_5), 2)
            mStr.TxwcmpMaxAmt(5) = QDBISignedNumToVar(New String(sQDBIInt.TxwcmpMaxAmt_6), 2)
          Case Else
            ' As in the QDBI branch, the parsed buffer replaces this instance's sHPInt.
            sHPInt = sHPInt.FromString(str)

            mStr.TxwcmpEffDate = COMPToVBDate(New String(sHPInt.TxwcmpEffDate))
            mStr.TxwcmpAuditDate = COMPToVBDate(New String(sHPInt.TxwcmpAuditDate))
            mStr.TxwcmpAuditId = HPStrToVBStr(New String(sHPInt.TxwcmpAuditId))
            mStr.TxwcmpComment = HPStrToVBStr(New String(sHPInt.TxwcmpComment))
            ' The 4 given here matches the value used for rates in AsString's default branch.
            mStr.TxwcmpRate(0) = COMPToVar(New String(sHPInt.TxwcmpRate_1), 4)
            mStr.TxwcmpRate(1) = COMPToVar(New String(sHPInt.TxwcmpRate_2), 4)
            mStr.TxwcmpRate(2) = COMPToVar(New String(sHPInt.TxwcmpRate_3), 4)
            mStr.TxwcmpRate(3) = COMPToVar(New String(sHPInt.TxwcmpRate_4), 4)
            mStr.TxwcmpRate(4) = COMPToVar(New String(sHPInt.TxwcmpRate_5), 4)
            mStr.TxwcmpRate(5) = COMPToVar(New String(sHPInt.TxwcmpRate_6), 4)
            mStr.TxwcmpCapFlag(0) = HPStrToVBStr(New String(sHPInt.TxwcmpCapFlag_1))
            mStr.TxwcmpCapFlag(1) = HPStrToVBStr(New String(sHPInt.TxwcmpCapFlag_2))
            mStr.TxwcmpCapFlag(2) = HPStrToVBStr(New String(sHPInt.TxwcmpCapFlag_3))
            mStr.TxwcmpCapFlag(3) = HPStrToVBStr(New String(sHPInt.TxwcmpCapFlag_4))
            mStr.TxwcmpCapFlag(4) = HPStrToVBStr(New String(sHPInt.TxwcmpCapFlag_5))
            mStr.TxwcmpCapFlag(5) = HPStrToVBStr(New String(sHPInt.TxwcmpCapFlag_6))
            ' Unlike the QDBI decoder, this one takes both the 9 and the 2 given when writing.
            mStr.TxwcmpMaxAmt(0) = COMP3ToVar(New String(sHPInt.TxwcmpMaxAmt_1), 9, 2)
            mStr.TxwcmpMaxAmt(1) = COMP3ToVar(New String(sHPInt.TxwcmpMaxAmt_2), 9, 2)
            mStr.TxwcmpMaxAmt(2) = COMP3ToVar(New String(sHPInt.TxwcmpMaxAmt_3), 9, 2)
            mStr.TxwcmpMaxAmt(3) = COMP3ToVar(New String(sHPInt.TxwcmpMaxAmt_4), 9, 2)
            mStr.TxwcmpMaxAmt(4) = COMP3ToVar(New String(sHPInt.TxwcmpMaxAmt_5), 9, 2)
            mStr.TxwcmpMaxAmt(5) = COMP3ToVar(New String(sHPInt.TxwcmpMaxAmt_6), 9, 2)
        End Select

        ' Assigning to the function name sets the return value. The Catch below is the only other
        ' way out of the method, and it rethrows.
        FromString = mStr
      Catch ex As Exception
        MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXWCMP.  " _
            + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXWCMP.  message>" _
            + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
      End Try

    End Function

    ''' <summary>
    ''' obj is ignored: the text always comes from the instance this method is called on.
    ''' </summary>
    Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
      Return AsString(DataFormatString)
    End Function


    ''' <summary>
    ''' The returned TXWCMP is a structure, so it is boxed into a separate copy when returned as
    ''' IMasterfileRetriever.
    ''' </summary>
    Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
      Return FromString(str, DataFormatString)
    End Function

  End Structure


End Class
