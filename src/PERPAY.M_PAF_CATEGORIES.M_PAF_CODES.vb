' Converts PERPAY masterfile records between fixed-width character strings and the
' M_PAF_CATEGORIES structure, and gives M_PAF_CODES its constructor and record width. Two private
' layouts describe the record: HPStruct for any format name other than "QDBI", and QDBIStruct for
' "QDBI", which has a wider DiNo and wider audit fields. The public FromString picks a layout from
' the format name and parses the string into it through the layout's own FromString. It keeps that
' parsed layout in sHPInt or sQDBIInt and then copies each field into a new M_PAF_CATEGORIES,
' decoding text, dates and times. The IMasterfileRetriever members hand the work to AsString and
' FromString.
Imports TELTANOR.TELTANORNetShared
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class PERPAY

  Partial Public Structure M_PAF_CATEGORIES
    Implements IMasterfileRetriever
    ''' <summary>
    ''' Fixed-width layout for the non-QDBI format; fields are marshaled in declaration order, one
    ''' byte per character under the default ANSI character set, so a record spans
    ''' 2+2+30+8+6+1+1+4+4+4 = 62 characters.
    ''' </summary>
    Private Structure HPStruct
      ''' <summary>
      ''' Two characters here against three in QDBIStruct, so the two layouts cannot share a record
      ''' string.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DistrList_1() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DistrList_2() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DistrList_3() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DistrList_4() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DistrList_5() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DistrList_6() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PrintPresetDataFlag() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
      ''' <summary>
      ''' The three audit fields are four characters each here, against eight in QDBIStruct, and the
      ''' public FromString decodes them with the COMP converters.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
      ''' <summary>
      ''' Writes the structure to unmanaged memory in its marshaled form, copies those bytes back
      ''' out and turns each byte into one character, so the result is a 62-character record.
      ''' </summary>
      Friend Function AsString() As String
        Try
          Dim StructSize As Integer = Marshal.SizeOf(Of HPStruct)(Me)
          Dim byteArray(0 To Marshal.SizeOf(Of HPStruct)(Me) - 1) As Byte
          Dim unmanagedPointer As IntPtr = Marshal.AllocHGlobal(StructSize)
          Try
            ' Each Char array is written as its declared count of ANSI bytes, and that packing is
            ' what gives the record its fixed width.
            Marshal.StructureToPtr(Of HPStruct)(Me, unmanagedPointer, True)
            Marshal.Copy(unmanagedPointer, byteArray, 0, StructSize)
          Finally
            ' The Finally frees the unmanaged buffer even when the copy throws, before the outer
            ' Catch runs.
            Marshal.FreeHGlobal(unmanagedPointer)
          End Try
          Return ByteArrayToString(byteArray)
        Catch ex As Exception
          ' Every method here reports the same way: it shows a message box, then throws an
          ' ApplicationException that holds the original message and stack trace as text, so
          ' callers only ever catch ApplicationException.
          MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
      ''' <summary>
      ''' Returns a new HPStruct parsed from str and leaves Me unchanged; Me only supplies the type
      ''' and the record width.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As HPStruct
        Try
          Dim StructSize As Integer = Marshal.SizeOf(Of HPStruct)(Me)
          ' A Nothing str is passed on as it is and gets no space padding.
          Dim unmanagedPointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
          ' PtrToStructure reads a full record width from the ANSI copy of str, so a shorter str
          ' is first padded with spaces to a complete record.
          Dim retStruct As Object = Marshal.PtrToStructure(unmanagedPointer, Me.GetType)
          ' If PtrToStructure gives back Nothing, a default HPStruct is returned in its place.
          Dim returnReadObject = If(retStruct Is Nothing, CType(New HPStruct(), HPStruct), CType(retStruct, HPStruct))
          ' PtrToStructure has already copied the characters into managed arrays, so freeing the
          ' unmanaged copy here leaves the returned structure intact.
          Marshal.FreeHGlobal(unmanagedPointer)
          Return returnReadObject
        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
      ''' <summary>
      ''' Maps each byte to one character with Chr, so three bytes in give a three-character string
      ''' out; when byteArray is Nothing it returns blanks of full record width, 62 spaces for this
      ''' layout.
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
        Try
          Dim StructSize As Integer = Marshal.SizeOf(Of HPStruct)(sHPInt)
          If byteArray Is Nothing Then
            Return New String(Space(1), StructSize)
          End If
          Dim result As StringBuilder = New StringBuilder
          For Each b As Byte In byteArray
            result.Append(Chr(b))
          Next
          Return result.ToString
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
      ''' <summary>
      ''' Encodes with UnicodeEncoding, which gives two bytes per character, so a 62-character
      ''' record becomes 124 bytes rather than the one byte per character that AsString reads.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          Dim e As UnicodeEncoding = New UnicodeEncoding
          Return e.GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
    End Structure 'M_PAF_CATEGORIES.HPStruct
    ''' <summary>
    ''' Layout for the "QDBI" format: 3+2+30+8+6+1+1+8+8+8 = 75 characters under the same
    ''' one-byte-per-character marshaling as HPStruct.
    ''' </summary>
    Private Structure QDBIStruct
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DistrList_1() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DistrList_2() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DistrList_3() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DistrList_4() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DistrList_5() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DistrList_6() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PrintPresetDataFlag() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
      ''' <summary>
      ''' The audit fields are eight characters each, and the public FromString decodes them with
      ''' the HPUnsignedNum converters.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
      ''' <summary>
      ''' Works like HPStruct.AsString, but on the 75-character QDBI layout.
      ''' </summary>
      Friend Function AsString() As String
        Try
          Dim StructSize As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
          Dim byteArray(0 To Marshal.SizeOf(Of QDBIStruct)(Me) - 1) As Byte
          Dim unmanagedPointer As IntPtr = Marshal.AllocHGlobal(StructSize)
          Try
            Marshal.StructureToPtr(Of QDBIStruct)(Me, unmanagedPointer, True)
            Marshal.Copy(unmanagedPointer, byteArray, 0, StructSize)
          Finally
            Marshal.FreeHGlobal(unmanagedPointer)
          End Try
          Return ByteArrayToString(byteArray)
        Catch ex As Exception
          MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
      ''' <summary>
      ''' Works like HPStruct.FromString: it pads str with spaces to the 75-character QDBI width,
      ''' reads the layout from an ANSI copy and falls back to a default QDBIStruct.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As QDBIStruct
        Try
          Dim StructSize As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
          Dim unmanagedPointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
          Dim retStruct As Object = Marshal.PtrToStructure(unmanagedPointer, Me.GetType)
          Dim returnReadObject = If(retStruct Is Nothing, CType(New QDBIStruct(), QDBIStruct), CType(retStruct, QDBIStruct))
          Marshal.FreeHGlobal(unmanagedPointer)
          Return returnReadObject
        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
      Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
        Try
          ' When byteArray is Nothing the result is 75 spaces, the QDBI record width.
          Dim StructSize As Integer = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
          If byteArray Is Nothing Then
            Return New String(Space(1), StructSize)
          End If
          Dim result As StringBuilder = New StringBuilder
          For Each b As Byte In byteArray
            result.Append(Chr(b))
          Next
          Return result.ToString
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          Dim e As UnicodeEncoding = New UnicodeEncoding
          Return e.GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
    End Structure 'M_PAF_CATEGORIES.QDBIStruct
    ''' <summary>
    ''' Builds a new M_PAF_CATEGORIES from str and does not change Me; the format name is trimmed
    ''' and uppercased, so " qdbi " also selects the QDBI layout.
    ''' </summary>
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_PAF_CATEGORIES
      Try
        ' The DistrList assignments below write indexes 0 to 5, so the instance built here must
        ' already hold a DistrList array of at least six entries.
        Dim ret As M_PAF_CATEGORIES = New M_PAF_CATEGORIES(Nothing)
        Select Case Trim(UCase(DataFormatString))
          Case "QDBI"
            ' The parsed layout is first stored in sQDBIInt, which the shared ByteArrayToString
            ' also reads, so every call overwrites the same stored record before the fields are
            ' read from it.
            sQDBIInt = sQDBIInt.FromString(str)
            ' Only the QDBI path passes DiNo through DeflateString with 2 and "0"; the HP path
            ' decodes it like the other text fields.
            ret.DiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
            ret.Code = HPStrToVBStr(New String(sQDBIInt.Code))
            ret.Name = HPStrToVBStr(New String(sQDBIInt.Name))
            ret.NameAbbr = HPStrToVBStr(New String(sQDBIInt.NameAbbr))
            ' The six one-character DistrList_n fields go, in order, to DistrList indexes 0 to 5.
            ret.DistrList(0) = HPStrToVBStr(New String(sQDBIInt.DistrList_1))
            ret.DistrList(1) = HPStrToVBStr(New String(sQDBIInt.DistrList_2))
            ret.DistrList(2) = HPStrToVBStr(New String(sQDBIInt.DistrList_3))
            ret.DistrList(3) = HPStrToVBStr(New String(sQDBIInt.DistrList_4))
            ret.DistrList(4) = HPStrToVBStr(New String(sQDBIInt.DistrList_5))
            ret.DistrList(5) = HPStrToVBStr(New String(sQDBIInt.DistrList_6))
            ret.PrintPresetDataFlag = HPStrToVBStr(New String(sQDBIInt.PrintPresetDataFlag))
            ret.Filler = HPStrToVBStr(New String(sQDBIInt.Filler))
            ret.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
            ' The eight-character audit date and time are decoded as unsigned numbers, and the
            ' time is narrowed to Integer with CInt.
            ret.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
            ret.AuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
          ' Any other format name, including an empty one, reads the string with the 62-character
          ' HP layout.
          Case Else
            sHPInt = sHPInt.FromString(str)
            ret.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
            ret.Code = HPStrToVBStr(New String(sHPInt.Code))
            ret.Name = HPStrToVBStr(New String(sHPInt.Name))
            ret.NameAbbr = HPStrToVBStr(New String(sHPInt.NameAbbr))
            ret.DistrList(0) = HPStrToVBStr(New String(sHPInt.DistrList_1))
            ret.DistrList(1) = HPStrToVBStr(New String(sHPInt.DistrList_2))
            ret.DistrList(2) = HPStrToVBStr(New String(sHPInt.DistrList_3))
            ret.DistrList(3) = HPStrToVBStr(New String(sHPInt.DistrList_4))
            ret.DistrList(4) = HPStrToVBStr(New String(sHPInt.DistrList_5))
            ret.DistrList(5) = HPStrToVBStr(New String(sHPInt.DistrList_6))
            ret.PrintPresetDataFlag = HPStrToVBStr(New String(sHPInt.PrintPresetDataFlag))
            ret.Filler = HPStrToVBStr(New String(sHPInt.Filler))
            ret.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
            ' On this layout the four-character audit date and time go through the COMP converters
            ' instead.
            ret.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
            ret.AuditTime = CInt(COMPToVar(New String(sHPInt.AuditTime), 0))
        End Select
        ' Assigning to the function name sets the return value, and the function ends after the
        ' Try block.
        FromString = ret
      Catch ex As Exception
        MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function
    ''' <summary>
    ''' Serializes this instance with AsString and the given format; the obj argument is not read.
    ''' </summary>
    Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
      ObjectToString = AsString(DataFormatString)
    End Function

    ''' <summary>
    ''' Returns the newly parsed structure as IMasterfileRetriever; the instance it is called on
    ''' keeps its values.
    ''' </summary>
    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
      StringToObject = FromString(str, DataFormatString)
    End Function
  End Structure 'M_PAF_CATEGORIES

    Partial Public Structure M_PAF_CODES
        Implements IMasterfileRetriever
        ''' <summary>
        ''' The constructor sets Tag to a new Object, so it is not Nothing after New(dummy).
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' The constructor creates this as an empty dictionary.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DiNo As String
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public BoardAgenda As String
        Public PafCategory As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
        Public JhFlag As String
        Public JhTypeFlag As String
        ''' <summary>
        ''' Default instances of the code layouts, which GetSize passes to Marshal.SizeOf to get the
        ''' record width.
        ''' </summary>
        Private Shared sHPInt As M_PAF_CODES.HPStruct = New M_PAF_CODES.HPStruct
        Private Shared sQDBIInt As M_PAF_CODES.QDBIStruct = New M_PAF_CODES.QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare a Sub New without parameters, so dummy only
        ''' selects this constructor and is never read.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)

            ' ReDim with upper bound 2 gives AddDesc three elements, indexes 0 to 2, and the two
            ' ReDims below give FieldName and PafTitle six elements each, indexes 0 to 5.
            ReDim Me.AddDesc(2)
            ReDim Me.FieldName(5)
            ReDim Me.PafTitle(5)
        End Sub
        ''' <summary>
        ''' Returns the marshaled width of the layout that the format name selects, which is the
        ''' length a record string needs for that format.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' As in FromString, the format name is trimmed and uppercased before this comparison,
            ' so " qdbi" selects the database layout here as well.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Passing the shared default instance is enough, because the marshaled size
                    ' comes from the SizeConst declarations and not from the field values.
                    Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAF_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure 'M_PAF_CODES

End Class
