' Converts the employee name-history record between its public fields and fixed-width text records
' in two layouts, chosen by a format name. "QDBI" (trimmed and case-insensitive) selects one
' layout, and any other value selects the HP layout described by the nested HPStruct. Writing
' copies each field, padded and encoded, into the sQDBIInt or sHPInt buffer field and then
' marshals that buffer to a string. Reading runs the same path backwards, unmarshalling the string
' into the buffer and decoding each field into a new value, so each call leaves the last converted
' record in those fields. Every failure is shown in a message box and then rethrown as an
' ApplicationException whose text carries the original message and stack trace.
Option Strict Off
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Data

Partial Public Class PERPAY
  Partial Structure D_EMP_NAME_HIST
    Implements IMasterfileRetriever

    ''' <summary>
    ''' In the HP layout each field is a character array whose SizeConst sets its width, and the
    ''' fields sit in declaration order. The widths 2+1+9+2+20+12+2+8+4+1+1+60+4+4+4 make a
    ''' 134-character record, so changing a width or the field order shifts every later field in the
    ''' stored text.
    ''' </summary>
    Private Structure HPStruct
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
      Friend DiSsn As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Ssn0 As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
      Friend Ssn As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
      Friend DiNo As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
      Friend LastName As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
      Friend FirstName As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
      Friend MidInit As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
      Friend Soundex As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
      Friend DateLastUsed As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
      Friend NameType As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
      Friend Source As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
      Friend Comment As Char()
      ''' <summary>
      ''' AuditId is four characters wide in this layout, while the QDBI branch of the public
      ''' AsString pads it to eight.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
      Friend AuditId As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
      Friend AuditDate As Char()
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
      Friend AuditTime As Char()

      ''' <summary>
      ''' Serializes the structure by marshalling it into a newly allocated unmanaged block of
      ''' Marshal.SizeOf bytes. Those bytes are then copied into a managed array, and each byte
      ''' becomes one character.
      ''' </summary>
      Friend Function AsString() As String
        Try

          Dim size As Integer = Marshal.SizeOf(Me)
          Dim arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}

          Dim ptr As System.IntPtr = Marshal.AllocHGlobal(size)
          Try
            Marshal.StructureToPtr(Me, ptr, True)
            Marshal.Copy(ptr, arr, 0, size)
          Finally
            ' Freeing the block in Finally releases it even when StructureToPtr or Copy throws.
            Marshal.FreeHGlobal(ptr)
          End Try

          AsString = ByteArrayToString(arr)
        Catch ex As Exception
          MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Works as the inverse of AsString: the text is copied into unmanaged memory as ANSI, and
      ''' the marshaller builds a new HPStruct from the first Marshal.SizeOf bytes. The instance it
      ''' is called on only supplies the size and type and is left unchanged. Characters past the
      ''' record width are not read.
      ''' </summary>
      Friend Function FromString(str As String) As HPStruct
        Try

          Dim size As Integer = Marshal.SizeOf(Me)

          ' A shorter input is first padded with spaces to a full record (see GetSize), because
          ' PtrToStructure reads that many bytes from the copied block. The copy uses the system
          ' ANSI code page, matching Chr in ByteArrayToString.
          Dim ptr As System.IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
          Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType)
          ' When the marshaller yields no object, the default HPStruct is returned, with every
          ' array set to Nothing.
          Dim retStruct As HPStruct = If(obj Is Nothing, Nothing, CType(obj, HPStruct))
          Marshal.FreeHGlobal(ptr)

          Return retStruct
        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Maps each byte through Chr, which uses the system ANSI code page, so the string has one
      ''' character per byte. A Nothing array instead gives a blank record of spaces as wide as
      ''' sHPInt marshals.
      ''' </summary>
      Private Shared Function ByteArrayToString(byteArray() As Byte) As String
        Try
          Dim size As Integer = Marshal.SizeOf(sHPInt)
          If byteArray Is Nothing Then Return New String(Space(1), size)
          Dim sbRet As New StringBuilder()
          For Each b As Byte In byteArray
            sbRet.Append(Chr(b))
          Next
          Return sbRet.ToString
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Encodes with UnicodeEncoding, which writes two bytes per character, unlike the one-byte
      ''' ANSI text the other conversions here produce.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Dim enc As Text.UnicodeEncoding = Nothing
        Try
          enc = New Text.UnicodeEncoding()
          Return enc.GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
      End Function

    End Structure

    ''' <summary>
    ''' Gives the record width for a layout, the same width the internal FromString pads its input
    ''' to before unmarshalling.
    ''' </summary>
    Public Shared Function GetSize(DataFormatString As String) As Integer
      ' The name is trimmed and upper-cased first, so lowercase or padded "qdbi" also selects the
      ' QDBI size here. Any other value gives the HP size.
      If Trim(UCase(DataFormatString)) = "QDBI" Then
        Try
          Return Marshal.SizeOf(sQDBIInt)
        Catch ex As Exception
          MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
      Else
        Try
          Return Marshal.SizeOf(sHPInt)
        Catch ex As Exception
          MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
      End If
    End Function

    ''' <summary>
    ''' Builds the record text for the chosen layout. Each text field follows one pattern: a set
    ''' value is right-padded to the field width, Nothing becomes that many spaces, and VBStrToHPStr
    ''' encodes the result at that width. For example, LastName "SMITH" becomes "SMITH" plus 15
    ''' spaces before encoding.
    ''' </summary>
    Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
      Dim retStr As String
      Dim CleanDataFormatString As String

      CleanDataFormatString = Trim(UCase(DataFormatString))

      If CleanDataFormatString = "QDBI" Then
        Try
          With sQDBIInt
            If DiSsn IsNot Nothing Then
              ' In this layout DiSsn is three characters: the value is padded to three and passed
              ' to InflateString with the fill character "0".
              .DiSsn = CType(InflateString(DiSsn.PadRight(3), 3, "0", False), Char())
            Else
              .DiSsn = CType(InflateString(Space(3), 3, "0", False), Char())
            End If
            ' Ssn is encoded as nine digits with no decimals. Ssn0 and DiNo are not written in
            ' this branch.
            .Ssn = CType(VarToHPUnsignedNum(Ssn, 9, 0), Char())
            If LastName IsNot Nothing Then
              .LastName = CType(VBStrToHPStr(LastName.PadRight(20), 20), Char())
            Else
              .LastName = CType(VBStrToHPStr(Space(20), 20), Char())
            End If
            If FirstName IsNot Nothing Then
              .FirstName = CType(VBStrToHPStr(FirstName.PadRight(12), 12), Char())
            Else
              .FirstName = CType(VBStrToHPStr(Space(12), 12), Char())
            End If
            If MidInit IsNot Nothing Then
              .MidInit = CType(VBStrToHPStr(MidInit.PadRight(2), 2), Char())
            Else
              .MidInit = CType(VBStrToHPStr(Space(2), 2), Char())
            End If
            If Soundex IsNot Nothing Then
              .Soundex = CType(VBStrToHPStr(Soundex.PadRight(8), 8), Char())
            Else
              .Soundex = CType(VBStrToHPStr(Space(8), 8), Char())
            End If
            ' Dates in this layout go through VBDateToHPUnsignedNum, while the HP branch uses
            ' VBDateToCOMP, so each layout's reader in FromString must use the matching decoder.
            .DateLastUsed = CType(VBDateToHPUnsignedNum(DateLastUsed), Char())
            If NameType IsNot Nothing Then
              .NameType = CType(VBStrToHPStr(NameType.PadRight(1), 1), Char())
            Else
              .NameType = CType(VBStrToHPStr(Space(1), 1), Char())
            End If
            If Source IsNot Nothing Then
              .Source = CType(VBStrToHPStr(Source.PadRight(1), 1), Char())
            Else
              .Source = CType(VBStrToHPStr(Space(1), 1), Char())
            End If
            If Comment IsNot Nothing Then
              .Comment = CType(VBStrToHPStr(Comment.PadRight(60), 60), Char())
            Else
              .Comment = CType(VBStrToHPStr(Space(60), 60), Char())
            End If
            If AuditId IsNot Nothing Then
              ' AuditId is eight characters here, against four in the HP layout.
              .AuditId = CType(VBStrToHPStr(AuditId.PadRight(8), 8), Char())
            Else
              .AuditId = CType(VBStrToHPStr(Space(8), 8), Char())
            End If
            .AuditDate = CType(VBDateToHPUnsignedNum(AuditDate), Char())
            .AuditTime = CType(VarToHPUnsignedNum(AuditTime, 8, 0), Char())
          End With
          ' The filled buffer field is serialized by its own AsString and keeps these values after
          ' the call.
          retStr = sQDBIInt.AsString
        Catch ex As Exception
          MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
      Else
        Try
          With sHPInt
            If DiSsn IsNot Nothing Then
              .DiSsn = CType(VBStrToHPStr(DiSsn.PadRight(2), 2), Char())
            Else
              .DiSsn = CType(VBStrToHPStr(Space(2), 2), Char())
            End If
            ' Ssn0 and Ssn are one and nine digits wide, both with zero decimal places.
            .Ssn0 = CType(VarToHPUnsignedNum(Ssn0, 1, 0), Char())
            .Ssn = CType(VarToHPUnsignedNum(Ssn, 9, 0), Char())
            If DiNo IsNot Nothing Then
              .DiNo = CType(VBStrToHPStr(DiNo.PadRight(2), 2), Char())
            Else
              .DiNo = CType(VBStrToHPStr(Space(2), 2), Char())
            End If
            If LastName IsNot Nothing Then
              .LastName = CType(VBStrToHPStr(LastName.PadRight(20), 20), Char())
            Else
              .LastName = CType(VBStrToHPStr(Space(20), 20), Char())
            End If
            If FirstName IsNot Nothing Then
              .FirstName = CType(VBStrToHPStr(FirstName.PadRight(12), 12), Char())
            Else
              .FirstName = CType(VBStrToHPStr(Space(12), 12), Char())
            End If
            If MidInit IsNot Nothing Then
              .MidInit = CType(VBStrToHPStr(MidInit.PadRight(2), 2), Char())
            Else
              .MidInit = CType(VBStrToHPStr(Space(2), 2), Char())
            End If
            If Soundex IsNot Nothing Then
              .Soundex = CType(VBStrToHPStr(Soundex.PadRight(8), 8), Char())
            Else
              .Soundex = CType(VBStrToHPStr(Space(8), 8), Char())
            End If
            ' The HP layout stores both dates and AuditTime through the COMP converters, which are
            ' the counterparts of COMPToVBDate and COMPToVar used when reading.
            .DateLastUsed = CType(VBDateToCOMP(DateLastUsed), Char())
            If NameType IsNot Nothing Then
              .NameType = CType(VBStrToHPStr(NameType.PadRight(1), 1), Char())
            Else
              .NameType = CType(VBStrToHPStr(Space(1), 1), Char())
            End If
            If Source IsNot Nothing Then
              .Source = CType(VBStrToHPStr(Source.PadRight(1), 1), Char())
            Else
              .Source = CType(VBStrToHPStr(Space(1), 1), Char())
            End If
            If Comment IsNot Nothing Then
              .Comment = CType(VBStrToHPStr(Comment.PadRight(60), 60), Char())
            Else
              .Comment = CType(VBStrToHPStr(Space(60), 60), Char())
            End If
            If AuditId IsNot Nothing Then
              .AuditId = CType(VBStrToHPStr(AuditId.PadRight(4), 4), Char())
            Else
              .AuditId = CType(VBStrToHPStr(Space(4), 4), Char())
            End If
            .AuditDate = CType(VBDateToCOMP(AuditDate), Char())
            .AuditTime = CType(VarToCOMP(AuditTime, 8, 0), Char())
          End With
          retStr = sHPInt.AsString
        Catch ex As Exception
          MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
      End If
      Return retStr
    End Function

    ''' <summary>
    ''' Parses a record of the chosen layout into a new value and leaves this instance's public
    ''' fields alone; only its buffer field is overwritten. Text fields are decoded by HPStrToVBStr,
    ''' and numbers and dates by the converter that matches the one AsString used for that layout.
    ''' </summary>
    Public Function FromString(str As String, DataFormatString As String) As D_EMP_NAME_HIST
      Dim retVal As D_EMP_NAME_HIST

      Try
        ' Starting from a value built with Nothing means fields not read from the record, such as
        ' Ssn0 in the QDBI layout, keep the values the constructor gives.
        retVal = New D_EMP_NAME_HIST(Nothing)

        Dim CleanDataFormatString As String
        CleanDataFormatString = Trim(UCase(DataFormatString))

        If CleanDataFormatString = "QDBI" Then
          sQDBIInt = sQDBIInt.FromString(str)
          With sQDBIInt
            ' DeflateString turns the three-character QDBI field back into a two-character value,
            ' reversing the InflateString step in AsString.
            retVal.DiSsn = DeflateString(New String(.DiSsn), 2, "0", True)
            ' The numeric text is decoded with no decimals and converted to Integer. A result
            ' outside the Integer range makes CType throw, which ends in the Catch below.
            retVal.Ssn = CType(HPUnsignedNumToVar(New String(.Ssn), 0), Integer)
            retVal.DiNo = DeflateString(New String(.DiSsn), 2, "0", True)
            retVal.LastName = HPStrToVBStr(New String(.LastName))
            retVal.FirstName = HPStrToVBStr(New String(.FirstName))
            retVal.MidInit = HPStrToVBStr(New String(.MidInit))
            retVal.Soundex = HPStrToVBStr(New String(.Soundex))
            retVal.DateLastUsed = HPUnsignedNumToVBDate(New String(.DateLastUsed))
            retVal.NameType = HPStrToVBStr(New String(.NameType))
            retVal.Source = HPStrToVBStr(New String(.Source))
            retVal.Comment = HPStrToVBStr(New String(.Comment))
            retVal.AuditId = HPStrToVBStr(New String(.AuditId))
            retVal.AuditDate = HPUnsignedNumToVBDate(New String(.AuditDate))
            retVal.AuditTime = CType(HPUnsignedNumToVar(New String(.AuditTime), 0), Integer)
          End With
        Else
          ' The HP record is unmarshalled through the internal FromString, so input shorter than
          ' the record width is padded with spaces first.
          sHPInt = sHPInt.FromString(str)
          With sHPInt
            retVal.DiSsn = HPStrToVBStr(New String(.DiSsn))
            retVal.Ssn0 = CType(HPUnsignedNumToVar(New String(.Ssn0), 0), Integer)
            retVal.Ssn = CType(HPUnsignedNumToVar(New String(.Ssn), 0), Integer)
            retVal.DiNo = HPStrToVBStr(New String(.DiNo))
            retVal.LastName = HPStrToVBStr(New String(.LastName))
            retVal.FirstName = HPStrToVBStr(New String(.FirstName))
            retVal.MidInit = HPStrToVBStr(New String(.MidInit))
            retVal.Soundex = HPStrToVBStr(New String(.Soundex))
            retVal.DateLastUsed = COMPToVBDate(New String(.DateLastUsed))
            retVal.NameType = HPStrToVBStr(New String(.NameType))
            retVal.Source = HPStrToVBStr(New String(.Source))
            retVal.Comment = HPStrToVBStr(New String(.Comment))
            retVal.AuditId = HPStrToVBStr(New String(.AuditId))
            retVal.AuditDate = COMPToVBDate(New String(.AuditDate))
            ' AuditTime comes back as an Integer through COMPToVar with zero decimals.
            retVal.AuditTime = CType(COMPToVar(New String(.AuditTime), 0), Integer)
          End With
        End If
        Return retVal
      Catch ex As Exception
        MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
      End Try

    End Function

    ''' <summary>
    ''' This IMasterfileRetriever entry point serializes this value through the public AsString with
    ''' the same format name.
    ''' </summary>
    Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
      Return AsString(DataFormatString)
    End Function

    ''' <summary>
    ''' This IMasterfileRetriever entry point returns the new structure from FromString boxed as the
    ''' interface type, so this instance's public fields stay unchanged.
    ''' </summary>
    Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
      Return FromString(str, DataFormatString)
    End Function

  End Structure

End Class
