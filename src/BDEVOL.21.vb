' Converts fixed-width records between in-memory structures and strings that hold one character
' per byte. Inside D_MDL_CONTROL, the packed QDBIStruct layout is marshalled to unmanaged memory
' by AsString and back from a padded string by FromString. M_ODOMETER.AsString copies its public
' fields into one of two Shared layout instances, chosen by a format name, and then asks that
' instance for its string. Because those instances are Shared, every call and every M_ODOMETER
' value writes into the same two buffers, so each call must fill the fields before it serializes.
' Every method that catches an error shows a message box and then raises an ApplicationException
' with the message and stack trace as text.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class BDEVOL

  Partial Public Structure D_MDL_CONTROL
    Implements IMasterfileRetriever

    ''' <summary>
    ''' Sequential keeps the declaration order, Pack:=1 removes padding between fields, and CharSet
    ''' Ansi marshals each Char as one byte. As a result, each field's SizeConst is its width in
    ''' bytes and its offset is the sum of the widths before it. Reordering, resizing or inserting a
    ''' field shifts every later offset.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)>
    Private Structure QDBIStruct

      ''' <summary>
      ''' The first four fields fill offsets 0 to 10: DiNo at 0 to 2, YrNo at 3 to 6, Model at 7 to
      ''' 8 and ModelType at 9 to 10.
      ''' </summary>
      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
      Friend DiNo() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend YrNo() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend Model() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend ModelType() As Char

      ''' <summary>
      ''' The ten 30-character description slots occupy offsets 11 to 310, and Desc_n starts at 11 +
      ''' 30 × (n − 1). For example, Desc_3 starts at 71 and Desc_10 at 281.
      ''' </summary>
      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
      Friend Desc_1() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
      Friend Desc_2() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
      Friend Desc_3() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
      Friend Desc_4() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
      Friend Desc_5() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
      Friend Desc_6() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
      Friend Desc_7() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
      Friend Desc_8() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
      Friend Desc_9() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
      Friend Desc_10() As Char

      ''' <summary>
      ''' The twenty one-character status fields fill offsets 311 to 330 in the interleaved order
      ''' 11, 21, 12, 22 … 110, 210. Status11 is at 311, Status21 at 312 and Status210 at 330, so
      ''' the pairing order is part of the layout.
      ''' </summary>
      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status11() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status21() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status12() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status22() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status13() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status23() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status14() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status24() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status15() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status25() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status16() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status26() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status17() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status27() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status18() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status28() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status19() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status29() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status110() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Status210() As Char

      ''' <summary>
      ''' The ten 4-character counters occupy offsets 331 to 370, and Counter_n starts at 331 + 4 ×
      ''' (n − 1). For example, Counter_10 spans 367 to 370.
      ''' </summary>
      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend Counter_1() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend Counter_2() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend Counter_3() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend Counter_4() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend Counter_5() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend Counter_6() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend Counter_7() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend Counter_8() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend Counter_9() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend Counter_10() As Char

      ''' <summary>
      ''' Four blocks of ten 8-character slots follow one another: SourceId at 371 to 450, AuditId
      ''' at 451 to 530, AuditDate at 531 to 610 and AuditTime at 611 to 690. Slot n of a block
      ''' starts at the block start + 8 × (n − 1).
      ''' </summary>
      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend SourceId_1() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend SourceId_2() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend SourceId_3() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend SourceId_4() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend SourceId_5() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend SourceId_6() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend SourceId_7() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend SourceId_8() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend SourceId_9() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend SourceId_10() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditId_1() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditId_2() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditId_3() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditId_4() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditId_5() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditId_6() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditId_7() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditId_8() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditId_9() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditId_10() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditDate_1() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditDate_2() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditDate_3() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditDate_4() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditDate_5() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditDate_6() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditDate_7() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditDate_8() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditDate_9() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditDate_10() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditTime_1() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditTime_2() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditTime_3() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditTime_4() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditTime_5() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditTime_6() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditTime_7() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditTime_8() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditTime_9() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditTime_10() As Char

      ''' <summary>
      ''' Expense fills 691 to 706, Revenue 707 to 722, Fte 723 to 730 and AcCount 731 to 738.
      ''' </summary>
      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)>
      Friend Expense() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)>
      Friend Revenue() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend Fte() As Char

      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AcCount() As Char

      ''' <summary>
      ''' LinkedToModel takes the last two bytes, 739 and 740. Any field added after it raises
      ''' Marshal.SizeOf and so changes the string length that AsString produces and FromString pads
      ''' to.
      ''' </summary>
      <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend LinkedToModel() As Char
      'byte rep - 741

      Friend Function AsString() As String
        Try
          ' The size comes from the marshalling layout rather than from a constant, so the buffer
          ' and the string always match the declared field widths.
          Dim sz As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
          Dim arr(sz - 1) As Byte
          ' The unmanaged block holds the marshalled copy long enough for Marshal.Copy to read it
          ' into the managed byte array.
          Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(sz)
          Try
            ' StructureToPtr writes each Char array as single ANSI bytes at its packed offset, so
            ' the buffer is the 741-byte record image.
            System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
            System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, sz)
          Finally
            ' The Finally block releases the unmanaged block even when marshalling or copying
            ' throws, before the outer Catch reports the error.
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
          End Try
          ' Each byte becomes one character through Chr, so the returned string has exactly sz
          ' characters, and character k mirrors byte k of the record.
          AsString = ByteArrayToString(arr)
        Catch ex As Exception
          ' The user sees the error first. The rethrown ApplicationException carries only the text
          ' of the original error, not the exception object itself.
          MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Builds a new record from a string and leaves Me unchanged. Me is used only for its size
      ''' and its type, so the result must be taken from the return value.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As QDBIStruct
        Try
          Dim sz As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
          ' PadRight only lengthens the text, so a short input is filled with spaces up to the
          ' record size before it becomes ANSI bytes. This gives PtrToStructure a full record to
          ' read. Characters beyond sz are copied but not read. For example, "ABCDEFG" gives DiNo
          ' "ABC", YrNo "DEFG" and spaces in every later field.
          Dim i As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
          ' PtrToStructure reads the bytes back at the same packed offsets that AsString wrote.
          ' Because StringToHGlobalAnsi and Chr both go through the system ANSI code page, a
          ' string produced by AsString comes back as the same field values.
          Dim s As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(i, Me.GetType()), QDBIStruct)
          System.Runtime.InteropServices.Marshal.FreeHGlobal(i)
          FromString = s
        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Turns each byte into one character. This is the form that AsString returns and FromString
      ''' accepts.
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
        Try
          ' The fallback width comes from the Shared sQDBIInt layout, not from the array, and is
          ' used only when no array is passed.
          Dim sz As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
          If byteArray Is Nothing Then
            ' A missing array yields a string of sz spaces instead of an error, so callers still
            ' receive a full-width blank record.
            ByteArrayToString = New String(CChar(Space(1)), sz)
          Else
            Dim str As New System.Text.StringBuilder()
            For Each b As Byte In byteArray
              ' Bytes below 128 map to the same character code, and higher bytes are mapped
              ' through the system ANSI code page, as Chr does in Visual Basic.
              str.Append(Chr(b))
            Next
            ByteArrayToString = System.Convert.ToString(str)
          End If
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Produces UTF-16 bytes, two per character, so it is not the inverse of ByteArrayToString.
      ''' For example, "AB" gives 65, 0, 66, 0, which ByteArrayToString would turn into four
      ''' characters.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          Dim enc As New System.Text.UnicodeEncoding()
          Return enc.GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
    End Structure
  End Structure

  Partial Public Structure M_ODOMETER
    Implements IMasterfileRetriever

    'These values should be donot serialize.  values to allow this class to operate like other masterfiles
    Public Tag As Object
    ''' <summary>
    ''' AsString reads none of Tag, ExtraData or IsDirty, so they never reach either serialized
    ''' form.
    ''' </summary>
    Public ExtraData As Dictionary(Of String, Object)
    Public IsDirty As Boolean

    ''' <summary>
    ''' These five fields are the only values that AsString copies into the serialized layouts.
    ''' </summary>
    Public OdoName As String
    Public OdoNumber As Integer
    Public AuditId As String
    Public AuditDate As Date
    Public AuditTime As Integer

    ''' <summary>
    ''' Each Shared instance is one working buffer for all M_ODOMETER values. AsString overwrites
    ''' the fields it owns on every call and then serializes the buffer straight away.
    ''' </summary>
    Private Shared sHPInt As HPStruct
    Private Shared sQDBIInt As QDBIStruct

    ''' <summary>
    ''' The argument is ignored. The constructor exists so that Tag and ExtraData start as objects,
    ''' whereas New M_ODOMETER() without an argument leaves both as Nothing and IsDirty as False.
    ''' </summary>
    Public Sub New(dummy As String) 'temporary solution to the parameterless constructor problem in VB.net
      Tag = New Object()
      ExtraData = New Dictionary(Of String, Object)()
    End Sub

    ''' <summary>
    ''' The value is trimmed and upper-cased as in AsString, so " qdbi " also selects the QDBI
    ''' size. Any other value, including Nothing, gives the HP size.
    ''' </summary>
    Public Shared Function GetSize(DataFormatString As String) As Integer
      ' The size is measured on the Shared layout instance, so it reflects the declared layout and
      ' not any field values set by AsString.
      If Trim(UCase(DataFormatString)) = "QDBI" Then
        Try
          GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
        Catch ex As Exception
          MsgBox("Error in GetSizeQDBI.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      Else
        Try
          GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
        Catch ex As Exception
          MsgBox("Error in GetSizeMPE.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in GetSizeMPE.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End If
    End Function

    ''' <summary>
    ''' A format name that trims and upper-cases to "QDBI" selects the QDBI layout. Every other
    ''' value, including Nothing and an empty string, selects the HP layout, which matches the
    ''' choice GetSize makes.
    ''' </summary>
    Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
      Dim dfs As String = Trim(UCase(DataFormatString))
      If dfs = "QDBI" Then
        Try
          With sQDBIInt
            ' A Nothing name is written as eight spaces, so the name field is always filled.
            ' PadRight only widens, so a name longer than eight characters reaches VBStrToHPStr at
            ' its full length.
            If Me.OdoName IsNot Nothing Then
              .OdoName = VBStrToHPStr(Me.OdoName.PadRight(8), 8)
            Else
              .OdoName = VBStrToHPStr(Space(8), 8)
            End If
            ' OdoNumber and AuditTime pass the same 8 and 0 arguments to VarToHPUnsignedNum here
            ' and to VarToCOMP in the HP branch, so only the conversion routine differs between
            ' the two formats.
            .OdoNumber = VarToHPUnsignedNum(Me.OdoNumber, 8, 0)
            If Me.AuditId IsNot Nothing Then
              ' In the QDBI form, AuditId is eight characters wide. For example, "AB" is sent as
              ' "AB" followed by six spaces.
              .AuditId = VBStrToHPStr(Me.AuditId.PadRight(8), 8)
            Else
              .AuditId = VBStrToHPStr(Space(8), 8)
            End If
            ' The date goes through VBDateToHPUnsignedNum here but through VBDateToCOMP in the HP
            ' branch, so the two formats encode the same Date differently.
            .AuditDate = VBDateToHPUnsignedNum(Me.AuditDate)
            .AuditTime = VarToHPUnsignedNum(Me.AuditTime, 8, 0)
          End With
          ' The string is taken from the Shared instance just filled above, so the With block must
          ' finish before this call.
          Return sQDBIInt.AsString()
        Catch ex As Exception
          MsgBox("Error in public AsString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in public AsString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      Else
        Try
          ' The HP branch fills sHPInt with the same fields in the same order but uses COMP
          ' conversions for the numbers and the date.
          With sHPInt
            If Me.OdoName IsNot Nothing Then
              .OdoName = VBStrToHPStr(Me.OdoName.PadRight(8), 8)
            Else
              .OdoName = VBStrToHPStr(Space(8), 8)
            End If
            .OdoNumber = VarToCOMP(Me.OdoNumber, 8, 0)
            If Me.AuditId IsNot Nothing Then
              ' In the HP form, AuditId is only four characters wide. For example, "AB" becomes
              ' "AB" followed by two spaces, and Nothing becomes four spaces, against eight in the
              ' QDBI form.
              .AuditId = VBStrToHPStr(Me.AuditId.PadRight(4), 4)
            Else
              .AuditId = VBStrToHPStr(Space(4), 4)
            End If
            .AuditDate = VBDateToCOMP(Me.AuditDate)
            .AuditTime = VarToCOMP(Me.AuditTime, 8, 0)
          End With
          ' Serialization is delegated to HPStruct.AsString on the buffer just filled, so the
          ' result holds this call's values for the fields set above.
          Return sHPInt.AsString()
        Catch ex As Exception
          MsgBox("Error in public AsString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in public AsString.  Class>BDEVOL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End If
    End Function

  End Structure

End Class
