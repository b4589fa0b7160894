' Converts a CSSF_OPTION record between a fixed-width text line and structured data, exposing both
' directions through the IMasterfileRetriever interface. The nested HPStruct defines a 1010-byte
' record made of fixed-length character fields, each marshalled as one ANSI byte per character.
' HPStruct.AsString writes the record into unmanaged memory, copies the bytes out and turns each
' byte into one character. HPStruct.FromString does the reverse: it pads the text, converts it to
' ANSI bytes in unmanaged memory and reads a new HPStruct from them. Every helper reports a
' failure in a message box and then throws an ApplicationException.
Option Strict Off
Option Explicit On

imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS


   Partial Public Structure CSSF_OPTION
     Implements TELTANORNetBase.IMasterfileRetriever

      ''' <summary>
      ''' Returns the text form of this structure by calling the CSSF_OPTION overload of AsString
      ''' that takes a format string, which is a different method from the parameterless
      ''' HPStruct.AsString below. The obj argument is never read, so the result depends only on
      ''' this instance and DataFormatString.
      ''' </summary>
      Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
         Return AsString(DataFormatString)
      End Function

      ''' <summary>
      ''' Builds a record from text by calling the CSSF_OPTION overload of FromString that takes a
      ''' format string. The result is returned as the interface type, so the structure is boxed and
      ''' callers must cast it back to CSSF_OPTION to reach its members.
      ''' </summary>
      Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
         Return FromString(str, DataFormatString)
      End Function

      ''' <summary>
      ''' Fixed-layout record whose fields are char arrays with a constant length set by
      ''' ByValArray/SizeConst, listed in order with no gaps. Field order and sizes decide each byte
      ''' offset in the text form, so reordering or resizing any field shifts every later field. The
      ''' sizes add up to 1010: 66 for the six leading fields, 560 for the seventy 8-character
      ''' fields, 20 for TrustCdCtl, 160 each for TrustSubfund and TrustLiabOb, 40 for Filler and 4
      ''' for AuditId.
      ''' </summary>
      Private Structure HPStruct
         ''' <summary>
         ''' VBFixedArray(2 - 1) sets an upper bound of 1, which gives two elements and matches
         ''' SizeConst 2. Key uses offsets 0–1 and CssfDiNo uses offsets 2–3 of the record.
         ''' </summary>
         <VBFixedArray(2 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(2))> Friend Key() As Char
         <VBFixedArray(2 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(2))> Friend CssfDiNo() As Char
         ''' <summary>
         ''' SuperName is the widest field, at offsets 4–53, followed by AreaCode (54–57), PersNo
         ''' (58–61) and StrsNo (62–65).
         ''' </summary>
         <VBFixedArray(50 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(50))> Friend SuperName() As Char
         <VBFixedArray(4 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(4))> Friend AreaCode() As Char
         <VBFixedArray(4 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(4))> Friend PersNo() As Char
         <VBFixedArray(4 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(4))> Friend StrsNo() As Char
         ''' <summary>
         ''' Starts a run of seventy 8-character fields that ends at TrustFund_20. Cash uses offsets
         ''' 66–73, and each following field starts 8 bytes later. For example, ApSetup starts at 74
         ''' and ArSetup at 90.
         ''' </summary>
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend Cash() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend ApSetup() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend ApPaid() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend ArSetup() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend ArPost() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend FundBal() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend StoresBal() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend AppCtl() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend RevCtl() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend ExpCtl() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend IncCtl() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend EncCtl() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend Stores() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend ArReserve() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend PyLiab() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend StoresRcv() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend ApPaidAbate() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend ArPostAbate() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend PayEncRsv() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend ApyEncRsv() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend UtLiabOb() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend UtLiabSo() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend RevCash() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend GlRBeg() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend GlREnd() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend GlBeg() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend GlEnd() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend GlABeg() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend GlAEnd() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend GlLBeg() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend GlLEnd() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend GlWBeg() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend GlWEnd() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend IncBeg() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend IncEnd() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend ExpBeg() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend ExpEnd() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend PayBeg() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend PayEnd() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend ApTrBeg() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend ApTrEnd() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend BenBeg() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend BenEnd() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend GlBcBeg() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend GlBcEnd() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend GlAcBeg() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend GlAcEnd() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend GlNoBeg() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend GlNoEnd() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend PayAccrual() As Char
         ''' <summary>
         ''' The twenty TrustFund fields are the last part of the 8-character run. TrustFund_1
         ''' starts at offset 466 (66 + 50 × 8), and TrustFund_20 uses offsets 618–625.
         ''' </summary>
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_1() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_2() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_3() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_4() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_5() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_6() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_7() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_8() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_9() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_10() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_11() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_12() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_13() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_14() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_15() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_16() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_17() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_18() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_19() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustFund_20() As Char

         ''' <summary>
         ''' Twenty single-character fields. VBFixedArray(1 - 1) gives an upper bound of 0, which is
         ''' one element. TrustCdCtl_1 is at offset 626 and TrustCdCtl_20 at offset 645.
         ''' </summary>
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_1() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_2() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_3() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_4() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_5() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_6() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_7() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_8() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_9() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_10() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_11() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_12() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_13() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_14() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_15() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_16() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_17() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_18() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_19() As Char
         <VBFixedArray(1 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(1))> Friend TrustCdCtl_20() As Char

         ''' <summary>
         ''' Twenty 8-character fields at offsets 646–805. TrustSubfund_n starts at 646 + (n − 1) ×
         ''' 8, so TrustSubfund_3 starts at 662.
         ''' </summary>
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_1() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_2() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_3() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_4() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_5() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_6() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_7() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_8() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_9() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_10() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_11() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_12() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_13() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_14() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_15() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_16() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_17() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_18() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_19() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustSubfund_20() As Char

         ''' <summary>
         ''' Twenty 8-character fields at offsets 806–965. They follow the TrustSubfund block
         ''' directly.
         ''' </summary>
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_1() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_2() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_3() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_4() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_5() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_6() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_7() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_8() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_9() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_10() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_11() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_12() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_13() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_14() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_15() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_16() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_17() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_18() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_19() As Char
         <VBFixedArray(8 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(8))> Friend TrustLiabOb_20() As Char

         ''' <summary>
         ''' Forty characters at offsets 966–1005. No code here reads or writes them, but they are
         ''' still part of the layout and keep AuditId at its offset.
         ''' </summary>
         <VBFixedArray(40 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(40))> Friend Filler() As Char
         ''' <summary>
         ''' Last field, at offsets 1006–1009. It ends the record at byte 1010, which is the size
         ''' Marshal.SizeOf reports.
         ''' </summary>
         <VBFixedArray(4 - 1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=(4))> Friend AuditId() As Char
         ''' <summary>
         ''' Produces the 1010-character text form of this record. It marshals the structure into a
         ''' temporary unmanaged buffer, copies that buffer into a managed byte array and then maps
         ''' each byte to one character. The output can be passed to FromString to read the same
         ''' layout back.
         ''' </summary>
         Friend Function AsString() As String

            Try

               Dim lSize As Integer
               ' Marshal.SizeOf uses the marshalled layout, 1010 bytes with one byte per
               ' character, not the managed size of the arrays. The same value sizes both the byte
               ' array and the unmanaged buffer, so the Copy below fills the array exactly.
               lSize = Runtime.InteropServices.Marshal.SizeOf(Me)
               Dim bytArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

               ' The unmanaged buffer exists only for this conversion. It is released in the
               ' Finally block whether the marshalling succeeds or throws.
               Dim nArrayPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(lSize)
               Try
                  ' Writes each char array into the buffer at its fixed offset, converting each
                  ' character to one ANSI byte.
                  Runtime.InteropServices.Marshal.StructureToPtr(Me, nArrayPtr, True)
                  ' Copies all lSize bytes into bytArray, which has exactly lSize elements.
                  Runtime.InteropServices.Marshal.Copy(nArrayPtr, bytArray, 0, lSize)
               Finally
                  ' Freeing here, before ByteArrayToString runs, means the pointer is never used
                  ' after this point.
                  Runtime.InteropServices.Marshal.FreeHGlobal(nArrayPtr)
               End Try

               ' Each byte becomes one character, so the returned string is as long as the record.
               ' For example, characters 4 to 53 (counting from zero) hold SuperName.
               Return ByteArrayToString(bytArray)

            Catch ex As Exception
               ' The user sees the message box before the exception is thrown. The new
               ' ApplicationException carries the original message and stack trace only as text;
               ' the original exception is not attached as InnerException, so callers cannot check
               ' its type.
               MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
               Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try

         End Function

         ''' <summary>
         ''' Reads a record from its text form and returns a new HPStruct; it does not change the
         ''' instance it is called on. The instance is used only to get the size and the type for
         ''' marshalling.
         ''' </summary>
         Friend Function FromString(ByVal str As String) As HPStruct

            Try

               Dim lSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
               ' PadRight only adds spaces and never shortens. For example, "abc" becomes 1010
               ' characters, so Key is "ab", CssfDiNo is "c " and every later field is all spaces.
               ' A longer string is kept whole, and bytes past 1010 are ignored. A Nothing string
               ' is passed through unchanged, and StringToHGlobalAnsi returns IntPtr.Zero for it.
               Dim nPtr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lSize)))
               ' PtrToStructure always reads the full structure size, 1010 bytes, from the
               ' buffer. A shorter input is padded with spaces to that length so that every
               ' field is filled from the string.
               Dim o As Object = Runtime.InteropServices.Marshal.PtrToStructure(nPtr, Me.GetType)
               ' PtrToStructure returns Nothing when the pointer is IntPtr.Zero, which happens
               ' when str is Nothing. In that case the result is a default HPStruct whose arrays
               ' are all Nothing instead of blank text.
               Dim [structure] As HPStruct = If(o Is Nothing, New HPStruct(), CType(o, HPStruct))
               ' For IntPtr.Zero, FreeHGlobal does nothing, so the Nothing-input path reaches this
               ' line without error.
               Runtime.InteropServices.Marshal.FreeHGlobal(nPtr)
               Return [structure]

            Catch ex As Exception

               ' Uses the same reporting pattern as AsString: a message box, then an
               ' ApplicationException that holds the original message and stack trace as text.
               MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
               Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

            End Try

         End Function

         ''' <summary>
         ''' Turns raw record bytes into a string with one character per byte. It is Shared and
         ''' depends only on its argument and on the marshalled size of sHPInt.
         ''' </summary>
         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

            Try
               ' lSize is used only when byteArray is Nothing. It sets how many spaces are
               ' returned in that case.
               Dim lSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)

               If byteArray Is Nothing Then
                  ' Space(1) converted to Char is a single space, repeated lSize times. A missing
                  ' byte array therefore produces a blank line the size of sHPInt instead of an
                  ' error. An empty array takes the other branch and returns an empty string.
                  Return New String(CType(Space(1), Char), lSize)
               Else
                  Dim s As New System.Text.StringBuilder
                  For Each b As Byte In byteArray
                     ' Chr returns values 0–127 unchanged. Values 128–255 are interpreted through
                     ' the current ANSI code page, the same page StringToHGlobalAnsi uses in
                     ' FromString.
                     s.Append(Chr(b))
                  Next
                  Return s.ToString
               End If

            Catch ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
               Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try

         End Function

         ''' <summary>
         ''' Encodes text as UTF-16 little-endian with no byte order mark, two bytes per character.
         ''' For example, "abc" gives six bytes. ByteArrayToString reads one byte per character, so
         ''' passing this output to it does not give back the original string.
         ''' </summary>
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()

            Try
               Dim encoding As New System.Text.UnicodeEncoding
               ' A Nothing str makes GetBytes throw an ArgumentNullException. The Catch below
               ' reports it and rethrows it as an ApplicationException.
               Return encoding.GetBytes(str)
            Catch ex As Exception
               ' Reports failures the same way as the other helpers, with a message box followed
               ' by an ApplicationException.
               MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
               Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try

         End Function


      End Structure

   End structure

End Class
