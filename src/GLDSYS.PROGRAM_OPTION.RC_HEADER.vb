' Converts PROGRAM_OPTION records between their field values and fixed-width character strings in
' one of two byte layouts, and gives the record size of each layout for PROGRAM_OPTION and
' RC_HEADER. A format argument is trimmed and uppercased; it picks the QDBI layout when it equals
' "QDBI" and the HP layout for any other value, including an empty one. To pack a record, AsString
' fills a shared layout struct field by field through QSSHPNET converters, marshals it to
' unmanaged memory and reads the bytes back as one character each. FromString runs the same path
' in reverse and builds a new PROGRAM_OPTION. The IMasterfileRetriever members only forward to
' AsString and FromString, and every failure shows a message box before an ApplicationException is
' thrown.
Partial Public Class GLDSYS
#Region "Structures"
  Partial Public Structure PROGRAM_OPTION
    Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
    ''' <summary>
    ''' One HP layout instance is shared by all PROGRAM_OPTION values. AsString overwrites its
    ''' fields, FromString replaces it with the parsed record, and GetSize and the nested
    ''' ByteArrayToString measure it. Because it is shared, one packing or parsing call must finish
    ''' before the next starts, or one call's fields can be marshaled with another's.
    ''' </summary>
    Private Shared sHPInt As New HPStruct
    ''' <summary>
    ''' This is the QDBI counterpart of sHPInt and is shared the same way. Its record is 83 bytes
    ''' against 70 because DiNo, AuditDate, AuditTime and AuditId are wider.
    ''' </summary>
    Private Shared sQDBIInt As New QDBIStruct
    '
    Public Sub New(ByVal dummy As String)
      ' The dummy argument is never read. Any value, such as the Nothing that FromString passes,
      ' gives a new Tag object and an empty ExtraData dictionary, whereas a default PROGRAM_OPTION
      ' value leaves both Nothing.
      Tag = New Object
      ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
    End Sub
    '
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
      ' The format is trimmed and uppercased first, as AsString and FromString do, so
      ' " qdbi " picks the QDBI layout there and gets the QDBI size here.
      If Trim(UCase(DataFormatString)) = "QDBI" Then
        Try
          ' Marshal.SizeOf works from the MarshalAs widths, so the result is 83 (3+6+50+8+8+8)
          ' even before any field of the shared instance has been filled.
          GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
        Catch ex As System.Exception
          ' The dialog blocks the calling thread until it is closed, and only then is the
          ' exception thrown. The message and stack trace are copied into the new exception's
          ' text, not kept as an inner exception.
          MsgBox("Error in GetSizeQDBI." & _
                 "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                 "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in GetSizeQDBI." & _
                                                "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                                                "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      Else
        Try
          ' Any format other than QDBI lands here and returns 70 (2+6+50+4+4+4), the HP record
          ' width.
          GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
        Catch ex As System.Exception
          MsgBox("Error in GetSizeMPE." & _
                 "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                 "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in GetSizeMPE." & _
                                                "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                                                "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End If
    End Function    'GetSize
    '
    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
      Dim strFormat As String = Trim(UCase(DataFormatString))
      If strFormat = "QDBI" Then
        Try
          With sQDBIInt
            ' Each text field is padded to its width, and that same width is passed to the
            ' converter, matching the SizeConst of the field it fills. A null field is written as
            ' that many spaces, so no field is left unset when the struct is marshaled.
            If DiNo IsNot Nothing Then
              ' DiNo is 3 characters wide in this layout and goes through InflateString with "0"
              ' as the fill. FromString reads it back through DeflateString with width 2, the same
              ' width the HP layout stores.
              .DiNo = CType(LorroZo.TELTANORNetBase.QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False), Char())
            Else
              .DiNo = CType(LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
            End If
            If PgName IsNot Nothing Then
              .PgName = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PgName.PadRight(6), 6), Char())
            Else
              .PgName = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
            End If
            If Data IsNot Nothing Then
              .Data = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Data.PadRight(50), 50), Char())
            Else
              .Data = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
            End If
            ' In this layout dates and times go through the HP unsigned-number converters, and
            ' AuditId is 8 characters wide. The HP branch uses the COMP converters and a
            ' 4-character AuditId instead. AuditDate and AuditTime are value types, so they need
            ' no null branch.
            .AuditDate = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
            .AuditTime = CType(LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
            If AuditId IsNot Nothing Then
              .AuditId = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
            Else
              .AuditId = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
            End If
          End With
          ' The result is read from the shared instance just filled, so it holds this call's
          ' values only if no other call fills sQDBIInt in between.
          AsString = sQDBIInt.AsString()
        Catch ex As System.Exception
          MsgBox("Error in public AsString." & _
                 "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                 "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in public AsString." & _
                                                "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                                                "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      Else
        Try
          With sHPInt
            If DiNo IsNot Nothing Then
              ' In the HP layout DiNo is a plain 2-character string with no "0" inflation, so a
              ' 2-character DiNo is packed as it stands.
              .DiNo = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
            Else
              .DiNo = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
            End If
            If PgName IsNot Nothing Then
              .PgName = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PgName.PadRight(6), 6), Char())
            Else
              .PgName = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
            End If
            If Data IsNot Nothing Then
              .Data = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Data.PadRight(50), 50), Char())
            Else
              .Data = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
            End If
            ' The COMP converters produce the values that fill the 4-character AuditDate and
            ' AuditTime fields of the HP layout.
            .AuditDate = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate), Char())
            .AuditTime = CType(LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
            If AuditId IsNot Nothing Then
              .AuditId = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
            Else
              .AuditId = CType(LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
            End If
          End With
          ' The nested AsString turns each of the 70 marshaled bytes into one character, so the
          ' returned string is 70 characters long for this layout.
          AsString = sHPInt.AsString()
        Catch ex As System.Exception
          MsgBox("Error in public AsString." & _
                 "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                 "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in public AsString." & _
                                                "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                                                "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End If
    End Function    'AsString
    '
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PROGRAM_OPTION
      Try
        ' FromString is an instance method, but it neither reads nor changes this value. The
        ' result is a new PROGRAM_OPTION with a fresh Tag and ExtraData, so whatever the calling
        ' record holds in those members is not carried over.
        Dim objRES As New PROGRAM_OPTION(Nothing)
        Dim strFormat As String = Trim(UCase(DataFormatString))
        If strFormat = "QDBI" Then
          ' The parsed layout replaces the shared instance before the fields are read from it.
          ' After this call, sQDBIInt holds the last parsed record, not the last packed one.
          sQDBIInt = sQDBIInt.FromString(str)
          ' DiNo is read at width 2 from the 3-character field, reversing the inflation done in
          ' AsString.
          objRES.DiNo = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
          objRES.PgName = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PgName))
          objRES.Data = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Data))
          objRES.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
          ' The converted time passes through CInt, so a value outside Integer range raises an
          ' overflow. The Catch below then reports it and throws it as an ApplicationException.
          objRES.AuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
          objRES.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
        Else
          ' This branch follows the QDBI one with the HP layout and COMP converters. DiNo needs no
          ' deflation here because it was stored as a plain 2-character string.
          sHPInt = sHPInt.FromString(str)
          objRES.DiNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
          objRES.PgName = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PgName))
          objRES.Data = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Data))
          objRES.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
          objRES.AuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
          objRES.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
        End If
        FromString = objRES
      Catch ex As System.Exception
        MsgBox("Error in Public FromString." & _
               "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
               "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New System.ApplicationException("Error in Public FromString." & _
                                              "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                                              "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function    'FromString
    '
    Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
      ' The obj argument is not read; the string returned packs this instance's own fields in the
      ' chosen format.
      Return AsString(DataFormatString)
    End Function    'ObjectToString
    '
    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
      ' Returns the parsed record as an IMasterfileRetriever and leaves this instance unchanged.
      Return FromString(str, DataFormatString)
    End Function    'StringToObject
    '
    Private Structure HPStruct
      ''' <summary>
      ''' Field order and SizeConst widths set the byte offsets of the HP record: DiNo 0-1, PgName
      ''' 2-7, Data 8-57, AuditDate 58-61, AuditTime 62-65 and AuditId 66-69, for 70 bytes in all.
      ''' </summary>
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
      Friend DiNo As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
      Friend PgName As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
      Friend Data As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
      Friend AuditDate As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
      Friend AuditTime As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
      Friend AuditId As Char()
      '
      Friend Function AsString() As String
        Try
          ' The struct is marshaled into unmanaged memory of exactly its layout size and copied
          ' into a byte array of the same length. The buffer is then freed in Finally, so it is
          ' released even if the copy fails.
          Dim DataSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
          Dim bytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte    'allocate byte array to hold struct data
          Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DataSize)
          Try
            ' StructureToPtr writes the fields in declared order at their fixed widths. An array
            ' whose length differs from its SizeConst makes this call fail, so each converter
            ' result must match its field width.
            System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
            System.Runtime.InteropServices.Marshal.Copy(ptr, bytes, 0, DataSize)
          Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
          End Try
          ' Chr maps each byte to one character, so byte 65 gives "A". Values above 127 follow the
          ' system ANSI code page, matching the ANSI copy that FromString uses to turn the string
          ' back into bytes.
          AsString = ByteArrayToString(bytes)
        Catch ex As System.Exception
          MsgBox("Error in Internal AsString." & _
                 "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                 "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal AsString." & _
                                                "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                                                "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function    'AsString
      '
      Friend Function FromString(ByVal str As String) As HPStruct
        Try
          Dim objSizeOf As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
          ' The string is copied out as ANSI, one byte per character, so field offsets line up
          ' with the output of AsString. A shorter input is padded with spaces to the full
          ' 70-character record for PtrToStructure to read.
          Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(objSizeOf)))
          ' PtrToStructure reads the first 70 bytes at the pointer into a new HPStruct; the
          ' instance this is called on supplies only the type. Characters of a longer input past
          ' position 70 are copied out but not read.
          Dim objRES As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
          ' The returned struct holds managed arrays filled by PtrToStructure, so it does not
          ' point into the memory freed here.
          System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
          FromString = objRES
        Catch ex As System.Exception
          MsgBox("Error in Internal FromString." & _
                 "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                 "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal FromString." & _
                                                "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                                                "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function    'FromString
      '
      Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
        Try
          ' The HP record size, 70, is used only to build an all-space string when no bytes are
          ' given.
          Dim SizeOfTypeProto As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
          ' A null array yields 70 spaces, so the caller still gets a full-width blank record.
          If byteArray Is Nothing Then
            ByteArrayToString = New String(CChar(Space(1)), SizeOfTypeProto)
            Exit Function
          End If
          Dim sb As New System.Text.StringBuilder
          For Each b As Byte In byteArray
            sb.Append(Chr(b))
          Next b
          ByteArrayToString = sb.ToString
        Catch ex As System.Exception
          MsgBox("Error in ByteArrayToString." & _
                 "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                 "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in ByteArrayToString." & _
                                                "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                                                "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function    'ByteArrayToString
      '
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          ' UnicodeEncoding gives two bytes per character, unlike the one-byte-per-character path
          ' that AsString and FromString use.
          Return New System.Text.UnicodeEncoding().GetBytes(str)
        Catch ex As System.Exception
          MsgBox("Error in StringToByteArray." & _
                 "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                 "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in StringToByteArray." & _
                                                "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                                                "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function    'StringToByteArray
    End Structure    'HPStruct
    '
    Private Structure QDBIStruct
      ''' <summary>
      ''' QDBI offsets are DiNo 0-2, PgName 3-8, Data 9-58, AuditDate 59-66, AuditTime 67-74 and
      ''' AuditId 75-82, for 83 bytes in all.
      ''' </summary>
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
      Friend DiNo As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
      Friend PgName As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
      Friend Data As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
      Friend AuditDate As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
      Friend AuditTime As Char()
      <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
      Friend AuditId As Char()
      '
      Friend Function AsString() As String
        Try
          ' Packing works as in HPStruct.AsString, over 83 bytes instead of 70.
          Dim DataSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
          Dim bytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte    'allocate byte array to hold struct data
          Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(DataSize)
          Try
            System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
            System.Runtime.InteropServices.Marshal.Copy(ptr, bytes, 0, DataSize)
          Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
          End Try
          ' Each of the 83 bytes becomes one character, so a QDBI record string is 83 characters
          ' long.
          AsString = ByteArrayToString(bytes)
        Catch ex As System.Exception
          MsgBox("Error in Internal AsString." & _
                 "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                 "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal AsString." & _
                                                "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                                                "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function    'AsString
      '
      Friend Function FromString(ByVal str As String) As QDBIStruct
        Try
          Dim objSizeOf As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
          ' The string is copied out as ANSI, one byte per character, so field offsets line up
          ' with the output of AsString. A shorter input is padded with spaces to a full
          ' 83-character record.
          Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(objSizeOf)))
          ' Reads the first 83 bytes at the pointer into a new QDBIStruct; the instance this is
          ' called on supplies only the type.
          Dim objRES As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
          System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
          FromString = objRES
        Catch ex As System.Exception
          MsgBox("Error in Internal FromString." & _
                 "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                 "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal FromString." & _
                                                "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                                                "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function    'FromString
      '
      Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
        Try
          ' A null array yields 83 spaces, the QDBI record width.
          Dim SizeOfTypeProto As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
          If byteArray Is Nothing Then
            ByteArrayToString = New String(CChar(Space(1)), SizeOfTypeProto)
            Exit Function
          End If
          Dim sb As New System.Text.StringBuilder
          For Each b As Byte In byteArray
            sb.Append(Chr(b))
          Next b
          ByteArrayToString = sb.ToString
        Catch ex As System.Exception
          MsgBox("Error in ByteArrayToString." & _
                 "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                 "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in ByteArrayToString." & _
                                                "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                                                "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function    'ByteArrayToString
      '
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          ' Like the HP version, this gives two bytes per character and is not the encoding used
          ' to pack or parse records.
          Return New System.Text.UnicodeEncoding().GetBytes(str)
        Catch ex As System.Exception
          MsgBox("Error in StringToByteArray." & _
                 "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                 "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in StringToByteArray." & _
                                                "  Class>GLDSYS and structure>PROGRAM_OPTION." & _
                                                "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function    'StringToByteArray
    End Structure   'QDBIStruct
  End Structure '  GLDSYS.PROGRAM_OPTION

  Partial Public Structure RC_HEADER
    Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
    ''' <summary>
    ''' Tag and ExtraData are set only by the String constructor; a default RC_HEADER value leaves
    ''' both Nothing.
    ''' </summary>
    Public Tag As Object
    Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)

    Public IsDirty As Boolean
    Public RefDist As String
    Public RefYear As String
    Public No As String
    Public DiNo As String
    Public YrNo As String
    Public DateEntered As Date
    Public DatePaid As Date
    Public WrNo As String
    Public InvDate As Date
    Public InvNo As String
    Public VeNo As String
    Public Batch As Integer
    Public Hold As String
    Public Velposted As String
    Public TransType As String
    Public Filler As String
    Public VeAddrNo As String
    Public PaymentDueDate As Date
    Public XDdStatus As String
    Public XDdAuditId As String
    Public XDdAuditDate As Date
    Public XDdAuditTime As Integer
    Public Rfu As String
    Public AuditDate As Date
    Public AuditId As String
    Public AuditTime As Integer
    ''' <summary>
    ''' GetSize measures these shared layout instances. SizeOf depends only on the layout, so their
    ''' fields need no values for the size to be correct.
    ''' </summary>
    Private Shared sHPInt As New HPStruct
    Private Shared sQDBIInt As New QDBIStruct
    '
    Public Sub New(ByVal dummy As String)
      ' The dummy argument is never read. Any value gives a new Tag object and an empty ExtraData
      ' dictionary.
      Tag = New Object
      ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
    End Sub
    '
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
      ' The format is trimmed and uppercased first, so lowercase or padded forms of "QDBI"
      ' also select the QDBI size. Any other value falls through to the HP size.
      If Trim(UCase(DataFormatString)) = "QDBI" Then
        Try
          ' The QDBI size of an RC_HEADER record comes from this structure's own QDBIStruct
          ' layout, not from the PROGRAM_OPTION one.
          GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
        Catch ex As System.Exception
          ' As in PROGRAM_OPTION, the dialog blocks until it is closed, and the rethrown exception
          ' keeps only the message and stack trace text.
          MsgBox("Error in GetSizeQDBI." & _
                 "  Class>GLDSYS and structure>RC_HEADER." & _
                 "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in GetSizeQDBI." & _
                                                "  Class>GLDSYS and structure>RC_HEADER." & _
                                                "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      Else
        Try
          ' Any format other than QDBI, including an empty string, returns the HP layout size.
          GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
        Catch ex As System.Exception
          MsgBox("Error in GetSizeMPE." & _
                 "  Class>GLDSYS and structure>RC_HEADER." & _
                 "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in GetSizeMPE." & _
                                                "  Class>GLDSYS and structure>RC_HEADER." & _
                                                "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End If
    End Function    'GetSize
  End Structure '  GLDSYS.RC_HEADER

#End Region
End Class
