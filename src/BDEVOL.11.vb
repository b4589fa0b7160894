' Converts a D_BEN_ROW_OBJ row to and from a fixed-width character record in one of two layouts,
' chosen by a format name. "QDBI" selects a 65-byte layout, and any other name selects a 54-byte
' layout. Writing copies each field, padded to its width and converted by QSSHPNET helpers, into
' the matching private layout struct held in sQDBIInt or sHPInt, then marshals that struct to
' bytes and turns each byte into one character. Reading runs the reverse path: the text is padded,
' marshalled into the layout struct, stored back into that same field, and each slot is converted
' into a new D_BEN_ROW_OBJ. Because both directions overwrite sQDBIInt or sHPInt, those fields
' hold the layout of the most recent conversion in that format.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlClient.SqlConnection
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class BDEVOL

  Partial Public Structure D_BEN_ROW_OBJ
    Implements TELTANORNetBase.IMasterfileRetriever

    ''' <summary>
    ''' Sequential layout with Pack 1 and ANSI chars puts each field straight after the previous one
    ''' at one byte per character, so the record is 2+2+2+2+2+16+8+4+4+4+8 = 54 bytes. DiNo sits at
    ''' offset 0, Row at 8, Name at 10, Object at 26, AuditId at 34, AuditDate at 38, AuditTime at
    ''' 42 and Mask at 46.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> Private Structure HPStruct
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DiNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend YrNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DiNo2() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend YrNo2() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Row() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)> Friend Name() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend [Object]() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditId() As Char
      ''' <summary>
      ''' AuditDate and AuditTime hold what VBDateToCOMP and VarToCOMP return in the public
      ''' AsString, not padded text.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditDate() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditTime() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Mask() As Char

      ''' <summary>
      ''' Copies the struct into an unmanaged buffer of Marshal.SizeOf bytes and from there into a
      ''' managed array, so the result has one character per byte of the packed layout. The buffer
      ''' is freed in Finally even when marshalling throws.
      ''' </summary>
      Friend Function AsString() As String
        Try
          Dim size As Integer = Marshal.SizeOf(Me)
          Dim arr(Marshal.SizeOf(Me) - 1) As Byte
          Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
          Try
            ' StructureToPtr writes each char array as ANSI bytes, in declaration order, at the
            ' offsets fixed by Pack 1.
            Marshal.StructureToPtr(Me, ptr, True)
            Marshal.Copy(ptr, arr, 0, size)
          Finally
            Marshal.FreeHGlobal(ptr)
          End Try
          Return ByteArrayToString(arr)
        Catch ex As Exception
          ' The failure is shown to the user and then rethrown as ApplicationException carrying
          ' only the message and stack trace text; the caught exception is not attached as
          ' InnerException.
          MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' The ANSI copy of str is read for Marshal.SizeOf bytes, so a str shorter than 54
      ''' characters is first padded with spaces to that length, one byte per character. The
      ''' fields are filled in declaration order from the start of the string.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As HPStruct
        Try
          Dim size As Integer = Marshal.SizeOf(Me)
          ' StringToHGlobalAnsi allocates a null-terminated ANSI copy. PadRight never shortens, so
          ' with a 60-character str the first 54 bytes fill the fields and the rest is never read.
          Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
          ' PtrToStructure reads exactly the struct's byte count from the buffer and splits it
          ' into the char arrays by their SizeConst widths.
          Dim retObject As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
          ' Releases the buffer allocated by StringToHGlobalAnsi.
          Marshal.FreeHGlobal(ptr)
          Return retObject
        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Maps each byte to one character with Chr, so the 54-byte array from AsString becomes a
      ''' 54-character string; Chr reads bytes above 127 through the current ANSI code page,
      ''' matching the ANSI marshalling. A Nothing array yields spaces, as many as the marshalled
      ''' size of sHPInt.
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
        Try
          Dim size As Integer = Marshal.SizeOf(sHPInt)
          If byteArray Is Nothing Then
            Return New [String]((Microsoft.VisualBasic.Space(1)), size)
          End If
          Dim buildString As New Text.StringBuilder
          For Each it As Byte In byteArray
            buildString.Append(Microsoft.VisualBasic.Chr(it))
          Next
          Return buildString.ToString
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' UnicodeEncoding produces UTF-16 little-endian bytes with no byte-order mark, two per
      ''' character, so a 54-character string gives 108 bytes rather than one byte per record
      ''' position.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          Dim encoding As New System.Text.UnicodeEncoding
          Return encoding.GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
    End Structure

    ''' <summary>
    ''' Same packing as HPStruct but a different field set: there is no DiNo2 or YrNo2, DiNo has 3
    ''' characters, YrNo has 4, and the audit fields have 8 each, for 3+4+2+16+8+8+8+8+8 = 65 bytes.
    ''' Offsets run DiNo 0, YrNo 3, Row 7, Name 9, Object 25, AuditId 33, AuditDate 41, AuditTime 49
    ''' and Mask 57.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> Private Structure QDBIStruct
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend DiNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend YrNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Row() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)> Friend Name() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend [Object]() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditId() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditDate() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditTime() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Mask() As Char

      ''' <summary>
      ''' Same marshal-and-copy path as HPStruct.AsString, yielding a 65-character string.
      ''' </summary>
      Friend Function AsString() As String
        Try
          Dim size As Integer = Marshal.SizeOf(Me)
          Dim arr(Marshal.SizeOf(Me) - 1) As Byte
          Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
          Try
            Marshal.StructureToPtr(Me, ptr, True)
            Marshal.Copy(ptr, arr, 0, size)
          Finally
            Marshal.FreeHGlobal(ptr)
          End Try
          Return ByteArrayToString(arr)
        Catch ex As Exception
          MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' The ANSI copy of str is read for 65 bytes, so str is expected in QDBI field order, and a
      ''' shorter str is first padded with spaces to 65 characters.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As QDBIStruct
        Try
          Dim size As Integer = Marshal.SizeOf(Me)
          ' Padding to 65 means a 54-character HP-length input would get its last 11 positions
          ' filled with spaces before being split into QDBI fields, so Mask would be partly blank.
          Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
          Dim retObject As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
          Marshal.FreeHGlobal(ptr)
          Return retObject
        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

      Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
        Try
          ' A Nothing array yields as many spaces as the marshalled size of sQDBIInt.
          Dim size As Integer = Marshal.SizeOf(sQDBIInt)
          If byteArray Is Nothing Then
            Return New [String]((Microsoft.VisualBasic.Space(1)), size)
          End If
          Dim buildString As New Text.StringBuilder
          For Each it As Byte In byteArray
            buildString.Append(Microsoft.VisualBasic.Chr(it))
          Next
          Return buildString.ToString
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          Dim encoding As New System.Text.UnicodeEncoding
          Return encoding.GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
    End Structure

    ''' <summary>
    ''' The format name is trimmed and upper-cased first, so " qdbi " also picks the QDBI branch;
    ''' every other value takes the HP branch.
    ''' </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
        Dim sDataFormat As String = Trim(UCase(DataFormatString))
        If sDataFormat = "QDBI" Then
            Try
                ' With on the sQDBIInt field assigns its slots in place, so the sQDBIInt.AsString
                ' call below marshals exactly the values set here, and the field keeps them after
                ' return.
                With sQDBIInt
                    ' Each text field is right-padded to its slot width before conversion, and a
                    ' Nothing field is replaced by that many spaces, so a row with unset fields
                    ' still produces a full 65-byte record.
                    If DiNo IsNot Nothing Then
                        ' DiNo fills the 3-character QDBI slot through QSSHPNET.InflateString with
                        ' width 3 and fill "0"; FromString goes the other way with DeflateString
                        ' to width 2.
                        .DiNo = CType(QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False), Char())
                    Else
                        .DiNo = CType(QSSHPNET.InflateString(Microsoft.VisualBasic.Space(3), 3, "0", False), Char())
                    End If
                    If YrNo IsNot Nothing Then
                        ' YrNo goes through VBStrToQDBIYear with pattern "XXXX" for the
                        ' 4-character slot; FromString reads it back with QDBIYearToVBStr and
                        ' pattern "XX".
                        .YrNo = CType(VBStrToQDBIYear(YrNo.PadRight(4), "XXXX"), Char())
                    Else
                        .YrNo = CType(VBStrToQDBIYear(Microsoft.VisualBasic.Space(4), "XXXX"), Char())
                    End If
                    If Row IsNot Nothing Then
                        .Row = CType(VBStrToHPStr(Row.PadRight(2), 2), Char())
                    Else
                        .Row = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2), Char())
                    End If
                    If Name IsNot Nothing Then
                        .Name = CType(VBStrToHPStr(Name.PadRight(16), 16), Char())
                    Else
                        .Name = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(16), 16), Char())
                    End If
                    If [Object] IsNot Nothing Then
                        .Object = CType(VBStrToHPStr([Object].PadRight(8), 8), Char())
                    Else
                        .Object = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(8), 8), Char())
                    End If
                    If AuditId IsNot Nothing Then
                        .AuditId = CType(VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                    Else
                        .AuditId = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(8), 8), Char())
                    End If
                    ' AuditDate and AuditTime get no Nothing check or padding here, so how empty
                    ' values are handled rests with the unsigned-number converters.
                    .AuditDate = CType(VBDateToHPUnsignedNum(AuditDate), Char())
                    .AuditTime = CType(VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                    If Mask IsNot Nothing Then
                        .Mask = CType(VBStrToHPStr(Mask.PadRight(8), 8), Char())
                    Else
                        .Mask = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(8), 8), Char())
                    End If
                    ' Assigning to the function name sets the return value: the 65-character QDBI
                    ' record.
                    AsString = sQDBIInt.AsString
                End With
            Catch ex As Exception
                MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        Else
            Try
                ' The HP branch gives DiNo, YrNo and their second copies a 2-character slot each,
                ' and gives AuditId 4 characters instead of the 8 used by QDBI.
                With sHPInt
                    If DiNo IsNot Nothing Then
                        .DiNo = CType(VBStrToHPStr(DiNo.PadRight(2), 2), Char())
                    Else
                        .DiNo = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2), Char())
                    End If
                    If YrNo IsNot Nothing Then
                        .YrNo = CType(VBStrToHPStr(YrNo.PadRight(2), 2), Char())
                    Else
                        .YrNo = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2), Char())
                    End If
                    If DiNo2 IsNot Nothing Then
                        .DiNo2 = CType(VBStrToHPStr(DiNo2.PadRight(2), 2), Char())
                    Else
                        .DiNo2 = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2), Char())
                    End If
                    If YrNo2 IsNot Nothing Then
                        .YrNo2 = CType(VBStrToHPStr(YrNo2.PadRight(2), 2), Char())
                    Else
                        .YrNo2 = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2), Char())
                    End If
                    If Row IsNot Nothing Then
                        .Row = CType(VBStrToHPStr(Row.PadRight(2), 2), Char())
                    Else
                        .Row = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2), Char())
                    End If
                    If Name IsNot Nothing Then
                        .Name = CType(VBStrToHPStr(Name.PadRight(16), 16), Char())
                    Else
                        .Name = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(16), 16), Char())
                    End If
                    If [Object] IsNot Nothing Then
                        .Object = CType(VBStrToHPStr([Object].PadRight(8), 8), Char())
                    Else
                        .Object = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(8), 8), Char())
                    End If
                    If AuditId IsNot Nothing Then
                        .AuditId = CType(VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                    Else
                        .AuditId = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(4), 4), Char())
                    End If
                    ' The HP layout stores the audit date and time through the COMP converters,
                    ' filling the 4-byte slots.
                    .AuditDate = CType(VBDateToCOMP(AuditDate), Char())
                    .AuditTime = CType(VarToCOMP(AuditTime, 8, 0), Char())
                    If Mask IsNot Nothing Then
                        .Mask = CType(VBStrToHPStr(Mask.PadRight(8), 8), Char())
                    Else
                        .Mask = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(8), 8), Char())
                    End If
                    ' Returns the 54-character HP record built from sHPInt.
                    AsString = sHPInt.AsString
                End With
            Catch ex As Exception
                MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Builds and returns a new row instead of changing this one; the only side effect is
    ''' overwriting sQDBIInt or sHPInt with the parsed layout.
    ''' </summary>
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_BEN_ROW_OBJ
      Try
        Dim NewObj As New D_BEN_ROW_OBJ(Nothing)
        Dim sDataFormat As String = Trim(UCase(DataFormatString))
        If sDataFormat = "QDBI" Then
          ' The parsed struct is stored back into sQDBIInt, so a later QDBI AsString on any row
          ' starts from these slot values before reassigning them.
          sQDBIInt = sQDBIInt.FromString(str)
          With NewObj
            ' The 3-character QDBI DiNo slot is narrowed to width 2 with fill "0" by
            ' DeflateString, the counterpart of InflateString in AsString.
            .DiNo = QSSHPNET.DeflateString(sQDBIInt.DiNo, 2, "0", True)
            .YrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
            ' QDBI has no second DiNo or YrNo slot, so DiNo2 and YrNo2 are filled from the same
            ' slots as DiNo and YrNo. A row read this way and then written in HP format carries
            ' identical values in both pairs.
            .DiNo2 = QSSHPNET.DeflateString(sQDBIInt.DiNo, 2, "0", True)
            .YrNo2 = QSSHPNET.QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
            .Row = HPStrToVBStr(sQDBIInt.Row)
            .Name = HPStrToVBStr(sQDBIInt.Name)
            .Object = HPStrToVBStr(sQDBIInt.Object)
            .AuditId = HPStrToVBStr(sQDBIInt.AuditId)
            ' The audit date and time are decoded by the unsigned-number counterparts of the
            ' converters that the QDBI branch of AsString uses.
            .AuditDate = HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
            .AuditTime = HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
            .Mask = HPStrToVBStr(sQDBIInt.Mask)
          End With
        Else
          ' Any format name other than "QDBI" parses the text as the 54-byte HP layout and stores
          ' it in sHPInt.
          sHPInt = sHPInt.FromString(str)
          With NewObj
            .DiNo = HPStrToVBStr(sHPInt.DiNo)
            .YrNo = HPStrToVBStr(sHPInt.YrNo)
            .DiNo2 = HPStrToVBStr(sHPInt.DiNo2)
            .YrNo2 = HPStrToVBStr(sHPInt.YrNo2)
            .Row = HPStrToVBStr(sHPInt.Row)
            .Name = HPStrToVBStr(sHPInt.Name)
            .Object = HPStrToVBStr(sHPInt.Object)
            .AuditId = HPStrToVBStr(sHPInt.AuditId)
            ' COMPToVBDate and COMPToVar decode the 4-byte slots written by VBDateToCOMP and
            ' VarToCOMP.
            .AuditDate = COMPToVBDate(sHPInt.AuditDate)
            .AuditTime = COMPToVar(sHPInt.AuditTime, 0)
            .Mask = HPStrToVBStr(sHPInt.Mask)
          End With
        End If
        Return NewObj
      Catch ex As Exception
        MsgBox("Error in Public FromString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Public FromString.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function

    ''' <summary>
    ''' The obj argument is not read: the record produced is always this instance's, via AsString
    ''' with the same format name.
    ''' </summary>
    Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
      Return AsString(DataFormatString)
    End Function

    ''' <summary>
    ''' Returns the new structure boxed as IMasterfileRetriever. The instance it is called on keeps
    ''' its own field values, and only the cached layout field changes.
    ''' </summary>
    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
      Return FromString(str, DataFormatString)
    End Function
  End Structure

End Class
