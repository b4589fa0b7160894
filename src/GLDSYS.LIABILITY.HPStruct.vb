' Converts LIABILITY records between fixed-width text and the LIABILITY structure, for two record
' layouts: the HP layout described by HPStruct and the QDBI layout described by QDBIStruct. The
' public FromString picks the layout from DataFormatString. It marshals the raw string into the
' matching private structure through unmanaged memory, then turns each fixed-width column into a
' LIABILITY field with converters such as HPStrToVBStr, COMPToVar and COMP3ToVar.
' HPStruct.AsString runs the marshalling the other way, copying the structure's bytes out and
' making one character per byte. Each parse is stored in sHPInt or sQDBIInt before conversion, so
' those fields are overwritten on every call. The IMasterfileRetriever methods at the end only
' forward to FromString and AsString.
Imports System.Runtime.InteropServices
Imports System.Text

Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class GLDSYS

  ''' <summary>
  ''' Serialization structure for the LIABILITY file
  ''' </summary>
  Partial Public Structure LIABILITY
    Implements TELTANORNetBase.IMasterfileRetriever

    ''' <summary>
    ''' Fixed-width HP record: each field is a char array marshalled inline in declaration order,
    ''' with SizeConst as its width. Record offsets are therefore running totals of those widths,
    ''' for example RefDist at 0, RefYear at 2, No at 4 and DiNo at 10. Changing a width or
    ''' reordering fields shifts every later field and changes Marshal.SizeOf, which both FromString
    ''' and AsString depend on.
    ''' </summary>
    Private Structure HPStruct
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDist() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYear() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateEnt() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DatePaid() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WrNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InvDate() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend InvNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VeNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Batch() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Hold() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UTrate() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UAmount() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb4() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb2() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Lb1099() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiscountPct() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ViDi() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ViVe() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend ViInv() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeAddrNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PaymentDueDate() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend XDdStatus() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend XDdAuditId() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend XDdAuditDate() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend XDdAuditTime() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DescRfu() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
      ''' <summary>
      ''' Copies the structure into an unmanaged buffer of Marshal.SizeOf bytes and from there into
      ''' a managed byte array. It then maps each byte to one character, so the result is exactly as
      ''' long as the marshalled record.
      ''' </summary>
      Friend Function AsString() As String
        Try
          Dim Size As Integer = Marshal.SizeOf(Me)
          Dim Arr(Marshal.SizeOf(Me) - 1) As Byte

          Dim Ptr As IntPtr = Marshal.AllocHGlobal(Size)
          Try
            Marshal.StructureToPtr(Me, Ptr, True)
            Marshal.Copy(Ptr, Arr, 0, Size)
          Finally
            ' The unmanaged buffer is released here even when StructureToPtr or Copy throws.
            Marshal.FreeHGlobal(Ptr)
          End Try
          Return ByteArrayToString(Arr)
        Catch ex As Exception
          MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
      ''' <summary>
      ''' Builds and returns a new HPStruct from str and leaves Me unchanged, since Me is used only
      ''' for its size and type. Callers must assign the result, as the public FromString does with
      ''' sHPInt.
      ''' </summary>
      Friend Function FromString(str As String) As HPStruct
        Try
          Dim Size As Integer = Marshal.SizeOf(Me)

          ' StringToHGlobalAnsi converts str to the system ANSI code page, one byte per character.
          ' A string longer than the record is passed whole, but only the first Marshal.SizeOf
          ' bytes are read into the structure.
          Dim Ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
          ' PtrToStructure reads Marshal.SizeOf bytes from the ANSI copy of str, so a shorter str
          ' is first padded with spaces to the full 236-character record.
          Dim S As HPStruct = CType(Marshal.PtrToStructure(Ptr, Me.GetType), HPStruct)
          ' The ANSI copy is freed only after PtrToStructure has copied its bytes into S, so S
          ' does not point into the released memory.
          Marshal.FreeHGlobal(Ptr)
          Return S
        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
      ''' <summary>
      ''' Turns each byte into the character Chr gives for that code, one character per byte, so a
      ''' 236-byte array yields a 236-character string. A Nothing array instead yields a blank
      ''' record of spaces whose length is the marshalled size of sHPInt. Because the method is
      ''' Shared, sHPInt is read as a shared field, not through an instance.
      ''' </summary>
      Private Shared Function ByteArrayToString(byteArray() As Byte) As String
        Try
          Dim Size As Integer = Marshal.SizeOf(sHPInt)
          If byteArray Is Nothing Then
            Return New String(Space(1), Size)
          End If
          Dim result As String = ""
          Dim bytVal2 As Byte
          For Each bytVal2 In byteArray
            result &= Chr(bytVal2).ToString
          Next
          Return result
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
      ''' <summary>
      ''' Encodes str as UTF-16 little-endian, two bytes per character, so a 236-character string
      ''' gives 472 bytes. It is therefore not the inverse of ByteArrayToString, which maps one byte
      ''' to one character.
      ''' </summary>
      Private Shared Function StringToByteArray(str As String) As Byte()
        Try
          Dim enc As New UnicodeEncoding
          Return enc.GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
    End Structure
    Partial Private Structure QDBIStruct
      ''' <summary>
      ''' Fixed-width QDBI layout, marshalled the same way as HPStruct but with different widths
      ''' (RefDist 3, RefYear 4, dates 8, Acctclass 50, Amount 16) totalling 257 characters. It has
      ''' no DiNo, YrNo, Vi* or XDd* columns, so the public FromString fills some of those from
      ''' other columns and leaves the rest unset.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateEnt() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DatePaid() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WrNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend InvDate() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend InvNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VeNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeAddrNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Batch() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Hold() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend UTrate() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend UAmount() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb4() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb2() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Lb1099() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend DiscountPct() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PaymentDueDate() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend DescRfu() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
    End Structure

    ''' <summary>Converts string from the db (can be isam qdbi or hpdb format.) into a LIABILITY structure</summary>
    '''<param name="str">From the db as fixed-length data, either in QDBI format or in HP format.</param>
    '''<param name="DataFormatString">To identify which DB format this is for ("QDBI", anything else is HP format)</param>
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As LIABILITY
      ' Returns a new LIABILITY and does not change the value it is called on. DataFormatString is
      ' trimmed and uppercased before the comparison, so " qdbi " selects the QDBI branch. Any
      ' other value falls through to the HP branch.
      Try
        Dim ReturnObject As New LIABILITY
        Select Case Trim(UCase(DataFormatString))
          Case "QDBI"
            ' sQDBIInt.FromString returns a new QDBIStruct, and storing it in sQDBIInt replaces
            ' the previously parsed QDBI record.
            sQDBIInt = sQDBIInt.FromString(str)
            ' RefDist comes from a 3-character QDBI column but is passed to DeflateString with 2
            ' and "0". The HP branch reads the same field from a 2-character column with
            ' HPStrToVBStr.
            ReturnObject.RefDist = DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
            ReturnObject.RefYear = QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")   'needs 4 digit year in string
            ReturnObject.No = HPStrToVBStr(New String(sQDBIInt.No))
            ' DiNo, and ViDi further down, are built from the same RefDist characters, and YrNo
            ' from RefYear. All three therefore always match RefDist or RefYear in this branch.
            ReturnObject.DiNo = DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
            ReturnObject.YrNo = QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")   'needs 4 digit year in string
            ReturnObject.DateEnt = HPUnsignedNumToVBDate(New String(sQDBIInt.DateEnt))
            ReturnObject.DatePaid = HPUnsignedNumToVBDate(New String(sQDBIInt.DatePaid))
            ReturnObject.WrNo = HPStrToVBStr(New String(sQDBIInt.WrNo))
            ReturnObject.InvDate = HPUnsignedNumToVBDate(New String(sQDBIInt.InvDate))
            ReturnObject.InvNo = HPStrToVBStr(New String(sQDBIInt.InvNo))
            ' VeNo is parsed as an unsigned number and then turned back into a string, while ViVe
            ' below reads the same six characters as plain text.
            ReturnObject.VeNo = CStr(HPUnsignedNumToVar(New String(sQDBIInt.VeNo), 0))
            ReturnObject.Acctclass = HPStrToVBStr(New String(sQDBIInt.Acctclass))
            ' QDBI numeric columns use QDBISignedNumToVar, with 2 for Amount, UAmount and
            ' DiscountPct and 4 for UTrate. The HP branch uses different converters and passes 3
            ' for UTrate, so the two branches cannot share these arguments.
            ReturnObject.Amount = QDBISignedNumToVar(New String(sQDBIInt.Amount), 2)
            ReturnObject.Batch = CInt(HPUnsignedNumToVar(New String(sQDBIInt.Batch), 0))
            ReturnObject.Flag = HPStrToVBStr(New String(sQDBIInt.Flag))
            ReturnObject.Hold = HPStrToVBStr(New String(sQDBIInt.Hold))
            ReturnObject.UTrate = QDBISignedNumToVar(New String(sQDBIInt.UTrate), 4)
            ReturnObject.UAmount = QDBISignedNumToVar(New String(sQDBIInt.UAmount), 2)
            ReturnObject.UOb4 = HPStrToVBStr(New String(sQDBIInt.UOb4))
            ReturnObject.UOb2 = HPStrToVBStr(New String(sQDBIInt.UOb2))
            ReturnObject.Lb1099 = HPStrToVBStr(New String(sQDBIInt.Lb1099))
            ReturnObject.DiscountPct = QDBISignedNumToVar(New String(sQDBIInt.DiscountPct), 2)
            ReturnObject.OverrideTrans = HPStrToVBStr(New String(sQDBIInt.OverrideTrans))
            ReturnObject.Velposted = HPStrToVBStr(New String(sQDBIInt.Velposted))
            ReturnObject.DiscountFlag = HPStrToVBStr(New String(sQDBIInt.DiscountFlag))
            ReturnObject.Filler = HPStrToVBStr(New String(sQDBIInt.Filler))
            ReturnObject.ViDi = DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
            ' ViVe and ViInv reuse the VeNo and InvNo columns because QDBIStruct has no Vi*
            ' columns.
            ReturnObject.ViVe = HPStrToVBStr(New String(sQDBIInt.VeNo))
            ReturnObject.ViInv = HPStrToVBStr(New String(sQDBIInt.InvNo))
            ReturnObject.VeAddrNo = HPStrToVBStr(New String(sQDBIInt.VeAddrNo))
            ReturnObject.PaymentDueDate = HPUnsignedNumToVBDate(New String(sQDBIInt.PaymentDueDate))
            ReturnObject.DescRfu = HPStrToVBStr(New String(sQDBIInt.DescRfu))
            ReturnObject.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
            ReturnObject.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
            ' AuditTime is the last field this branch sets. XDdStatus, XDdAuditId, XDdAuditDate
            ' and XDdAuditTime keep the values of New LIABILITY, since the QDBI layout does not
            ' carry them.
            ReturnObject.AuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
          Case Else
            ' In the HP branch every HPStruct column maps to the LIABILITY field of the same name.
            ' DiNo, YrNo and the Vi* fields are read from their own columns here rather than
            ' copied from others. The parsed record replaces sHPInt, the same field
            ' ByteArrayToString measures.
            sHPInt = sHPInt.FromString(str)
            ReturnObject.RefDist = HPStrToVBStr(New String(sHPInt.RefDist))
            ReturnObject.RefYear = HPStrToVBStr(New String(sHPInt.RefYear))
            ReturnObject.No = HPStrToVBStr(New String(sHPInt.No))
            ReturnObject.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
            ReturnObject.YrNo = HPStrToVBStr(New String(sHPInt.YrNo))
            ' The 4-character date columns (DateEnt, DatePaid, InvDate and AuditDate) go through
            ' COMPToVBDate. The 8-character PaymentDueDate and XDdAuditDate go through
            ' HPUnsignedNumToVBDate instead.
            ReturnObject.DateEnt = COMPToVBDate(New String(sHPInt.DateEnt))
            ReturnObject.DatePaid = COMPToVBDate(New String(sHPInt.DatePaid))
            ReturnObject.WrNo = HPStrToVBStr(New String(sHPInt.WrNo))
            ReturnObject.InvDate = COMPToVBDate(New String(sHPInt.InvDate))
            ReturnObject.InvNo = HPStrToVBStr(New String(sHPInt.InvNo))
            ReturnObject.VeNo = HPStrToVBStr(New String(sHPInt.VeNo))
            ReturnObject.Acctclass = HPStrToVBStr(New String(sHPInt.Acctclass))
            ' Amount and UAmount, 8 characters each, are read with COMP3ToVar and the arguments 13
            ' and 2. Batch, UTrate, DiscountPct and AuditTime use COMPToVar.
            ReturnObject.Amount = COMP3ToVar(New String(sHPInt.Amount), 13, 2)
            ReturnObject.Batch = CInt(COMPToVar(New String(sHPInt.Batch), 0))
            ReturnObject.Flag = HPStrToVBStr(New String(sHPInt.Flag))
            ReturnObject.Hold = HPStrToVBStr(New String(sHPInt.Hold))
            ReturnObject.UTrate = COMPToVar(New String(sHPInt.UTrate), 3)
            ReturnObject.UAmount = COMP3ToVar(New String(sHPInt.UAmount), 13, 2)
            ReturnObject.UOb4 = HPStrToVBStr(New String(sHPInt.UOb4))
            ReturnObject.UOb2 = HPStrToVBStr(New String(sHPInt.UOb2))
            ReturnObject.Lb1099 = HPStrToVBStr(New String(sHPInt.Lb1099))
            ReturnObject.DiscountPct = COMPToVar(New String(sHPInt.DiscountPct), 2)
            ReturnObject.OverrideTrans = HPStrToVBStr(New String(sHPInt.OverrideTrans))
            ReturnObject.Velposted = HPStrToVBStr(New String(sHPInt.Velposted))
            ReturnObject.DiscountFlag = HPStrToVBStr(New String(sHPInt.DiscountFlag))
            ReturnObject.Filler = HPStrToVBStr(New String(sHPInt.Filler))
            ReturnObject.ViDi = HPStrToVBStr(New String(sHPInt.ViDi))
            ReturnObject.ViVe = HPStrToVBStr(New String(sHPInt.ViVe))
            ReturnObject.ViInv = HPStrToVBStr(New String(sHPInt.ViInv))
            ReturnObject.VeAddrNo = HPStrToVBStr(New String(sHPInt.VeAddrNo))
            ReturnObject.PaymentDueDate = HPUnsignedNumToVBDate(New String(sHPInt.PaymentDueDate))
            ReturnObject.XDdStatus = HPStrToVBStr(New String(sHPInt.XDdStatus))
            ReturnObject.XDdAuditId = HPStrToVBStr(New String(sHPInt.XDdAuditId))
            ReturnObject.XDdAuditDate = HPUnsignedNumToVBDate(New String(sHPInt.XDdAuditDate))
            ' XDdAuditTime is read as an unsigned number and converted with CInt, while AuditTime
            ' below is read with COMPToVar and assigned without CInt.
            ReturnObject.XDdAuditTime = CInt(HPUnsignedNumToVar(New String(sHPInt.XDdAuditTime), 0))
            ReturnObject.DescRfu = HPStrToVBStr(New String(sHPInt.DescRfu))
            ReturnObject.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
            ReturnObject.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
            ReturnObject.AuditTime = COMPToVar(New String(sHPInt.AuditTime), 0)
        End Select
        Return ReturnObject
      Catch ex As Exception
        MsgBox("Error in Public FromString.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>LIABILITY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function

#Region "Interface Implementation"

    ''' <summary>
    ''' Serializes the current value and does not use obj; the format choice is passed straight on
    ''' to AsString.
    ''' </summary>
    Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
      Return AsString(DataFormatString)
    End Function
    ''' <summary>
    ''' Returns the LIABILITY built by FromString, boxed as IMasterfileRetriever. Because LIABILITY
    ''' is a structure, the caller receives a copy separate from this value.
    ''' </summary>
    Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
      Return FromString(str, DataFormatString)
    End Function

#End Region

  End Structure
End Class
