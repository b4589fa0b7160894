' Converts a CONTROL record between its field values and a fixed-width character record, in one of
' two layouts picked by the data format string: "QDBI", or the HPStruct layout for any other
' value. AsString fills a layout structure from the CONTROL members, padding strings with blanks
' and encoding dates and numbers through QSSHPNET, and then marshals that structure to one
' character per byte. FromString runs the same path in reverse and builds a new CONTROL from the
' decoded fields. The layout values are staged in sQDBIInt and sHPInt. sHPInt is read from a
' shared method, so one copy serves every CONTROL value. ObjectToString and StringToObject only
' forward to these two methods.
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
  Partial Public Structure CONTROL
    Implements TELTANORNetBase.IMasterfileRetriever


#Region "ObjectToString Functions"
    ''' <summary>
    ''' Encodes the current CONTROL value field by field into the chosen layout and returns that
    ''' layout's string form. Both branches encode the same sixteen fields in the same order, but
    ''' with different widths and encoders.
    ''' </summary>
    Public Function AsString(DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
      Try

        ' The format string is upper-cased and trimmed before matching, so " qdbi " selects the
        ' QDBI layout. Any other value, including an empty string, falls through to the HPStruct
        ' layout.
        Select Case Trim(UCase(DataFormatString))
          Case "QDBI"
            With sQDBIInt
              If RefType IsNot Nothing Then
                ' PadRight only lengthens a string. For example, "A" becomes "A " to fill the
                ' 2-character field, but a 3-character value reaches the converter at full length.
                ' A Nothing member is sent as all blanks of the field width.
                .RefType = QSSHPNET.VBStrToHPStr(RefType.PadRight(2), 2)
              Else
                .RefType = QSSHPNET.VBStrToHPStr(Space(2), 2)
              End If

              If RefYear IsNot Nothing Then
                ' Years in this layout go through the "XXXX" mask at width 4. FromString reads
                ' them back with the mask "XX".
                .RefYear = QSSHPNET.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX")
              Else
                .RefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
              End If

              If No IsNot Nothing Then
                .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
              Else
                .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
              End If

              If DiNo IsNot Nothing Then
                ' DiNo is widened to 3 characters here with the fill "0", while the HPStruct
                ' layout keeps it at 2. FromString deflates it back to 2 characters.
                .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False)
              Else
                .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
              End If

              If YrNo IsNot Nothing Then
                .YrNo = QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX")
              Else
                .YrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
              End If

              ' Dates are not null-checked like the strings, because the date members are handed
              ' straight to the date encoder.
              .DatePaid = QSSHPNET.VBDateToHPUnsignedNum(DatePaid)

              If Desc IsNot Nothing Then
                .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30)
              Else
                .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
              End If

              If Acctclass IsNot Nothing Then
                ' Acctclass takes 50 characters in this layout but 40 in HPStruct. A value longer
                ' than 40 written here therefore cannot round-trip through the other layout.
                .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50)
              Else
                .Acctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
              End If

              ' Both layouts encode Amount with 13 digits and 2 decimal places, so the numeric
              ' precision is the same whichever format is chosen.
              .Amount = QSSHPNET.VarToQDBISignedNum(Amount, 13, 2)

              If LiabFlag IsNot Nothing Then
                .LiabFlag = QSSHPNET.VBStrToHPStr(LiabFlag.PadRight(2), 2)
              Else
                .LiabFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
              End If

              If RecType IsNot Nothing Then
                .RecType = QSSHPNET.VBStrToHPStr(RecType.PadRight(2), 2)
              Else
                .RecType = QSSHPNET.VBStrToHPStr(Space(2), 2)
              End If

              If PostingCtl IsNot Nothing Then
                .PostingCtl = QSSHPNET.VBStrToHPStr(PostingCtl.PadRight(6), 6)
              Else
                .PostingCtl = QSSHPNET.VBStrToHPStr(Space(6), 6)
              End If

              .ActualDatePaid = QSSHPNET.VBDateToHPUnsignedNum(ActualDatePaid)

              .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)

              If AuditId IsNot Nothing Then
                ' AuditId is 8 characters here and only 4 in the HPStruct layout.
                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
              Else
                .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
              End If

              .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
              ' Returns the QDBI structure's own string form, so the output length is set by that
              ' structure's layout.
              Return sQDBIInt.AsString

            End With
          Case Else
            ' The widths used in this branch must match the SizeConst of each HPStruct field.
            ' Together they add up to the 122-character record.
            With sHPInt
              If RefType IsNot Nothing Then
                .RefType = QSSHPNET.VBStrToHPStr(RefType.PadRight(2), 2)
              Else
                .RefType = QSSHPNET.VBStrToHPStr(Space(2), 2)
              End If

              If RefYear IsNot Nothing Then
                .RefYear = QSSHPNET.VBStrToHPStr(RefYear.PadRight(2), 2)
              Else
                .RefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
              End If

              If No IsNot Nothing Then
                .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
              Else
                .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
              End If

              If DiNo IsNot Nothing Then
                .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
              Else
                .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
              End If

              If YrNo IsNot Nothing Then
                .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2)
              Else
                .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
              End If

              ' The date encoder's result fills the 4-character DatePaid field of HPStruct.
              ' ActualDatePaid and AuditDate use the same encoding.
              .DatePaid = QSSHPNET.VBDateToCOMP(DatePaid)

              If Desc IsNot Nothing Then
                .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30)
              Else
                .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
              End If

              If Acctclass IsNot Nothing Then
                .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40), 40)
              Else
                .Acctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
              End If

              ' The encoded amount fills the 8-character Amount field, read back in FromString
              ' with the same 13 and 2.
              .Amount = QSSHPNET.VarToCOMP3(Amount, 13, 2)

              If LiabFlag IsNot Nothing Then
                .LiabFlag = QSSHPNET.VBStrToHPStr(LiabFlag.PadRight(2), 2)
              Else
                .LiabFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
              End If

              If RecType IsNot Nothing Then
                .RecType = QSSHPNET.VBStrToHPStr(RecType.PadRight(2), 2)
              Else
                .RecType = QSSHPNET.VBStrToHPStr(Space(2), 2)
              End If

              If PostingCtl IsNot Nothing Then
                .PostingCtl = QSSHPNET.VBStrToHPStr(PostingCtl.PadRight(6), 6)
              Else
                .PostingCtl = QSSHPNET.VBStrToHPStr(Space(6), 6)
              End If

              .ActualDatePaid = QSSHPNET.VBDateToCOMP(ActualDatePaid)

              .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)

              If AuditId IsNot Nothing Then
                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
              Else
                .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
              End If

              ' AuditTime is encoded with 8 digits and no decimals into a 4-character field.
              .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
              Return sHPInt.AsString

            End With

        End Select

      Catch ex As Exception
        ' The user is shown the message before the rethrow. The new ApplicationException carries
        ' the original message and stack trace only as text, not as an inner exception.
        MsgBox("Error in public AsString.  Class>GLDSYS and structure>CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
      End Try

    End Function
#End Region

#Region "StringToObject Functions"
    ''' <summary>
    ''' Decodes str in the chosen layout into a new CONTROL and leaves this value's own members
    ''' untouched. It does overwrite the staging structure for that layout, which for sHPInt is
    ''' shared by all CONTROL values.
    ''' </summary>
    Public Function FromString(str As String, DataFormatString As String) As CONTROL

      Try
        ' A fresh value receives the decoded fields, so nothing carries over from this instance.
        Dim parseObj As New CONTROL(Nothing)

        Select Case Trim(UCase(DataFormatString))
          Case "QDBI"
            ' Marshals str into the QDBI structure first. Each member below is then decoded from
            ' the structure's raw field.
            sQDBIInt = sQDBIInt.FromString(str)

            parseObj.RefType = QSSHPNET.HPStrToVBStr(sQDBIInt.RefType)
            parseObj.RefYear = QSSHPNET.QDBIYearToVBStr(sQDBIInt.RefYear, "XX")
            parseObj.No = QSSHPNET.HPStrToVBStr(sQDBIInt.No)
            ' Reverses the widening done in AsString, taking the 3-character stored DiNo back to 2
            ' characters with the fill "0".
            parseObj.DiNo = QSSHPNET.DeflateString(sQDBIInt.DiNo, 2, "0", True)
            parseObj.YrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
            parseObj.DatePaid = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DatePaid)
            parseObj.Desc = QSSHPNET.HPStrToVBStr(sQDBIInt.Desc)
            parseObj.Acctclass = QSSHPNET.HPStrToVBStr(sQDBIInt.Acctclass)
            ' The decoder returns a loosely typed value, which CDbl turns into the Double held in
            ' Amount, using 2 decimal places.
            parseObj.Amount = CDbl(QSSHPNET.QDBISignedNumToVar(sQDBIInt.Amount, 2))
            parseObj.LiabFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.LiabFlag)
            parseObj.RecType = QSSHPNET.HPStrToVBStr(sQDBIInt.RecType)
            parseObj.PostingCtl = QSSHPNET.HPStrToVBStr(sQDBIInt.PostingCtl)
            parseObj.ActualDatePaid = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.ActualDatePaid)
            parseObj.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
            parseObj.AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
            ' With 0 decimals and at most 8 digits, the largest value is 99,999,999, which fits in
            ' an Integer.
            parseObj.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0))
          Case Else
            ' The HPStruct string is cut into fields by marshalling, so every field starts at a
            ' fixed offset in the 122-character record.
            sHPInt = sHPInt.FromString(str)

            parseObj.RefType = QSSHPNET.HPStrToVBStr(sHPInt.RefType)
            parseObj.RefYear = QSSHPNET.HPStrToVBStr(sHPInt.RefYear)
            parseObj.No = QSSHPNET.HPStrToVBStr(sHPInt.No)
            parseObj.DiNo = QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
            parseObj.YrNo = QSSHPNET.HPStrToVBStr(sHPInt.YrNo)
            parseObj.DatePaid = QSSHPNET.COMPToVBDate(sHPInt.DatePaid)
            parseObj.Desc = QSSHPNET.HPStrToVBStr(sHPInt.Desc)
            parseObj.Acctclass = QSSHPNET.HPStrToVBStr(sHPInt.Acctclass)
            parseObj.Amount = CDbl(QSSHPNET.COMP3ToVar(sHPInt.Amount, 13, 2))
            parseObj.LiabFlag = QSSHPNET.HPStrToVBStr(sHPInt.LiabFlag)
            parseObj.RecType = QSSHPNET.HPStrToVBStr(sHPInt.RecType)
            parseObj.PostingCtl = QSSHPNET.HPStrToVBStr(sHPInt.PostingCtl)
            parseObj.ActualDatePaid = QSSHPNET.COMPToVBDate(sHPInt.ActualDatePaid)
            parseObj.AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
            parseObj.AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
            parseObj.AuditTime = CInt(QSSHPNET.COMPToVar(sHPInt.AuditTime, 0))
        End Select

        Return parseObj

      Catch ex As Exception
        MsgBox("Error in Public FromString.  Class>GLDSYS and structure>CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
      End Try

    End Function
#End Region

    ''' <summary>
    ''' The obj argument is not consulted; the current value is formatted in the given layout.
    ''' </summary>
    Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
      Return AsString(DataFormatString)
    End Function

    ''' <summary>
    ''' Returns a new CONTROL boxed as the interface. The instance this is called on only lends its
    ''' staging structures.
    ''' </summary>
    Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
      Return FromString(str, DataFormatString)
    End Function

    ' These are the classes that are not marshallable as the ultimate internal structure because there are objects.  boo!
    ' One way around this is to make a similar struct and copy the details about.
    ' This allows the bytearraytostring to work
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)>
    Private Structure HPStruct
      ''' <summary>
      ''' Each Char array marshals inline as exactly SizeConst one-byte characters, in declaration
      ''' order. Field order and sizes therefore define the record offsets, for example RefType at
      ''' 0–1 and RefYear at 2–3.
      ''' </summary>
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend RefType As Char()
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend RefYear As Char()
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend No As Char()
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend DiNo As Char()
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend YrNo As Char()
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend DatePaid As Char()
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
      Friend Desc As Char()
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)>
      Friend Acctclass As Char()
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend Amount As Char()
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend LiabFlag As Char()
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend RecType As Char()
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend PostingCtl As Char()
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend ActualDatePaid As Char()
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend AuditDate As Char()
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend AuditId As Char()
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend AuditTime As Char()

      ''' <summary>
      ''' Marshals this structure to unmanaged memory, copies the bytes back into a managed array
      ''' and turns each byte into one character.
      ''' </summary>
      Friend Function AsString() As String
        Try
          ' SizeOf reports the 122-byte marshalled size, not the size of the managed Char array
          ' references.
          Dim length As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)

          Dim byteArr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
          Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(length)

          Try
            ' The unmanaged block is freed in the Finally, so it is released even when marshalling
            ' or copying throws.
            Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
            Runtime.InteropServices.Marshal.Copy(ptr, byteArr, 0, length)
          Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
          End Try

          ' Gives one character per byte, so the string is 122 characters long and lines up with
          ' the field offsets.
          Return ByteArrayToString(byteArr)
        Catch ex As Exception
          MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try

      End Function

      ''' <summary>
      ''' Parses str into a new HPStruct by copying it into unmanaged memory as ANSI text and
      ''' marshalling that memory back. Characters past the first 122 are not read.
      ''' </summary>
      Friend Function FromString(str As String) As HPStruct
        Try
          Dim p1 As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)

          Dim iPtr As IntPtr
          ' StringToHGlobalAnsi writes one byte per character, which matches the one-byte-per-Char
          ' layout. PtrToStructure then reads SizeOf bytes, so str is padded with blanks to at least
          ' that length (122 characters for this layout).
          iPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str.PadRight(p1))
          ' PtrToStructure builds each Char array from the bytes at that field's offset, which
          ' gives the new structure its own arrays.
          Dim tObj As HPStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(iPtr, Me.GetType), HPStruct)
          Runtime.InteropServices.Marshal.FreeHGlobal(iPtr)

          Return tObj
        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Builds the string one character per byte with Chr, which maps through the current ANSI
      ''' code page. This pairs with the ANSI copy made in FromString.
      ''' </summary>
      Private Shared Function ByteArrayToString(byteArray As Byte()) As String
        Try
          ' The size is taken from the shared sHPInt, so the blank result for a Nothing array
          ' still has the full record length.
          Dim p1 As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)

          If byteArray Is Nothing Then
            ' A Nothing array yields 122 blanks. The String argument converts to its first
            ' character, a space.
            Return New String(Space(1), p1)
          End If

          Dim sb As New System.Text.StringBuilder()
          For Each b As Byte In byteArray

            ' Byte values 0 to 127 map to the same character code. Higher values depend on the
            ' code page.
            sb.Append(Chr(b))
          Next

          Return sb.ToString
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' UnicodeEncoding writes two bytes per character, unlike the one-byte-per-character form
      ''' used by the other conversions in this structure.
      ''' </summary>
      Private Shared Function StringToByteArray(str As String) As Byte()
        Try
          Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
          Return enc.GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>CONTROL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
      End Function
    End Structure

  End Structure

End Class
