Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

  Partial Public Structure DISTRICT
    Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

    ''' <summary>
    ''' Each public field holds one record value as a .NET type. AsString packs the fields into one
    ''' of two fixed-width layouts, and FromString unpacks that text into a new DISTRICT, so a
    ''' field's width and decimal count must match in both methods and in HPStruct.
    ''' </summary>
    Public No As String
    Public Name As String
    Public Addr1 As String
    Public Addr2 As String
    Public City As String
    Public State As String
    Public Zip As String
    Public SuiId As String
    Public FicaId As String
    ''' <summary>
    ''' Both layouts read this back with 4 decimals, so only four decimal places of the rate are
    ''' kept between AsString and FromString.
    ''' </summary>
    Public WorkCompRate As Double
    Public SitId As String
    Public StrsOption As String
    Public PersOption As String
    ''' <summary>
    ''' The STRS and PERS percents use 1 and 3 as their width arguments in both layouts. FromString
    ''' reads them with 3 decimals.
    ''' </summary>
    Public StrsPercent As Double
    Public PersPercent As Double
    Public FicaOption As String
    Public Flag As String
    Public AuditId As String
    ''' <summary>
    ''' Nothing is checked for here because Date is a value type. An unset AuditDate still goes to
    ''' the date converter as the default Date value.
    ''' </summary>
    Public AuditDate As Date
    ''' <summary>
    ''' Holds the time as a plain number with no decimals. Both layouts write it with 8 digits, so a
    ''' value is expected to stay within 8 digits.
    ''' </summary>
    Public AuditTime As Integer

    ''' <summary>
    ''' Fills every field of the buffer for the chosen layout in declaration order, then returns
    ''' that buffer's own AsString. The buffer keeps these values after the call, so the next
    ''' AsString or FromString on the same layout overwrites it.
    ''' </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
      ' Trim and UCase let " qdbi" select QDBI. Every other value falls through to the HP layout,
      ' including a misspelled one.
      Select Case Trim(UCase(DataFormatString))
        ' QDBI is the only named layout, and any other value, including an empty string, selects
        ' the HP branch.
        Case "QDBI"
          ' A failing conversion on any field leaves the earlier fields already written to
          ' sQDBIInt before control reaches the Catch.
          Try
            ' A string field that is Nothing is written as spaces of its full width, so a partly
            ' filled DISTRICT still serializes.
            With sQDBIInt
              ' QDBI keeps No 3 positions wide through InflateString, while the HP layout keeps it
              ' 2 wide. FromString deflates the QDBI value back to 2, so both layouts return a
              ' 2-character No.
              If Not No Is Nothing Then .No = CType(QSSHPNET.InflateString(No.PadRight(3), 3, "0", False), Char()) Else .No = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
              ' Each text field is padded to its layout width before VBStrToHPStr. For example, a
              ' Name of "ABC" goes in as ABC followed by 27 spaces, so the layout always receives
              ' a value of the expected length.
              If Not Name Is Nothing Then .Name = CType(QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30), Char()) Else .Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
              If Not Addr1 Is Nothing Then .Addr1 = CType(QSSHPNET.VBStrToHPStr(Addr1.PadRight(30), 30), Char()) Else .Addr1 = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
              If Not Addr2 Is Nothing Then .Addr2 = CType(QSSHPNET.VBStrToHPStr(Addr2.PadRight(30), 30), Char()) Else .Addr2 = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
              If Not City Is Nothing Then .City = CType(QSSHPNET.VBStrToHPStr(City.PadRight(18), 18), Char()) Else .City = CType(QSSHPNET.VBStrToHPStr(Space(18), 18), Char())
              If Not State Is Nothing Then .State = CType(QSSHPNET.VBStrToHPStr(State.PadRight(2), 2), Char()) Else .State = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
              If Not Zip Is Nothing Then .Zip = CType(QSSHPNET.VBStrToHPStr(Zip.PadRight(10), 10), Char()) Else .Zip = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
              If Not SuiId Is Nothing Then .SuiId = CType(QSSHPNET.VBStrToHPStr(SuiId.PadRight(8), 8), Char()) Else .SuiId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
              If Not FicaId Is Nothing Then .FicaId = CType(QSSHPNET.VBStrToHPStr(FicaId.PadRight(14), 14), Char()) Else .FicaId = CType(QSSHPNET.VBStrToHPStr(Space(14), 14), Char())
              ' Numeric and date fields have no Nothing test because Double, Integer and Date are
              ' value types. An unset WorkCompRate is written as zero.
              .WorkCompRate = CType(QSSHPNET.VarToQDBISignedNum(WorkCompRate, 2, 4), Char())
              If Not SitId Is Nothing Then .SitId = CType(QSSHPNET.VBStrToHPStr(SitId.PadRight(14), 14), Char()) Else .SitId = CType(QSSHPNET.VBStrToHPStr(Space(14), 14), Char())
              If Not StrsOption Is Nothing Then .StrsOption = CType(QSSHPNET.VBStrToHPStr(StrsOption.PadRight(1), 1), Char()) Else .StrsOption = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
              If Not PersOption Is Nothing Then .PersOption = CType(QSSHPNET.VBStrToHPStr(PersOption.PadRight(1), 1), Char()) Else .PersOption = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
              ' In QDBI the percents are written as signed numbers, while the HP branch writes
              ' them as COMP.
              .StrsPercent = CType(QSSHPNET.VarToQDBISignedNum(StrsPercent, 1, 3), Char())
              .PersPercent = CType(QSSHPNET.VarToQDBISignedNum(PersPercent, 1, 3), Char())
              If Not FicaOption Is Nothing Then .FicaOption = CType(QSSHPNET.VBStrToHPStr(FicaOption.PadRight(1), 1), Char()) Else .FicaOption = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
              If Not Flag Is Nothing Then .Flag = CType(QSSHPNET.VBStrToHPStr(Flag.PadRight(1), 1), Char()) Else .Flag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
              If Not AuditId Is Nothing Then .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char()) Else .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
              ' The date goes through VBDateToHPUnsignedNum here and through VBDateToCOMP in the
              ' HP branch. FromString must use the matching reverse call for each layout.
              .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
              .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
              ' The text comes from the QDBI buffer's own AsString, so field order and padding in
              ' the output are set by that buffer, not by this method.
              Return sQDBIInt.AsString
            End With
          Catch ex As Exception
            ' The message box appears before the rethrow. Callers always get ApplicationException,
            ' which carries the original message and stack trace as text but not the original
            ' exception type.
            MsgBox("Error in public AsString.  Class>PERPAY and structure>DISTRICT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>DISTRICT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
          End Try

        ' The HP layout is the fallback for every value that is not QDBI after trimming and
        ' upper-casing.
        Case Else
          Try
            ' This branch fills sHPInt, whose field widths are fixed by HPStruct. Each width
            ' passed below has to equal the matching SizeConst there.
            With sHPInt
              ' Unlike the QDBI branch, No is plain padded text with no InflateString step. A No
              ' of "7" is padded to 2, giving "7" plus one space.
              If Not No Is Nothing Then .No = CType(QSSHPNET.VBStrToHPStr(No.PadRight(2), 2), Char()) Else .No = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
              If Not Name Is Nothing Then .Name = CType(QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30), Char()) Else .Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
              If Not Addr1 Is Nothing Then .Addr1 = CType(QSSHPNET.VBStrToHPStr(Addr1.PadRight(30), 30), Char()) Else .Addr1 = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
              If Not Addr2 Is Nothing Then .Addr2 = CType(QSSHPNET.VBStrToHPStr(Addr2.PadRight(30), 30), Char()) Else .Addr2 = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
              If Not City Is Nothing Then .City = CType(QSSHPNET.VBStrToHPStr(City.PadRight(18), 18), Char()) Else .City = CType(QSSHPNET.VBStrToHPStr(Space(18), 18), Char())
              If Not State Is Nothing Then .State = CType(QSSHPNET.VBStrToHPStr(State.PadRight(2), 2), Char()) Else .State = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
              If Not Zip Is Nothing Then .Zip = CType(QSSHPNET.VBStrToHPStr(Zip.PadRight(10), 10), Char()) Else .Zip = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
              If Not SuiId Is Nothing Then .SuiId = CType(QSSHPNET.VBStrToHPStr(SuiId.PadRight(8), 8), Char()) Else .SuiId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
              If Not FicaId Is Nothing Then .FicaId = CType(QSSHPNET.VBStrToHPStr(FicaId.PadRight(14), 14), Char()) Else .FicaId = CType(QSSHPNET.VBStrToHPStr(Space(14), 14), Char())
              ' The HP layout writes WorkCompRate unsigned and QDBI writes it signed. Both pass 2
              ' and 4, which together match the 6 positions of HPStruct.WorkCompRate, and
              ' FromString reads it back with 4 decimals.
              .WorkCompRate = CType(QSSHPNET.VarToHPUnsignedNum(WorkCompRate, 2, 4), Char())
              If Not SitId Is Nothing Then .SitId = CType(QSSHPNET.VBStrToHPStr(SitId.PadRight(14), 14), Char()) Else .SitId = CType(QSSHPNET.VBStrToHPStr(Space(14), 14), Char())
              If Not StrsOption Is Nothing Then .StrsOption = CType(QSSHPNET.VBStrToHPStr(StrsOption.PadRight(1), 1), Char()) Else .StrsOption = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
              If Not PersOption Is Nothing Then .PersOption = CType(QSSHPNET.VBStrToHPStr(PersOption.PadRight(1), 1), Char()) Else .PersOption = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
              ' The STRS and PERS percents go out as COMP in 2 positions and are read back by
              ' COMPToVar with 3 decimals, so three decimal places are what survive a round trip.
              .StrsPercent = CType(QSSHPNET.VarToCOMP(StrsPercent, 1, 3), Char())
              .PersPercent = CType(QSSHPNET.VarToCOMP(PersPercent, 1, 3), Char())
              ' The one-position option and flag fields keep only their first character if
              ' VBStrToHPStr limits the value to width 1. An empty or Nothing value becomes a
              ' single space.
              If Not FicaOption Is Nothing Then .FicaOption = CType(QSSHPNET.VBStrToHPStr(FicaOption.PadRight(1), 1), Char()) Else .FicaOption = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
              If Not Flag Is Nothing Then .Flag = CType(QSSHPNET.VBStrToHPStr(Flag.PadRight(1), 1), Char()) Else .Flag = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
              ' AuditId is 4 wide in the HP layout against 8 in QDBI. PadRight only pads, so any
              ' limit on longer input comes from the width passed to VBStrToHPStr.
              If Not AuditId Is Nothing Then .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char()) Else .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
              ' AuditDate and AuditTime are COMP in 4 positions each here, but unsigned numbers in
              ' QDBI. AuditTime is written with 8 digits and no decimals in both layouts.
              .AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())
              .AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
              ' The returned text is the HP buffer's serialization of the values just assigned.
              Return sHPInt.AsString
            End With
          Catch ex As Exception
            ' Error handling matches the QDBI branch: the message box comes first, then a wrapped
            ' ApplicationException.
            MsgBox("Error in public AsString.  Class>PERPAY and structure>DISTRICT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>DISTRICT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
          End Try

      End Select
    End Function

    ''' <summary>
    ''' Parses the text into the buffer for the chosen layout, then turns each raw field back into
    ''' its .NET type with the reverse of the conversion AsString used. A parse or conversion
    ''' failure, including a CDbl or CInt failure, ends in the Catch.
    ''' </summary>
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As DISTRICT
      Try
        ' The result is a new DISTRICT, and the instance this is called on is left unchanged. Only
        ' the shared buffer for the chosen layout is modified.
        Dim retData As New DISTRICT(Nothing)
        ' This is the same trim and upper-case selection as AsString, so a format string picks the
        ' same layout in both directions.
        Select Case Trim(UCase(DataFormatString))
          Case "QDBI"
            ' The buffer is replaced by the parsed record, so whatever an earlier AsString left in
            ' sQDBIInt is gone after this line.
            sQDBIInt = sQDBIInt.FromString(str)
            With retData
              ' DeflateString takes the 3-position QDBI value back to 2 positions, using the same
              ' "0" filler that InflateString used on the way out.
              .No = QSSHPNET.DeflateString(CStr(sQDBIInt.No), 2, "0", True)
              .Name = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Name))
              .Addr1 = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Addr1))
              .Addr2 = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Addr2))
              .City = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.City))
              .State = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.State))
              .Zip = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Zip))
              .SuiId = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.SuiId))
              .FicaId = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.FicaId))
              ' The signed QDBI number is converted with 4 decimals and then made a Double. Text
              ' that does not convert to a number makes CDbl throw into the Catch.
              .WorkCompRate = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.WorkCompRate), 4))
              .SitId = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.SitId))
              .StrsOption = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.StrsOption))
              .PersOption = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.PersOption))
              .StrsPercent = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.StrsPercent), 3))
              .PersPercent = CDbl(QSSHPNET.QDBISignedNumToVar(CStr(sQDBIInt.PersPercent), 3))
              .FicaOption = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.FicaOption))
              .Flag = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Flag))
              .AuditId = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.AuditId))
              ' HPUnsignedNumToVBDate reverses the VBDateToHPUnsignedNum call used for QDBI
              ' output.
              .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(CStr(sQDBIInt.AuditDate))
              ' AuditTime is written with at most 8 digits, so any value written here (99,999,999
              ' at most) fits back into Integer.
              .AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(CStr(sQDBIInt.AuditTime), 0))
            End With
          Case Else
            ' The HP buffer is replaced by the parsed record. The QDBI buffer is not touched on
            ' this path.
            sHPInt = sHPInt.FromString(str)
            With retData
              ' No is read as plain text with no deflate step, matching the HP write in AsString.
              .No = QSSHPNET.HPStrToVBStr(CStr(sHPInt.No))
              .Name = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Name))
              .Addr1 = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Addr1))
              .Addr2 = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Addr2))
              .City = QSSHPNET.HPStrToVBStr(CStr(sHPInt.City))
              .State = QSSHPNET.HPStrToVBStr(CStr(sHPInt.State))
              .Zip = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Zip))
              .SuiId = QSSHPNET.HPStrToVBStr(CStr(sHPInt.SuiId))
              .FicaId = QSSHPNET.HPStrToVBStr(CStr(sHPInt.FicaId))
              ' WorkCompRate is read as an unsigned number with 4 decimals, matching
              ' VarToHPUnsignedNum in the HP write.
              .WorkCompRate = CDbl(QSSHPNET.HPUnsignedNumToVar(CStr(sHPInt.WorkCompRate), 4))
              .SitId = QSSHPNET.HPStrToVBStr(CStr(sHPInt.SitId))
              .StrsOption = QSSHPNET.HPStrToVBStr(CStr(sHPInt.StrsOption))
              .PersOption = QSSHPNET.HPStrToVBStr(CStr(sHPInt.PersOption))
              ' COMPToVar with 3 decimals reverses VarToCOMP(…, 1, 3) from AsString.
              .StrsPercent = CDbl(QSSHPNET.COMPToVar(CStr(sHPInt.StrsPercent), 3))
              .PersPercent = CDbl(QSSHPNET.COMPToVar(CStr(sHPInt.PersPercent), 3))
              .FicaOption = QSSHPNET.HPStrToVBStr(CStr(sHPInt.FicaOption))
              .Flag = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Flag))
              .AuditId = QSSHPNET.HPStrToVBStr(CStr(sHPInt.AuditId))
              ' COMPToVBDate reverses VBDateToCOMP used for HP output.
              .AuditDate = QSSHPNET.COMPToVBDate(CStr(sHPInt.AuditDate))
              ' AuditTime was written as COMP with 8 digits and no decimals, so the value read
              ' back fits in Integer.
              .AuditTime = CInt(QSSHPNET.COMPToVar(CStr(sHPInt.AuditTime), 0))
            End With
        End Select
        ' Every field of retData has now been set from the parsed buffer.
        Return retData
      Catch ex As Exception
        ' The original exception is reported in a message box and then rethrown as an
        ' ApplicationException, so callers see no partly built DISTRICT.
        MsgBox("Error in Public FromString.  Class>PERPAY and structure>DISTRICT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
        Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>DISTRICT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
      End Try
    End Function

    ''' <summary>
    ''' The obj argument is ignored. The text always comes from this instance's own fields.
    ''' </summary>
    Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
      Return AsString(DataFormatString)
    End Function

    ''' <summary>
    ''' The returned DISTRICT is boxed into the interface, so changes made through it do not affect
    ''' this instance.
    ''' </summary>
    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
      ' The DISTRICT from FromString is returned as the interface, so callers see the parsed
      ' record and not this instance.
      Return FromString(str, DataFormatString)
    End Function

    Partial Private Structure HPStruct
      ''' <summary>
      ''' These widths add up to 184 positions and must agree with the widths passed to the
      ''' conversion calls in AsString for the HP layout.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend No As Char()
      ''' <summary>
      ''' Text fields take exactly as many positions as the width passed to VBStrToHPStr in the HP
      ''' branch of AsString.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Addr1 As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Addr2 As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend City As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend State As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Zip As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SuiId As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend FicaId As Char()
      ''' <summary>
      ''' Holds the 6 positions written by VarToHPUnsignedNum with arguments 2 and 4.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend WorkCompRate As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend SitId As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StrsOption As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PersOption As Char()
      ''' <summary>
      ''' The percents take 2 positions each as COMP, which is all the room VarToCOMP(…, 1, 3) has
      ''' in this layout.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StrsPercent As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PersPercent As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FicaOption As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag As Char()
      ''' <summary>
      ''' This layout keeps 4 positions for AuditId. A longer AuditId written in QDBI cannot be held
      ''' here.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId As Char()
      ''' <summary>
      ''' AuditDate and AuditTime take 4 positions each, matching the COMP values from VBDateToCOMP
      ''' and VarToCOMP(…, 8, 0).
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime As Char()
    End Structure

  End Structure

End Class
