' Turns one inventory record into a fixed-width text record in one of two layouts. Callers fill
' the public fields, then call AsString with a format name. The name "QDBI" (any case, with
' surrounding blanks ignored) picks the QDBI layout; any other name picks the HP layout. Each
' branch copies the fields into a layout structure, with strings set to fixed widths and dates and
' times turned into numeric encodings. It then returns that structure's own AsString. Both layout
' structures are Shared, so every D_INVENTORY value writes into the same two buffers.
Imports LorroZo.TELTANORNetBase
Partial Public Class FASSET

 Partial Public Structure D_INVENTORY
  Implements IMasterfileRetriever
  ''' <summary>
  ''' Text fields hold strings of any length. AsString pads each one to its layout width and writes
  ''' spaces when a field is Nothing.
  ''' </summary>
  Public RefDi As String
  Public IdNo As String
  ''' <summary>
  ''' DiNo and DiSet are written only in the HP layout. The QDBI branch does not read them.
  ''' </summary>
  Public DiNo As String
  Public DiSet As String
  Public InvSet As String
  Public BcNum As String
  Public DataTag As String
  Public BcLocn As String
  Public SiNo As String
  Public Department As String
  Public Building As String
  Public Floor As String
  Public Room As String
  Public LocDescriptor As String
  Public AssDescriptor As String
  Public DispReason As String
  ''' <summary>
  ''' Date fields become an unsigned number in the QDBI layout and go through VBDateToCOMP in the HP
  ''' layout. An unset Date is the .NET default value and is still converted.
  ''' </summary>
  Public DispDate As Date
  ''' <summary>
  ''' XfrDi, like XfrSet2, is written only in the HP layout.
  ''' </summary>
  Public XfrDi As String
  Public XfrSet As String
  Public CreateDate As Date
  ''' <summary>
  ''' Time integers are converted with a width of 8 and 0 decimal places in both layouts.
  ''' </summary>
  Public CreateTime As Integer
  ''' <summary>
  ''' Audit fields are 8 characters wide in the QDBI layout but 4 in the HP layout, so one value is
  ''' sized differently per format.
  ''' </summary>
  Public CreateAudit As String
  Public CreateMode As String
  Public LastChgDate As Date
  Public LastChgTime As Integer
  Public LastChgAudit As String
  Public LastBcFileName As String
  Public LastBcFileDate As Date
  Public LastBcFileTime As Integer
  Public LastBcFileAudit As String
  Public UpdDate As Date
  Public UpdTime As Integer
  Public UpdAudit As String
  Public UpdMode As String
  Public XfrSet2 As String

  ''' <summary>
  ''' These buffers are shared by all D_INVENTORY values. Each AsString call overwrites the fields
  ''' its branch assigns, then renders the buffer as it stands at that moment.
  ''' </summary>
  Private Shared sHPInt As HPStruct
  Private Shared sQDBIInt As QDBIStruct
  ''' <summary>
  ''' The format name is uppercased and trimmed before the comparison, so " qdbi " selects the QDBI
  ''' branch, while "QDB" or "HP" falls through to the HP layout.
  ''' </summary>
  Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
   Dim sTmpStr As String
   sTmpStr = Trim(UCase(DataFormatString))
   If sTmpStr = "QDBI" Then
    Try
     With sQDBIInt
      If Not RefDi Is Nothing Then
       ' RefDi is the only field built with InflateString. It is padded to 3 characters, then
       ' passed with width 3 and "0" as the third argument. For example, "7" becomes "7" plus two
       ' spaces before that call. The HP branch instead writes RefDi as plain 2-character text.
       .RefDi = CType(QSSHPNET.InflateString(RefDi.PadRight(3), 3, "0", False), Char())
      Else
       ' A Nothing RefDi sends three spaces through the same InflateString call, so the field is
       ' still filled.
       .RefDi = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
      End If
      If Not IdNo Is Nothing Then
       ' This pattern repeats for each text field. PadRight lengthens the value to the width, so
       ' "A12" becomes "A12" plus seven spaces for width 10. It never shortens a longer value,
       ' which reaches VBStrToHPStr unchanged together with the width.
       .IdNo = CType(QSSHPNET.VBStrToHPStr(IdNo.PadRight(10), 10), Char())
      Else
       .IdNo = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
      End If
      If Not InvSet Is Nothing Then
       .InvSet = CType(QSSHPNET.VBStrToHPStr(InvSet.PadRight(6), 6), Char())
      Else
       .InvSet = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
      End If
      If Not BcNum Is Nothing Then
       .BcNum = CType(QSSHPNET.VBStrToHPStr(BcNum.PadRight(12), 12), Char())
      Else
       .BcNum = CType(QSSHPNET.VBStrToHPStr(Space(12), 12), Char())
      End If
      If Not DataTag Is Nothing Then
       .DataTag = CType(QSSHPNET.VBStrToHPStr(DataTag.PadRight(10), 10), Char())
      Else
       .DataTag = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
      End If
      If Not BcLocn Is Nothing Then
       .BcLocn = CType(QSSHPNET.VBStrToHPStr(BcLocn.PadRight(8), 8), Char())
      Else
       .BcLocn = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
      End If
      If Not SiNo Is Nothing Then
       .SiNo = CType(QSSHPNET.VBStrToHPStr(SiNo.PadRight(4), 4), Char())
      Else
       .SiNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
      End If
      If Not Department Is Nothing Then
       .Department = CType(QSSHPNET.VBStrToHPStr(Department.PadRight(8), 8), Char())
      Else
       .Department = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
      End If
      If Not Building Is Nothing Then
       .Building = CType(QSSHPNET.VBStrToHPStr(Building.PadRight(8), 8), Char())
      Else
       .Building = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
      End If
      If Not Floor Is Nothing Then
       .Floor = CType(QSSHPNET.VBStrToHPStr(Floor.PadRight(8), 8), Char())
      Else
       .Floor = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
      End If
      If Not Room Is Nothing Then
       .Room = CType(QSSHPNET.VBStrToHPStr(Room.PadRight(8), 8), Char())
      Else
       .Room = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
      End If
      If Not LocDescriptor Is Nothing Then
       .LocDescriptor = CType(QSSHPNET.VBStrToHPStr(LocDescriptor.PadRight(30), 30), Char())
      Else
       .LocDescriptor = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
      End If
      If Not AssDescriptor Is Nothing Then
       .AssDescriptor = CType(QSSHPNET.VBStrToHPStr(AssDescriptor.PadRight(30), 30), Char())
      Else
       .AssDescriptor = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
      End If
      If Not DispReason Is Nothing Then
       .DispReason = CType(QSSHPNET.VBStrToHPStr(DispReason.PadRight(2), 2), Char())
      Else
       .DispReason = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
      End If
      ' In the QDBI layout, dates go through VBDateToHPUnsignedNum and not the COMP encoding used
      ' by the HP branch.
      .DispDate = CType(QSSHPNET.VBDateToHPUnsignedNum(DispDate), Char())
      If Not XfrSet Is Nothing Then
       .XfrSet = CType(QSSHPNET.VBStrToHPStr(XfrSet.PadRight(6), 6), Char())
      Else
       .XfrSet = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
      End If

      .CreateDate = CType(QSSHPNET.VBDateToHPUnsignedNum(CreateDate), Char())
      ' Times are written as unsigned numbers with width 8 and no decimals. For example, 93015 is
      ' passed as 93015 with width 8.
      .CreateTime = CType(QSSHPNET.VarToHPUnsignedNum(CreateTime, 8, 0), Char())
      If Not CreateAudit Is Nothing Then
       ' In the QDBI layout, audit fields are padded to 8 characters. The HP branch uses 4.
       .CreateAudit = CType(QSSHPNET.VBStrToHPStr(CreateAudit.PadRight(8), 8), Char())
      Else
       .CreateAudit = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
      End If
      If Not CreateMode Is Nothing Then
       .CreateMode = CType(QSSHPNET.VBStrToHPStr(CreateMode.PadRight(2), 2), Char())
      Else
       .CreateMode = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
      End If
      .LastChgDate = CType(QSSHPNET.VBDateToHPUnsignedNum(LastChgDate), Char())
      .LastChgTime = CType(QSSHPNET.VarToHPUnsignedNum(LastChgTime, 8, 0), Char())
      If Not LastChgAudit Is Nothing Then
       .LastChgAudit = CType(QSSHPNET.VBStrToHPStr(LastChgAudit.PadRight(8), 8), Char())
      Else
       .LastChgAudit = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
      End If

      ' LastBcFileName is 8 characters wide in both layouts.
      If Not LastBcFileName Is Nothing Then
       .LastBcFileName = CType(QSSHPNET.VBStrToHPStr(LastBcFileName.PadRight(8), 8), Char())
      Else
       .LastBcFileName = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
      End If
      .LastBcFileDate = CType(QSSHPNET.VBDateToHPUnsignedNum(LastBcFileDate), Char())
      .LastBcFileTime = CType(QSSHPNET.VarToHPUnsignedNum(LastBcFileTime, 8, 0), Char())

      If Not LastBcFileAudit Is Nothing Then
       .LastBcFileAudit = CType(QSSHPNET.VBStrToHPStr(LastBcFileAudit.PadRight(8), 8), Char())
      Else
       .LastBcFileAudit = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
      End If
      .UpdDate = CType(QSSHPNET.VBDateToHPUnsignedNum(UpdDate), Char())
      .UpdTime = CType(QSSHPNET.VarToHPUnsignedNum(UpdTime, 8, 0), Char())
      If Not UpdAudit Is Nothing Then
       .UpdAudit = CType(QSSHPNET.VBStrToHPStr(UpdAudit.PadRight(8), 8), Char())
      Else
       .UpdAudit = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
      End If
      If Not UpdMode Is Nothing Then
       .UpdMode = CType(QSSHPNET.VBStrToHPStr(UpdMode.PadRight(2), 2), Char())
      Else
       .UpdMode = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
      End If

      ' The result is the whole QDBI structure rendered by its own AsString, not a string built
      ' here.
      Return sQDBIInt.AsString()
     End With
    Catch ex As Exception
     ' On any failure in this branch, a message box is shown first. The code then throws an
     ' ApplicationException that carries the original message and stack trace as text, but not the
     ' original exception itself.
     MsgBox("Error in public AsString.  Class>FASSET and structure>D_INVENTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
     Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>D_INVENTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
    End Try
   Else
    Try
     With sHPInt
      If Not RefDi Is Nothing Then
       ' In the HP layout, RefDi is plain 2-character text with no InflateString step, unlike the
       ' 3-character QDBI form.
       .RefDi = CType(QSSHPNET.VBStrToHPStr(RefDi.PadRight(2), 2), Char())
      Else
       .RefDi = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
      End If
      If Not IdNo Is Nothing Then
       .IdNo = CType(QSSHPNET.VBStrToHPStr(IdNo.PadRight(10), 10), Char())
      Else
       .IdNo = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
      End If
      ' DiNo and DiSet, each 2 characters, appear only in this branch.
      If Not DiNo Is Nothing Then
       .DiNo = CType(QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
      Else
       .DiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
      End If
      If Not DiSet Is Nothing Then
       .DiSet = CType(QSSHPNET.VBStrToHPStr(DiSet.PadRight(2), 2), Char())
      Else
       .DiSet = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
      End If


      If Not InvSet Is Nothing Then
       .InvSet = CType(QSSHPNET.VBStrToHPStr(InvSet.PadRight(6), 6), Char())
      Else
       .InvSet = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
      End If
      If Not BcNum Is Nothing Then
       .BcNum = CType(QSSHPNET.VBStrToHPStr(BcNum.PadRight(12), 12), Char())
      Else
       .BcNum = CType(QSSHPNET.VBStrToHPStr(Space(12), 12), Char())
      End If
      If Not DataTag Is Nothing Then
       .DataTag = CType(QSSHPNET.VBStrToHPStr(DataTag.PadRight(10), 10), Char())
      Else
       .DataTag = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
      End If
      If Not BcLocn Is Nothing Then
       .BcLocn = CType(QSSHPNET.VBStrToHPStr(BcLocn.PadRight(8), 8), Char())
      Else
       .BcLocn = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
      End If
      If Not SiNo Is Nothing Then
       .SiNo = CType(QSSHPNET.VBStrToHPStr(SiNo.PadRight(4), 4), Char())
      Else
       .SiNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
      End If
      If Not Department Is Nothing Then
       .Department = CType(QSSHPNET.VBStrToHPStr(Department.PadRight(8), 8), Char())
      Else
       .Department = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
      End If
      If Not Building Is Nothing Then
       .Building = CType(QSSHPNET.VBStrToHPStr(Building.PadRight(8), 8), Char())
      Else
       .Building = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
      End If
      If Not Floor Is Nothing Then
       .Floor = CType(QSSHPNET.VBStrToHPStr(Floor.PadRight(8), 8), Char())
      Else
       .Floor = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
      End If
      If Not Room Is Nothing Then
       .Room = CType(QSSHPNET.VBStrToHPStr(Room.PadRight(8), 8), Char())
      Else
       .Room = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
      End If
      If Not LocDescriptor Is Nothing Then
       .LocDescriptor = CType(QSSHPNET.VBStrToHPStr(LocDescriptor.PadRight(30), 30), Char())
      Else
       .LocDescriptor = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
      End If
      If Not AssDescriptor Is Nothing Then
       .AssDescriptor = CType(QSSHPNET.VBStrToHPStr(AssDescriptor.PadRight(30), 30), Char())
      Else
       .AssDescriptor = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
      End If
      If Not DispReason Is Nothing Then
       .DispReason = CType(QSSHPNET.VBStrToHPStr(DispReason.PadRight(2), 2), Char())
      Else
       .DispReason = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
      End If
      ' In the HP layout, dates use VBDateToCOMP, so the same date yields different output from
      ' the QDBI branch.
      .DispDate = CType(QSSHPNET.VBDateToCOMP(DispDate), Char())
      ' XfrDi is written only here, 2 characters wide, just before XfrSet.
      If Not XfrDi Is Nothing Then
       .XfrDi = CType(QSSHPNET.VBStrToHPStr(XfrDi.PadRight(2), 2), Char())
      Else
       .XfrDi = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
      End If
      If Not XfrSet Is Nothing Then
       .XfrSet = CType(QSSHPNET.VBStrToHPStr(XfrSet.PadRight(6), 6), Char())
      Else
       .XfrSet = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
      End If

      .CreateDate = CType(QSSHPNET.VBDateToCOMP(CreateDate), Char())
      ' Times go through VarToCOMP with width 8 and 0 decimals, matching the QDBI widths but using
      ' the COMP encoding.
      .CreateTime = CType(QSSHPNET.VarToCOMP(CreateTime, 8, 0), Char())
      If Not CreateAudit Is Nothing Then
       ' In the HP layout, audit fields are padded to 4 characters. Values longer than 4 reach the
       ' converter unshortened.
       .CreateAudit = CType(QSSHPNET.VBStrToHPStr(CreateAudit.PadRight(4), 4), Char())
      Else
       .CreateAudit = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
      End If
      If Not CreateMode Is Nothing Then
       .CreateMode = CType(QSSHPNET.VBStrToHPStr(CreateMode.PadRight(2), 2), Char())
      Else
       .CreateMode = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
      End If
      .LastChgDate = CType(QSSHPNET.VBDateToCOMP(LastChgDate), Char())
      .LastChgTime = CType(QSSHPNET.VarToCOMP(LastChgTime, 8, 0), Char())
      If Not LastChgAudit Is Nothing Then
       .LastChgAudit = CType(QSSHPNET.VBStrToHPStr(LastChgAudit.PadRight(4), 4), Char())
      Else
       .LastChgAudit = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
      End If

      If Not LastBcFileName Is Nothing Then
       .LastBcFileName = CType(QSSHPNET.VBStrToHPStr(LastBcFileName.PadRight(8), 8), Char())
      Else
       .LastBcFileName = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
      End If
      ' The last barcode file date and time follow the same COMP conversions as the other date and
      ' time pairs.
      .LastBcFileDate = CType(QSSHPNET.VBDateToCOMP(LastBcFileDate), Char())
      .LastBcFileTime = CType(QSSHPNET.VarToCOMP(LastBcFileTime, 8, 0), Char())

      If Not LastBcFileAudit Is Nothing Then
       .LastBcFileAudit = CType(QSSHPNET.VBStrToHPStr(LastBcFileAudit.PadRight(4), 4), Char())
      Else
       .LastBcFileAudit = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
      End If
      .UpdDate = CType(QSSHPNET.VBDateToCOMP(UpdDate), Char())
      .UpdTime = CType(QSSHPNET.VarToCOMP(UpdTime, 8, 0), Char())
      If Not UpdAudit Is Nothing Then
       .UpdAudit = CType(QSSHPNET.VBStrToHPStr(UpdAudit.PadRight(4), 4), Char())
      Else
       .UpdAudit = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
      End If
      If Not UpdMode Is Nothing Then
       .UpdMode = CType(QSSHPNET.VBStrToHPStr(UpdMode.PadRight(2), 2), Char())
      Else
       .UpdMode = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
      End If
      If Not XfrSet2 Is Nothing Then
       ' XfrSet2 is 8 characters wide and is written only in the HP layout.
       .XfrSet2 = CType(QSSHPNET.VBStrToHPStr(XfrSet2.PadRight(8), 8), Char())
      Else
       .XfrSet2 = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
      End If

      ' The result is the HP structure rendered by its own AsString, after every field above has
      ' been assigned.
      Return sHPInt.AsString()
     End With

    Catch ex As Exception
     ' HP-branch failures are handled the same way as in the QDBI branch: a message box is shown,
     ' then an ApplicationException with the same text is thrown.
     MsgBox("Error in public AsString.  Class>FASSET and structure>D_INVENTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
     Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>D_INVENTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
    End Try
   End If

  End Function

 End Structure

End Class
