' Decodes one fixed-layout text record into the decimal/variable form of TEN99_MISC_ADDTL,
' choosing a QDBI layout or a default HP layout by the format string. FromString parses the string
' into an intermediate fixed-width structure, sQDBIInt or sHPInt, and then converts each field
' through QSSHPNET helpers into a new structure: year, two codes, audit id, date and time, twenty
' descriptions, twenty amounts and four trailing text fields. StringToObject and ObjectToString
' expose this conversion, and AsString, through IMasterfileRetriever so callers can work with the
' interface alone. The nested HPStruct declares the HP layout as fixed-size character arrays and
' turns itself back into a string by marshaling to unmanaged memory. Errors in either direction
' are shown in a message box and then rethrown as ApplicationException.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class GLDSYS


#Region " Structures "

#Region " Tax Data - TENMAFL - TEN99_MISC_ADDTL (2024) "

	Partial Public Structure TEN99_MISC_ADDTL
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

		''' <summary>
		''' Create a decimal/variable version of this structure from a QDBI-compatible string of this structure.
		''' </summary>
		''' <param name="str">String.  The QDBI-compatible string.</param>
		''' <param name="DataFormatString">String.  The requested data format.</param>
		''' <returns>Structure (variable/decimal).  The decimal/variable version from the passed-in string.</returns>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TEN99_MISC_ADDTL

			' Any failure in the parse or in a field conversion, including a short or malformed
			' input string, lands in the Catch below, so callers see a single exception type.
			Try
				' A fresh structure is filled and returned, while the parsed intermediate stays in
				' sQDBIInt or sHPInt. The assignments below index TnmaDesc and TnmaAmount from 0
				' to 19, so they rely on this constructor leaving both with at least twenty slots;
				' otherwise the write throws and is rethrown from the Catch.
				Dim oReturnValue As New TEN99_MISC_ADDTL(Nothing)


				' Matching ignores case and surrounding spaces, so " qdbi" picks the QDBI branch;
				' every other value, including an empty string, falls to Case Else and is read as
				' the HP layout.
				Select Case Trim(UCase(DataFormatString))

					Case "QDBI"

						' sQDBIInt is not declared in this method, so the parse result stays
						' assigned after the call returns and is overwritten by the next QDBI
						' call.
						sQDBIInt = sQDBIInt.FromString(str)

						' Only this branch passes the tax year through QDBIYearToVBStr with "XX";
						' the HP branch copies its two characters as text.
						oReturnValue.TnmaTaxYr = QSSHPNET.QDBIYearToVBStr(sQDBIInt.TnmaTaxYr, "XX")
						' DeflateString with 2, "0" and True is applied to TnmaDiNo only in the
						' QDBI branch, so the two formats can yield different strings for the same
						' stored code.
						oReturnValue.TnmaDiNo = QSSHPNET.DeflateString(sQDBIInt.TnmaDiNo, 2, "0", True)
						oReturnValue.TnmaVeNo = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaVeNo)
						oReturnValue.TnmaAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaAuditId)
						' Audit date and time go through the same unsigned-number helpers in both
						' branches, with time given 0 as its second argument, so these two fields
						' decode identically whatever the format.
						oReturnValue.TnmaAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.TnmaAuditDate)
						oReturnValue.TnmaAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TnmaAuditTime, 0)
						' The numbered fields TnmaDesc_1 to TnmaDesc_20 map to zero-based slots,
						' so field n lands in TnmaDesc(n - 1); a new description field needs a
						' line here and a matching one in the HP branch.
						oReturnValue.TnmaDesc(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_1)
						oReturnValue.TnmaDesc(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_2)
						oReturnValue.TnmaDesc(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_3)
						oReturnValue.TnmaDesc(3) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_4)
						oReturnValue.TnmaDesc(4) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_5)
						oReturnValue.TnmaDesc(5) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_6)
						oReturnValue.TnmaDesc(6) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_7)
						oReturnValue.TnmaDesc(7) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_8)
						oReturnValue.TnmaDesc(8) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_9)
						oReturnValue.TnmaDesc(9) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_10)
						oReturnValue.TnmaDesc(10) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_11)
						oReturnValue.TnmaDesc(11) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_12)
						oReturnValue.TnmaDesc(12) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_13)
						oReturnValue.TnmaDesc(13) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_14)
						oReturnValue.TnmaDesc(14) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_15)
						oReturnValue.TnmaDesc(15) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_16)
						oReturnValue.TnmaDesc(16) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_17)
						oReturnValue.TnmaDesc(17) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_18)
						oReturnValue.TnmaDesc(18) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_19)
						oReturnValue.TnmaDesc(19) = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaDesc_20)
						' Amounts are read as QDBI signed numbers with 2 as the second argument,
						' the same value the HP branch passes last to COMP3ToVar; again
						' TnmaAmount_n goes to TnmaAmount(n - 1).
						oReturnValue.TnmaAmount(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_1, 2)
						oReturnValue.TnmaAmount(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_2, 2)
						oReturnValue.TnmaAmount(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_3, 2)
						oReturnValue.TnmaAmount(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_4, 2)
						oReturnValue.TnmaAmount(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_5, 2)
						oReturnValue.TnmaAmount(5) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_6, 2)
						oReturnValue.TnmaAmount(6) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_7, 2)
						oReturnValue.TnmaAmount(7) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_8, 2)
						oReturnValue.TnmaAmount(8) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_9, 2)
						oReturnValue.TnmaAmount(9) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_10, 2)
						oReturnValue.TnmaAmount(10) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_11, 2)
						oReturnValue.TnmaAmount(11) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_12, 2)
						oReturnValue.TnmaAmount(12) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_13, 2)
						oReturnValue.TnmaAmount(13) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_14, 2)
						oReturnValue.TnmaAmount(14) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_15, 2)
						oReturnValue.TnmaAmount(15) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_16, 2)
						oReturnValue.TnmaAmount(16) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_17, 2)
						oReturnValue.TnmaAmount(17) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_18, 2)
						oReturnValue.TnmaAmount(18) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_19, 2)
						oReturnValue.TnmaAmount(19) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.TnmaAmount_20, 2)
						' The four trailing text fields are converted the same way in both
						' branches.
						oReturnValue.TnmaStateCode = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaStateCode)
						oReturnValue.Tnma2ndTinNotice = QSSHPNET.HPStrToVBStr(sQDBIInt.Tnma2ndTinNotice)
						oReturnValue.TnmaMiscFlagsRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaMiscFlagsRfu)
						oReturnValue.TnmaRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.TnmaRfu)

					' The HP layout is the fallback and the only path for any format string other
					' than QDBI.
					Case Else

						' sHPInt is likewise not local, so this parse also leaves its result
						' assigned after the call. Each of its fields is a fixed-length character
						' array sized by the MarshalAs attributes in HPStruct.
						sHPInt = sHPInt.FromString(str)

						' Here every text field, tax year and TnmaDiNo included, is only passed
						' through HPStrToVBStr, with no padding or year handling.
						oReturnValue.TnmaTaxYr = QSSHPNET.HPStrToVBStr(sHPInt.TnmaTaxYr)
						oReturnValue.TnmaDiNo = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDiNo)
						oReturnValue.TnmaVeNo = QSSHPNET.HPStrToVBStr(sHPInt.TnmaVeNo)
						oReturnValue.TnmaAuditId = QSSHPNET.HPStrToVBStr(sHPInt.TnmaAuditId)

						oReturnValue.TnmaAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sHPInt.TnmaAuditDate)
						oReturnValue.TnmaAuditTime = QSSHPNET.HPUnsignedNumToVar(sHPInt.TnmaAuditTime, 0)
						oReturnValue.TnmaDesc(0) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_1)
						oReturnValue.TnmaDesc(1) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_2)
						oReturnValue.TnmaDesc(2) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_3)
						oReturnValue.TnmaDesc(3) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_4)
						oReturnValue.TnmaDesc(4) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_5)
						oReturnValue.TnmaDesc(5) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_6)
						oReturnValue.TnmaDesc(6) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_7)
						oReturnValue.TnmaDesc(7) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_8)
						oReturnValue.TnmaDesc(8) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_9)
						oReturnValue.TnmaDesc(9) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_10)
						oReturnValue.TnmaDesc(10) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_11)
						oReturnValue.TnmaDesc(11) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_12)
						oReturnValue.TnmaDesc(12) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_13)
						oReturnValue.TnmaDesc(13) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_14)
						oReturnValue.TnmaDesc(14) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_15)
						oReturnValue.TnmaDesc(15) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_16)
						oReturnValue.TnmaDesc(16) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_17)
						oReturnValue.TnmaDesc(17) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_18)
						oReturnValue.TnmaDesc(18) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_19)
						oReturnValue.TnmaDesc(19) = QSSHPNET.HPStrToVBStr(sHPInt.TnmaDesc_20)
						' Each HP amount occupies 7 characters, which in packed-decimal (COMP-3)
						' layout hold 13 digits plus a sign nibble; the arguments 11 and 2 are the
						' same for all twenty amounts.
						oReturnValue.TnmaAmount(0) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_1, 11, 2)
						oReturnValue.TnmaAmount(1) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_2, 11, 2)
						oReturnValue.TnmaAmount(2) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_3, 11, 2)
						oReturnValue.TnmaAmount(3) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_4, 11, 2)
						oReturnValue.TnmaAmount(4) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_5, 11, 2)
						oReturnValue.TnmaAmount(5) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_6, 11, 2)
						oReturnValue.TnmaAmount(6) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_7, 11, 2)
						oReturnValue.TnmaAmount(7) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_8, 11, 2)
						oReturnValue.TnmaAmount(8) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_9, 11, 2)
						oReturnValue.TnmaAmount(9) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_10, 11, 2)
						oReturnValue.TnmaAmount(10) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_11, 11, 2)
						oReturnValue.TnmaAmount(11) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_12, 11, 2)
						oReturnValue.TnmaAmount(12) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_13, 11, 2)
						oReturnValue.TnmaAmount(13) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_14, 11, 2)
						oReturnValue.TnmaAmount(14) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_15, 11, 2)
						oReturnValue.TnmaAmount(15) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_16, 11, 2)
						oReturnValue.TnmaAmount(16) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_17, 11, 2)
						oReturnValue.TnmaAmount(17) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_18, 11, 2)
						oReturnValue.TnmaAmount(18) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_19, 11, 2)
						oReturnValue.TnmaAmount(19) = QSSHPNET.COMP3ToVar(sHPInt.TnmaAmount_20, 11, 2)
						oReturnValue.TnmaStateCode = QSSHPNET.HPStrToVBStr(sHPInt.TnmaStateCode)
						oReturnValue.Tnma2ndTinNotice = QSSHPNET.HPStrToVBStr(sHPInt.Tnma2ndTinNotice)
						oReturnValue.TnmaMiscFlagsRfu = QSSHPNET.HPStrToVBStr(sHPInt.TnmaMiscFlagsRfu)
						oReturnValue.TnmaRfu = QSSHPNET.HPStrToVBStr(sHPInt.TnmaRfu)

				End Select


				' Assigning to the function name sets the return value; this is reached only when
				' every conversion has succeeded.
				FromString = oReturnValue
			Catch ex As Exception

				' The error is shown to the user in a modal message box, which waits to be closed
				' before the exception below is thrown.
				MsgBox("Error in Public FromString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" _
					& ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				' The new exception carries the original message and stack trace only as text in
				' its own message, with no inner exception, so callers cannot inspect the original
				' exception type.
				Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" _
					& ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

			End Try

		End Function

		''' <summary>
		''' The required ObjectToString signature from the IMasterfileRetriever interface. Calls to AsString are appropriate.
		''' </summary>
		''' <param name="obj">Object.  Not used.</param>
		''' <param name="DataFormatString">String.  The requested data format.</param>
		''' <returns>String.  The resulting string.</returns>
		Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
			' obj is ignored; the string always comes from this instance's own AsString with the
			' given format, so passing a different object changes nothing.
			Return Me.AsString(DataFormatString)
		End Function

		''' <summary>
		''' The required StringToObject signature from the IMasterfileRetriever interface. Calls to the other FromString are appropriate.
		''' </summary>
		''' <param name="str">String.  The system-formatted string.</param>
		''' <param name="DataFormatString">String.  The requested data format.</param>
		''' <returns>Object.  The decimal/variable version of this structure.</returns>
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
			' FromString returns a TEN99_MISC_ADDTL, which implements the interface; CType boxes
			' the structure, so the caller receives a boxed copy and changes to it reach no other
			' value.
			Return CType(FromString(str, DataFormatString), LorroZo.TELTANORNetBase.IMasterfileRetriever)
		End Function

#Region " HP Structure "


		''' <summary>
		''' A HP-style version of this structure, for the purpose of converting it to a string.
		''' </summary>
		Partial Private Structure HPStruct

            ''' <summary>
            ''' The SizeConst values fix each field's width in the marshaled layout; summed they
            ''' give 1052 elements per record: 34 for the first six fields, 600 for descriptions,
            ''' 140 for amounts and 278 for the last four. Changing any width shifts every later
            ''' field, so sHPInt.FromString and AsString must agree on it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TnmaTaxYr() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TnmaDiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend TnmaVeNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TnmaAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TnmaAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TnmaAuditTime() As Char
            ''' <summary>
            ''' Twenty 30-character description fields, read into TnmaDesc(0) through TnmaDesc(19)
            ''' by FromString.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_13() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_14() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_15() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_16() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_17() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_18() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_19() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TnmaDesc_20() As Char
            ''' <summary>
            ''' Twenty 7-character amount fields, decoded by COMP3ToVar in the HP branch of
            ''' FromString.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_13() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_14() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_15() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_16() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_17() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_18() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_19() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend TnmaAmount_20() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TnmaStateCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Tnma2ndTinNotice() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=19)>
            Friend TnmaMiscFlagsRfu() As Char
            ''' <summary>
            ''' At 256 characters TnmaRfu is the widest single field; FromString converts it as text
            ''' in both branches.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=256)>
            Friend TnmaRfu() As Char

			''' <summary>
			''' Creates a System-formatted string from this structure.
			''' </summary>
			''' <returns>String.  The system-formatted string.</returns>
			Friend Function AsString() As String

				Try
					' Marshal.SizeOf measures the size from the marshaled field layout, so it
					' follows any change to a SizeConst above; both the buffer and the unmanaged
					' block are sized from it.
					Dim thisLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' VB array bounds name the last index, so subtracting 1 gives exactly thisLen
					' bytes, matching the Copy below.
					Dim buffer((System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)) As Byte
					' AllocHGlobal returns unmanaged memory the garbage collector does not track,
					' which is why the Finally must free it on every path.
					Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(thisLen)

					Try
						' StructureToPtr writes each character array into the block at its fixed
						' offset, following the MarshalAs sizes; True asks the marshaler to
						' release any earlier contents of the block first.
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
						' The raw bytes are copied back into managed memory so the block can be
						' freed before the string is built.
						System.Runtime.InteropServices.Marshal.Copy(ptr, buffer, 0, thisLen)
						' The Finally frees the unmanaged block on this path, and also when StructureToPtr
						' or Copy throws.
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
					End Try

					' ByteArrayToString builds the system-formatted string from the managed copy
					' only, after FreeHGlobal has already run.
					Return ByteArrayToString(buffer)
				Catch ex As Exception

					' As in FromString, the error is shown in a modal box and then rethrown as
					' ApplicationException with the details folded into the message text.
					MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" _
					   & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" _
					   & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

				End Try

			End Function

		End Structure

#End Region

	End Structure

#End Region

#End Region

End Class
