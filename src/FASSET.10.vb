' Converts FASSET record structures to and from fixed-width strings in one of two layouts, chosen
' by a format name: "QDBI" (case and surrounding spaces ignored) or anything else, which selects
' the HP layout. For DISP_REASON, AsString copies the public fields into a shared private layout
' structure (sQDBIInt or sHPInt), marshals it to unmanaged memory and turns each byte into one
' character. FromString runs the reverse: it reads the bytes back into the shared layout and
' copies them into a fresh DISP_REASON. GetSize reports the marshalled byte length of the chosen
' layout, 67 for QDBI and 42 for HP. Each method shows a message box on failure and then throws an
' ApplicationException carrying the original message and stack trace.
Option Strict On
Imports LorroZo.TELTANORNetBase

Partial Public Class FASSET

  Partial Public Structure CONDITION
    Implements IMasterfileRetriever

    Partial Private Structure QDBIStruct
      ''' <summary>
      ''' Encodes str as UTF-16 little-endian, two bytes per character, so "AB" gives the four bytes
      ''' 41 00 42 00. A Nothing str makes GetBytes throw ArgumentNullException, which the Catch
      ''' below reports and rethrows.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
          Return enc.GetBytes(str)
        Catch e As Exception
          ' The failure is reported twice: first in a message box, which blocks until it is
          ' dismissed, then as an ApplicationException whose text embeds the original message and
          ' stack trace. The original exception is not attached as InnerException.
          MsgBox("Error in StringToByteArray.  Class>FASSET and structure>CONDITION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>CONDITION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      End Function
    End Structure

  End Structure

  ''' <summary>
  ''' Record with Dist, Code, Name, NameAbbr and three audit fields, converted through
  ''' IMasterfileRetriever. The HP layout carries only the first four fields, while the QDBI layout
  ''' carries all seven.
  ''' </summary>
  Public Structure DISP_REASON
    Implements IMasterfileRetriever
    ''' <summary>
    ''' Tag, ExtraData and IsDirty are never read or written by AsString or FromString. A FromString
    ''' result gets a new Tag and an empty ExtraData from the constructor, and IsDirty is False.
    ''' </summary>
    Public Tag As Object
    Public ExtraData As Dictionary(Of String, Object)
    Public IsDirty As Boolean

      ''' <summary>
      ''' Layout widths are Dist 2 characters in HP and 3 in QDBI, Code 2, Name 30 and NameAbbr 8.
      ''' PadRight in AsString pads shorter values but never trims longer ones.
      ''' </summary>
      Public Dist As String                       '2
      Public Code As String                       '3
      Public Name As String                       '4
      Public NameAbbr As String                   '5
      ''' <summary>
      ''' AuditDate, AuditId and AuditTime exist only in the QDBI layout. After an HP FromString
      ''' they keep their defaults: the default Date value, Nothing and 0.
      ''' </summary>
      Public AuditDate As Date                    '6
      Public AuditId As String                    '7
      Public AuditTime As Integer

    ''' <summary>
    ''' These two instances are shared by every DISP_REASON value. AsString fills them in place and
    ''' FromString replaces them, so each conversion overwrites what the previous call left.
    ''' </summary>
    Private Shared sHPInt As HPStruct = New HPStruct
    Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

    ''' <summary>
    ''' A VB structure cannot declare a parameterless Sub New, so this constructor takes a parameter
    ''' whose value is never used. It allocates Tag and ExtraData; the string fields start as
    ''' Nothing.
    ''' </summary>
    Public Sub New(dummy As String)
      Tag = New Object
      ExtraData = New Dictionary(Of String, Object)
    End Sub

    ''' <summary>
    ''' The format name is trimmed and upper-cased first, as in AsString and FromString. Passing
    ''' "qdbi" or " QDBI" returns the QDBI size.
    ''' </summary>
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
      ' Any other value, including an empty string or Nothing (Trim turns Nothing into an empty
      ' string), selects the HP size. The Char arrays marshal one byte each, so QDBI is
      ' 3+2+30+8+8+8+8 = 67 bytes and HP is 2+2+30+8 = 42 bytes.
      If Trim(UCase(DataFormatString)) = "QDBI" Then
        Try
          ' SizeOf measures the marshalled layout from the type's attributes; the shared instance
          ' only supplies the type, not any field contents.
          GetSize = Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
        Catch e As Exception
          MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>DISP_REASON.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in GetSizeQDBI.  " &
                         "Class>FASSET and structure>DISP_REASON.  " &
                         "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      Else
        Try
          GetSize = Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
        Catch e As Exception
          MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>DISP_REASON.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in GetSizeMPE.  " &
                         "Class>FASSET and structure>DISP_REASON.  " &
                         "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      End If
      Return GetSize
    End Function

    ''' <summary>
    ''' Serializes this value's public fields through the shared layout for the chosen format. The
    ''' result is 67 characters for QDBI and 42 for HP, matching GetSize.
    ''' </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
      ' The same normalization as GetSize and FromString, so all three pick the same layout for a
      ' given format name.
      Dim InitialFormatString As String = Trim(UCase(DataFormatString))
      If InitialFormatString = "QDBI" Then
        Try
          ' With on the shared field acts on the field itself, so each assignment below changes
          ' sQDBIInt directly. The Return inside the block then serializes exactly what was just
          ' written.
          With sQDBIInt
              ' In QDBI, Dist goes through InflateString with width 3 and pad "0" rather than
              ' VBStrToHPStr. FromString reverses this with DeflateString at width 2.
              If Dist IsNot Nothing Then
                  .Dist = CType(QSSHPNET.InflateString(Dist.PadRight(3),
                                                                                     3, "0", False), Char())
              Else
                  ' Nothing fields are replaced by blanks of the field width, so every layout
                  ' array is given a value before marshalling.
                  .Dist = CType(QSSHPNET.InflateString(Space(3),
                                                                                     3,
                                                                                     "0", False), Char())
              End If
              ' Code is padded only to 1 character but converted with length 2, the width of the
              ' Code array.
              If Code IsNot Nothing Then
                  .Code = CType(QSSHPNET.VBStrToHPStr(Code.PadRight(1),
                                                                                       2), Char())
              Else
                  .Code = CType(QSSHPNET.VBStrToHPStr(Space(1),
                                                                                       2), Char())
              End If
              If Name IsNot Nothing Then
                  .Name = CType(QSSHPNET.VBStrToHPStr(Name.PadRight(30),
                                                                                       30), Char())
              Else
                  .Name = CType(QSSHPNET.VBStrToHPStr(Space(30),
                                                                                       30), Char())
              End If
              If NameAbbr IsNot Nothing Then
                  .NameAbbr = CType(QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8),
                                                                                       8), Char())
              Else
                  .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8),
                                                                                       8), Char())
              End If

                ' AuditDate is a value type, so there is no Nothing branch; a default Date is
                ' converted like any other.
                .AuditDate =
                               CType(QSSHPNET.VBDateToHPUnsignedNum(
                                   CDate(AuditDate)), Char())
              ' AuditId follows the same pattern as the text fields, with the 8-character width of
              ' the AuditId array.
              If AuditId IsNot Nothing Then
                .AuditId =
                    CType(QSSHPNET.VBStrToHPStr(
                        AuditId.PadRight(8), 8), Char())
              Else
                .AuditId =
                    CType(QSSHPNET.VBStrToHPStr(
                        Space(8), 8), Char())
              End If
              ' AuditTime is converted with length 8 and 0 as the third argument, filling the
              ' 8-character AuditTime array. FromString reads it back with HPUnsignedNumToVar and
              ' 0.
              .AuditTime =
                CType(QSSHPNET.VarToHPUnsignedNum(
                    AuditTime, 8, 0), Char())

                Return sQDBIInt.AsString
            End With
        Catch e As Exception
          MsgBox("Error in public AsString.  Class>FASSET and structure>DISP_REASON.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in public AsString.  " &
                         "Class>FASSET and structure>DISP_REASON.  " &
                         "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      Else
        ' The HP branch writes only the four fields the HP layout has. The audit fields are left
        ' out of the string without any error.
        Try
          With sHPInt
              ' Here Dist is 2 characters and uses VBStrToHPStr, the same conversion as the other
              ' text fields.
              If Dist IsNot Nothing Then
                  .Dist = CType(QSSHPNET.VBStrToHPStr(Dist.PadRight(2),
                                                2), Char())
              Else
                  .Dist = CType(QSSHPNET.VBStrToHPStr(Space(2),
                                                2), Char())
              End If
              If Code IsNot Nothing Then
                  .Code = CType(QSSHPNET.VBStrToHPStr(Code.PadRight(2),
                                                2), Char())
              Else
                  .Code = CType(QSSHPNET.VBStrToHPStr(Space(2),
                                                2), Char())
              End If
              If Name IsNot Nothing Then
                  .Name = CType(QSSHPNET.VBStrToHPStr(Name.PadRight(30),
                                                30), Char())
              Else
                  .Name = CType(QSSHPNET.VBStrToHPStr(Space(30),
                                                30), Char())
              End If
              If NameAbbr IsNot Nothing Then
                  .NameAbbr = CType(QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8),
                                                    8), Char())
              Else
                  .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8),
                                                    8), Char())
              End If


                ' Because sHPInt is shared, the string returned is built from the values just
                ' assigned in this call.
                Return sHPInt.AsString

            End With
        Catch e As Exception
          MsgBox("Error in public AsString.  Class>FASSET and structure>DISP_REASON.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in public AsString.  " &
                         "Class>FASSET and structure>DISP_REASON.  " &
                         "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      End If

    End Function

    ''' <summary>
    ''' Parses str in the chosen layout into a new DISP_REASON. The instance it is called on is
    ''' neither read nor changed; only the shared layout field is.
    ''' </summary>
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As DISP_REASON
      Try
        '                                                   ' sO I HAVE TO INITIALIZE THE STRINGS CORRECTLY IN THIS CONSTRUCTOR
        Dim retStruct As DISP_REASON = New DISP_REASON(Nothing)

        Dim InitialFormatString As String = Trim(UCase(DataFormatString))
        If InitialFormatString = "QDBI" Then
          ' The parsed layout is stored back into the shared field, so sQDBIInt holds the last
          ' record read until the next conversion.
          sQDBIInt = sQDBIInt.FromString(str)
          With sQDBIInt
            ' Dist is deflated with width 2, pad "0" and True, the counterpart of AsString's
            ' InflateString call with width 3 and False.
            retStruct.Dist = QSSHPNET.DeflateString(
                                                    New String(.Dist),
                                                    2, "0", True)
            retStruct.Code = QSSHPNET.HPStrToVBStr(
                                                   New String(.Code))
            retStruct.Name = QSSHPNET.HPStrToVBStr(
                                                   New String(.Name))
            retStruct.NameAbbr = QSSHPNET.HPStrToVBStr(
                                                       New String(.NameAbbr))
            ' The 8-character date text is turned back into a Date by the counterpart of
            ' VBDateToHPUnsignedNum used in AsString.
            retStruct.AuditDate =
                           QSSHPNET.HPUnsignedNumToVBDate(
                               New String(.AuditDate))
            retStruct.AuditId =
                QSSHPNET.HPStrToVBStr(
                    New String(.AuditId))
            ' CInt narrows the converted value. A value outside Integer range raises
            ' OverflowException, which the Catch below reports and rethrows.
            retStruct.AuditTime =
                CInt(QSSHPNET.HPUnsignedNumToVar(
                    New String(.AuditTime), 0))
          End With
        Else
          ' Only four fields come back in HP format. AuditDate, AuditId and AuditTime keep the
          ' defaults from the constructor call.
          sHPInt = sHPInt.FromString(str)
          With sHPInt
            retStruct.Dist = QSSHPNET.HPStrToVBStr(
                                                    New String(.Dist))
            retStruct.Code = QSSHPNET.HPStrToVBStr(
                                                   New String(.Code))
            retStruct.Name = QSSHPNET.HPStrToVBStr(
                                                   New String(.Name))
            retStruct.NameAbbr = QSSHPNET.HPStrToVBStr(
                                                       New String(.NameAbbr))
          End With
        End If
        Return retStruct
      Catch e As Exception
        MsgBox("Error in Public FromString.  " &
               "Class>FASSET and structure>DISP_REASON.  " &
               "message>" &
               e.Message.ToString &
               "<stacktrace>" &
               e.StackTrace.ToString)
        Throw New System.ApplicationException("Error in Public FromString.  " &
                         "Class>FASSET and structure>DISP_REASON.  " &
                         "message>" &
                         e.Message.ToString &
                         "<stacktrace>" &
                         e.StackTrace.ToString)
      End Try
    End Function

    ''' <summary>
    ''' The obj argument is ignored and the value this is called on is serialized, so the call must
    ''' be made on the record itself.
    ''' </summary>
    Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
      Return AsString(DataFormatString)
    End Function

    ''' <summary>
    ''' Returns the parsed DISP_REASON boxed as IMasterfileRetriever. The receiver is left
    ''' unchanged.
    ''' </summary>
    Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
      Return FromString(str, DataFormatString)
    End Function

    ''' <summary>
    ''' The fixed HP layout has four Char arrays of 2, 2, 30 and 8 characters. Their declaration
    ''' order is the byte order in the string, and they marshal with the structure's default ANSI
    ''' character set, one byte per character, 42 bytes in all.
    ''' </summary>
    Private Structure HPStruct
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend Dist As Char()                '1
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend Code As Char()                '2
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
      Friend Name As Char()                '3
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend NameAbbr As Char()            '4

      ''' <summary>
      ''' Marshals Me into freshly allocated unmanaged memory, copies the bytes into a managed array
      ''' and turns them into a string of the same length.
      ''' </summary>
      Friend Function AsString() As String
        Try
          Dim objSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
          ' An upper bound of SizeOf - 1 gives exactly objSize elements, for example indices 0 to
          ' 41 for 42 bytes.
          Dim arry(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
          Dim ptr As IntPtr
          ptr = Runtime.InteropServices.Marshal.AllocHGlobal(objSize)
          Try
            Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
            Runtime.InteropServices.Marshal.Copy(ptr, arry, 0, objSize)
          Finally
            ' The Finally frees the unmanaged block even when StructureToPtr or Copy throws.
            Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
          End Try
          Return ByteArrayToString(arry)
        Catch e As Exception
          MsgBox("Error in Internal AsString.  " &
                                 "Class>FASSET and structure>DISP_REASON.  " &
                                 "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal AsString.  " &
                                     "Class>FASSET and structure>DISP_REASON.  " &
                                     "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Reads a string back into a new HPStruct. Me only supplies the size and the type, and its
      ''' own arrays are not changed.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As HPStruct
        Try
          Dim objSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
          ' StringToHGlobalAnsi converts characters back to bytes through the ANSI code page, the
          ' counterpart of the Chr(b) step in ByteArrayToString, and appends a terminating null. A
          ' longer str is passed whole, and only its leading bytes are read.
          Dim buffer As System.IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(objSize)))
          ' PtrToStructure reads SizeOf bytes from the copied buffer, so a shorter str was padded
          ' with spaces to 42 characters.
          Dim retStruct As HPStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(buffer, Me.GetType), FASSET.DISP_REASON.HPStruct)
          ' The unmanaged buffer is freed once PtrToStructure has copied its bytes into the new
          ' structure's managed arrays.
          Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
          Return retStruct
        Catch e As Exception
          MsgBox("Error in Internal FromString.  " &
                                 "Class>FASSET and structure>DISP_REASON.  " &
                                 "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal FromString.  " &
                                     "Class>FASSET and structure>DISP_REASON.  " &
                                     "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Maps each byte to one character with Chr, which uses the current ANSI code page for values
      ''' 128 to 255, so 42 bytes give 42 characters. A Nothing array gives a string of spaces as
      ''' long as the HP layout, 42.
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
        Try
          ' chrCount is used only for the Nothing case below.
          Dim chrCount As Integer = Runtime.InteropServices.Marshal.SizeOf(FASSET.DISP_REASON.sHPInt)
          If byteArray Is Nothing Then
            Return New String(CChar(Space(1)), chrCount)
          End If
          Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()
          For Each b As Byte In byteArray
            sb.Append(Chr(b))
          Next
          Return sb.ToString
        Catch e As Exception
          MsgBox("Error in ByteArrayToString.  " &
                 "Class>FASSET and structure>DISP_REASON.  " &
                 "message>" &
                 e.Message.ToString &
                 "<stacktrace>" &
                 e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in ByteArrayToString.  " &
                                                "Class>FASSET and structure>DISP_REASON.  " &
                                                "message>" &
                                                e.Message.ToString &
                                                "<stacktrace>" &
                                                e.StackTrace.ToString)
        End Try
      End Function
      ''' <summary>
      ''' The same UTF-16 encoding as the CONDITION copy, with two bytes per character. AsString and
      ''' FromString use one byte per character instead.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
          Return enc.GetBytes(str)
        Catch e As Exception
          MsgBox("Error in StringToByteArray.  " &
                 "Class>FASSET and structure>DISP_REASON.  " &
                 "message>" &
                 e.Message.ToString &
                 "<stacktrace>" &
                 e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in StringToByteArray.  " &
                         "Class>FASSET and structure>DISP_REASON.  " &
                         "message>" &
                         e.Message.ToString &
                         "<stacktrace>" &
                         e.StackTrace.ToString)
        End Try
      End Function
    End Structure

    ''' <summary>
    ''' The fixed QDBI layout has seven Char arrays of 3, 2, 30, 8, 8, 8 and 8 characters in that
    ''' byte order, 67 bytes when marshalled one byte per character. The audit date and time are
    ''' kept as 8-character arrays filled by the QSSHPNET conversions.
    ''' </summary>
    Private Structure QDBIStruct
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
      Friend Dist As Char()                '1
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend Code As Char()                '2
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
      Friend Name As Char()                '3
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend NameAbbr As Char()            '4
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditDate As Char()           '6
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditId As Char()         '7
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend AuditTime As Char()        '8

      ''' <summary>
      ''' Same marshalling steps as HPStruct.AsString, producing 67 characters.
      ''' </summary>
      Friend Function AsString() As String
        Try
          Dim objSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
          Dim arry(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
          Dim ptr As IntPtr
          ptr = Runtime.InteropServices.Marshal.AllocHGlobal(objSize)
          Try
            Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
            Runtime.InteropServices.Marshal.Copy(ptr, arry, 0, objSize)
          Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
          End Try
          Return ByteArrayToString(arry)
        Catch e As Exception
          MsgBox("Error in Internal AsString.  " &
                                 "Class>FASSET and structure>DISP_REASON.  " &
                                 "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal AsString.  " &
                                     "Class>FASSET and structure>DISP_REASON.  " &
                                     "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Same steps as HPStruct.FromString, but 67 bytes are read. A 42-character HP string read
      ''' this way shifts every field by one byte, because the QDBI Dist is 3 characters, and the
      ''' audit fields are filled from the space padding.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As QDBIStruct
        Try
          Dim objSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
          Dim buffer As System.IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(objSize)))
          ' PtrToStructure reads SizeOf bytes from the copied buffer, so a shorter str was padded
          ' with spaces to 67 characters.
          Dim retStruct As QDBIStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(buffer, Me.GetType), FASSET.DISP_REASON.QDBIStruct)
          Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
          Return retStruct
        Catch e As Exception
          MsgBox("Error in Internal FromString.  " &
                                 "Class>FASSET and structure>DISP_REASON.  " &
                                 "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in Internal FromString.  " &
                                     "Class>FASSET and structure>DISP_REASON.  " &
                                     "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' chrCount comes from the QDBI layout here, so a Nothing array gives 67 spaces.
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
        Try
          Dim chrCount As Integer = Runtime.InteropServices.Marshal.SizeOf(FASSET.DISP_REASON.sQDBIInt)
          If byteArray Is Nothing Then
            Return New String(CChar(Space(1)), chrCount)
          End If
          Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()
          For Each b As Byte In byteArray
            sb.Append(Chr(b))
          Next
          Return sb.ToString
        Catch e As Exception
          MsgBox("Error in ByteArrayToString.  " &
                 "Class>FASSET and structure>DISP_REASON.  " &
                 "message>" &
                 e.Message.ToString &
                 "<stacktrace>" &
                 e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in ByteArrayToString.  " &
                                                "Class>FASSET and structure>DISP_REASON.  " &
                                                "message>" &
                                                e.Message.ToString &
                                                "<stacktrace>" &
                                                e.StackTrace.ToString)
        End Try
      End Function
      ''' <summary>
      ''' The same UTF-16 conversion as the other StringToByteArray copies; the QDBI AsString and
      ''' FromString paths convert one byte per character instead.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
          Return enc.GetBytes(str)
        Catch e As Exception
          MsgBox("Error in StringToByteArray.  " &
                 "Class>FASSET and structure>DISP_REASON.  " &
                 "message>" &
                 e.Message.ToString &
                 "<stacktrace>" &
                 e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in StringToByteArray.  " &
                         "Class>FASSET and structure>DISP_REASON.  " &
                         "message>" &
                         e.Message.ToString &
                         "<stacktrace>" &
                         e.StackTrace.ToString)
        End Try
      End Function
    End Structure

  End Structure

  Partial Public Structure DISTRICT
    Implements IMasterfileRetriever
    ''' <summary>
    ''' As in DISP_REASON, Tag, ExtraData and IsDirty sit beside the record fields, and the
    ''' constructor creates Tag and ExtraData.
    ''' </summary>
    Public Tag As Object
    Public ExtraData As Dictionary(Of String, Object)
    Public IsDirty As Boolean

      '    --FDS=DIST, MPE=DIST
      Public No As String                        '2    DIST-NO
      Public Name As String                      '3    DIST-NAME

      ''' <summary>
      ''' The three UDF arrays exist only after the constructor runs. A DISTRICT created through the
      ''' default structure initializer has them as Nothing.
      ''' </summary>
      <ArraySize(14)> Public UdfFieldType As String()
      <ArraySize(14)> Public UdfReportName As String()
      <ArraySize(14)> Public UdfScreenName As String()

      Public AuditDate As Date                    '6
      Public AuditTime As Integer
      ''' <summary>
      ''' AuditId is an Integer here, whereas DISP_REASON holds it as a String.
      ''' </summary>
      Public AuditId As Integer

    ''' <summary>
    ''' These are shared by every DISTRICT value, like the DISP_REASON pair, and GetSize measures
    ''' their layouts.
    ''' </summary>
    Private Shared sHPInt As HPStruct = New HPStruct
    Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

    ''' <summary>
    ''' The parameter is not used; it only gives the structure a constructor that can initialize its
    ''' reference fields.
    ''' </summary>
    Public Sub New(dummy As String)
      Tag = New Object
      ExtraData = New Dictionary(Of String, Object)
        ' New String(14) {} sets the upper bound to 14, so each array has 15 elements indexed 0 to
        ' 14, all starting as Nothing.
        UdfFieldType = New String(14) {}
        UdfReportName = New String(14) {}
        UdfScreenName = New String(14) {}
    End Sub

    ''' <summary>
    ''' The format name is trimmed and upper-cased first, so "qdbi" also selects QDBI; any other
    ''' text returns the HP size.
    ''' </summary>
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
      ' There is no Return statement, so the function returns the value assigned to GetSize in
      ' whichever branch ran.
      If Trim(UCase(DataFormatString)) = "QDBI" Then
        Try
            GetSize = Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
        Catch e As Exception
          MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>DISTRICT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in GetSizeQDBI.  " &
                         "Class>FASSET and structure>DISTRICT.  " &
                         "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      Else
        Try
            GetSize = Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
        Catch e As Exception
          MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>DISTRICT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
          Throw New System.ApplicationException("Error in GetSizeMPE.  " &
                         "Class>FASSET and structure>DISTRICT.  " &
                         "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
      End If
    End Function


  End Structure

End Class
