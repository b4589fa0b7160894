' Converts BEN_DISTRIBUTION values to and from fixed-width text records in one of two layouts,
' chosen by a format string: "QDBI" selects the QDBIStruct layout and any other value the
' 132-character HPStruct layout. Serializing copies each field into the matching layout structure
' through a width-specific conversion helper, then marshals that structure to a string. Parsing
' does the reverse: it marshals text into the layout and turns each char array back into a field
' of a new BEN_DISTRIBUTION. The sHPInt and sQDBIInt buffers keep the last layout built or parsed
' and are overwritten by each call that uses them. Failures inside the conversion routines show a
' message box and are rethrown as an ApplicationException.
Option Strict Off
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetSecurity
Imports LorroZo.TELTANORNetShared
Imports System.Data
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class GLDSYS

   Partial Public Structure BEN_DISTRIBUTION
      Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

      ''' <summary>
      ''' Fixed-width layout whose fourteen char arrays marshal in declaration order as one-byte
      ''' characters, 132 in all. Field order and SizeConst values fix each field's position, so
      ''' moving or resizing a field shifts every later field and changes the length that AsString
      ''' produces and FromString expects.
      ''' </summary>
      Private Structure HPStruct

         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend WrNo() As Char

         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend DiNo() As Char

         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend DatePaid() As Char

         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend Amount() As Char

         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
         Friend DrAcctclass() As Char

         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
         Friend CrAcctclass() As Char

         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend BenClass() As Char

         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend VdNo() As Char

         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend FyNo() As Char

         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
         Friend PostingCtl() As Char

         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend ActualDatePaid() As Char

         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend AuditDate() As Char

         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend AuditId() As Char

         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend AuditTime() As Char

         ''' <summary>
         ''' Copies this structure into unmanaged memory and then back into a byte array, so the
         ''' result has the fields in declaration order. The unmanaged block is freed in the Finally
         ''' even when the copy fails.
         ''' </summary>
         Friend Function AsString() As String
            Try
               Dim size As Integer, arr() As Byte, ptr As System.IntPtr
               size = Marshal.SizeOf(Me)
               Array.Resize(arr, size)
               ptr = Marshal.AllocHGlobal(size)
               Try
                  Marshal.StructureToPtr(Me, ptr, True)
                  Marshal.Copy(ptr, arr, 0, size)
               Finally
                  Marshal.FreeHGlobal(ptr)
               End Try
               ' ByteArrayToString maps each byte through Chr, so the string has one character per
               ' marshalled byte, e.g. 132 for HPStruct.
               AsString = ByteArrayToString(arr)
            Catch ex As System.Exception
               ' The error is shown modally before it is rethrown; the new ApplicationException
               ' carries the original message and stack trace only as text, not as an inner
               ' exception.
               MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Returns a parsed copy and does not change this instance; the public FromString assigns
         ''' the result back to sHPInt.
         ''' </summary>
         Friend Function FromString(ByVal str As String) As GLDSYS.BEN_DISTRIBUTION.HPStruct
            Try

               Dim size As Integer = Marshal.SizeOf(Me)
               ' The string is copied as ANSI bytes, and PtrToStructure reads Marshal.SizeOf
               ' bytes from that copy. A shorter input is first padded with spaces to the
               ' full record width of 132 characters.
               Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
               ' PadRight never truncates, but PtrToStructure reads only the first size bytes, so
               ' characters past 132 are ignored. For Nothing input StringToHGlobalAnsi gives a
               ' zero pointer.
               Dim s As Object = Marshal.PtrToStructure(ptr, Me.GetType())
               ' If PtrToStructure yields Nothing, a default HPStruct whose arrays are Nothing is
               ' returned instead of failing on the cast.
               Dim result As GLDSYS.BEN_DISTRIBUTION.HPStruct = If(s Is Nothing, New GLDSYS.BEN_DISTRIBUTION.HPStruct(), CType(s, GLDSYS.BEN_DISTRIBUTION.HPStruct))
               Marshal.FreeHGlobal(ptr)

               Return result

            Catch ex As System.Exception
               MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Builds one character per byte. A Nothing array yields a blank string as wide as
         ''' HPStruct (132 spaces), whatever layout the bytes were meant for.
         ''' </summary>
         Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
            Try
               Dim size As Integer = Marshal.SizeOf(GLDSYS.BEN_DISTRIBUTION.sHPInt)

               If byteArray Is Nothing Then
                  ' Option Strict Off lets the one-space string convert to the Char that this
                  ' String constructor takes.
                  Return New String(Space(1), size)
               Else
                  Dim sb As StringBuilder = New StringBuilder()
                  For Each b As Byte In byteArray
                     sb.Append(Chr(b))
                  Next
                  Return sb.ToString()
               End If

            Catch ex As System.Exception
               MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Encodes as UTF-16 with two bytes per character, unlike the one-byte marshalling in
         ''' AsString and FromString, so a 132-character string gives 264 bytes.
         ''' </summary>
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
               Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
               Return enc.GetBytes(str)
            Catch ex As System.Exception
               MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

      End Structure

      Private Partial Structure QDBIStruct

         ''' <summary>
         ''' Widths differ from HPStruct: DiNo 3, each date 8, Amount 16, both account classes 50,
         ''' FyNo 4, AuditId and AuditTime 8, for 183 characters in all.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> _
         Friend WrNo() As Char

         <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=3)> _
         Friend DiNo() As Char

         <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> _
         Friend DatePaid() As Char

         <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=16)> _
         Friend Amount() As Char

         <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=50)> _
         Friend DrAcctclass() As Char

         <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=50)> _
         Friend CrAcctclass() As Char

         <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=2)> _
         Friend BenClass() As Char

         <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=4)> _
         Friend VdNo() As Char

         <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=4)> _
         Friend FyNo() As Char

         <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=6)> _
         Friend PostingCtl() As Char

         <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> _
         Friend ActualDatePaid() As Char

         <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> _
         Friend AuditDate() As Char

         <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> _
         Friend AuditId() As Char

         <MarshalAs(UnmanagedType.ByValArray, Sizeconst:=8)> _
         Friend AuditTime() As Char

      End Structure

      ''' <summary>
      ''' Fills the layout chosen by DataFormatString from this structure's fields and returns its
      ''' text form. A string field that is Nothing becomes spaces of the field width, and shorter
      ''' values are right-padded with spaces before the helper gets the target width.
      ''' </summary>
      Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
         ' Trimming and uppercasing make " qdbi " select the QDBI layout; every other value, an
         ' empty one included, falls through to the HP layout.
         Dim sDataFormatString As String = Trim(UCase(DataFormatString))

         If sDataFormatString = "QDBI" Then
            Try
               With sQDBIInt
                  If Not WrNo Is Nothing Then
                     .WrNo = VBStrToHPStr(WrNo.PadRight(8, " "c), 8)
                  Else
                     .WrNo = VBStrToHPStr(Space(8), 8)
                  End If
                  If Not DiNo Is Nothing Then
                     ' DiNo is 3 wide here but 2 in HP; InflateString gives the 3-character form
                     ' that the public FromString turns back into 2 characters with DeflateString.
                     .DiNo = InflateString(DiNo.PadRight(3, " "c), 3, "0", False)
                  Else
                     .DiNo = InflateString(Space(3), 3, "0", False)
                  End If
                  ' Date fields and AuditTime get no null check and go straight to the numeric
                  ' converters, each filling an 8-character field in this layout.
                  .DatePaid = VBDateToHPUnsignedNum(DatePaid)
                  ' Amount passes the same 13, 2 in both layouts but fills 16 characters here and
                  ' 8 in the HP layout.
                  .Amount = VarToQDBISignedNum(Amount, 13, 2)
                  If Not DrAcctclass Is Nothing Then
                     .DrAcctclass = VBStrToHPStr(DrAcctclass.PadRight(50, " "c), 50)
                  Else
                     .DrAcctclass = VBStrToHPStr(Space(50), 50)
                  End If
                  If Not CrAcctclass Is Nothing Then
                     .CrAcctclass = VBStrToHPStr(CrAcctclass.PadRight(50, " "c), 50)
                  Else
                     .CrAcctclass = VBStrToHPStr(Space(50), 50)
                  End If
                  If Not BenClass Is Nothing Then
                     .BenClass = VBStrToHPStr(BenClass.PadRight(2, " "c), 2)
                  Else
                     .BenClass = VBStrToHPStr(Space(2), 2)
                  End If
                  If Not VdNo Is Nothing Then
                     .VdNo = VBStrToHPStr(VdNo.PadRight(4, " "c), 4)
                  Else
                     .VdNo = VBStrToHPStr(Space(4), 4)
                  End If
                  If Not FyNo Is Nothing Then
                     ' FyNo widens to 4 characters here and goes through VBStrToQDBIYear with the
                     ' "XXXX" argument; the HP branch keeps it as a plain 2-character string.
                     .FyNo = VBStrToQDBIYear(FyNo.PadRight(4, " "c), "XXXX")
                  Else
                     .FyNo = VBStrToQDBIYear(Space(4), "XXXX")
                  End If
                  If Not PostingCtl Is Nothing Then
                     .PostingCtl = VBStrToHPStr(PostingCtl.PadRight(6, " "c), 6)
                  Else
                     .PostingCtl = VBStrToHPStr(Space(6), 6)
                  End If
                  .ActualDatePaid = VBDateToHPUnsignedNum(ActualDatePaid)
                  .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                  ' AuditId is padded to 8 here and to 4 in the HP branch, matching the two
                  ' layouts' widths.
                  If Not AuditId Is Nothing Then
                     .AuditId = VBStrToHPStr(AuditId.PadRight(8, " "c), 8)
                  Else
                     .AuditId = VBStrToHPStr(Space(8), 8)
                  End If
                  .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                  ' sQDBIInt keeps these values after returning; a later call using the QDBI
                  ' layout overwrites them.
                  Return sQDBIInt.AsString
               End With
            Catch ex As System.Exception
               MsgBox("Error in public AsString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         Else
            Try
               ' Same fields in the same order, but through the HP converters (VBDateToCOMP,
               ' VarToCOMP3, VarToCOMP) into the narrower HPStruct widths.
               With sHPInt
                  If Not WrNo Is Nothing Then
                     .WrNo = VBStrToHPStr(WrNo.PadRight(8, " "c), 8)
                  Else
                     .WrNo = VBStrToHPStr(Space(8), 8)
                  End If
                  If Not DiNo Is Nothing Then
                     .DiNo = VBStrToHPStr(DiNo.PadRight(2, " "c), 2)
                  Else
                     .DiNo = VBStrToHPStr(Space(2), 2)
                  End If
                  ' Each date fills a 4-character field here, half its QDBI width.
                  .DatePaid = VBDateToCOMP(DatePaid)
                  .Amount = VarToCOMP3(Amount, 13, 2)
                  If Not DrAcctclass Is Nothing Then
                     .DrAcctclass = VBStrToHPStr(DrAcctclass.PadRight(40, " "c), 40)
                  Else
                     .DrAcctclass = VBStrToHPStr(Space(40), 40)
                  End If
                  If Not CrAcctclass Is Nothing Then
                     .CrAcctclass = VBStrToHPStr(CrAcctclass.PadRight(40, " "c), 40)
                  Else
                     .CrAcctclass = VBStrToHPStr(Space(40), 40)
                  End If
                  If Not BenClass Is Nothing Then
                     .BenClass = VBStrToHPStr(BenClass.PadRight(2, " "c), 2)
                  Else
                     .BenClass = VBStrToHPStr(Space(2), 2)
                  End If
                  If Not VdNo Is Nothing Then
                     .VdNo = VBStrToHPStr(VdNo.PadRight(4, " "c), 4)
                  Else
                     .VdNo = VBStrToHPStr(Space(4), 4)
                  End If
                  If Not FyNo Is Nothing Then
                     .FyNo = VBStrToHPStr(FyNo.PadRight(2, " "c), 2)
                  Else
                     .FyNo = VBStrToHPStr(Space(2), 2)
                  End If
                  If Not PostingCtl Is Nothing Then
                     .PostingCtl = VBStrToHPStr(PostingCtl.PadRight(6, " "c), 6)
                  Else
                     .PostingCtl = VBStrToHPStr(Space(6), 6)
                  End If
                  .ActualDatePaid = VBDateToCOMP(ActualDatePaid)
                  .AuditDate = VBDateToCOMP(AuditDate)
                  If Not AuditId Is Nothing Then
                     .AuditId = VBStrToHPStr(AuditId.PadRight(4, " "c), 4)
                  Else
                     .AuditId = VBStrToHPStr(Space(4), 4)
                  End If
                  ' VarToCOMP gets 8, 0, and its result lands in the 4-character AuditTime field.
                  .AuditTime = VarToCOMP(AuditTime, 8, 0)
                  ' Marshals sHPInt through HPStruct.AsString, giving a 132-character string.
                  Return sHPInt.AsString
               End With
            Catch ex As System.Exception
               MsgBox("Error in public AsString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End If

      End Function

      ''' <summary>
      ''' Parses str in the chosen layout into a new BEN_DISTRIBUTION. This instance's own fields
      ''' stay as they were; only the sQDBIInt or sHPInt buffer is replaced. StringToObject reaches
      ''' this method through the interface.
      ''' </summary>
      Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As GLDSYS.BEN_DISTRIBUTION
         Try

            ' Starts from the one-argument constructor with Nothing; the fourteen fields are then
            ' set from the parsed layout.
            Dim item As New BEN_DISTRIBUTION(Nothing)
            Dim sDataFormatString As String = Trim(UCase(DataFormatString))

            If sDataFormatString = "QDBI" Then
               ' The parsed layout is stored back, so the buffer holds this record afterwards.
               sQDBIInt = sQDBIInt.FromString(str)
               item.WrNo = HPStrToVBStr(New String(sQDBIInt.WrNo))
               ' DeflateString brings the 3-character QDBI DiNo back to 2 characters, reversing
               ' InflateString in AsString.
               item.DiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
               item.DatePaid = HPUnsignedNumToVBDate(New String(sQDBIInt.DatePaid))
               ' Only the scale 2 is passed here, while the HP branch passes 13, 2 and casts the
               ' result to Double.
               item.Amount = QDBISignedNumToVar(New String(sQDBIInt.Amount), 2)
               item.DrAcctclass = HPStrToVBStr(New String(sQDBIInt.DrAcctclass))
               item.CrAcctclass = HPStrToVBStr(New String(sQDBIInt.CrAcctclass))
               item.BenClass = HPStrToVBStr(New String(sQDBIInt.BenClass))
               item.VdNo = HPStrToVBStr(New String(sQDBIInt.VdNo))
               ' QDBIYearToVBStr decodes the 4-character year written by VBStrToQDBIYear.
               item.FyNo = QDBIYearToVBStr(New String(sQDBIInt.FyNo))
               item.PostingCtl = HPStrToVBStr(New String(sQDBIInt.PostingCtl))
               item.ActualDatePaid = HPUnsignedNumToVBDate(New String(sQDBIInt.ActualDatePaid))
               item.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
               item.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
               item.AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime))
            Else
               ' Each char array is rebuilt as a string and run through the HP decoder for its
               ' field type, in the same field order as the QDBI branch.
               sHPInt = sHPInt.FromString(str)
               item.WrNo = HPStrToVBStr(New String(sHPInt.WrNo))
               item.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
               item.DatePaid = COMPToVBDate(New String(sHPInt.DatePaid))
               item.Amount = CType(COMP3ToVar(New String(sHPInt.Amount), 13, 2), Double)
               item.DrAcctclass = HPStrToVBStr(New String(sHPInt.DrAcctclass))
               item.CrAcctclass = HPStrToVBStr(New String(sHPInt.CrAcctclass))
               item.BenClass = HPStrToVBStr(New String(sHPInt.BenClass))
               item.VdNo = HPStrToVBStr(New String(sHPInt.VdNo))
               item.FyNo = HPStrToVBStr(New String(sHPInt.FyNo))
               item.PostingCtl = HPStrToVBStr(New String(sHPInt.PostingCtl))
               item.ActualDatePaid = COMPToVBDate(New String(sHPInt.ActualDatePaid))
               item.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
               item.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
               item.AuditTime = COMPToVar(New String(sHPInt.AuditTime))
            End If
            Return item
         Catch ex As System.Exception
            MsgBox("Error in Public FromString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
         End Try
      End Function

      ''' <summary>
      ''' The obj argument is not read; the text always comes from this instance through AsString.
      ''' </summary>
      Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
         Return AsString(DataFormatString)
      End Function

      ''' <summary>
      ''' Boxes the structure returned by FromString as the interface; the result is a new value,
      ''' not this instance.
      ''' </summary>
      Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
         Return CType(FromString(str, DataFormatString), LorroZo.TELTANORNetBase.IMasterfileRetriever)
      End Function

   End Structure

End Class
