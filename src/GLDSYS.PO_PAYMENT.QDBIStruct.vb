Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase


Partial Public Class GLDSYS
	
       Partial Public Structure PO_PAYMENT
           Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

           Partial Private Structure QDBIStruct
               '***Strings for database parameter ordinal position 1
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist() As Char
               '***Strings for database parameter ordinal position 2
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear() As Char
               '***Strings for database parameter ordinal position 3
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char
               '***Strings for database parameter ordinal position 4
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Line() As Char
               '***Strings for database parameter ordinal position 5
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateEnt() As Char
               '***Strings for database parameter ordinal position 6
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Status() As Char
               '***Strings for database parameter ordinal position 7
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DatePaid() As Char
               '***Strings for database parameter ordinal position 8
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WrNo() As Char
               '***Strings for database parameter ordinal position 9
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend InvDate() As Char
               '***Strings for database parameter ordinal position 10
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend InvNo() As Char
               '***Strings for database parameter ordinal position 11
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Liq() As Char
               '***Strings for database parameter ordinal position 12
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount() As Char
               '***Strings for database parameter ordinal position 13
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Batch() As Char
               '***Strings for database parameter ordinal position 14
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Flag() As Char
               '***Strings for database parameter ordinal position 15
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Hold() As Char
               '***Strings for database parameter ordinal position 16
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend UTrate() As Char
               '***Strings for database parameter ordinal position 17
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend UAmount() As Char
               '***Strings for database parameter ordinal position 18
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb4() As Char
               '***Strings for database parameter ordinal position 19
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UOb2() As Char
               '***Strings for database parameter ordinal position 20
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Pm1099() As Char
               '***Strings for database parameter ordinal position 21
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend DiscountPct() As Char
               '***Strings for database parameter ordinal position 22
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OverrideTrans() As Char
               '***Strings for database parameter ordinal position 23
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Velposted() As Char
               '***Strings for database parameter ordinal position 24
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountFlag() As Char
               '***Strings for database parameter ordinal position 25
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
               '***Strings for database parameter ordinal position 27
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ViVe() As Char
               '***Strings for database parameter ordinal position 28 was excluded by the filter file
               '***Strings for database parameter ordinal position 29
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeAddrNo() As Char
               '***Strings for database parameter ordinal position 30
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PaymentDueDate() As Char
               '***Strings for database parameter ordinal position 31 was excluded by the filter file
               '***Strings for database parameter ordinal position 32 was excluded by the filter file
               '***Strings for database parameter ordinal position 33 was excluded by the filter file
               '***Strings for database parameter ordinal position 34
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend DescRfu() As Char
               '***Strings for database parameter ordinal position 35 was excluded by the filter file
               '***Strings for database parameter ordinal position 36 was excluded by the filter file
               '***Strings for database parameter ordinal position 37 was excluded by the filter file
               '***Strings for database parameter ordinal position 38
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
               '***Strings for database parameter ordinal position 39
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
               '***Strings for database parameter ordinal position 40
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
               ''' <summary>
               ''' SeqNo has no ordinal position comment and no field in HPStruct, so only the QDBI
               ''' branch fills it.
               ''' </summary>
               <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SeqNo() As Char
           End Structure

           ''' <summary>
           ''' The HP record layout. Fields are read in declaration order with no gaps. Under the
           ''' default ANSI marshaling each Char takes one byte, so the SizeConst values add up to
           ''' a 200-byte record. Changing the order or any SizeConst shifts every later field and
           ''' changes that total.
           ''' </summary>
           Private Structure HPStruct
               '***Strings for database parameter ordinal position 1
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RefDist() As Char
               '***Strings for database parameter ordinal position 2
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RefYear() As Char
               '***Strings for database parameter ordinal position 3
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend No() As Char
               '***Strings for database parameter ordinal position 4
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Line() As Char
               '***Strings for database parameter ordinal position 5
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DateEnt() As Char
               '***Strings for database parameter ordinal position 6
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Status() As Char
               '***Strings for database parameter ordinal position 7
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DatePaid() As Char
               '***Strings for database parameter ordinal position 8
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend WrNo() As Char
               '***Strings for database parameter ordinal position 9
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend InvDate() As Char
               '***Strings for database parameter ordinal position 10
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend InvNo() As Char
               '***Strings for database parameter ordinal position 11
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Liq() As Char
               '***Strings for database parameter ordinal position 12
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Amount() As Char
               '***Strings for database parameter ordinal position 13
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Batch() As Char
               '***Strings for database parameter ordinal position 14
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Flag() As Char
               '***Strings for database parameter ordinal position 15
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Hold() As Char
               '***Strings for database parameter ordinal position 16
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend UTrate() As Char
               '***Strings for database parameter ordinal position 17
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UAmount() As Char
               '***Strings for database parameter ordinal position 18
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UOb4() As Char
               '***Strings for database parameter ordinal position 19
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UOb2() As Char
               '***Strings for database parameter ordinal position 20
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Pm1099() As Char
               '***Strings for database parameter ordinal position 21
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DiscountPct() As Char
               '***Strings for database parameter ordinal position 22
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend OverrideTrans() As Char
               '***Strings for database parameter ordinal position 23
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Velposted() As Char
               '***Strings for database parameter ordinal position 24
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiscountFlag() As Char
               '***Strings for database parameter ordinal position 25
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Filler() As Char
               '***Strings for database parameter ordinal position 26
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ViDi() As Char
               '***Strings for database parameter ordinal position 27
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend ViVe() As Char
               '***Strings for database parameter ordinal position 28
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend ViInv() As Char
               '***Strings for database parameter ordinal position 29
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend VeAddrNo() As Char
               '***Strings for database parameter ordinal position 30
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PaymentDueDate() As Char
               '***Strings for database parameter ordinal position 31
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend XDdStatus() As Char
               '***Strings for database parameter ordinal position 32
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend XDdAuditId() As Char
               '***Strings for database parameter ordinal position 33
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend XDdAuditDate() As Char
               '***Strings for database parameter ordinal position 34
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend XDdAuditTime() As Char
               '***Strings for database parameter ordinal position 35
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Rfu() As Char
               '***Strings for database parameter ordinal position 36
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditDate() As Char
               '***Strings for database parameter ordinal position 37
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditId() As Char
               '***Strings for database parameter ordinal position 38
               <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditTime() As Char

               ''' <summary>
               ''' Writes the fields into a 200-byte unmanaged block, copies it out and returns it
               ''' as a string with one character per byte. This is the reverse direction of
               ''' FromString below.
               ''' </summary>
               Friend Function AsString() As String
                   Try
                       Dim size As Integer = Marshal.SizeOf(Me)
                       Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                       Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                       Try
                           Marshal.StructureToPtr(Me, ptr, True)
                           Marshal.Copy(ptr, bytes, 0, size)
                       Finally
                           Marshal.FreeHGlobal(ptr)
                       End Try
                       Return ByteArrayToString(bytes)
                   Catch ex As Exception
                       ' Every catch in this structure shows a message box first and then throws
                       ' ApplicationException built from the message and stack trace.
                       MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                       Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                   End Try
               End Function

               ''' <summary>
               ''' A str shorter than one full record, 200 characters for this layout, is first
               ''' padded with spaces. StringToHGlobalAnsi copies the string as ANSI bytes plus a
               ''' terminator, and PtrToStructure then reads SizeOf(HPStruct) bytes from that
               ''' buffer whatever the string length. Me is used only for its type and is not
               ''' changed, so callers assign the result.
               ''' </summary>
               Friend Function FromString(ByVal str As String) As HPStruct
                   Try
                       Marshal.SizeOf(Me)
                       Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                       Dim result As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                       Marshal.FreeHGlobal(ptr)
                       Return result
                   Catch ex As Exception
                       MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                       Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                   End Try
               End Function

               ''' <summary>
               ''' Chr turns each byte into one character, so the string length equals the byte
               ''' count. If given Nothing, the method returns spaces as long as SizeOf(sHPInt),
               ''' which is 200 characters.
               ''' </summary>
               Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                   Try
                       ' The ByValArray fields have fixed sizes, so SizeOf gives the same 200 for
                       ' any HPStruct value. Reading it from the shared field does not depend on
                       ' that field's contents.
                       Dim size As Integer = Marshal.SizeOf(sHPInt)
                       If byteArray Is Nothing Then
                           Return New String(CChar(Space(1)), size)
                       End If
                       Dim result As String = ""
                       For Each b As Byte In byteArray
                           result &= Chr(b).ToString
                       Next
                       Return result
                   Catch ex As Exception
                       MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                       Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                   End Try
               End Function

               Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                   Try
                       Return New UnicodeEncoding().GetBytes(str)
                   Catch ex As Exception
                       MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                       Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                   End Try
               End Function
           End Structure

           Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PO_PAYMENT
               Try
                   ' Any field the chosen branch does not assign keeps what this constructor
                   ' gives it.
                   Dim ret As PO_PAYMENT = New PO_PAYMENT(Nothing)
                   ' Only "QDBI", after trimming and upper-casing, selects the QDBI layout, so "
                   ' qdbi " matches. Any other value, an empty string included, falls through to
                   ' the HP layout.
                   Select Case Trim(UCase(DataFormatString))
                       Case "QDBI"
                           sQDBIInt = sQDBIInt.FromString(str)
                           ' QDBI stores RefDist in 3 characters against 2 in the HP layout, so
                           ' here it goes through DeflateString instead of the plain string
                           ' conversion the HP branch uses.
                           ret.RefDist = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                           ' RefYear is 4 characters here and 2 in the HP layout, hence the
                           ' separate year converter.
                           ret.RefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                           ret.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
                           ret.Line = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Line))
                           ' QDBI dates are 8-character fields read with HPUnsignedNumToVBDate,
                           ' while the HP branch reads its 4-character dates with COMPToVBDate.
                           ' Each converter must follow the field width of its own layout.
                           ret.DateEnt = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateEnt))
                           ret.Status = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Status))
                           ret.DatePaid = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DatePaid))
                           ret.WrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.WrNo))
                           ret.InvDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.InvDate))
                           ret.InvNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.InvNo))
                           ' Liq, Amount and UAmount are 16 characters wide here and 8 in the HP
                           ' layout. Each layout uses its own numeric reader, so a call cannot be
                           ' moved between branches unchanged.
                           ret.Liq = QDBISignedNumToVar(New String(sQDBIInt.Liq), 2)
                           ret.Amount = QDBISignedNumToVar(New String(sQDBIInt.Amount), 2)
                           ret.Batch = HPUnsignedNumToVar(New String(sQDBIInt.Batch), 0)
                           ret.Flag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Flag))
                           ret.Hold = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Hold))
                           ' UTrate gets a scale argument of 4 here, from a 7-character field.
                           ' The HP branch passes 3 for a 2-character field. Keep each argument
                           ' with its own layout.
                           ret.UTrate = QDBISignedNumToVar(New String(sQDBIInt.UTrate), 4)
                           ret.UAmount = QDBISignedNumToVar(New String(sQDBIInt.UAmount), 2)
                           ret.UOb4 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UOb4))
                           ret.UOb2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UOb2))
                           ret.Pm1099 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Pm1099))
                           ret.DiscountPct = QDBISignedNumToVar(New String(sQDBIInt.DiscountPct), 2)
                           ret.OverrideTrans = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OverrideTrans))
                           ret.Velposted = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Velposted))
                           ret.DiscountFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DiscountFlag))
                           ret.Filler = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Filler))
                           ' The QDBI layout has no ViDi or ViInv field (positions 26 and 28 are
                           ' absent), so these take the RefDist and InvNo values.
                           ret.ViDi = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                           ret.ViVe = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ViVe))
                           ret.ViInv = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.InvNo))
                           ret.VeAddrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeAddrNo))
                           ret.PaymentDueDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PaymentDueDate))
                           ret.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                           ret.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                           ' AuditTime is 8 characters here and 4 in the HP layout, and both
                           ' branches return it as an Integer.
                           ret.AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                           ret.DescRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DescRfu))
                           ret.SeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SeqNo))
                       ' This is the HP layout. It leaves DescRfu and SeqNo unassigned, just as
                       ' the QDBI branch above leaves XDdStatus, XDdAuditId, XDdAuditDate,
                       ' XDdAuditTime and Rfu unassigned.
                       Case Else
                           sHPInt = sHPInt.FromString(str)
                           ret.RefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDist))
                           ret.RefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYear))
                           ret.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
                           ret.Line = QSSHPNET.HPStrToVBStr(New String(sHPInt.Line))
                           ret.DateEnt = QSSHPNET.COMPToVBDate(New String(sHPInt.DateEnt))
                           ret.Status = QSSHPNET.HPStrToVBStr(New String(sHPInt.Status))
                           ret.DatePaid = QSSHPNET.COMPToVBDate(New String(sHPInt.DatePaid))
                           ret.WrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.WrNo))
                           ret.InvDate = QSSHPNET.COMPToVBDate(New String(sHPInt.InvDate))
                           ret.InvNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.InvNo))
                           ' Liq, Amount and UAmount all come from 8-character fields and all
                           ' pass 13 and 2. If the width of one changes, its arguments need
                           ' checking separately from the other two.
                           ret.Liq = QSSHPNET.COMP3ToVar(New String(sHPInt.Liq), 13, 2)
                           ret.Amount = QSSHPNET.COMP3ToVar(New String(sHPInt.Amount), 13, 2)
                           ret.Batch = QSSHPNET.COMPToVar(New String(sHPInt.Batch), 0)
                           ret.Flag = QSSHPNET.HPStrToVBStr(New String(sHPInt.Flag))
                           ret.Hold = QSSHPNET.HPStrToVBStr(New String(sHPInt.Hold))
                           ret.UTrate = QSSHPNET.COMPToVar(New String(sHPInt.UTrate), 3)
                           ret.UAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.UAmount), 13, 2)
                           ret.UOb4 = QSSHPNET.HPStrToVBStr(New String(sHPInt.UOb4))
                           ret.UOb2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.UOb2))
                           ret.Pm1099 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Pm1099))
                           ret.DiscountPct = QSSHPNET.COMPToVar(New String(sHPInt.DiscountPct), 2)
                           ret.OverrideTrans = QSSHPNET.HPStrToVBStr(New String(sHPInt.OverrideTrans))
                           ret.Velposted = QSSHPNET.HPStrToVBStr(New String(sHPInt.Velposted))
                           ret.DiscountFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiscountFlag))
                           ret.Filler = QSSHPNET.HPStrToVBStr(New String(sHPInt.Filler))
                           ret.ViDi = QSSHPNET.HPStrToVBStr(New String(sHPInt.ViDi))
                           ret.ViVe = QSSHPNET.HPStrToVBStr(New String(sHPInt.ViVe))
                           ret.ViInv = QSSHPNET.HPStrToVBStr(New String(sHPInt.ViInv))
                           ret.VeAddrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeAddrNo))
                           ' PaymentDueDate is 8 characters wide, unlike the 4-character HP dates
                           ' above. It therefore uses the same reader as the QDBI dates rather
                           ' than COMPToVBDate.
                           ret.PaymentDueDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.PaymentDueDate))
                           ret.XDdStatus = QSSHPNET.HPStrToVBStr(New String(sHPInt.XDdStatus))
                           ret.XDdAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.XDdAuditId))
                           ' This is an 8-character date like PaymentDueDate, so it uses the same
                           ' reader.
                           ret.XDdAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.XDdAuditDate))
                           ' XDdAuditTime is a 6-character field read as an unsigned number.
                           ' AuditTime below is a 4-character field read with COMPToVar.
                           ret.XDdAuditTime = HPUnsignedNumToVar(New String(sHPInt.XDdAuditTime), 0)
                           ret.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                           ret.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                           ret.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                           ret.AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                   End Select
                   Return ret
               Catch ex As Exception
                   ' A failure inside HPStruct.FromString has already shown one message box and
                   ' thrown, so this catch shows a second box and wraps the text again. The
                   ' ApplicationException carries the message and stack trace as text only; the
                   ' original exception is not attached as InnerException.
                   MsgBox("Error in Public FromString.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                   Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               End Try
           End Function

           Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
               Return Me.AsString(DataFormatString)
           End Function

           ''' <summary>
           ''' Returns a new PO_PAYMENT boxed as the interface, so the caller gets a copy. The
           ''' fields of this value are not changed by the call.
           ''' </summary>
           Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
               Return Me.FromString(str, DataFormatString)
           End Function


       End Structure
	
End Class
