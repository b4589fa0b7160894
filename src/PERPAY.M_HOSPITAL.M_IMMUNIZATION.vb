' Converts immunization master records between public string, date and integer fields and
' fixed-width character records, in one of two layouts chosen by a format name: "QDBI", or
' anything else for the HP layout. M_IMMUNIZATION.AsString pads each field and writes it into a
' shared scratch structure of the chosen layout. That structure's AsString marshals itself to
' unmanaged memory, copies the bytes back and turns each byte into one character. FromString goes
' the other way, padding a string to the record width and marshalling it into a new structure,
' while GetSize reports the width of the chosen layout. Every method except the constructor shows
' a message box on failure and then rethrows as ApplicationException.
Partial Public Class PERPAY

#Region "MasterFiles"

  Partial Public Structure M_HOSPITAL
    Implements TELTANORNetBase.IMasterfileRetriever
#Region " Hospital Master file"
#Region " Code for Hospital Master file record definitions "
    ''' <summary>
    ''' HP record layout. Each field is an inline array of SizeConst single-byte characters laid out
    ''' in declaration order, so the order and widths here fix every byte offset. Name starts at
    ''' offset 6 (2 + 4), Kind at 184, and AuditId, AuditDate and AuditTime fill 186 to 197, for 198
    ''' bytes in all.
    ''' </summary>
    Private Structure HPStruct
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Code() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Street() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=18)> Friend City() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend State() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend ZipCode() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend AdAreaCode() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend AdPhoneNo() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend EmAreaCode() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend EmPhoneNo() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend CtAreaCode() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend CtPhoneNo() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend ContactPerson() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Comment() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Kind() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
      ''' <summary>
      ''' Builds the record text by marshalling this structure, so the result has exactly one
      ''' character per marshalled byte, with the fields in layout order.
      ''' </summary>
      Friend Function AsString() As String
        Try
          ' j is the unmanaged (marshalled) size, not the managed size. Both the buffer and the
          ' byte array must use it so the copy below fits exactly.
          Dim j As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(Me)
          Dim myByteStruct(System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(Me) - 1) As Byte
          Dim ip As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(j)
          Try
            ' StructureToPtr flattens each Char() field into its fixed-width byte slot at its
            ' layout offset in the unmanaged block.
            System.Runtime.InteropServices.Marshal.StructureToPtr(Of HPStruct)(Me, ip, True)
            System.Runtime.InteropServices.Marshal.Copy(ip, myByteStruct, 0, j)
          Finally
            ' Runs on success and on failure, so the unmanaged block is released even when
            ' marshalling throws.
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ip)
          End Try
          Return ByteArrayToString(myByteStruct)
        Catch e As System.Exception
          MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      End Function
      ''' <summary>
      ''' Parses record text into a new HPStruct; Me only supplies the type and the size. Text past
      ''' the record width is ignored because PtrToStructure reads just one record's worth of bytes.
      ''' For example, a 250-character string is not trimmed by PadRight, but only its first 198
      ''' bytes are used.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As HPStruct
        Try
          Dim strsz As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(Me)
          ' PtrToStructure reads a full record's worth of bytes from this buffer. A shorter
          ' string is therefore first padded with spaces to that many characters, because the
          ' ANSI copy adds only one terminating zero byte.
          Dim ip As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(System.Runtime.InteropServices.Marshal.SizeOf(Me))))
          ' PtrToStructure copies the unmanaged bytes field by field into a new boxed HPStruct,
          ' following the widths declared above.
          Dim obj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ip, Me.[GetType]())
          ' A Nothing input string gives a zero pointer, and PtrToStructure then returns Nothing.
          ' That case yields a default HPStruct whose arrays are all Nothing, instead of failing
          ' on the cast.
          Dim retval As HPStruct = If(obj Is Nothing, New HPStruct(), CType(obj, HPStruct))
          ' Reached only when the parse succeeds. It releases the ANSI copy made by
          ' StringToHGlobalAnsi.
          System.Runtime.InteropServices.Marshal.FreeHGlobal(ip)
          Return retval
        Catch e As System.Exception
          MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      End Function
      ''' <summary>
      ''' Maps each byte to one character with Chr, so a 198-byte array gives a 198-character
      ''' string. A Nothing array gives a string of spaces of the record length instead.
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
        Try
          Dim larray As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(M_HOSPITAL.sHPInt)
          ' The fallback width comes from the marshalled size of the shared instance, so it
          ' matches what AsString would have produced.
          If byteArray Is Nothing Then
            Return (New [String](CType(CType(Space(1), Char), Char), larray))
          End If
          Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
          ' Chr treats values above 127 through the current ANSI code page, so those bytes do not
          ' always map to the same Unicode code point.
          For Each b As Byte In byteArray
            sb.Append(Chr(b))
          Next
          ByteArrayToString = sb.ToString
        Catch e As System.Exception
          MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      End Function
      ''' <summary>
      ''' Encodes text as UTF-16 little-endian, two bytes per character. For example, "AB" becomes 4
      ''' bytes. This differs from the one-byte-per-character mapping used by ByteArrayToString.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal [str] As String) As Byte()
        Try
          Dim enc As New System.Text.UnicodeEncoding()
          Return enc.GetBytes([str])
        Catch e As System.Exception
          MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_HOSPITAL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_HOSPITAL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      End Function
    End Structure

    ''' <summary>
    ''' QDBI record layout: the same fields as HPStruct, but Dist is 3 characters and the three
    ''' audit fields are 8 each. Offsets therefore shift: Name starts at 7, AuditId at 187,
    ''' AuditDate at 195 and AuditTime at 203, for 211 bytes in all.
    ''' </summary>
    Private Structure QDBIStruct
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend Dist() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Code() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Street() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=18)> Friend City() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend State() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend ZipCode() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend AdAreaCode() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend AdPhoneNo() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend EmAreaCode() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend EmPhoneNo() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend CtAreaCode() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend CtPhoneNo() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend ContactPerson() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Comment() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Kind() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
      ''' <summary>
      ''' Same marshalling round trip as HPStruct.AsString, giving one character per byte of the
      ''' 211-byte QDBI layout.
      ''' </summary>
      Friend Function AsString() As String
        Try
          Dim j As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(Me)
          Dim myByteStruct(System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(Me) - 1) As Byte
          Dim ip As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(j)
          Try
            ' Each field lands at its QDBI offset, so changing any SizeConst above moves every
            ' later field in the text.
            System.Runtime.InteropServices.Marshal.StructureToPtr(Of QDBIStruct)(Me, ip, True)
            System.Runtime.InteropServices.Marshal.Copy(ip, myByteStruct, 0, j)
          Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ip)
          End Try
          Return ByteArrayToString(myByteStruct)
        Catch e As System.Exception
          MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      End Function
      ''' <summary>
      ''' Same parse as HPStruct.FromString, with padding and reading sized to the QDBI record. A
      ''' Nothing input gives a default QDBIStruct.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As QDBIStruct
        Try
          Dim strsz As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(Me)
          ' The padding width comes from SizeOf(Me), so a 40-character string becomes 211
          ' characters before the ANSI copy.
          Dim ip As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(System.Runtime.InteropServices.Marshal.SizeOf(Me))))
          Dim obj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ip, Me.[GetType]())
          Dim retval As QDBIStruct = If(obj Is Nothing, New QDBIStruct(), CType(obj, QDBIStruct))
          System.Runtime.InteropServices.Marshal.FreeHGlobal(ip)
          Return retval
        Catch e As System.Exception
          MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      End Function
      ''' <summary>
      ''' The Nothing fallback here uses the QDBI record length, so it returns 211 spaces rather
      ''' than 198.
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
        Try
          Dim larray As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(M_HOSPITAL.sQDBIInt)
          If byteArray Is Nothing Then
            Return (New [String](CType(CType(Space(1), Char), Char), larray))
          End If
          Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
          For Each b As Byte In byteArray
            sb.Append(Chr(b))
          Next
          ByteArrayToString = sb.ToString
        Catch e As System.Exception
          MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_HOSPITAL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      End Function
      ''' <summary>
      ''' Two bytes per character, as in the HP version.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal [str] As String) As Byte()
        Try
          Dim enc As New System.Text.UnicodeEncoding()
          Return enc.GetBytes([str])
        Catch e As System.Exception
          MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_HOSPITAL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_HOSPITAL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      End Function
    End Structure
