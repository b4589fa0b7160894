' Converts an M_LIST_MASTER record between its string and date fields and one of two fixed-width
' text layouts, chosen by a format name: "QDBI" or any other value. AsString pads each field to a
' set width, turns null fields into spaces, copies them into a layout buffer held on the structure
' (sQDBIInt or sHPInt) and returns that buffer's string form. FromString parses a string into the
' same buffer and copies its fields back into a new record. Both methods overwrite the buffer they
' use. The interface methods ObjectToString and StringToObject only forward to these two.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices


Partial Public Class PERPAY
#Region "Method and Variable Declarations"

 Partial Public Structure M_LIST_MASTER
  Implements IMasterfileRetriever


   ''' <summary>
   ''' Builds the flat record string for this instance, using the QDBI layout or the HP layout
   ''' depending on DataFormatString.
   ''' </summary>
   Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
    Dim aFormat As String
    Dim MyReturn As String
    ' The format name is upper-cased and trimmed, so " qdbi " picks the QDBI branch. A null or
    ' empty name compares unequal to "QDBI" and falls through to the HP branch.
    aFormat = Trim(UCase(DataFormatString))
    '-----------------------------
    If aFormat = "QDBI" Then
     Try
      ' The QDBI buffer is a field of this structure, so each call overwrites what an earlier
      ' AsString or FromString left in it.
      With sQDBIInt
       ' Each text field follows the same pattern: a non-null value is right-padded with spaces to
       ' the field width, and a null value becomes that many spaces. PadRight never shortens a
       ' string, so an over-long value reaches the converter at its full length.
       If PplmDiNo IsNot Nothing Then
        ' In the QDBI layout the division number is three characters wide and goes through
        ' InflateString with "0" as the fill character. For example, "7" is first padded to "7"
        ' plus two spaces before inflating. The HP layout keeps this field at two characters.
        .PplmDiNo = InflateString(PplmDiNo.PadRight(3), 3, "0", False)
       Else
        .PplmDiNo = InflateString(Space(3), 3, "0", False)
       End If
       If PplmList IsNot Nothing Then
        .PplmList = VBStrToHPStr(PplmList.PadRight(6), 6)
       Else
        .PplmList = VBStrToHPStr(Space(6), 6)
       End If
       If PplmName IsNot Nothing Then
        ' For example, a name "SMITH" becomes "SMITH" followed by 25 spaces before conversion.
        .PplmName = VBStrToHPStr(PplmName.PadRight(30), 30)
       Else
        .PplmName = VBStrToHPStr(Space(30), 30)
       End If
       If PplmNameAbbr IsNot Nothing Then
        .PplmNameAbbr = VBStrToHPStr(PplmNameAbbr.PadRight(8), 8)
       Else
        .PplmNameAbbr = VBStrToHPStr(Space(8), 8)
       End If
       If PplmMiscFlag1 IsNot Nothing Then
        .PplmMiscFlag1 = VBStrToHPStr(PplmMiscFlag1.PadRight(1), 1)
       Else
        .PplmMiscFlag1 = VBStrToHPStr(Space(1), 1)
       End If
       If PplmMiscFlag2 IsNot Nothing Then
        .PplmMiscFlag2 = VBStrToHPStr(PplmMiscFlag2.PadRight(1), 1)
       Else
        .PplmMiscFlag2 = VBStrToHPStr(Space(1), 1)
       End If
       If PplmMiscFlag3 IsNot Nothing Then
        .PplmMiscFlag3 = VBStrToHPStr(PplmMiscFlag3.PadRight(1), 1)
       Else
        .PplmMiscFlag3 = VBStrToHPStr(Space(1), 1)
       End If
       If PplmMiscFlag4 IsNot Nothing Then
        .PplmMiscFlag4 = VBStrToHPStr(PplmMiscFlag4.PadRight(1), 1)
       Else
        .PplmMiscFlag4 = VBStrToHPStr(Space(1), 1)
       End If
       If PplmMiscFlag5 IsNot Nothing Then
        .PplmMiscFlag5 = VBStrToHPStr(PplmMiscFlag5.PadRight(1), 1)
       Else
        .PplmMiscFlag5 = VBStrToHPStr(Space(1), 1)
       End If
       If PplmMiscFlag6 IsNot Nothing Then
        .PplmMiscFlag6 = VBStrToHPStr(PplmMiscFlag6.PadRight(1), 1)
       Else
        .PplmMiscFlag6 = VBStrToHPStr(Space(1), 1)
       End If
       If PplmMiscFlag7 IsNot Nothing Then
        .PplmMiscFlag7 = VBStrToHPStr(PplmMiscFlag7.PadRight(1), 1)
       Else
        .PplmMiscFlag7 = VBStrToHPStr(Space(1), 1)
       End If
       If PplmMiscFlag8 IsNot Nothing Then
        .PplmMiscFlag8 = VBStrToHPStr(PplmMiscFlag8.PadRight(1), 1)
       Else
        .PplmMiscFlag8 = VBStrToHPStr(Space(1), 1)
       End If
       If PplmMiscFlag9 IsNot Nothing Then
        .PplmMiscFlag9 = VBStrToHPStr(PplmMiscFlag9.PadRight(1), 1)
       Else
        .PplmMiscFlag9 = VBStrToHPStr(Space(1), 1)
       End If
       If PplmMiscFlag10 IsNot Nothing Then
        .PplmMiscFlag10 = VBStrToHPStr(PplmMiscFlag10.PadRight(1), 1)
       Else
        .PplmMiscFlag10 = VBStrToHPStr(Space(1), 1)
       End If
       If PplmAuditId IsNot Nothing Then
        ' The audit id is eight characters wide in the QDBI layout but four in the HP layout, so
        ' the same value can be cut or padded differently depending on the format.
        .PplmAuditId = VBStrToHPStr(PplmAuditId.PadRight(8), 8)
       Else
        .PplmAuditId = VBStrToHPStr(Space(8), 8)
       End If
       ' Date and time are not padded as text. In this layout they are encoded with the HP
       ' unsigned-number converters, and the time is passed with the arguments 8 and 0.
       .PplmAuditDate = VBDateToHPUnsignedNum(PplmAuditDate)
       .PplmAuditTime = VarToHPUnsignedNum(PplmAuditTime, 8, 0)
       ' The result is the QDBI buffer's own string form, after every field above has been set.
       MyReturn = sQDBIInt.AsString
      End With
     Catch ex As Exception
      ' The error is shown to the user before it is rethrown, so this path needs an interactive
      ' session.
      MsgBox("Error in public AsString.  Class>" & _
       "PERPAY" & _
             " and structure>M_LIST_MASTER.  " & _
             "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      ' The new exception carries the original message and stack trace only as text, not as an
      ' inner exception.
      Throw New ApplicationException("Error in public AsString.  Class>" & _
       "PERPAY" & _
             " and structure>M_LIST_MASTER.  " & _
             "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
     End Try
     '-----------------------------
    Else
     Try
      ' Any format name other than QDBI uses the HP buffer, which is also a field of this
      ' structure and is overwritten here.
      With sHPInt
        If PplmDiNo IsNot Nothing Then
         ' The HP division number is two characters, plain text, with no InflateString step.
         .PplmDiNo = VBStrToHPStr(PplmDiNo.PadRight(2), 2)
        Else
         .PplmDiNo = VBStrToHPStr(Space(2), 2)
        End If
        If PplmList IsNot Nothing Then
         .PplmList = VBStrToHPStr(PplmList.PadRight(6), 6)
        Else
         .PplmList = VBStrToHPStr(Space(6), 6)
        End If
        If PplmName IsNot Nothing Then
         .PplmName = VBStrToHPStr(PplmName.PadRight(30), 30)
        Else
         .PplmName = VBStrToHPStr(Space(30), 30)
        End If
        If PplmNameAbbr IsNot Nothing Then
         .PplmNameAbbr = VBStrToHPStr(PplmNameAbbr.PadRight(8), 8)
        Else
         .PplmNameAbbr = VBStrToHPStr(Space(8), 8)
        End If
        If PplmMiscFlag1 IsNot Nothing Then
         .PplmMiscFlag1 = VBStrToHPStr(PplmMiscFlag1.PadRight(1), 1)
        Else
         .PplmMiscFlag1 = VBStrToHPStr(Space(1), 1)
        End If
        If PplmMiscFlag2 IsNot Nothing Then
         .PplmMiscFlag2 = VBStrToHPStr(PplmMiscFlag2.PadRight(1), 1)
        Else
         .PplmMiscFlag2 = VBStrToHPStr(Space(1), 1)
        End If
        If PplmMiscFlag3 IsNot Nothing Then
         .PplmMiscFlag3 = VBStrToHPStr(PplmMiscFlag3.PadRight(1), 1)
        Else
         .PplmMiscFlag3 = VBStrToHPStr(Space(1), 1)
        End If
        If PplmMiscFlag4 IsNot Nothing Then
         .PplmMiscFlag4 = VBStrToHPStr(PplmMiscFlag4.PadRight(1), 1)
        Else
         .PplmMiscFlag4 = VBStrToHPStr(Space(1), 1)
        End If
        If PplmMiscFlag5 IsNot Nothing Then
         .PplmMiscFlag5 = VBStrToHPStr(PplmMiscFlag5.PadRight(1), 1)
        Else
         .PplmMiscFlag5 = VBStrToHPStr(Space(1), 1)
        End If
        If PplmMiscFlag6 IsNot Nothing Then
         .PplmMiscFlag6 = VBStrToHPStr(PplmMiscFlag6.PadRight(1), 1)
        Else
         .PplmMiscFlag6 = VBStrToHPStr(Space(1), 1)
        End If
        If PplmMiscFlag7 IsNot Nothing Then
         .PplmMiscFlag7 = VBStrToHPStr(PplmMiscFlag7.PadRight(1), 1)
        Else
         .PplmMiscFlag7 = VBStrToHPStr(Space(1), 1)
        End If
        If PplmMiscFlag8 IsNot Nothing Then
         .PplmMiscFlag8 = VBStrToHPStr(PplmMiscFlag8.PadRight(1), 1)
        Else
         .PplmMiscFlag8 = VBStrToHPStr(Space(1), 1)
        End If
        If PplmMiscFlag9 IsNot Nothing Then
         .PplmMiscFlag9 = VBStrToHPStr(PplmMiscFlag9.PadRight(1), 1)
        Else
         .PplmMiscFlag9 = VBStrToHPStr(Space(1), 1)
        End If
        If PplmMiscFlag10 IsNot Nothing Then
         .PplmMiscFlag10 = VBStrToHPStr(PplmMiscFlag10.PadRight(1), 1)
        Else
         .PplmMiscFlag10 = VBStrToHPStr(Space(1), 1)
        End If
        If PplmAuditId IsNot Nothing Then
         ' The HP audit id field holds four characters, matching the four-character PplmAuditId
         ' array in HPStruct.
         .PplmAuditId = VBStrToHPStr(PplmAuditId.PadRight(4), 4)
        Else
         .PplmAuditId = VBStrToHPStr(Space(4), 4)
        End If
        ' In the HP layout, date and time use the COMP converters instead of the unsigned-number
        ' ones; HPStruct gives each of these fields four characters.
        .PplmAuditDate = VBDateToCOMP(PplmAuditDate)
        .PplmAuditTime = VarToCOMP(PplmAuditTime, 8, 0)
        MyReturn = sHPInt.AsString
      End With
     Catch ex As Exception
      MsgBox("Error in public AsString.  Class>" & _
       "PERPAY" & _
             " and structure>M_LIST_MASTER.  " & _
             "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      Throw New ApplicationException("Error in public AsString.  Class>" & _
       "PERPAY" & _
             " and structure>M_LIST_MASTER.  " & _
             "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
     End Try
    End If
    ' If either branch failed, control left through the Throw, so this line is reached only with a
    ' fully built string.
    Return MyReturn
   End Function

   ''' <summary>
   ''' Parses str in the chosen layout and returns a new M_LIST_MASTER; the fields of this instance
   ''' are not changed, but its layout buffer is.
   ''' </summary>
   Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.M_LIST_MASTER
    Try
     ' The record is built through the one-argument constructor with Nothing, and every field is
     ' then assigned below from the parsed buffer.
     Dim RetObj As New M_LIST_MASTER(Nothing)
     Dim aFormat As String
     aFormat = Trim(UCase(DataFormatString))
     '-----------------------------
     If aFormat = "QDBI" Then
      ' Parsing replaces this instance's QDBI buffer with the result, so a later AsString on this
      ' instance starts from the parsed content.
      sQDBIInt = sQDBIInt.FromString(str)
      With sQDBIInt
       ' This reverses the three-character inflated division number from AsString, deflating it to
       ' two characters with "0" as the fill character.
       RetObj.PplmDiNo = DeflateString(New String(.PplmDiNo), 2, "0", True)
       ' Text fields come back through HPStrToVBStr; whether trailing padding is removed depends
       ' on that converter.
       RetObj.PplmList = HPStrToVBStr(New String(.PplmList))
       RetObj.PplmName = HPStrToVBStr(New String(.PplmName))
       RetObj.PplmNameAbbr = HPStrToVBStr(New String(.PplmNameAbbr))
       RetObj.PplmMiscFlag1 = HPStrToVBStr(New String(.PplmMiscFlag1))
       RetObj.PplmMiscFlag2 = HPStrToVBStr(New String(.PplmMiscFlag2))
       RetObj.PplmMiscFlag3 = HPStrToVBStr(New String(.PplmMiscFlag3))
       RetObj.PplmMiscFlag4 = HPStrToVBStr(New String(.PplmMiscFlag4))
       RetObj.PplmMiscFlag5 = HPStrToVBStr(New String(.PplmMiscFlag5))
       RetObj.PplmMiscFlag6 = HPStrToVBStr(New String(.PplmMiscFlag6))
       RetObj.PplmMiscFlag7 = HPStrToVBStr(New String(.PplmMiscFlag7))
       RetObj.PplmMiscFlag8 = HPStrToVBStr(New String(.PplmMiscFlag8))
       RetObj.PplmMiscFlag9 = HPStrToVBStr(New String(.PplmMiscFlag9))
       RetObj.PplmMiscFlag10 = HPStrToVBStr(New String(.PplmMiscFlag10))
       RetObj.PplmAuditId = HPStrToVBStr(New String(.PplmAuditId))
       ' Date and time are decoded with the unsigned-number converters that AsString used for
       ' QDBI, so a string written in one layout must be read back in the same layout.
       RetObj.PplmAuditDate = HPUnsignedNumToVBDate(New String(.PplmAuditDate))
       RetObj.PplmAuditTime = HPUnsignedNumToVar(New String(.PplmAuditTime), 0)
      End With
     Else
      ' As in the QDBI branch, the HP buffer of this instance is replaced by the parsed result.
      sHPInt = sHPInt.FromString(str)
      With sHPInt
       ' The HP division number is read as plain text with no deflate step, matching the
       ' two-character write in AsString.
       RetObj.PplmDiNo = HPStrToVBStr(New String(.PplmDiNo))
       RetObj.PplmList = HPStrToVBStr(New String(.PplmList))
       RetObj.PplmName = HPStrToVBStr(New String(.PplmName))
       RetObj.PplmNameAbbr = HPStrToVBStr(New String(.PplmNameAbbr))
       RetObj.PplmMiscFlag1 = HPStrToVBStr(New String(.PplmMiscFlag1))
       RetObj.PplmMiscFlag2 = HPStrToVBStr(New String(.PplmMiscFlag2))
       RetObj.PplmMiscFlag3 = HPStrToVBStr(New String(.PplmMiscFlag3))
       RetObj.PplmMiscFlag4 = HPStrToVBStr(New String(.PplmMiscFlag4))
       RetObj.PplmMiscFlag5 = HPStrToVBStr(New String(.PplmMiscFlag5))
       RetObj.PplmMiscFlag6 = HPStrToVBStr(New String(.PplmMiscFlag6))
       RetObj.PplmMiscFlag7 = HPStrToVBStr(New String(.PplmMiscFlag7))
       RetObj.PplmMiscFlag8 = HPStrToVBStr(New String(.PplmMiscFlag8))
       RetObj.PplmMiscFlag9 = HPStrToVBStr(New String(.PplmMiscFlag9))
       RetObj.PplmMiscFlag10 = HPStrToVBStr(New String(.PplmMiscFlag10))
       RetObj.PplmAuditId = HPStrToVBStr(New String(.PplmAuditId))
       ' These COMP decoders mirror the VBDateToCOMP and VarToCOMP calls that AsString uses in the
       ' HP branch.
       RetObj.PplmAuditDate = COMPToVBDate(New String(.PplmAuditDate))
       RetObj.PplmAuditTime = COMPToVar(New String(.PplmAuditTime), 0)
      End With
     End If
     '-----------------------------
     FromString = RetObj
    Catch ex As Exception
     ' Parse errors are reported the same way as in AsString: a message box, then an
     ' ApplicationException that holds the original text.
     MsgBox("Error in Public FromString.  Class>" & _
       "PERPAY" & _
             " and structure>M_LIST_MASTER.  " & _
             "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
     Throw New ApplicationException("Error in Public FromString.  Class>" & _
       "PERPAY" & _
             " and structure>M_LIST_MASTER.  " & _
             "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
    End Try
   End Function

   ''' <summary>
   ''' The obj argument is not used; the string always comes from this instance.
   ''' </summary>
   Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
    Return AsString(DataFormatString)
   End Function

   ''' <summary>
   ''' The returned structure is boxed to the interface type. The caller's instance still has its
   ''' buffer changed by FromString.
   ''' </summary>
   Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
    Return FromString(str, DataFormatString)
   End Function

#Region " Composite Hyperspace Read Structures "
   Partial Private Structure HPStruct
    ''' <summary>
    ''' Each field is a fixed-length character array: 2 + 6 + 30 + 8 + ten flags of 1 + 4 + 4 + 4
    ''' gives 68 characters per HP record.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
   Friend PplmDiNo As Char()
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
   Friend PplmList As Char()
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
   Friend PplmName As Char()
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
   Friend PplmNameAbbr As Char()
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
   Friend PplmMiscFlag1 As Char()
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
   Friend PplmMiscFlag2 As Char()
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
   Friend PplmMiscFlag3 As Char()
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
   Friend PplmMiscFlag4 As Char()
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
   Friend PplmMiscFlag5 As Char()
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
   Friend PplmMiscFlag6 As Char()
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
   Friend PplmMiscFlag7 As Char()
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
   Friend PplmMiscFlag8 As Char()
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
   Friend PplmMiscFlag9 As Char()
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
   Friend PplmMiscFlag10 As Char()
    ''' <summary>
    ''' Four characters, which is why AsString pads the audit id to 4 in the HP branch but to 8 for
    ''' QDBI.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
   Friend PplmAuditId As Char()
    ''' <summary>
    ''' Holds the COMP-encoded audit date as four characters, not the date as readable text.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
   Friend PplmAuditDate As Char()
    ''' <summary>
    ''' Holds the COMP-encoded audit time, also four characters, written by VarToCOMP and read back
    ''' by COMPToVar.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
   Friend PplmAuditTime As Char()
   End Structure

#End Region

  End Structure

#End Region

End Class
