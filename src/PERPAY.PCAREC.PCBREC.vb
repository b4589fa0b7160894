' Converts a fixed-layout QDBI record to and from a string with one character per byte, and
' declares a record structure of public fields with a shared size lookup for its two byte layouts.
' AsString copies the structure into unmanaged memory, reads those bytes back out and maps each
' byte to a character. FromString does the reverse: it copies the string as ANSI into unmanaged
' memory and reads a structure from it. GetSize measures a shared default instance of either the
' QDBI or the HP layout. Each method that traps an exception shows it in a message box and then
' rethrows it as an ApplicationException.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

	Partial Public Structure PCAREC
		Implements IMasterfileRetriever

		Partial Private Structure QDBIStruct
			''' <summary>
			''' Marshal.SizeOf gives the unmanaged layout size, not the managed size, so the
			''' resulting string is exactly as long as the record's byte image.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim Size As Integer = Marshal.SizeOf(Me)
					' Visual Basic array bounds are inclusive, so an upper bound of Size - 1 gives
					' exactly Size bytes; for example, a 40-byte layout gives indexes 0 to 39.
					Dim Array(Marshal.SizeOf(Me) - 1) As Byte
					Dim Ptr As IntPtr = Marshal.AllocHGlobal(Size)
					Try
						' This writes the structure's marshaled form into the new block, and
						' Marshal.Copy then moves those Size bytes into the managed array.
						Marshal.StructureToPtr(Me, Ptr, True)
						Marshal.Copy(Ptr, Array, 0, Size)
					Finally
						' The Finally releases the unmanaged block even when marshaling or copying
						' throws.
						Marshal.FreeHGlobal(Ptr)
					End Try
					' Each byte becomes one character, so the string length equals the record
					' size.
					AsString = ByteArrayToString(Array)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PCAREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PCAREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Returns a new structure built from the string and leaves Me unchanged; Me only
			''' supplies the size and the type.
			''' </summary>
			Friend Function FromString(str As String) As QDBIStruct
				Try
					Dim Size As Integer = Marshal.SizeOf(Me)
					' PadRight never shortens, so a longer string is copied whole and only its
					' first Size bytes are read. Nothing is passed through without padding.
					Dim StrPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
					' PtrToStructure reads the full record size from the ANSI copy, so the string
					' must hold one character per byte, as AsString builds it. A shorter string is
					' first padded with spaces to the length of the record layout.
					Dim LocalStruct As QDBIStruct = Marshal.PtrToStructure(StrPtr, Me.GetType)
					' The block is released only after PtrToStructure has copied its contents into
					' the managed structure.
					Marshal.FreeHGlobal(StrPtr)
					FromString = LocalStruct
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PCAREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PCAREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Builds the string one character at a time, using whatever character Chr returns for
			''' each byte value.
			''' </summary>
			Private Shared Function ByteArrayToString(byteArray() As Byte) As String
				Try
					Dim Size As Integer = Marshal.SizeOf(sQDBIInt)
					' A Nothing array yields spaces as long as the QDBI layout, the same length
					' AsString produces for a real record.
					If byteArray Is Nothing Then Return New String(CChar(Space(1)), Size)
					Dim i As Integer
					Dim str As String = ""
					' Each Byte is widened to the Integer loop variable before it is passed to
					' Chr.
					For Each i In byteArray
						str += Chr(i).ToString
					Next
					Return str
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PCAREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PCAREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' UnicodeEncoding writes UTF-16 little-endian at two bytes per character, so a
			''' 10-character string gives 20 bytes, unlike the one-byte-per-character form used by
			''' AsString.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim BytArr() As Byte = (New UnicodeEncoding).GetBytes(str)
					Return BytArr
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PCAREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PCAREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function
		End Structure
	End Structure

	Partial Public Structure PCBREC
		Implements IMasterfileRetriever

		''' <summary>
		''' Tag, ExtraData and the array fields stay Nothing in a default-initialized structure;
		''' only the String constructor allocates them.
		''' </summary>
		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)
		Public IsDirty As Boolean
		Public PcbDiNo As Integer
		Public PcbSsn As Integer
		Public PcbRecNumber As Integer
		Public PcbRecType As String
		Public PcbCRecCnt As Integer
		Public PcbVersion As String
		Public PcbPosition As Integer
		Public PcbContractType As String
		Public PcbContractNum As Integer
		Public PcbContractEvent As Integer
		Public PcbSeqNo As Integer
		Public PcbRate As Double
		Public PcbUnits As Double
		Public PcbRateType As String
		Public PcbUnitType As String
		Public PcbPayType As String
		Public PcbStaDedProfile As String
		Public PcbPaySchedule As String
		Public PcbPayrollBeg As String
		Public PcbPayrollEnd As String
		Public PcbRetBase As Double
		Public PcbRetCodes As String
		Public PcbDateBeginMdcy As DateTime
		Public PcbDateEndMdcy As DateTime
		Public PcbContractPay As Double
		Public PcbContractCtrl As Integer
		Public PcbContractAdj As Double
		Public PcbWorkSched As String
		Public PcbUserField As String
		Public PcbActive As String
		Public PcbDisposition As String
		Public PcbSui As String
		Public PcbBen As String
		Public PcbFicaGroup As String
		Public PcbPosFlag As String
		Public PcbOvertimeType As String
		Public PcbPU As String
		Public PcbSource As String
		Public PcbCopied As String
		Public PcbRetOverAdj As String
		Public PcbPppcalcOverride As String
		Public PcbLink2PcSeq As String
		Public PcbCapersScType As String
		Public PcbMf As String
		Public PcbExtGross As Double
		Public PcbAdjAmt As Double
		Public PcbAdjGross As Double
		Public PcbPayCycle As String
		Public PcbPayDefer As String
		Public PcbPayClass As String
		Public PcbPayrollNumber As String
		Public PcbNoPaid As Integer
		Public PcbNoWork As Integer
		Public PcbMaxSubj As Integer
		''' <summary>
		''' VBFixedArray(19) sets an upper bound of 19, which gives 20 elements and matches ReDim
		''' PcbSubj(19) in the constructor.
		''' </summary>
		<ArraySize(19), VBFixedArray(19)> Public PcbSubj() As String
		Public PcbRetAdj As Object
		''' <summary>
		''' The arrays from here down use an upper bound of 1, so each has indexes 0 and 1.
		''' </summary>
		<ArraySize(1), VBFixedArray(1)> Public PcbRetRule() As Integer
		<ArraySize(1), VBFixedArray(1)> Public PcbRetOpt() As String
		<ArraySize(1), VBFixedArray(1)> Public PcbRetSGross() As Double
		<ArraySize(1), VBFixedArray(1)> Public PcbRetSPaid() As Double
		<ArraySize(1), VBFixedArray(1)> Public PcbRetSTs() As Double
		<ArraySize(1), VBFixedArray(1)> Public PcbRetSEmpr() As Double
		<ArraySize(1), VBFixedArray(1)> Public PcbRetroSGross() As Double
		<ArraySize(1), VBFixedArray(1)> Public PcbRetSEmprEmpr() As Double
		<ArraySize(1), VBFixedArray(1)> Public PcbRetSEeRate() As Object
		<ArraySize(1), VBFixedArray(1)> Public PcbRetSErRate() As Object
		Public PcbBalOfContract As String
		Public PcbDateGenFlag As String
		Public PcbWorkDays As Double
		Public PcbAuditValidFlag As String
		Public PcbAuditId As String
		Public PcbAuditDate As DateTime
		Public PcbRfu As String

		''' <summary>
		''' These default instances are used only for Marshal.SizeOf, in GetSize and
		''' ByteArrayToString, and their field values play no part.
		''' </summary>
		Private Shared sHPInt As HPStruct = Nothing
		Private Shared sQDBIInt As QDBIStruct = Nothing

		''' <summary>
		''' A structure cannot declare its own parameterless constructor, so this String overload
		''' allocates the reference fields and ignores its argument. Each ReDim bound matches the
		''' corresponding VBFixedArray size.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
			ReDim PcbSubj(19)
			ReDim PcbRetRule(1)
			ReDim PcbRetOpt(1)
			ReDim PcbRetSGross(1)
			ReDim PcbRetSPaid(1)
			ReDim PcbRetSTs(1)
			ReDim PcbRetSEmpr(1)
			ReDim PcbRetroSGross(1)
			ReDim PcbRetSEmprEmpr(1)
			ReDim PcbRetSEeRate(1)
			ReDim PcbRetSErRate(1)
		End Sub

		''' <summary>
		''' "QDBI", after trimming and upper-casing, selects that layout; any other value,
		''' including an empty string or Nothing, returns the HP size.
		''' </summary>
		Public Shared Function GetSize(DataFormatString As String) As Integer
			' UCase runs before Trim, so " qdbi " also selects the QDBI layout.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					GetSize = Marshal.SizeOf(sQDBIInt)
				Catch ex As Exception
					' In either branch the dialog appears first and the rethrow follows, so the
					' caller receives an ApplicationException rather than the original exception
					' type.
					MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PCBREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PCBREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			Else
				Try
					' Marshal.SizeOf on the boxed HP instance measures its unmanaged layout.
					GetSize = Marshal.SizeOf(sHPInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PCBREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PCBREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End If
		End Function
	End Structure

End Class
