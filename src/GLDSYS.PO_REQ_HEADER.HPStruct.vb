Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

#Region " Master file structures "


  ''' <summary>
  ''' QDBI designated master file or dataset.  Fichier maitre de QDBI.
  ''' </summary>
  Partial Public Structure PO_REQ_HEADER
    Implements Global.LorroZo.TELTANORNetBase.IMasterfileRetriever


    'prn cl 2
    'prn cl 2
    'prn cl 6
    'prn cl 2
    'prn cl 2
    'prn cl 2
    'prn cl 6
    'prn cl 2
    'prn cl 2
    'prn cl 2
    'prn cl 30
    'prn cl 2
    'prn cl 4
    'prn cl 4
    'prn cl 4
    'prn cl 2
    'prn cl 6
    'prn cl 1
    'prn cl 1
    'prn cl 30
    'prn cl 1
    'prn cl 1
    'prn cl 1
    'prn cl 1
    'prn cl 4
    'prn cl 4
    'prn cl 1
    'prn cl 1
    'prn cl 6
    'prn cl 4
    'prn cl 2
    'prn cl 2
    'prn cl 8
    'sync str to prn cl 2
    'sync str to prn cl 6
    'sync str to prn cl 2
    'sync str to prn cl 2
    'sync str to prn cl 2
    'sync str to prn cl 8
    'sync str to prn cl 12
    'sync str to prn cl 2
    'sync str to prn cl 3
    'sync str to prn cl 3
    'sync str to prn cl 4
    'sync str to prn cl 4



    ''' <summary>
    ''' Mirror of the HP record. Every field is a fixed-size char array in declaration order, so
    ''' the order and SizeConst values set each byte offset: RefDist sits at 0-1, PrRefYear at 2-3
    ''' and PrNo at 4-9. With the default ANSI marshalling each char is one byte, so the record is
    ''' 198 bytes in all. The COMP fields carry the binary bytes of the number rather than digits.
    ''' Reordering or resizing any field shifts every later one.
    ''' </summary>
    Private Structure HPStruct


      'RefDist RefDist PIC X(2)         . cl 2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDist() As Char
      'PrRefYear PrRefYear PIC X(2)         . cl 2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PrRefYear() As Char
      'PrNo PrNo PIC X(6)         . cl 6
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PrNo() As Char
      'Zero Zero PIC X(2)         . cl 2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Zero() As Char
      'PoRefDist PoRefDist PIC X(2)         . cl 2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PoRefDist() As Char
      'PoRefYear PoRefYear PIC X(2)         . cl 2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PoRefYear() As Char
      'PoNo PoNo PIC X(6)         . cl 6
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PoNo() As Char
      'DiNo DiNo PIC X(2)         . cl 2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
      'YrNo YrNo PIC X(2)         . cl 2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
      'ConfMsg ConfMsg PIC X(2)         . cl 2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ConfMsg() As Char
      'BoardDesc BoardDesc PIC X(30)         . cl 30
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend BoardDesc() As Char
      'ShipAddress ShipAddress       PIC S9(3) COMP.   . cl 2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ShipAddress() As Char
      'DatePrinted DatePrinted       PIC S9(8) COMP.   . cl 4
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DatePrinted() As Char
      'DateAdded DateAdded PIC S9(8) COMP.   . cl 4
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateAdded() As Char
      'DateChged DateChged PIC S9(8) COMP.   . cl 4
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateChged() As Char
      'Site Site   PIC S9(3) COMP.   . cl 2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Site() As Char
      'SoNo SoNo PIC X(6)         . cl 6
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SoNo() As Char
      'Status Status PIC X(1)         . cl 1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Status() As Char
      'RemoteReqStatus RemoteReqStatus PIC X(1)         . cl 1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RemoteReqStatus() As Char
      'Requestor Requestor PIC X(30)         . cl 30
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Requestor() As Char
      'FinApprovedFlag FinApprovedFlag PIC X(1)         . cl 1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FinApprovedFlag() As Char
      'HoldBudFlag HoldBudFlag PIC X(1)         . cl 1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HoldBudFlag() As Char
      'HoldBoardFlag HoldBoardFlag PIC X(1)         . cl 1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HoldBoardFlag() As Char
      'ReleasedFlag ReleasedFlag PIC X(1)         . cl 1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ReleasedFlag() As Char
      'RequiredDeliveryDate RequiredDeliveryDate       PIC S9(8) COMP.   . cl 4
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RequiredDeliveryDate() As Char
      'BuyerCode BuyerCode PIC S9COMP      4.  . cl 4
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BuyerCode() As Char
      'RemoteAdminAppFlag RemoteAdminAppFlag PIC X(1)         . cl 1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RemoteAdminAppFlag() As Char
      'Filler Filler PIC X(1)         . cl 1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
      'RemoteVeNo RemoteVeNo PIC X(6)         . cl 6
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RemoteVeNo() As Char
      'RemoteDate RemoteDate PIC S9(8) COMP.   . cl 4
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RemoteDate() As Char
      'TaxPct TaxPct PIC s99V99.   . cl 2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TaxPct() As Char
      'Kind Kind PIC X(2)         . cl 2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Kind() As Char
      'SignedOffToPurch SignedOffToPurch PIC X(8)         . cl 8
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SignedOffToPurch() As Char
      'WarehouseNo WarehouseNo PIC X(2)         . cl 2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarehouseNo() As Char
      'The following fields are for Request Processing
      'CreatedFromReqNo PIC X(6)         . cl 6
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend CreatedFromReqNo() As Char
      'RemoteVeAddrNo PIC X(2)         . cl 2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RemoteVeAddrNo() As Char
      'PoType PIC X(2).     . cl 2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PoType() As Char
      'PrintCount PIC X(2).     . cl 2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PrintCount() As Char
      'OrigPrintDate PIC X(8).     . cl 8
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OrigPrintDate() As Char
      'CommodityCode PIC X(12).     . cl 12
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend CommodityCode() As Char
      'CoNo PIC X(2).     . cl 2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CoNo() As Char
      'VeCoNo PIC X(3).     . cl 3
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend VeCoNo() As Char
      'Rfu3 PIC X(3).     . cl 3
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Rfu3() As Char
      'RcvRptAuditStamp.
      'audit_id         PIC X(4).     . cl 4
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
      'audit_time         PIC S9(8) COMP.     . cl 4
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

      ''' <summary>
      ''' Flattens the structure into a string of one char per marshalled byte. The result length
      ''' equals Marshal.SizeOf(Me) (198), with each field at its fixed width and offset.
      ''' </summary>
      Friend Function AsString() As String
      Try
        Dim bytearraysize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
        Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

        Dim byteArrayPTR As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(bytearraysize)
        Try
          System.Runtime.InteropServices.Marshal.StructureToPtr(Me, byteArrayPTR, True)
          ' Copy out to managed memory first, so the unmanaged buffer can be freed before the
          ' bytes are turned into text.
          System.Runtime.InteropServices.Marshal.Copy(byteArrayPTR, byteArray, 0, bytearraysize)
        Finally
          System.Runtime.InteropServices.Marshal.FreeHGlobal(byteArrayPTR)
        End Try

        Return ByteArrayToString(byteArray)
      Catch ex As Exception
        MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
      End Function

      ''' <summary>
      ''' Reads the layout from the start of str and returns a new structure; Me is not changed.
      ''' str is padded with spaces to SizeOf(Me) (198) chars if shorter and then turned into
      ''' ANSI bytes, so it must hold one char per byte. Chars past that length are ignored.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As HPStruct
      Try
        Dim bytearraysize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
        Dim bytesPTR As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(bytearraysize)))
        ' PtrToStructure copies the bytes into new arrays, so the buffer can be released right
        ' after.
        Dim returnValue As HPStruct = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(bytesPTR, Me.GetType), HPStruct)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(bytesPTR)
        Return returnValue
      Catch ex As Exception
        MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
      End Function

      ''' <summary>
      ''' Maps each byte to one char with Chr, so byte n of the record becomes char n of the
      ''' string.
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
      Try
        ' The length used for the Nothing case comes from the HP layout whatever the caller.
        Dim strlen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

        If byteArray Is Nothing Then
          ' A missing array gives a blank record of full length (198 spaces) rather than an
          ' empty string.
          Return New String(CChar(Space(1)), strlen)
        End If

        Dim CharArray As String
        CharArray = ""
        Dim b As Byte
        For Each b In byteArray
          CharArray = CharArray & Chr(b).ToString
        Next
        Return CharArray
      Catch ex As Exception
        MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
      End Function

      ''' <summary>
      ''' Uses UTF-16, two bytes per char, so a 198-char string gives 396 bytes.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
      Try
        Dim encoder As New System.Text.UnicodeEncoding
        StringToByteArray = encoder.GetBytes(str)
      Catch ex As Exception
        MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function
    End Structure

    ''' <summary>
    ''' Given a fixed length character string and the data format the string is in,
    '''   this function will fill the properties of this structure with the data from the string.
    '''   Datenformat ist ENTWEDER QDBI oder Compiler.
    ''' </summary>
    ''' <param name="str"></param>
    ''' <param name="DataFormatString">QDBI or Compiler</param>
    ''' <returns>Object of type structure</returns>
    ''' <remarks></remarks>
    Public Overloads Function FromString(ByVal str As String, ByVal DataFormatString As String) As PO_REQ_HEADER
      Try
        Dim retval As New PO_REQ_HEADER(Nothing)
        ' Case and surrounding spaces are ignored. Only "QDBI" selects the QDBI layout. Any
        ' other value, including "Compiler", an empty string or a misspelling, is read as the HP
        ' layout.
        Select Case Trim(UCase(DataFormatString))
          Case "QDBI"
            ' Zero is not set in this branch and keeps the value the constructor gave it.
            ' DiscountPct, ControlNo and Queue are filled only here.
            sQDBIInt = sQDBIInt.FromString(str)
            retval.RefDist = DeflateString(sQDBIInt.RefDist, 2, "0", True)
            retval.PrRefYear = QDBIYearToVBStr(sQDBIInt.PrRefYear, "XX")
            retval.PrNo = HPStrToVBStr(sQDBIInt.PrNo)
            retval.PoRefDist = DeflateString(sQDBIInt.RefDist, 2, "0", True)
            retval.PoRefYear = QDBIYearToVBStr(sQDBIInt.PrRefYear, "XX")
            retval.PoNo = HPStrToVBStr(sQDBIInt.PoNo)
            retval.DiNo = DeflateString(sQDBIInt.RefDist, 2, "0", True)
            retval.YrNo = QDBIYearToVBStr(sQDBIInt.PrRefYear, "XX")
            retval.ConfMsg = HPStrToVBStr(sQDBIInt.ConfMsg)
            retval.BoardDesc = HPStrToVBStr(sQDBIInt.BoardDesc)
            retval.ShipAddress = HPUnsignedNumToVar(sQDBIInt.ShipAddress, 0)
            retval.DatePrinted = HPUnsignedNumToVBDate(sQDBIInt.DatePrinted)
            retval.DateAdded = HPUnsignedNumToVBDate(sQDBIInt.DateAdded)
            retval.DateChged = HPUnsignedNumToVBDate(sQDBIInt.DateChged)
            retval.Site = HPUnsignedNumToVar(sQDBIInt.Site, 0)
            retval.SoNo = HPStrToVBStr(sQDBIInt.SoNo)
            retval.Status = HPStrToVBStr(sQDBIInt.Status)
            retval.RemoteReqStatus = HPStrToVBStr(sQDBIInt.RemoteReqStatus)
            retval.Requestor = HPStrToVBStr(sQDBIInt.Requestor)
            retval.FinApprovedFlag = HPStrToVBStr(sQDBIInt.FinApprovedFlag)
            retval.HoldBudFlag = HPStrToVBStr(sQDBIInt.HoldBudFlag)
            retval.HoldBoardFlag = HPStrToVBStr(sQDBIInt.HoldBoardFlag)
            retval.ReleasedFlag = HPStrToVBStr(sQDBIInt.ReleasedFlag)
            retval.RequiredDeliveryDate = HPUnsignedNumToVBDate(sQDBIInt.RequiredDeliveryDate)
            retval.BuyerCode = HPStrToVBStr(sQDBIInt.BuyerCode)
            retval.RemoteAdminAppFlag = HPStrToVBStr(sQDBIInt.RemoteAdminAppFlag)
            retval.Filler = HPStrToVBStr(sQDBIInt.Filler)
            retval.RemoteVeNo = HPStrToVBStr(sQDBIInt.RemoteVeNo)
            retval.RemoteDate = HPUnsignedNumToVBDate(sQDBIInt.RemoteDate)
            ' TaxPct and DiscountPct pass 4 as the second argument here, while the HP branch
            ' passes 3 for TaxPct. Changing the call in one layout does not carry over to the
            ' other.
            retval.TaxPct = QDBISignedNumToVar(sQDBIInt.TaxPct, 4)
            retval.Kind = HPStrToVBStr(sQDBIInt.Kind)
            retval.SignedOffToPurch = HPStrToVBStr(sQDBIInt.SignedOffToPurch)
            retval.WarehouseNo = HPStrToVBStr(sQDBIInt.WarehouseNo)
            retval.CreatedFromReqNo = HPStrToVBStr(sQDBIInt.CreatedFromReqNo)
            retval.RemoteVeAddrNo = HPStrToVBStr(sQDBIInt.RemoteVeAddrNo)
            retval.PoType = HPStrToVBStr(sQDBIInt.PoType)
            retval.PrintCount = HPStrToVBStr(sQDBIInt.PrintCount)
            retval.OrigPrintDate = HPStrToVBDate(sQDBIInt.OrigPrintDate)
            retval.CommodityCode = HPStrToVBStr(sQDBIInt.CommodityCode)
            retval.CoNo = HPStrToVBStr(sQDBIInt.CoNo)
            retval.VeCoNo = HPStrToVBStr(sQDBIInt.VeCoNo)
            retval.Rfu3 = HPStrToVBStr(sQDBIInt.Rfu3)
            retval.AuditId = HPStrToVBStr(sQDBIInt.AuditId)
            retval.AuditTime = HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
            retval.DiscountPct = QDBISignedNumToVar(sQDBIInt.DiscountPct, 4)
            retval.ControlNo = HPStrToVBStr(sQDBIInt.ControlNo)
            retval.Queue = HPStrToVBStr(sQDBIInt.Queue)


          Case Else
            ' The HP layout has no DiscountPct, ControlNo or Queue, so those keep their
            ' constructed values.
            sHPInt = sHPInt.FromString(str)
            'HP PIC: 	PIC X(2).
            retval.RefDist = HPStrToVBStr(sHPInt.RefDist)
            'HP PIC: 	PIC X(2).
            retval.PrRefYear = HPStrToVBStr(sHPInt.PrRefYear)
            'HP PIC: 	PIC X(6).
            retval.PrNo = HPStrToVBStr(sHPInt.PrNo)
            'HP PIC: 	PIC X(2).
            retval.Zero = HPStrToVBStr(sHPInt.Zero)
            'HP PIC: 	PIC X(2).
            retval.PoRefDist = HPStrToVBStr(sHPInt.PoRefDist)
            'HP PIC: 	PIC X(2).
            retval.PoRefYear = HPStrToVBStr(sHPInt.PoRefYear)
            'HP PIC: 	PIC X(6).
            retval.PoNo = HPStrToVBStr(sHPInt.PoNo)
            'HP PIC: 	PIC X(2).
            retval.DiNo = HPStrToVBStr(sHPInt.DiNo)
            'HP PIC: 	PIC X(2).
            retval.YrNo = HPStrToVBStr(sHPInt.YrNo)
            'HP PIC: 	PIC X(2).
            retval.ConfMsg = HPStrToVBStr(sHPInt.ConfMsg)
            'HP PIC: 	PIC X(30).
            retval.BoardDesc = HPStrToVBStr(sHPInt.BoardDesc)
            'HP PIC: 	PIC S9(3) COMP.
            retval.ShipAddress = COMPToVar(sHPInt.ShipAddress, 0)
            'HP PIC: 	PIC S9(8) COMP.
            retval.DatePrinted = COMPToVBDate(sHPInt.DatePrinted)
            'HP PIC: 	PIC S9(8) COMP.
            retval.DateAdded = COMPToVBDate(sHPInt.DateAdded)
            'HP PIC: 	PIC S9(8) COMP.
            retval.DateChged = COMPToVBDate(sHPInt.DateChged)
            'HP PIC: 	PIC S9(3) COMP.
            retval.Site = COMPToVar(sHPInt.Site, 0)
            'HP PIC: 	PIC X(6).
            retval.SoNo = HPStrToVBStr(sHPInt.SoNo)
            'HP PIC: 	PIC X(1).
            retval.Status = HPStrToVBStr(sHPInt.Status)
            'HP PIC: 	PIC X(1).
            retval.RemoteReqStatus = HPStrToVBStr(sHPInt.RemoteReqStatus)
            'HP PIC: 	PIC X(30).
            retval.Requestor = HPStrToVBStr(sHPInt.Requestor)
            'HP PIC: 	PIC X(1).
            retval.FinApprovedFlag = HPStrToVBStr(sHPInt.FinApprovedFlag)
            'HP PIC: 	PIC X(1).
            retval.HoldBudFlag = HPStrToVBStr(sHPInt.HoldBudFlag)
            'HP PIC: 	PIC X(1).
            retval.HoldBoardFlag = HPStrToVBStr(sHPInt.HoldBoardFlag)
            'HP PIC: 	PIC X(1).
            retval.ReleasedFlag = HPStrToVBStr(sHPInt.ReleasedFlag)
            'HP PIC: 	PIC S9(8) COMP.
            retval.RequiredDeliveryDate = COMPToVBDate(sHPInt.RequiredDeliveryDate)
            'HP PIC: 	PIC S9COMP      4.
            retval.BuyerCode = HPStrToVBStr(sHPInt.BuyerCode)
            'HP PIC: 	PIC X(1).
            retval.RemoteAdminAppFlag = HPStrToVBStr(sHPInt.RemoteAdminAppFlag)
            'HP PIC: 	PIC X(1).
            retval.Filler = HPStrToVBStr(sHPInt.Filler)
            'HP PIC: 	PIC X(6).
            retval.RemoteVeNo = HPStrToVBStr(sHPInt.RemoteVeNo)
            'HP PIC: 	PIC S9(8) COMP.
            retval.RemoteDate = COMPToVBDate(sHPInt.RemoteDate)
            'HP PIC: 	PIC s99V99.
            retval.TaxPct = COMPToVar(sHPInt.TaxPct, 3)
            'HP PIC: 	PIC X(2).
            retval.Kind = HPStrToVBStr(sHPInt.Kind)
            'HP PIC: 	PIC X(8).
            retval.SignedOffToPurch = HPStrToVBStr(sHPInt.SignedOffToPurch)
            'HP PIC: 	PIC X(2).
            retval.WarehouseNo = HPStrToVBStr(sHPInt.WarehouseNo)
            'HP PIC: 	PIC X(6).
            retval.CreatedFromReqNo = HPStrToVBStr(sHPInt.CreatedFromReqNo)
            'HP PIC: 	PIC X(2).
            retval.RemoteVeAddrNo = HPStrToVBStr(sHPInt.RemoteVeAddrNo)
            'HP PIC: 	PIC X(2).
            retval.PoType = HPStrToVBStr(sHPInt.PoType)
            'HP PIC: 	PIC X(2).
            retval.PrintCount = HPStrToVBStr(sHPInt.PrintCount)
            'HP PIC: 	PIC X(8).
            retval.OrigPrintDate = HPStrToVBDate(sHPInt.OrigPrintDate)
            'HP PIC: 	PIC X(12).
            retval.CommodityCode = HPStrToVBStr(sHPInt.CommodityCode)
            'HP PIC: 	PIC X(2).
            retval.CoNo = HPStrToVBStr(sHPInt.CoNo)
            'HP PIC: 	PIC X(3).
            retval.VeCoNo = HPStrToVBStr(sHPInt.VeCoNo)
            'HP PIC: 	PIC X(3).
            retval.Rfu3 = HPStrToVBStr(sHPInt.Rfu3)
            'The following fields are for Authorization audits.
            'cl 4.
            retval.AuditId = HPStrToVBStr(sHPInt.AuditId)
            'cl 4.
            retval.AuditTime = COMPToVar(sHPInt.AuditTime, 0)
        End Select
        ' Fields that neither branch sets keep the values the constructor gave them.
        Return retval

      Catch ex As Exception
        ' The user sees a message box before the exception is rethrown. A failure inside the
        ' internal FromString shows its own box first, so one bad record gives two boxes. The
        ' original exception is not kept as InnerException; only its message and stack trace
        ' survive, as text.
        MsgBox("Error in Public FromString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function

    ''' <summary>
    ''' obj is not read. The text is built from this instance by the AsString overload that takes
    ''' the format name.
    ''' </summary>
    Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
      Return AsString(DataFormatString)
    End Function

    ''' <summary>
    ''' Returns a newly built structure, boxed as the interface; this instance is left unchanged.
    ''' </summary>
    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
      Return Me.FromString(str, DataFormatString)
    End Function
  End Structure


#End Region


End Class
