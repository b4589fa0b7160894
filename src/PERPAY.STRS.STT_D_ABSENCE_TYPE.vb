' Converts fixed-width text records to and from the structure STRS in two layouts, chosen by a
' format name: "QDBI" selects a 104-character layout, and any other name selects the 68-character
' HP layout. Parsing goes from the public FromString through sQDBIInt.FromString or
' sHPInt.FromString. These copy the text into unmanaged memory as ANSI bytes and marshal it back
' as fixed-length character arrays, and each array is then made into a string and passed to a
' decoder for its field. The nested AsString methods go the other way: they marshal a layout value
' to bytes and map each byte back to one character. STT_D_ABSENCE_TYPE holds a record's decoded
' fields, and its GetSize reports the record length for a format name, measured from its own
' shared layout instances.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY
  Partial Public Structure STRS
    Implements TELTANORNetBase.IMasterfileRetriever

    ''' <summary>
    ''' Builds a new STRS from one record and leaves the current instance unchanged. The format name
    ''' decides which layout reads the text and which decoder each field uses.
    ''' </summary>
    Public Function FromString(str As String, DataFormatString As String) As STRS
      Try
        ' Starts from a freshly constructed value, so any field a branch does not assign keeps
        ' what that constructor gives it. Ssn0 is one such field: only the HP branch sets it.
        Dim results As New STRS(Nothing)
        ' Trimming and upper-casing make " qdbi " match "QDBI". Every other value, including an
        ' empty string, falls through to the HP layout.
        Dim fmt As String = Trim(UCase(DataFormatString))
        If fmt = "QDBI" Then
          ' The parsed layout is stored back into the shared sQDBIInt before its fields are read,
          ' so sQDBIInt always holds the last QDBI record parsed.
          sQDBIInt = sQDBIInt.FromString(str)
          ' New String turns each fixed-length character array into a string of exactly that
          ' field's width. Here the width is 9 characters.
          results.Ssn = HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0)
          ' DiNo is 3 characters wide in this layout, but 2 in the HP layout. Only this branch
          ' passes it through DeflateString with the arguments shown, while the HP branch uses
          ' HPStrToVBStr.
          results.DiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
          results.SeqNo = HPStrToVBStr(New String(sQDBIInt.SeqNo))
          results.MembCode = HPStrToVBStr(New String(sQDBIInt.MembCode))
          results.RetAcctCode = HPStrToVBStr(New String(sQDBIInt.RetAcctCode))
          ' Amount and rate fields are 8 characters wide in the QDBI layout and 4 in the HP
          ' layout. That is why the two branches use different decoders for the same field.
          results.RetBaseSalary = QDBISignedNumToVar(New String(sQDBIInt.RetBaseSalary), 2)
          results.RetPayCode = HPStrToVBStr(New String(sQDBIInt.RetPayCode))
          results.RetGross = QDBISignedNumToVar(New String(sQDBIInt.RetGross), 2)
          results.RetRate = QDBISignedNumToVar(New String(sQDBIInt.RetRate), 2)
          results.RetContCode = HPStrToVBStr(New String(sQDBIInt.RetContCode))
          results.RetContAmt = QDBISignedNumToVar(New String(sQDBIInt.RetContAmt), 2)
          results.ServBegan = HPStrToVBStr(New String(sQDBIInt.ServBegan))
          results.ServEnded = HPStrToVBStr(New String(sQDBIInt.ServEnded))
          results.BoContRate = QDBISignedNumToVar(New String(sQDBIInt.BoContRate), 2)
          results.BoContAmt = QDBISignedNumToVar(New String(sQDBIInt.BoContAmt), 2)
          results.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
          results.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
          results.AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
        Else
          ' The HP layout starts with a one-character Ssn0 before the 9-character Ssn. Every later
          ' field sits one position further along than it would without Ssn0.
          sHPInt = sHPInt.FromString(str)
          results.Ssn0 = HPUnsignedNumToVar(New String(sHPInt.Ssn0), 0)
          results.Ssn = HPUnsignedNumToVar(New String(sHPInt.Ssn), 0)
          results.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
          results.SeqNo = HPStrToVBStr(New String(sHPInt.SeqNo))
          results.MembCode = HPStrToVBStr(New String(sHPInt.MembCode))
          results.RetAcctCode = HPStrToVBStr(New String(sHPInt.RetAcctCode))
          ' The 4-character amount fields are decoded with COMP3ToVar, whereas the QDBI branch
          ' uses QDBISignedNumToVar on 8-character text.
          results.RetBaseSalary = COMP3ToVar(New String(sHPInt.RetBaseSalary), 5, 2)
          results.RetPayCode = HPStrToVBStr(New String(sHPInt.RetPayCode))
          results.RetGross = COMP3ToVar(New String(sHPInt.RetGross), 5, 2)
          results.RetRate = COMP3ToVar(New String(sHPInt.RetRate), 5, 2)
          results.RetContCode = HPStrToVBStr(New String(sHPInt.RetContCode))
          results.RetContAmt = COMP3ToVar(New String(sHPInt.RetContAmt), 5, 2)
          results.ServBegan = HPStrToVBStr(New String(sHPInt.ServBegan))
          results.ServEnded = HPStrToVBStr(New String(sHPInt.ServEnded))
          results.BoContRate = COMP3ToVar(New String(sHPInt.BoContRate), 5, 2)
          results.BoContAmt = COMP3ToVar(New String(sHPInt.BoContAmt), 5, 2)
          results.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
          ' AuditDate and AuditTime are each 4 characters here and go through COMPToVBDate and
          ' COMPToVar. The QDBI branch instead reads 8-character fields with the HP unsigned
          ' decoders.
          results.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
          results.AuditTime = COMPToVar(New String(sHPInt.AuditTime), 0)
        End If
        Return (results)
      Catch exception As Exception
        ' The message box appears before the rethrow, so a caller that catches the
        ' ApplicationException has still shown the error to the user. The new exception carries
        ' the original message and stack trace as text only, not as an inner exception.
        MsgBox("Error in Public FromString.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
        Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
      End Try
    End Function

    ''' <summary>
    ''' obj is never read. The result always describes the current instance, serialized by AsString
    ''' in the given format.
    ''' </summary>
    Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
      Return AsString(DataFormatString)
    End Function

    ''' <summary>
    ''' Returns the new STRS built by FromString, boxed as the interface. Because STRS is a
    ''' structure, the caller gets a copy that is separate from this instance.
    ''' </summary>
    Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
      Return FromString(str, DataFormatString)
    End Function

    ''' <summary>
    ''' Character arrays of fixed size, marshalled one byte per character as the existing FromString
    ''' comment describes. The field widths add up to 68 bytes, and their order fixes each field's
    ''' offset in the record.
    ''' </summary>
    Private Structure HPStruct
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn0 As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SeqNo As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MembCode As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetAcctCode As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RetBaseSalary As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetPayCode As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RetGross As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RetRate As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetContCode As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RetContAmt As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ServBegan As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ServEnded As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BoContRate As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BoContAmt As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime As Char()

      ''' <summary>
      ''' Marshals this value into unmanaged memory, copies the bytes into a managed array and frees
      ''' the memory in Finally, so it is released even when the copy fails. Each byte then becomes
      ''' one character, giving a 68-character string.
      ''' </summary>
      Friend Function AsString() As String
        Try
          Dim size As Integer = Marshal.SizeOf(Me)
          Dim byteArray(0 To Marshal.SizeOf(Me) - 1) As Byte
          Dim pointer As IntPtr = Marshal.AllocHGlobal(size)
          Try
            Marshal.StructureToPtr(Me, pointer, True)
            Marshal.Copy(pointer, byteArray, 0, size)
          Finally
            Marshal.FreeHGlobal(pointer)
          End Try
          Return (ByteArrayToString(byteArray))
        Catch exception As Exception
          MsgBox("Error in Internal AsString.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Returns a new HPStruct read from the text. The instance it is called on is used only for
      ''' its size and type.
      ''' </summary>
      Friend Function FromString(str As String) As HPStruct
        Try
          Dim size As Integer = Marshal.SizeOf(Me)
          ' Each character becomes one byte in the system ANSI code page, then PtrToStructure
          ' reads SizeOf(Me) bytes from that buffer, 68 for this layout. A shorter input is
          ' first padded with spaces to that length, and extra characters are ignored. A
          ' character with no ANSI mapping is replaced, which changes the decoded value of its
          ' field.
          Dim pointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
          ' PtrToStructure builds a separate managed value with its own arrays. This is why the
          ' unmanaged buffer can be freed on the next line without affecting the result.
          Dim tmpRecord As HPStruct = CType(Marshal.PtrToStructure(pointer, Me.GetType), HPStruct)
          Marshal.FreeHGlobal(pointer)
          Return (tmpRecord)
        Catch exception As Exception
          MsgBox("Error in Internal FromString.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Maps each byte to one character with Chr, which uses the current code page for bytes above
      ''' 127. This matches the ANSI conversion in FromString and lets a record round-trip.
      ''' </summary>
      Private Shared Function ByteArrayToString(byteArray As Byte()) As [String]
        Try
          Dim Size As Integer = Marshal.SizeOf(sHPInt)
          ' For a missing array this returns spaces of the marshalled record length instead, so 68
          ' spaces when sHPInt measures 68.
          If byteArray Is Nothing Then
            Return New [String](Space(1), Size)
          End If
          Dim result As New System.Text.StringBuilder()
          For Each b As Byte In byteArray
            result.Append(Chr(b))
          Next
          Return (result.ToString)
        Catch exception As Exception
          MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Unlike the rest of this structure, UnicodeEncoding gives two bytes per character with the
      ''' low byte first, so "AB" becomes 65, 0, 66, 0. The resulting length is twice the character
      ''' count, not the record size.
      ''' </summary>
      Private Shared Function StringToByteArray(str As [String]) As Byte()
        Try
          Return (New System.Text.UnicodeEncoding().GetBytes(str))
        Catch exception As Exception
          MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
        End Try
      End Function
    End Structure

    ''' <summary>
    ''' The QDBI counterpart of HPStruct. It has no Ssn0, a 3-character DiNo and 8-character numeric
    ''' and audit fields, adding up to 104 bytes.
    ''' </summary>
    Private Structure QDBIStruct
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SeqNo As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MembCode As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetAcctCode As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RetBaseSalary As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetPayCode As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RetGross As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RetRate As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetContCode As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RetContAmt As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ServBegan As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ServEnded As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BoContRate As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BoContAmt As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime As Char()

      ''' <summary>
      ''' Works the same way as HPStruct.AsString, producing a 104-character string.
      ''' </summary>
      Friend Function AsString() As String
        Try
          Dim size As Integer = Marshal.SizeOf(Me)
          Dim byteArray(0 To Marshal.SizeOf(Me) - 1) As Byte
          Dim pointer As IntPtr = Marshal.AllocHGlobal(size)
          Try
            Marshal.StructureToPtr(Me, pointer, True)
            Marshal.Copy(pointer, byteArray, 0, size)
          Finally
            Marshal.FreeHGlobal(pointer)
          End Try
          Return (ByteArrayToString(byteArray))
        Catch exception As Exception
          MsgBox("Error in Internal AsString.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Returns a new QDBIStruct and leaves the instance it is called on unchanged.
      ''' </summary>
      Friend Function FromString(str As String) As QDBIStruct
        Try
          Dim size As Integer = Marshal.SizeOf(Me)
          ' The same rule applies to the QDBI layout, which is 104 bytes: a shorter input is
          ' first padded with spaces to 104 characters, and anything after them is ignored.
          Dim pointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
          Dim tmpRecord As QDBIStruct = CType(Marshal.PtrToStructure(pointer, Me.GetType), QDBIStruct)
          Marshal.FreeHGlobal(pointer)
          Return (tmpRecord)
        Catch exception As Exception
          MsgBox("Error in Internal FromString.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' For a missing array this returns spaces of the marshalled size of sQDBIInt, which is 104
      ''' for this layout.
      ''' </summary>
      Private Shared Function ByteArrayToString(byteArray As Byte()) As [String]
        Try
          Dim Size As Integer = Marshal.SizeOf(sQDBIInt)
          If byteArray Is Nothing Then
            Return New [String](Space(1), Size)
          End If
          Dim result As New System.Text.StringBuilder()
          For Each b As Byte In byteArray
            result.Append(Chr(b))
          Next
          Return (result.ToString)
        Catch exception As Exception
          MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Two bytes per character, as in HPStruct.StringToByteArray.
      ''' </summary>
      Private Shared Function StringToByteArray(str As [String]) As Byte()
        Try
          Return (New System.Text.UnicodeEncoding().GetBytes(str))
        Catch exception As Exception
          MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>STRS.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
        End Try
      End Function
    End Structure

  End Structure

  Partial Public Structure STT_D_ABSENCE_TYPE
    Implements TELTANORNetBase.IMasterfileRetriever
    ''' <summary>
    ''' Tag allow the user to create a field if needed to add custom information on this structure
    ''' </summary>
    ''' <remarks></remarks>
    Public Tag As Object
    ''' <summary>
    ''' To add one or more data to the structure
    ''' </summary>
    ''' <remarks>Do not initialize this value manually outside of the Constructor</remarks>
    Public ExtraData As Dictionary(Of String, Object)
    ''' <summary>
    ''' Boolean property to identify if you have updated some values of this record
    ''' </summary>
    ''' <remarks></remarks>
    Public IsDirty As Boolean
    ''' <summary>
    ''' Decoded values of one record, held as strings, a Double, a Date and an Integer rather than
    ''' the raw fixed-width characters of the layouts.
    ''' </summary>
    Public StatSttDiNo As String
    Public StatSttType As String
    Public StatTeltanorDiNo As String
    Public StatTeltanorType As String
    Public StatAbsSttDesc As String
    Public StatAbsTypeRate As Double
    Public StatAuditId As String
    Public StatAuditDate As Date
    Public StatAuditTime As Integer
    ''' <summary>
    ''' Marshal.SizeOf reads the declared layout rather than field contents, so these default
    ''' instances are enough for GetSize to measure a record.
    ''' </summary>
    Private Shared sHPInt As HPStruct = New HPStruct()
    Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

    ''' <summary>
    ''' The argument is never read. A structure cannot declare a parameterless constructor, so a
    ''' value made as New STT_D_ABSENCE_TYPE() instead leaves Tag and ExtraData as Nothing.
    ''' </summary>
    Public Sub New(dummy As String)
      Tag = New Object
      ExtraData = New Dictionary(Of String, Object)
    End Sub

    ''' <summary>
    ''' Returns the record length in bytes for the format name: the marshalled size of sQDBIInt for
    ''' "QDBI", and otherwise the size of sHPInt.
    ''' </summary>
    Public Shared Function GetSize(DataFormatString As String) As Integer
      ' As in STRS.FromString, the name is trimmed and upper-cased, so "qdbi" or " QDBI"
      ' returns the QDBI size.
      If Trim(UCase(DataFormatString)) = "QDBI" Then
        Try
          Return Marshal.SizeOf(sQDBIInt)
        Catch exception As Exception
          MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
          Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
        End Try
      Else
        Try
          Return Marshal.SizeOf(sHPInt)
        Catch exception As Exception
          MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
          Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
        End Try
      End If
    End Function
  End Structure

End Class
