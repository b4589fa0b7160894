Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text

Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

#Region " Volunteer Structures "

#Region " VENDOR "

	''' <summary>
	''' Structure for VENDOR masterfile
	''' </summary>
	''' <remarks></remarks>
	Partial Public Structure VENDOR
		Implements IMasterfileRetriever

		''' <summary>
		''' Helper structure for QDBI dataformat
		''' </summary>
		''' <remarks></remarks>
		<StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)>
		Private Structure QDBIStruct
			' length=3
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Dist As Char()
			' length=6
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No As Char()
			' length=30
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name As Char()
			' length=30
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Addr1 As Char()
			' length=30
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Addr2 As Char()
			' length=30
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Addr3 As Char()
			' length=18
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend City As Char()
			' length=2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend State As Char()
			' length=10
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Zip As Char()
			' length=30
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Rname As Char()
			' length=30
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Raddr1 As Char()
			' length=30
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Raddr2 As Char()
			' length=30
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Raddr3 As Char()
			' length=18
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend Rcity As Char()
			' length=2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Rstate As Char()
			' length=10
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Rzip As Char()
			' length=1
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ve1099Flag As Char()
			' length=1
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HoldPymt As Char()
			' length=10
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend IdNo As Char()
			' length=30
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Ve1099Name As Char()
			' length=1
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Deleted As Char()
			' length=1
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ve1099Preset As Char()
			' length=20
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Contact As Char()
			' length=3
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PhoneAc As Char()
			' length=7
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend PhoneNo As Char()
			' length=30
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Comment As Char()
			' length=8
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Rating As Char()
			' length=2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TermsTime As Char()
			' length=5
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend TermsPcnt As Char()
			' length=7
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend UTaxRate_1 As Char()
			' length=7
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend UTaxRate_2 As Char()
			' length=8
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UTOb1 As Char()
			' length=8
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UTSo1 As Char()
			' length=8
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UTOb2 As Char()
			' length=8
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UTSo2 As Char()
			' length=8
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RevCashOb As Char()
			' length=2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VendorType As Char()
			' length=4
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Category As Char()
			' length=3
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend FaxAc As Char()
			' length=7
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend FaxNo As Char()
			' length=8
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateUsed As Char()
			' length=8
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate As Char()
			' length=8
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId As Char()
			' length=8
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime As Char()
			' length=9
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn As Char()
			' length=1
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MsgFlag As Char()
			' length=1
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend UtDftFlag As Char()
			' length=2
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ShipPct As Char()

			''' <summary>
			''' Converts the structure to string representation
			''' </summary>
			''' <returns>String</returns>
			''' <remarks></remarks>
			Friend Function AsString() As String

				' funcName is spliced into both the message box text and the exception text, so
				' the two always name the same method.
				Const funcName As String = "AsString"

				Try

					' With Pack 1 and ANSI marshaling each Char takes one byte, so n is the sum of
					' the SizeConst widths: 543 bytes for this layout. Both the unmanaged buffer
					' and the byte array use this one size.
					Dim n As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
					' The upper bound is n minus one, so the array holds exactly n bytes, indexes
					' 0 through 542.
					Dim byteArray(0 To (Marshal.SizeOf(Me) - 1)) As Byte

					Dim ptr As IntPtr = Marshal.AllocHGlobal(n)
					Try
						' StructureToPtr writes each Char array at its fixed offset, turning its
						' characters into single ANSI bytes, and Copy then moves all n bytes into
						' the managed array.
						Marshal.StructureToPtr(Me, ptr, True)
						Marshal.Copy(ptr, byteArray, 0, n)
					Finally
						' Freeing in Finally releases the unmanaged buffer whether or not the copy
						' succeeded, while the outer Catch still sees any failure.
						Marshal.FreeHGlobal(ptr)
					End Try

					' Each byte becomes one character, so the returned string is n characters
					' long, with every field at the same offset it has in the structure.
					Return ByteArrayToString(byteArray)

				Catch ex As Exception
					' The message box blocks until it is closed. The ApplicationException then
					' carries the original message and stack trace only as text.
					MsgBox("Error in Internal " & funcName & ".  Class>GLDSYS and structure>VENDOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal " & funcName & ".  Class>GLDSYS and structure>VENDOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try

			End Function

			''' <summary>
			''' Fills in the structure from string representation
			''' </summary>
			''' <param name="str">String representation of the structure</param>
			''' <returns>Filled structure</returns>
			''' <remarks></remarks>
			Friend Function FromString(str As String) As QDBIStruct

				Const funcName As String = "FromString"

				Try

					Dim myTemp As QDBIStruct

					' Me supplies only the size and type here. The parsed record is returned, and
					' Me is left as it was.
					Dim n As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)

					' PadRight extends a short str with spaces to n characters, so PtrToStructure
					' never reads past the text. For example, a 10-character str becomes 543
					' characters, and the last 533 bytes are spaces. A longer str is not cut, but
					' only its first n bytes are read.
					Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(n)))

					' PtrToStructure copies n bytes from the buffer into a new boxed QDBIStruct,
					' filling each Char array from its fixed offset.
					Dim tmpObject As Object = Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
					' If no object comes back, a default QDBIStruct with unset Char arrays is used
					' instead.
					myTemp = If(tmpObject Is Nothing, New QDBIStruct(), DirectCast(tmpObject, QDBIStruct))

					' The buffer from StringToHGlobalAnsi is released only after the copy, since
					' PtrToStructure reads from it.
					Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

					Return myTemp

				Catch ex As Exception
					MsgBox("Error in Internal " & funcName & ".  Class>GLDSYS and structure>VENDOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal " & funcName & ".  Class>GLDSYS and structure>VENDOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try

			End Function

			''' <summary>
			''' Converts byte array to string without trimming the extra characters
			''' </summary>
			''' <param name="byteArray">Byte array to convert</param>
			''' <returns>String representation of byte array</returns>
			''' <remarks></remarks>
			Private Shared Function ByteArrayToString(byteArray As Byte()) As String

				Const funcName As String = "ByteArrayToString"

				Dim str As String

				Try

					' sQDBIInt holds a QDBIStruct, so this is the record width whatever its fields
					' currently contain.
					Dim size As Integer = Marshal.SizeOf(sQDBIInt)

					' A Nothing array gives a string of spaces of the full record width, so
					' callers still get a fixed-width result.
					If byteArray Is Nothing Then
						str = New String(CChar(Space(1)), size)
						Return str
					End If

					Dim builder As New StringBuilder()

					For Each b As Byte In byteArray
						' Chr maps each byte to one character, sending bytes above 127 through the
						' current ANSI code page, so the output length equals the array length.
						builder.Append(Chr(b))
					Next

					Return builder.ToString

				Catch ex As Exception
					MsgBox("Error in " & funcName & ".  Class>GLDSYS and structure>VENDOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in " & funcName & ".  Class>GLDSYS and structure>VENDOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try

			End Function

			''' <summary>
			''' Converts string to byte array
			''' </summary>
			''' <param name="str">String to convert</param>
			''' <returns>Byte array</returns>
			''' <remarks></remarks>
			Private Shared Function StringToByteArray(str As String) As Byte()

				Const funcName As String = "StringToByteArray"

				Try

					' UnicodeEncoding is UTF-16 little-endian with two bytes per character, so a
					' 543-character string gives 1086 bytes. A Nothing str makes GetBytes raise,
					' which the Catch reports and rethrows.
					Dim unicodeEncoder As New UnicodeEncoding()

					Return unicodeEncoder.GetBytes(str)

				Catch ex As Exception
					MsgBox("Error in " & funcName & ".  Class>GLDSYS and structure>VENDOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in " & funcName & ".  Class>GLDSYS and structure>VENDOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try

			End Function
		End Structure

	End Structure

#End Region ' VENDOR

#Region " VOL_DED_PAYMENT "
    ''' <summary>
    ''' Structure for VOL_DED_PAYMENT masterfile
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Structure VOL_DED_PAYMENT
        Implements IMasterfileRetriever

        ''' <summary>
        ''' AsString writes none of these three fields into either record layout, so they exist only
        ''' in the in-memory value.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Initializes a VOL_DED_PAYMENT object
        ''' </summary>
        ''' <param name="dummy"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal dummy As String)
            ' The dummy argument is not read. The constructor only creates Tag and ExtraData,
            ' which a default structure value leaves as Nothing.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

	''' <summary>
	''' Disk Layout Label DI-GL 
	''' </summary>
	Public DiGl As String
	''' <summary>
	''' DEDUCTION PAYMENT 
	''' </summary>
	Public No As String
	''' <summary>
	''' Date Paid 
	''' </summary>
	Public DatePaid As Date
	''' <summary>
	''' WARRENT/CHECK NUMBER 
	''' </summary>
	Public WrNo As String
	''' <summary>
	''' DIST/NO OF REFERENCED DEDN 
	''' </summary>
	Public DiNoRef As String
	''' <summary>
	''' Vendor NO 
	''' </summary>
	Public VdNo As String
	''' <summary>
	''' Account Class 
	''' </summary>
	Public Acctclass As String
	''' <summary>
	''' Net Pay Amount 
	''' </summary>
	Public Amount As Double
	''' <summary>
	''' Pay Year 
	''' </summary>
	Public PdYy As String
	''' <summary>
	''' Pay Month 
	''' </summary>
	Public PdMm As String
	''' <summary>
	''' Pay Cycle 
	''' </summary>
	Public PdCycle As String
	''' <summary>
	''' Audit Date of record
	''' </summary>
	Public AuditDate As Date
	''' <summary>
	''' Audit ID of record
	''' </summary>
	Public AuditId As String
	''' <summary>
	''' Audit time of record
	''' </summary>
	Public AuditTime As Integer 

	''' <summary>
	''' Every instance shares these two buffers. AsString fills their fields on each call and
	''' serializes them before it returns, so each call overwrites what the previous call left
	''' there.
	''' </summary>
	Private Shared sHPInt As HPStruct = New HPStruct()
	Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

#Region " Internal Structures "

	''' <summary>
	''' Gets the size of the record based on the data format passed in
	''' </summary>
	Public Shared Function GetSize(DataFormatString As String) As Integer

		Dim myLength As Integer

		' The format name is trimmed and upper-cased, so " qdbi " selects the QDBI width. Any
		' other value, including an empty one, measures the original layout.
		If Trim(UCase(DataFormatString)) = "QDBI" Then
			Try

				' Marshal.SizeOf depends on the buffer's type, not its contents, so the width is
				' the same before and after any AsString call.
				myLength = Marshal.SizeOf(sQDBIInt)
			Catch ex As Exception
				MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		Else
			Try

				myLength = Marshal.SizeOf(sHPInt)
			Catch ex As Exception
				MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		End If

		Return myLength

	End Function


	''' <summary>
	''' Converts the structure to string representation. Uses either data format passed in or FileHandle data formatted
	''' </summary>
	''' <param name="DataFormatString">Data format to convert to</param>
	''' <returns>String</returns>
	''' <remarks></remarks>
	Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
		Const funcName As String = "AsString"

		' This is the same normalization GetSize uses, so the width GetSize reports and the layout
		' built here follow the same format choice.
		Dim formatString As String = Trim(UCase(DataFormatString))
		If formatString = "QDBI" Then
			Try

				' The With block fills the shared buffer's fields one by one. The buffer is
				' serialized only after every field is set, at the Return below.
				With sQDBIInt

					' Each string field follows one pattern. Nothing becomes spaces of the field
					' width, and a short value is padded, so "A" becomes "A  " for width 3.
					' PadRight never shortens, so a longer value reaches the converter as it is.
					If DiGl IsNot Nothing Then
						' DiGl goes through InflateString with width 3 and fill "0" here, but
						' through VBStrToHPStr with width 2 in the original layout. Change the two
						' branches separately.
						.DiGl = QSSHPNET.InflateString(DiGl.PadRight(3), 3, "0", False)
					Else
						.DiGl = QSSHPNET.InflateString(Space(3), 3, "0", False)
					End If


					If No IsNot Nothing Then
						.No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
					Else
						.No = QSSHPNET.VBStrToHPStr(Space(6), 6)
					End If


					' Date is a value type, so there is no Nothing case, and an unset DatePaid is
					' passed as the default date. QDBI dates use VBDateToHPUnsignedNum, and the
					' original layout uses VBDateToCOMP.
					.DatePaid = QSSHPNET.VBDateToHPUnsignedNum(DatePaid)

					If WrNo IsNot Nothing Then
						.WrNo = QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8)
					Else
						.WrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
					End If


					If DiNoRef IsNot Nothing Then
						' DiNoRef, like DiGl, is widened to 3 through InflateString in this layout
						' only, and stays at width 2 in the original.
						.DiNoRef = QSSHPNET.InflateString(DiNoRef.PadRight(3), 3, "0", False)
					Else
						.DiNoRef = QSSHPNET.InflateString(Space(3), 3, "0", False)
					End If


					If VdNo IsNot Nothing Then
						.VdNo = QSSHPNET.VBStrToHPStr(VdNo.PadRight(4), 4)
					Else
						.VdNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
					End If


					If Acctclass IsNot Nothing Then
						' Acctclass is 50 characters wide here and 40 in the original layout.
						.Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50)
					Else
						.Acctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
					End If


					' Amount is passed 13 and 2 in both layouts, but through VarToQDBISignedNum
					' here and VarToCOMP3 in the original. A conversion failure aborts the whole
					' record through the Catch.
					.Amount = QSSHPNET.VarToQDBISignedNum(Amount, 13, 2)

					If PdYy IsNot Nothing Then
						.PdYy = QSSHPNET.VBStrToHPStr(PdYy.PadRight(2), 2)
					Else
						.PdYy = QSSHPNET.VBStrToHPStr(Space(2), 2)
					End If


					If PdMm IsNot Nothing Then
						.PdMm = QSSHPNET.VBStrToHPStr(PdMm.PadRight(2), 2)
					Else
						.PdMm = QSSHPNET.VBStrToHPStr(Space(2), 2)
					End If


					If PdCycle IsNot Nothing Then
						.PdCycle = QSSHPNET.VBStrToHPStr(PdCycle.PadRight(2), 2)
					Else
						.PdCycle = QSSHPNET.VBStrToHPStr(Space(2), 2)
					End If


					.AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)

					If AuditId IsNot Nothing Then
						' AuditId is 8 characters wide here and 4 in the original layout.
						.AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
					Else
						.AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
					End If


					' AuditTime is passed 8 and 0 in both layouts, through VarToHPUnsignedNum here
					' and VarToCOMP in the original.
					.AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)

				End With

				' This serializes the shared buffer that was just filled, so the returned string
				' reflects this call's field values.
				Return sQDBIInt.AsString()

			Catch ex As Exception
				' Any failure in this branch, including a converter raising, shows a blocking
				' message box and then rethrows as ApplicationException, so no partial string is
				' returned.
				MsgBox("Error in public " & funcName & ".  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New ApplicationException("Error in public " & funcName & ".  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		Else
			Try

				With sHPInt

					If DiGl IsNot Nothing Then
						.DiGl = QSSHPNET.VBStrToHPStr(DiGl.PadRight(2), 2)
					Else
						.DiGl = QSSHPNET.VBStrToHPStr(Space(2), 2)
					End If


					If No IsNot Nothing Then
						.No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
					Else
						.No = QSSHPNET.VBStrToHPStr(Space(6), 6)
					End If


					.DatePaid = QSSHPNET.VBDateToCOMP(DatePaid)

					If WrNo IsNot Nothing Then
						.WrNo = QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8)
					Else
						.WrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
					End If


					If DiNoRef IsNot Nothing Then
						.DiNoRef = QSSHPNET.VBStrToHPStr(DiNoRef.PadRight(2), 2)
					Else
						.DiNoRef = QSSHPNET.VBStrToHPStr(Space(2), 2)
					End If


					If VdNo IsNot Nothing Then
						.VdNo = QSSHPNET.VBStrToHPStr(VdNo.PadRight(4), 4)
					Else
						.VdNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
					End If


					If Acctclass IsNot Nothing Then
						.Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40), 40)
					Else
						.Acctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
					End If


					.Amount = QSSHPNET.VarToCOMP3(Amount, 13, 2)

					If PdYy IsNot Nothing Then
						.PdYy = QSSHPNET.VBStrToHPStr(PdYy.PadRight(2), 2)
					Else
						.PdYy = QSSHPNET.VBStrToHPStr(Space(2), 2)
					End If


					If PdMm IsNot Nothing Then
						.PdMm = QSSHPNET.VBStrToHPStr(PdMm.PadRight(2), 2)
					Else
						.PdMm = QSSHPNET.VBStrToHPStr(Space(2), 2)
					End If


					If PdCycle IsNot Nothing Then
						.PdCycle = QSSHPNET.VBStrToHPStr(PdCycle.PadRight(2), 2)
					Else
						.PdCycle = QSSHPNET.VBStrToHPStr(Space(2), 2)
					End If


					.AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)

					If AuditId IsNot Nothing Then
						.AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
					Else
						.AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
					End If


					.AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)

				End With

				' The original layout is serialized from its own shared buffer, filled by the With
				' block just above.
				Return sHPInt.AsString()

			Catch ex As Exception
				MsgBox("Error in public " & funcName & ".  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New ApplicationException("Error in public " & funcName & ".  Class>GLDSYS and structure>VOL_DED_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		End If

	End Function

#End Region ' Internal Structures

	End Structure
#End Region ' VOL_DED_PAYMENT
#End Region ' Volunteer Structures

End Class
