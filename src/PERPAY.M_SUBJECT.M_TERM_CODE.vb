' Converts payroll master records between a managed form and fixed-width character records in two
' layouts, chosen by a format string: "QDBI" or anything else, the HP form. Public AsString copies
' each field, padded or converted, into a shared private layout structure, then marshals it to
' unmanaged memory and reads the bytes back as one character per byte. FromString runs the reverse
' path: it pads the text, marshals it into the layout structure and converts each field back. The
' layout instances are Shared, so every call overwrites them. Each failure shows a message box,
' then rethrows as ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY
  Partial Public Structure M_SUBJECT
    Implements TELTANORNetBase.IMasterfileRetriever

#Region "Initialization Validation"

#Region "HPStruct"
    Partial Private Structure HPStruct

#Region "Other"
      ''' <summary>
      ''' Marshals this structure into a fresh unmanaged block and copies the block back out as
      ''' bytes. Each ByValArray field becomes its fixed count of bytes in declaration order, so the
      ''' returned string is exactly Marshal.SizeOf(Me) characters long.
      ''' </summary>
      Friend Function AsString() As String

        Try
          Dim intStructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
          Dim bytArr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
          Dim ptr As IntPtr
          ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(intStructSize)
          Try
            ' A Char array field must hold at least its SizeConst characters for StructureToPtr to
            ' succeed, which is why the public AsString pads every value before assigning it.
            System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
            System.Runtime.InteropServices.Marshal.Copy(ptr, bytArr, 0, intStructSize)
          Finally
            ' In Finally, the block is released even when StructureToPtr or Copy throws.
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
          End Try
          Return ByteArrayToString(bytArr)
        Catch ex As Exception
          ' The message box blocks until it is dismissed, and only then does the
          ' ApplicationException reach the caller.
          MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try


      End Function

      ''' <summary>
      ''' Returns a new structure built from str; Me supplies only the size and the runtime type,
      ''' and its own fields are left unchanged.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As HPStruct

        Try
          Dim intStructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
          ' The string is converted to ANSI and PtrToStructure reads the full structure width from
          ' that buffer, so a shorter str is first padded with spaces to one full record.
          Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intStructSize)))
          ' PtrToStructure fills the fields in declaration order, cutting the buffer at each
          ' field's SizeConst, so the field boundaries come from the attribute widths alone.
          Dim st As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
          System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
          Return st
        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End Function

      ''' <summary>
      ''' Turns each byte into one character, so the string keeps the byte positions that the field
      ''' layout depends on.
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

        Try
          Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

          'if string is null, return string of spaces
          If byteArray Is Nothing Then
            ' A missing array gives a blank record as wide as the structure, rather than an empty
            ' string.
            Return New String(CChar(Space(1)), size)
          End If

          'convert to string
          Dim sb As New System.Text.StringBuilder()
          For Each b As Byte In byteArray
            ' Chr maps the byte through the current ANSI code page, which matches the ANSI
            ' conversion used by FromString.
            sb.Append(Chr(b))
          Next
          Return sb.ToString()
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End Function

      ''' <summary>
      ''' UnicodeEncoding yields UTF-16, two bytes per character, unlike the one-byte-per-character
      ''' ANSI form used by the marshaling methods.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()

        Try
          Return New System.Text.UnicodeEncoding().GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End Function

#End Region

    End Structure
#End Region

#Region "QDBI"
    ''' <summary>
    ''' The QDBI record layout is 3+4+30+8+8+8+8 = 69 characters, in field order: Dist 1-3, Code
    ''' 4-7, Name 8-37, NameAbbr 38-45, AuditId 46-53, AuditDate 54-61, AuditTime 62-69.
    ''' </summary>
    Private Structure QDBIStruct

#Region "Fields"

      ''' <summary>
      ''' Field order and SizeConst values define the record; reordering or resizing a field shifts
      ''' every later field in both directions.
      ''' </summary>
      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
      Friend Dist() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
      Friend Code() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
      Friend Name() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
      Friend NameAbbr() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
      Friend AuditId() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
      Friend AuditDate() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
      Friend AuditTime() As Char
#End Region

