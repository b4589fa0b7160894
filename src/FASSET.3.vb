' Converts a room master record (M_ROOM) between its .NET fields and fixed-width text records in
' two layouts, and gives ACQ_REASON its state fields, shared layout buffers and a size query. The
' public AsString copies each field through QSSHPNET helpers into one of two shared private layout
' structures. That structure's own AsString marshals it to unmanaged memory and turns each byte
' into one character. FromString runs the other way: it reads a padded ANSI string into a layout,
' then converts each field back. The format name "QDBI" picks the 73-character layout with audit
' fields, and any other name picks the 48-character layout without them.
Option Strict Off
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class FASSET

  Partial Public Structure M_ROOM
    Implements IMasterfileRetriever

#Region " Value Definition Structure.. "

#Region " Value Definition Structure -- HP VBStrToHPStr Version.. "

    ''' <summary>
    ''' HP layout: four fixed-width char arrays of 2, 8, 30 and 8 characters, written one after
    ''' another into a 48-byte record. Declaration order is record order, so reordering a field or
    ''' changing a SizeConst moves every later offset and changes the record width.
    ''' </summary>
    Private Structure HPStruct

      'VBToHP Definition .. HP Size::2->CS Size::2... 
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RmDiNo As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RmRoom As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend RmName As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RmNameAbbr As Char()

      ''' <summary>
      ''' Produces the record text by marshalling this structure to unmanaged memory and reading
      ''' back its raw bytes. The public AsString pads each value to its field width before it gets
      ''' here.
      ''' </summary>
      Friend Function AsString() As String

        Try

          'Transfer From VB Size to HP Size--- 
          Dim mySize As Integer = Marshal.SizeOf(Me)
          ' The byte array and the unmanaged buffer use the same SizeOf, so Copy reads exactly one
          ' record and no more.
          Dim myByte(Marshal.SizeOf(Me) - 1) As Byte
          Dim myPtr As IntPtr = Marshal.AllocHGlobal(mySize)
          Try
            Marshal.StructureToPtr(Me, myPtr, True)
            Marshal.Copy(myPtr, myByte, 0, mySize)
          Finally
            ' Runs even when StructureToPtr or Copy throws, so the unmanaged buffer is released on
            ' both paths.
            Marshal.FreeHGlobal(myPtr)
          End Try

          ' ByteArrayToString turns each byte into one character, so this layout always yields 48
          ' characters.
          AsString = ByteArrayToString(myByte)

        Catch ex As Exception
          ' Shows a message box and then throws an ApplicationException that carries only the
          ' message and stack trace as text. A failure here is caught again by the public
          ' AsString, so the user sees a second box with the text nested inside it.
          MsgBox("Error in Internal AsString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try

      End Function

      ''' <summary>
      ''' Builds a new HPStruct from record text. Me is used only for its size and type and is not
      ''' changed, so the caller must assign the result, as the public FromString does with sHPInt.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As HPStruct

        Try

          Dim mySize As Integer = Marshal.SizeOf(Me)
          ' StringToHGlobalAnsi copies str into a new unmanaged ANSI buffer. PtrToStructure then
          ' reads the full record width from it, so a shorter str is first padded with spaces to
          ' 48 characters.
          Dim myPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mySize)))
          '- New Definitions-- 2012-11-22
          Dim myRetVal As HPStruct = CType(Marshal.PtrToStructure(myPtr, Me.GetType), HPStruct)
          ' Runs after PtrToStructure has copied the bytes into managed arrays, so myRetVal does
          ' not depend on the freed buffer.
          Marshal.FreeHGlobal(myPtr)

          Return myRetVal

        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try

      End Function

      ''' <summary>
      ''' A Nothing array gives a string of spaces as wide as the HP layout. Otherwise each byte
      ''' becomes Chr(byte): for example, bytes 65, 66 give "AB".
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

        Try

          Dim HPSize As Integer = Marshal.SizeOf(sHPInt)

          If byteArray Is Nothing Then
            ' Space(1) is a one-character string; CType takes that single space as the fill
            ' character.
            Return (New String(CType(Space(1), Char), HPSize))
          Else
            Dim str As String = ""
            For Each myByte As Byte In byteArray
              str = str & Chr(myByte).ToString
            Next
            Return str
          End If

        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try

      End Function

      ''' <summary>
      ''' Encodes as UTF-16 little-endian, two bytes per character: "AB" gives 65, 0, 66, 0. It is
      ''' not the reverse of ByteArrayToString, which maps one byte to one character.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()

        Try

          Dim ue As New System.Text.UnicodeEncoding()
          Return ue.GetBytes(str)

        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try

      End Function

    End Structure

    ''' <summary>
    ''' QDBI layout: district 3, room 8, name 30 and abbreviation 8, followed by three 8-wide audit
    ''' fields, for 73 bytes in all. The district field is one character wider than in the HP
    ''' layout.
    ''' </summary>
    Private Structure QDBIStruct

      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend RmDiNo As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RmRoom As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend RmName As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RmNameAbbr As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RmAuditDate As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RmAuditTime As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RmAuditId As Char()

      ''' <summary>
      ''' Same marshalling path as the HP AsString, yielding a 73-character string.
      ''' </summary>
      Friend Function AsString() As String

        Try

          'Transfer From VB Size to HP Size--- 
          Dim mySize As Integer = Marshal.SizeOf(Me)
          Dim myByte(Marshal.SizeOf(Me) - 1) As Byte
          Dim myPtr As IntPtr = Marshal.AllocHGlobal(mySize)
          Try
            Marshal.StructureToPtr(Me, myPtr, True)
            Marshal.Copy(myPtr, myByte, 0, mySize)
          Finally
            Marshal.FreeHGlobal(myPtr)
          End Try

          AsString = ByteArrayToString(myByte)

        Catch ex As Exception
          MsgBox("Error in Internal AsString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try

      End Function

      ''' <summary>
      ''' Same as the HP FromString. The result must be assigned back, because Me is not changed.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As QDBIStruct
        Try

          Dim mySize As Integer = Marshal.SizeOf(Me)
          ' As in the HP layout, a shorter str is first padded with spaces to the
          ' full 73-character record.
          Dim myPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mySize)))
          '- New Definitions-- 2012-11-22
          Dim myRetVal As QDBIStruct = CType(Marshal.PtrToStructure(myPtr, Me.GetType), QDBIStruct)
          Marshal.FreeHGlobal(myPtr)

          Return myRetVal

        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try

      End Function

      ''' <summary>
      ''' A Nothing array gives spaces as wide as the QDBI layout, 73 characters. Otherwise there is
      ''' one character per byte.
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

        Try

          Dim QDBISize As Integer = Marshal.SizeOf(sQDBIInt)

          If byteArray Is Nothing Then
            Return (New String(CType(Space(1), Char), QDBISize))
          Else
            Dim str As String = ""
            For Each myByte As Byte In byteArray
              str = str & Chr(myByte).ToString
            Next
            Return str
          End If

        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try

      End Function

      ''' <summary>
      ''' Same UTF-16 encoding as the HP version: two bytes per character.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()

        Try

          Dim ue As New System.Text.UnicodeEncoding()
          Return ue.GetBytes(str)

        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try

      End Function

    End Structure

#End Region

#End Region

    ''' <summary>
    ''' Serializes this room into the record text for the chosen format.
    ''' </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

      ' The format name is trimmed and upper-cased first, so "qdbi " also selects QDBI. Every
      ' other value, including an empty one, falls to the HP layout.
      Select Case Trim(UCase(DataFormatString))
        Case "QDBI"
          Try
            ' Writes into the shared sQDBIInt, so the buffer holds only the latest call's values
            ' until the next conversion overwrites them.
            With sQDBIInt

              ' A Nothing text field becomes spaces of its width. Any other value is right-padded
              ' to that width first; PadRight never shortens a longer value.
              If Not RmDiNo Is Nothing Then
                ' Padding to 3 guarantees InflateString at least three characters. FromString
                ' reverses this step with DeflateString back to 2 characters, using the same "0".
                .RmDiNo = QSSHPNET.InflateString(RmDiNo.PadRight(3), 3, "0", False)
              Else
                .RmDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
              End If
              If Not RmRoom Is Nothing Then
                .RmRoom = QSSHPNET.VBStrToHPStr(RmRoom.PadRight(8), 8)
              Else
                .RmRoom = QSSHPNET.VBStrToHPStr(Space(8), 8)
              End If
              If Not RmName Is Nothing Then
                .RmName = QSSHPNET.VBStrToHPStr(RmName.PadRight(30), 30)
              Else
                .RmName = QSSHPNET.VBStrToHPStr(Space(30), 30)
              End If
              If Not RmNameAbbr Is Nothing Then
                .RmNameAbbr = QSSHPNET.VBStrToHPStr(RmNameAbbr.PadRight(8), 8)
              Else
                .RmNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
              End If
              ' The audit date, time and id exist only in this layout.
              .RmAuditDate = QSSHPNET.VBDateToHPUnsignedNum(RmAuditDate)
              .RmAuditTime = QSSHPNET.VarToHPUnsignedNum(RmAuditTime, 8, 0)
              If Not RmAuditId Is Nothing Then
                .RmAuditId = QSSHPNET.VBStrToHPStr(RmAuditId.PadRight(8), 8)
              Else
                .RmAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
              End If

            End With

            ' Marshals the freshly filled shared buffer; see the private AsString for how bytes
            ' become characters.
            Return sQDBIInt.AsString

          Catch ex As Exception
            MsgBox("Error in public AsString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          End Try

        ' HP branch: the audit fields are not written, so they do not survive a round trip through
        ' this format.
        Case Else
          Try
            With sHPInt

              If Not RmDiNo Is Nothing Then
                ' The district is 2 wide here, against 3 in the QDBI branch.
                .RmDiNo = QSSHPNET.VBStrToHPStr(RmDiNo.PadRight(2), 2)
              Else
                .RmDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
              End If
              If Not RmRoom Is Nothing Then
                .RmRoom = QSSHPNET.VBStrToHPStr(RmRoom.PadRight(8), 8)
              Else
                .RmRoom = QSSHPNET.VBStrToHPStr(Space(8), 8)
              End If
              If Not RmName Is Nothing Then
                .RmName = QSSHPNET.VBStrToHPStr(RmName.PadRight(30), 30)
              Else
                .RmName = QSSHPNET.VBStrToHPStr(Space(30), 30)
              End If
              If Not RmNameAbbr Is Nothing Then
                .RmNameAbbr = QSSHPNET.VBStrToHPStr(RmNameAbbr.PadRight(8), 8)
              Else
                .RmNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
              End If

            End With

            Return sHPInt.AsString

          Catch ex As Exception
            MsgBox("Error in public AsString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          End Try

      End Select

    End Function

    ''' <summary>
    ''' Builds a new M_ROOM from record text. The instance it is called on is left unchanged; only
    ''' the shared layout buffer is overwritten.
    ''' </summary>
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_ROOM
      Try
        ' Starts from a fresh structure, so any field a branch does not assign keeps its default
        ' value.
        Dim retval As M_ROOM = New M_ROOM(Nothing)
        Select Case Trim(UCase(DataFormatString))
          Case "QDBI"
            ' The private FromString returns a new layout and does not change its receiver, so the
            ' result is stored back into the shared field before it is read.
            sQDBIInt = sQDBIInt.FromString(str)
            With retval

              ' Shrinks the 3-character QDBI district back to 2 characters with "0", undoing
              ' InflateString in AsString.
              .RmDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RmDiNo), 2, "0", True)
              .RmRoom = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RmRoom))
              .RmName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RmName))
              .RmNameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RmNameAbbr))
              .RmAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.RmAuditDate))
              ' The helper's result is converted to Integer for RmAuditTime.
              .RmAuditTime = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.RmAuditTime), 0), Integer)
              .RmAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RmAuditId))

            End With

          ' HP branch: the record has no audit fields, so retval's audit members are never
          ' assigned here.
          Case Else
            sHPInt = sHPInt.FromString(str)
            With retval

              .RmDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RmDiNo))
              .RmRoom = QSSHPNET.HPStrToVBStr(New String(sHPInt.RmRoom))
              .RmName = QSSHPNET.HPStrToVBStr(New String(sHPInt.RmName))
              .RmNameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.RmNameAbbr))

            End With

        End Select

        ' Reached only if no conversion threw; every failure is turned into an
        ' ApplicationException by the handler below.
        Return retval

      Catch ex As Exception
        MsgBox("Error in Public FromString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Public FromString.  Class>FASSET and structure>M_ROOM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
      End Try

    End Function

    ''' <summary>
    ''' The obj argument is ignored; the instance this is called on is serialized instead.
    ''' </summary>
    Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
      Return AsString(DataFormatString)
    End Function

    ''' <summary>
    ''' Returns the new M_ROOM boxed as the interface, so a caller must cast it back to read the
    ''' fields.
    ''' </summary>
    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
      Return FromString(str, DataFormatString)
    End Function

  End Structure

#Region "  ACQUISITION  "

  Partial Public Structure ACQ_REASON
    Implements IMasterfileRetriever  '--04/09/2020 Added Version

#Region " -- Clean Properties Structure-- ADDED 04/09/2020 "

    ''' <summary>
    ''' Holders for caller state. Nothing in the code shown here reads them.
    ''' </summary>
    Public Tag As Object
    Public ExtraData As Dictionary(Of String, Object)
    Public IsDirty As Boolean

#End Region

    Public Dist As String
    Public Code As String
    Public Name As String
    Public NameAbbr As String
    Public AuditDate As Date
    Public AuditTime As Integer
    Public AuditId As Integer

    ''' <summary>
    ''' One buffer per layout, shared by every ACQ_REASON, as the size source for GetSize.
    ''' </summary>
    Private Shared sHPInt As HPStruct = New HPStruct
    Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

    ''' <summary>
    ''' The argument is ignored. Only this constructor creates Tag and ExtraData, so a
    ''' default-initialized ACQ_REASON leaves both as Nothing.
    ''' </summary>
    Public Sub New(ByVal dummy As String)
      Tag = New Object
      ExtraData = New Dictionary(Of String, Object)
    End Sub

    ''' <summary>
    ''' Returns the record width of the chosen layout, taken from Marshal.SizeOf of the matching
    ''' shared buffer.
    ''' </summary>
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

      ' As in AsString and FromString, the value is trimmed and upper-cased first, so "qdbi" or
      ' " QDBI" also selects that size.
      Select Case Trim(UCase(DataFormatString))
        Case "QDBI"
          Try
            Return Marshal.SizeOf(sQDBIInt)
          Catch ex As Exception
            MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>ACQ_REASON.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            Throw New ApplicationException("Error in GetSizeQDBI.  Class>FASSET and structure>ACQ_REASON.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          End Try

        ' Any format other than QDBI, including an empty string, reports the HP layout size.
        Case Else
          Try
            Return Marshal.SizeOf(sHPInt)

          Catch ex As Exception
            MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>ACQ_REASON.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            Throw New ApplicationException("Error in GetSizeMPE.  Class>FASSET and structure>ACQ_REASON.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          End Try
      End Select

    End Function

  End Structure

#End Region

End Class