#End Region

#End Region
  End Structure

#Region " Immunization Master file"
#Region " Structure Definitions "
#End Region

#Region " Class and Property Definitions "
    Partial Public Structure M_IMMUNIZATION
      Implements TELTANORNetBase.IMasterfileRetriever
      ''' <summary>
      ''' Caller-owned payload. Nothing in this structure reads it.
      ''' </summary>
      Public Tag As Object
      ''' <summary>
      ''' Extra per-record values keyed by name. The default value of the structure leaves this
      ''' Nothing; only the dummy constructor creates it.
      ''' </summary>
      Public ExtraData As Dictionary(Of String, Object)
      ''' <summary>
      ''' Not read or set by any method here; it is left for callers to maintain.
      ''' </summary>
      Public IsDirty As Boolean
      ''' <summary>
      ''' Written as 2 characters in the HP layout and 3 in the QDBI layout.
      ''' </summary>
      Public Dist As String
      Public Code As String
      Public Name As String
      Public NameAbbr As String
      ''' <summary>
      ''' Padded to 4 characters for HP output and 8 for QDBI output.
      ''' </summary>
      Public AuditId As String
      ''' <summary>
      ''' Converted by a different library routine per layout (VBDateToCOMP for HP,
      ''' VBDateToHPUnsignedNum for QDBI).
      ''' </summary>
      Public AuditDate As Date
      ''' <summary>
      ''' Passed with arguments 8 and 0 to VarToCOMP or VarToHPUnsignedNum, depending on the layout.
      ''' </summary>
      Public AuditTime As Integer
      ''' <summary>
      ''' Scratch record shared by every M_IMMUNIZATION value. AsString overwrites its fields on
      ''' each HP call, so its contents reflect only the most recent call.
      ''' </summary>
      Private Shared sHPInt As New HPStruct
      ''' <summary>
      ''' Shared QDBI scratch record, overwritten on each QDBI call in the same way.
      ''' </summary>
      Private Shared sQDBIInt As New QDBIStruct

      ''' <summary>
      ''' The argument is ignored; the parameter only gives the structure a constructor. A structure
      ''' made without it has Tag and ExtraData set to Nothing.
      ''' </summary>
      Public Sub New(ByVal dummy As String)
        Tag = New Object
        ExtraData = New Dictionary(Of String, Object)
      End Sub

      ''' <summary>
      ''' Returns the marshalled byte width of the chosen layout, measured on the shared scratch
      ''' instances. This is also the character count of the string AsString returns for that
      ''' format.
      ''' </summary>
      Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
        ' The format is trimmed and upper-cased first, so "QDBI" or "qdbi" selects the 211-byte
        ' layout; anything else, including Nothing, gives the 198-byte HP size.
        Select Case Trim(UCase(DataFormatString))
          ' Only an exact match after trimming and upper-casing reaches this branch. "QDB I" or
          ' "QDBI2" fall through to the HP size.
          Case "QDBI"
            Try
              GetSize = System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
            Catch e As System.Exception
              MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
              Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
          Case Else
            Try
              GetSize = System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
            Catch e As System.Exception
              MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
              Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Select
      End Function
      ''' <summary>
      ''' Serializes this record's public fields into one fixed-width record string, using the
      ''' layout named by DataFormatString. Only Dist, Code, Name, NameAbbr and the audit fields are
      ''' assigned. The address, phone, contact, comment and kind fields of the scratch record are
      ''' never set here.
      ''' </summary>
      Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
        ' Same normalisation as GetSize, so both methods pick the same layout for a given format
        ' name.
        Dim df As String = Trim(UCase(DataFormatString))
        Select Case df
          Case "QDBI"
            Try
              ' The fields are written into the shared QDBI instance and then marshalled from it,
              ' so these two steps must stay together in this order.
              With sQDBIInt
                ' Dist is padded to 3 characters and then passed through InflateString with "0" as
                ' an argument. This differs from the plain VBStrToHPStr call used for the other
                ' text fields.
                If Not Me.Dist Is Nothing Then .Dist = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Me.Dist.PadRight(3), 3, "0", False) Else .Dist = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                ' PadRight only lengthens a value, so a Nothing field is replaced by the same
                ' number of spaces. For example, Code "AB" becomes "AB  ".
                If Not Me.Code Is Nothing Then .Code = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr((Me.Code.PadRight(4)), 4) Else .Code = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                If Not Me.Name Is Nothing Then .Name = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr((Me.Name.PadRight(30)), 30) Else .Name = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                If Not Me.NameAbbr Is Nothing Then .NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr((Me.NameAbbr.PadRight(8)), 8) Else .NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                ' In this layout AuditId takes 8 characters, so "JD" becomes "JD" followed by six
                ' spaces.
                If Not Me.AuditId Is Nothing Then .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr((Me.AuditId.PadRight(8)), 8) Else .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                ' Date and time go through the unsigned-number helpers here, unlike the COMP
                ' helpers used in the HP branch below.
                .AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate)
                .AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8, 0)
                ' Marshals the filled scratch record. An exception raised inside it has already
                ' shown its own message box, and the Catch below shows a second one before
                ' rethrowing.
                AsString = sQDBIInt.AsString
              End With
            Catch e As System.Exception
              MsgBox("Error in public AsString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
              Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
          ' Every format name other than "QDBI", including Nothing and an empty string, is written
          ' in the HP layout.
          Case Else
            Try
              With sHPInt
                ' Dist takes 2 characters here. A value such as "7" is padded to "7 " before
                ' conversion.
                If Not Me.Dist Is Nothing Then .Dist = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr((Me.Dist.PadRight(2)), 2) Else .Dist = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                If Not Me.Code Is Nothing Then .Code = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr((Me.Code.PadRight(4)), 4) Else .Code = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                If Not Me.Name Is Nothing Then .Name = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr((Me.Name.PadRight(30)), 30) Else .Name = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                If Not Me.NameAbbr Is Nothing Then .NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr((Me.NameAbbr.PadRight(8)), 8) Else .NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                ' AuditId takes 4 characters in the HP layout, against 8 in QDBI.
                If Not Me.AuditId Is Nothing Then .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr((Me.AuditId.PadRight(4)), 4) Else .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                ' The HP layout stores the audit date and time through the COMP helpers, in
                ' 4-character fields.
                .AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(Me.AuditDate)
                .AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Me.AuditTime, 8, 0)
                ' The returned string is 198 characters long, one per byte of the marshalled HP
                ' record.
                AsString = sHPInt.AsString
              End With
            Catch e As System.Exception
              MsgBox("Error in public AsString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
              Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_IMMUNIZATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Select
      End Function

    End Structure
#End Region

#End Region

#End Region

End Class