#Region "Other"
      ''' <summary>
      ''' Follows the same marshal-and-copy steps as the HP form, so the result is always the full
      ''' 69 characters.
      ''' </summary>
      Friend Function AsString() As String

        Try
          Dim intStructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
          Dim bytArr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
          Dim ptr As IntPtr
          ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(intStructSize)
          Try
            System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
            System.Runtime.InteropServices.Marshal.Copy(ptr, bytArr, 0, intStructSize)
          Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
          End Try
          Return ByteArrayToString(bytArr)
        Catch ex As Exception
          MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try


      End Function

      Friend Function FromString(ByVal str As String) As QDBIStruct

        Try
          Dim intStructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
          ' As in the HP form, a shorter str is padded with spaces to one full 69-character record,
          ' because the whole structure width is read from the converted buffer.
          Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intStructSize)))
          ' For example, a 10-character str is padded to 69, so Dist gets characters 1-3, Code 4-7
          ' and every later field is all spaces.
          Dim st As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
          System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
          Return st
        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End Function

      Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

        Try
          ' The fallback width is measured on the shared QDBI instance, so it matches the record
          ' width that GetSize reports.
          Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

          'if string is null, return string of spaces
          If byteArray Is Nothing Then
            Return New String(CChar(Space(1)), size)
          End If

          'convert to string
          Dim sb As New System.Text.StringBuilder()
          For Each b As Byte In byteArray
            sb.Append(Chr(b))
          Next
          Return sb.ToString()
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End Function

      Private Shared Function StringToByteArray(ByVal str As String) As Byte()

        Try
          ' UTF-16 conversion throws on a null str, and that failure is reported through the catch
          ' below.
          Return New System.Text.UnicodeEncoding().GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End Function

#End Region

    End Structure
#End Region

#End Region

  End Structure

  Partial Public Structure M_TERM_CODE
    Implements TELTANORNetBase.IMasterfileRetriever

#Region "Definition"

#Region "Fields"
    ''' <summary>
    ''' Tag and ExtraData are never written into or read from a record; they carry caller data
    ''' alongside it.
    ''' </summary>
    Public Tag As Object
    Public ExtraData As Dictionary(Of String, Object)
    ''' <summary>
    ''' FromString returns records with this flag False, because it builds them through the
    ''' constructor.
    ''' </summary>
    Public IsDirty As Boolean
    Public Dist As String
    Public Code As String
    Public Name As String
    Public NameAbbr As String
    Public AuditId As String
    ''' <summary>
    ''' The date is encoded by a different helper in each format: the HP unsigned-number form for
    ''' QDBI, the COMP form for HP.
    ''' </summary>
    Public AuditDate As Date
    ''' <summary>
    ''' Written as a numeric field with arguments 8 and 0 in both formats, and read back through
    ''' CInt.
    ''' </summary>
    Public AuditTime As Int32
    ''' <summary>
    ''' These shared instances are reused scratch buffers: each AsString or FromString call
    ''' overwrites them, and GetSize measures them. Results leave only through return values.
    ''' </summary>
    Private Shared sHPInt As New HPStruct
    Private Shared sQDBIInt As New QDBIStruct
#End Region

#End Region

#Region "Initialization"

    ''' <summary>
    ''' The argument is never read. Calling this constructor is the way to get non-Nothing Tag and
    ''' ExtraData, because a default structure value leaves both Nothing.
    ''' </summary>
    Public Sub New(ByVal dummy As String)

      Me.Tag = New Object
      Me.ExtraData = New Dictionary(Of String, Object)

    End Sub

#End Region

#Region "Initialization Validation"

#Region "Size"
    ''' <summary>
    ''' Returns the record width in characters. For example, "hp" or an empty string falls through
    ''' to the HP layout, which is 2+2+30+8+4+4+4 = 54.
    ''' </summary>
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
      ' This match trims and uppercases first, as AsString and FromString do, so "qdbi" or " QDBI"
      ' returns the QDBI size. Any other value returns the HP size.
      If Trim(UCase(DataFormatString)) = "QDBI" Then
        Try
          Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
        Catch ex As Exception
          MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_TERM_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_TERM_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      Else
        Try
          Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
        Catch ex As Exception
          MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_TERM_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_TERM_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End If

    End Function
#End Region

#Region "Other"

    ''' <summary>
    ''' Every null string field is written as spaces of the field's width, so the output always has
    ''' the full record width for the chosen format.
    ''' </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
      Dim strDatabaseFormatUCase As String = Trim(UCase(DataFormatString))
      If strDatabaseFormatUCase = "QDBI" Then
        Try
          ' Fields are written into the shared QDBI instance and then serialized; no copy is kept
          ' for this record.
          With sQDBIInt
            If Not Me.Dist Is Nothing Then
              ' For QDBI, Dist is padded to 3 and passed through InflateString at width 3 with
              ' "0". FromString reverses it with DeflateString at width 2.
              .Dist = CType(InflateString(Me.Dist.PadRight(3), 3, "0", False), Char()) 'Char's
            Else
              .Dist = CType(InflateString(Space(3), 3, "0", False), Char()) 'Char's
            End If
            If Not Me.Code Is Nothing Then
              ' PadRight only lengthens, so a value longer than the width reaches VBStrToHPStr at
              ' its full length; the width argument then decides what is kept.
              .Code = CType(VBStrToHPStr(Me.Code.PadRight(2), 2), Char()) 'Char's
            Else
              .Code = CType(VBStrToHPStr(Space(2), 2), Char()) 'Char's
            End If
            If Not Me.Name Is Nothing Then
              .Name = CType(VBStrToHPStr(Me.Name.PadRight(30), 30), Char()) 'Char's
            Else
              .Name = CType(VBStrToHPStr(Space(30), 30), Char()) 'Char's
            End If
            If Not Me.NameAbbr Is Nothing Then
              .NameAbbr = CType(VBStrToHPStr(Me.NameAbbr.PadRight(8), 8), Char()) 'Char's
            Else
              .NameAbbr = CType(VBStrToHPStr(Space(8), 8), Char()) 'Char's
            End If
            If Not Me.AuditId Is Nothing Then
              ' AuditId is 8 characters wide in QDBI but 4 in HP, so the same value can be cut
              ' differently in the two formats.
              .AuditId = CType(VBStrToHPStr(Me.AuditId.PadRight(8), 8), Char()) 'Char's
            Else
              .AuditId = CType(VBStrToHPStr(Space(8), 8), Char()) 'Char's
            End If
            .AuditDate = CType(VBDateToHPUnsignedNum(Me.AuditDate), Char())
            .AuditTime = CType(VarToHPUnsignedNum(Me.AuditTime, 8, 0), Char())
          End With
          ' The serialized width comes from the shared instance's marshaled layout, not from the
          ' widths used in the assignments above.
          Return sQDBIInt.AsString()
        Catch ex As Exception
          MsgBox("Error in public AsString.  Class>PERPAY and structure>M_TERM_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_TERM_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      Else
        Try
          With sHPInt
            If Not Me.Dist Is Nothing Then
              ' In the HP layout Dist is a plain 2-character string, with no InflateString step.
              .Dist = CType(VBStrToHPStr(Me.Dist.PadRight(2), 2), Char()) 'Char's
            Else
              .Dist = CType(VBStrToHPStr(Space(2), 2), Char()) 'Char's
            End If
            If Not Me.Code Is Nothing Then
              .Code = CType(VBStrToHPStr(Me.Code.PadRight(2), 2), Char()) 'Char's
            Else
              .Code = CType(VBStrToHPStr(Space(2), 2), Char()) 'Char's
            End If
            If Not Me.Name Is Nothing Then
              .Name = CType(VBStrToHPStr(Me.Name.PadRight(30), 30), Char()) 'Char's
            Else
              .Name = CType(VBStrToHPStr(Space(30), 30), Char()) 'Char's
            End If
            If Not Me.NameAbbr Is Nothing Then
              .NameAbbr = CType(VBStrToHPStr(Me.NameAbbr.PadRight(8), 8), Char()) 'Char's
            Else
              .NameAbbr = CType(VBStrToHPStr(Space(8), 8), Char()) 'Char's
            End If
            If Not Me.AuditId Is Nothing Then
              .AuditId = CType(VBStrToHPStr(Me.AuditId.PadRight(4), 4), Char()) 'Char's
            Else
              .AuditId = CType(VBStrToHPStr(Space(4), 4), Char()) 'Char's
            End If
            ' Date and time go through the COMP converters here. The matching COMPToVBDate and
            ' COMPToVar in FromString must stay paired with them.
            .AuditDate = CType(VBDateToCOMP(Me.AuditDate), Char())
            .AuditTime = CType(VarToCOMP(Me.AuditTime, 8, 0), Char())
          End With
          ' The output is one character per marshaled byte: 54 for the HP layout shown below.
          Return sHPInt.AsString()
        Catch ex As Exception
          MsgBox("Error in public AsString.  Class>PERPAY and structure>M_TERM_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_TERM_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End If

    End Function

    ''' <summary>
    ''' The result is built from str alone; the fields of the instance this is called on are not
    ''' used or changed.
    ''' </summary>
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_TERM_CODE

      Try
        ' Constructing through New gives the returned record non-Nothing Tag and ExtraData.
        Dim retVal As New M_TERM_CODE(Nothing)
        Dim strDatabaseFormatUCase As String = Trim(UCase(DataFormatString))
        If strDatabaseFormatUCase = "QDBI" Then
          ' The parsed record replaces the shared QDBI instance, and its fields are then read from
          ' that shared copy.
          sQDBIInt = sQDBIInt.FromString(str)
          ' DeflateString at width 2 undoes the 3-wide InflateString form written by AsString.
          retVal.Dist = DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
          retVal.Code = HPStrToVBStr(New String(sQDBIInt.Code))
          retVal.Name = HPStrToVBStr(New String(sQDBIInt.Name))
          retVal.NameAbbr = HPStrToVBStr(New String(sQDBIInt.NameAbbr))
          retVal.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
          ' The date and time characters go through the unsigned-number helpers that match the
          ' QDBI encoding in AsString.
          retVal.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
          retVal.AuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
        Else
          ' For example, a 54-character HP record puts characters 1-2 into Dist, 3-4 into Code,
          ' 5-34 into Name, 35-42 into NameAbbr, 43-46 into AuditId, 47-50 into AuditDate and
          ' 51-54 into AuditTime.
          sHPInt = sHPInt.FromString(str)
          retVal.Dist = HPStrToVBStr(New String(sHPInt.Dist))
          retVal.Code = HPStrToVBStr(New String(sHPInt.Code))
          retVal.Name = HPStrToVBStr(New String(sHPInt.Name))
          retVal.NameAbbr = HPStrToVBStr(New String(sHPInt.NameAbbr))
          retVal.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
          ' AuditDate and AuditTime are decoded from their 4-character COMP fields, and the time
          ' result is narrowed to Int32 by CInt.
          retVal.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
          retVal.AuditTime = CInt(COMPToVar(New String(sHPInt.AuditTime), 0))
        End If

        ' The structure is returned by value, so callers get their own copy.
        Return retVal
      Catch ex As Exception
        MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_TERM_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_TERM_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try

    End Function

    ''' <summary>
    ''' The obj argument is not read; the record produced is the one for the instance this is called
    ''' on.
    ''' </summary>
    Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
      Return AsString(DataFormatString)
    End Function

    Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
      ' The returned M_TERM_CODE is boxed into the interface, so the caller holds a boxed copy.
      Return FromString(str, DataFormatString)
    End Function

#End Region

#Region "HPStruct"
    Partial Private Structure HPStruct

#Region "Fields"
      ''' <summary>
      ''' The HP record layout totals 54 characters: Dist 2, Code 2, Name 30, NameAbbr 8, AuditId 4,
      ''' AuditDate 4, AuditTime 4, in this order.
      ''' </summary>
      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
      Friend Dist() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
      Friend Code() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
      Friend Name() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
      Friend NameAbbr() As Char

      ''' <summary>
      ''' At 4 characters, this is half the QDBI AuditId width, so AsString pads AuditId to 4 for
      ''' this layout.
      ''' </summary>
      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
      Friend AuditId() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
      Friend AuditDate() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
      Friend AuditTime() As Char
#End Region

#Region "Other"

      ''' <summary>
      ''' Marshals the structure and copies out Marshal.SizeOf(Me) bytes, 54 for these fields, then
      ''' turns each byte into one character.
      ''' </summary>
      Friend Function AsString() As String

        Try
          Dim intStructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
          Dim bytArr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
          Dim ptr As IntPtr
          ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(intStructSize)
          Try
            ' StructureToPtr needs every array field to hold at least its SizeConst characters,
            ' which the public AsString guarantees by padding.
            System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
            System.Runtime.InteropServices.Marshal.Copy(ptr, bytArr, 0, intStructSize)
          Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
          End Try
          Return ByteArrayToString(bytArr)
        Catch ex As Exception
          MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_TERM_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_TERM_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try


      End Function

      ''' <summary>
      ''' The result is a new HPStruct parsed from str; Me supplies only its size and type.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As HPStruct

        Try
          Dim intStructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
          ' A shorter str is padded with spaces to one full 54-character record, because
          ' PtrToStructure reads the whole structure width from the converted buffer.
          Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intStructSize)))
          ' A str longer than 54 characters is not cut down; only its first 54 bytes are read into
          ' the fields, and the rest is ignored.
          Dim st As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
          System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
          Return st
        Catch ex As Exception
          ' The caller sees an ApplicationException only after the message box is dismissed.
          MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_TERM_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_TERM_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End Function

#End Region

    End Structure
#End Region

#End Region

  End Structure
End Class
