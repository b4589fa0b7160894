' Defines a fixed-width 332-byte ANSI record layout and converts it to and from strings of the
' same width by copying it through unmanaged memory. It also defines a managed pay schedule record
' and a size lookup that picks one of two marshaled layouts by a format name. AsString copies the
' structure into a byte buffer and turns each byte into one character. FromString does the
' reverse, so a string from AsString round-trips with every field at the same offset. Each
' conversion shows a message box on failure and then throws an ApplicationException that holds the
' message and stack trace text.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Text
Imports LorroZo.TELTANORNetShared
Partial Public Class PERPAY

#Region "MASTERFILES"
#Region "M_PAY_NAME"
	Partial Public Structure M_PAY_NAME
		Implements IMasterfileRetriever
#Region "HELPER Structures"
		''' <summary>
		''' Sequential layout with Pack 1 adds no padding, and the Ansi charset marshals each Char
		''' as one byte. The byte counts therefore add up to 2+4+6+60+200+4+4+6+22+24 = 332, which
		''' is both Marshal.SizeOf and the string width.
		''' </summary>
		<StructLayoutAttribute(LayoutKind.Sequential, charset:=CharSet.Ansi, Pack:=1), Serializable()>
		Private Structure QDBIStruct

			''' <summary>
			''' Offsets 0–1 of the record.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend SeqNo() As Char

			''' <summary>
			''' Offsets 2–5.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
	Friend Yr() As Char

			''' <summary>
			''' Offsets 6–11.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
	Friend Paynam() As Char

			''' <summary>
			''' Ps_n begins at offset 12 + 6*(n-1), so Ps_1 is at 12–17 and Ps_10 at 66–71.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
	Friend Ps_1() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
	Friend Ps_2() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
	Friend Ps_3() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
	Friend Ps_4() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
	Friend Ps_5() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
	Friend Ps_6() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
	Friend Ps_7() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
	Friend Ps_8() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
	Friend Ps_9() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
	Friend Ps_10() As Char

			''' <summary>
			''' Pc_n begins at offset 72 + 2*(n-1), so Pc_1 is at 72–73 and Pc_100 (below) at
			''' 270–271.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_1() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_2() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_3() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_4() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_5() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_6() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_7() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_8() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_9() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_10() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_11() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_12() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_13() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_14() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_15() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_16() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_17() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_18() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_19() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_20() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_21() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_22() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_23() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_24() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_25() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_26() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_27() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_28() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_29() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_30() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_31() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_32() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_33() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_34() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_35() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_36() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_37() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_38() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_39() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_40() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_41() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_42() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_43() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_44() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_45() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_46() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_47() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_48() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_49() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_50() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_51() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_52() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_53() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_54() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_55() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_56() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_57() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_58() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_59() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_60() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_61() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_62() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_63() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_64() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_65() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_66() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_67() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_68() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_69() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_70() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_71() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_72() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_73() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_74() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_75() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_76() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_77() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_78() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_79() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_80() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_81() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_82() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_83() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_84() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_85() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_86() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_87() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_88() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_89() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_90() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_91() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_92() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_93() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_94() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_95() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_96() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_97() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_98() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_99() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend Pc_100() As Char

			''' <summary>
			''' The four one-byte fields that follow sit at offsets 272, 273, 274 and 275.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
	Friend CancelApd() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
	Friend IgnoreSpecialTax() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
	Friend User1() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
	Friend PrintLeave() As Char

			''' <summary>
			''' User3 is at 276–277 and User4 at 278–279.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend User3() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
	Friend User4() As Char

			''' <summary>
			''' Offsets 280–285.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
	Friend PdcRuleSet() As Char

			''' <summary>
			''' Offsets 286–307.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=22)>
	Friend Rfu() As Char

			''' <summary>
			''' The three eight-byte fields end the record: 308–315, 316–323 and 324–331.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
	Friend AuditId() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
	Friend AuditDate() As Char

			<MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
	Friend AuditTime() As Char
			''' <summary>
			''' Converts a structure to a string.
			''' </summary>
			''' <returns>String</returns>
			Friend Function AsString() As String
				' Any failure below, including a failed allocation, lands in the Catch. There the
				' user sees a message box, and then a new exception is thrown that carries only
				' the text, not the original exception as its inner exception.
				Try
					' GET THE SIZE OF THE STRUCTURE
					Dim ISize As Integer = Marshal.SizeOf(Me)

					' CREATE A EMPTY BYTE ARRAY
					Dim ByteArray As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}

					' ALLOC MEMORY TO CONVERT
					Dim IPtr As IntPtr = Marshal.AllocHGlobal(ISize)

					' COPY THE STRUCTURE TO INTPTR
					Try
						' The structure's character arrays are written as raw bytes at their
						' declared offsets in the unmanaged block.
						Marshal.StructureToPtr(Me, IPtr, True)

						' COPY THE INTPTR TO BYTE ARRAY
						Marshal.Copy(IPtr, ByteArray, 0, ISize)

						' FREE THE ALLOCATED MEMORY
					Finally
						' Running in Finally releases the unmanaged block even when StructureToPtr
						' or Copy throws, so no memory stays allocated.
						Marshal.FreeHGlobal(IPtr)
					End Try

					' RETURN THE BYTE ARRAY AS A STRING
					Return ByteArrayToString(ByteArray)
				Catch ex As Exception
					' MsgBox is modal, so the throw on the next line waits until the user
					' dismisses the box.
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_NAME.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly, Nothing)
					Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_NAME.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function
			''' <summary>
			''' Converts a string to a structure.
			''' </summary>
			''' <returns>Structure</returns>
			Friend Function FromString(str As String) As QDBIStruct
				' The result is a new value; Me is left unchanged, so callers must use what is
				' returned. A shorter string is first padded with spaces to 332 characters,
				' because PtrToStructure reads the full layout from the buffer.
				Try
					' SizeOf depends only on the layout, 332 here, and not on the contents of Me.
					Dim ISize As Integer = Marshal.SizeOf(Me)

					' StringToHGlobalAnsi also appends a terminating null byte. A string longer
					' than ISize is not cut, but only its first ISize bytes are read back. For
					' example, "12" becomes "12" followed by 330 spaces.
					Dim brr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(ISize)))

					' The unmanaged bytes are read back through the same layout as new char
					' arrays. Offsets 0–1 become SeqNo, 2–5 become Yr, and so on.
					Dim teltanor As QDBIStruct = DirectCast(Marshal.PtrToStructure(brr, Me.[GetType]()), QDBIStruct)
					' The buffer is freed only after PtrToStructure has copied everything it needs
					' into managed arrays.
					Marshal.FreeHGlobal(brr)
					Return teltanor
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_NAME.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly, Nothing)
					Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_NAME.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function
			''' <summary>
			''' Converts an array of bytes to a string.
			''' </summary>
			''' <returns>String</returns>
			Private Shared Function ByteArrayToString(byteArray As Byte()) As String
				' Errors are handled with the same message-box-then-throw pattern as the instance
				' methods.
				Try
					' iSize is used only to size the all-space result when no bytes are given.
					Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
					If byteArray Is Nothing Then
						' With no input, the result is a record-wide string of spaces, so callers
						' still get a string of the expected width.
						Return New String(CChar(Space(1)), iSize)
					End If

					' CONVERT THE BYTE ARRAY TO A STRING.
					Dim sb As StringBuilder = New StringBuilder()
					For Each [byte] As Byte In byteArray
						' One character per byte keeps the string length equal to the byte count,
						' 332 for this layout, so field offsets match string positions. Values
						' above 127 are mapped through the current ANSI code page by Chr.
						sb.Append(Chr([byte]))
					Next

					' RETURN THE BUILT STRING.
					Return sb.ToString()
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_NAME.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly, Nothing)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_NAME.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function
			''' <summary>
			''' Converts a string to an array of bytes.
			''' </summary>
			''' <returns>Byte Array</returns>
			Private Shared Function StringToByteArray(str As String) As Byte()
				Try
					' UnicodeEncoding produces UTF-16 little-endian with two bytes per character.
					' It is therefore not the inverse of ByteArrayToString; "AB" becomes four
					' bytes, not two.
					Dim encoding As New UnicodeEncoding()
					' GetBytes writes no byte-order mark.
					Return encoding.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_NAME.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly, Nothing)
					Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_NAME.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End Function
		End Structure
#End Region
	End Structure
#End Region
#Region "M_PAY_SCHEDULE"
	<StructLayoutAttribute(LayoutKind.Sequential, charset:=CharSet.Ansi, Pack:=1), Serializable()>
	Partial Public Structure M_PAY_SCHEDULE
		Implements IMasterfileRetriever
#Region "Variables for GetSize function"
		''' <summary>
		''' The shared fields exist only so Marshal.SizeOf has an instance to measure. Their default
		''' contents do not affect the result.
		''' </summary>
		Private Shared sHPInt As HPStruct = Nothing
		Private Shared sQDBIInt As QDBIStruct = Nothing
#End Region
		''' <summary>
		''' Returns the byte width of one marshaled record for the named data format. Callers can
		''' use it to size buffers or split a string into records before conversion.
		''' </summary>
		Public Shared Function GetSize(DataFormatString As String) As Integer
			' The name is trimmed and upper-cased first, so "qdbi" also selects that layout. Any
			' other value, including Nothing or an empty string, falls through to the HP layout
			' size.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					' For a QDBIStruct with the layout shown above, this is 332.
					Return Marshal.SizeOf(sQDBIInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly, Nothing)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			Else
				Try
					' Anything that is not exactly "QDBI" after trimming and upper-casing is
					' measured with the HP layout.
					Return Marshal.SizeOf(sHPInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly, Nothing)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAY_SCHEDULE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End If
		End Function
		''' <summary>
		''' Object used to store tag data from caller
		''' </summary>
		Public Tag As Object
		''' <summary>
		''' Dictionary of NAME/VALUE pairs used to store extra pieces of data about the record
		''' </summary>
		Public ExtraData As Dictionary(Of String, Object)
		''' <summary>
		''' Indicates if the record has been modified since it was read from the database.
		''' Designed to be used by the UI.
		''' </summary>
		Public IsDirty As Boolean

		''' <summary>
		''' These fields are ordinary managed values. Unlike the nested record, they have no fixed
		''' byte offsets.
		''' </summary>
		Public MpsDiNo As String
		Public MpsYrNo As String
		Public MpsPaySched As String
		Public MpsSeqNo As String
		Public MpsPaySchedDesc As String
		Public MpsPayCycle As String
		Public MpsClass As String
		''' <summary>
		''' Each array field is Nothing in a default instance until the constructor below allocates
		''' it.
		''' </summary>
		<ArraySize(12)>
Public MpsPayroll() As String
		<ArraySize(12)>
Public MpsPayDefer() As String
		Public MpsUseCycleForTax As String
		''' <summary>
		''' The date arrays are allocated by the constructor with DateTime's default value in every
		''' slot.
		''' </summary>
		<ArraySize(12)>
Public MpsDateStart() As DateTime
		<ArraySize(12)>
Public MpsDateEnd() As DateTime
		<ArraySize(12)>
Public MpsDatePaid() As DateTime
		<ArraySize(12)>
Public MpsPayDays() As Double
		<ArraySize(12)>
Public MpsPayHours() As Double
		<ArraySize(12)>
Public MpsPayWeeks() As Double
		<ArraySize(12)>
Public MpsUserField() As String
		Public MpsAuditId As String
		Public MpsAuditDate As DateTime
		Public MpsAuditTime As Integer
		Public MpsVdNo1 As String
		Public MpsVdNo2 As String
		Public MpsSTRSPayPeriod As String
		''' <summary>
		''' Visual Basic structures cannot declare their own parameterless constructor, so this
		''' overload exists only to initialize the reference fields. Its argument is never read.
		''' </summary>
		Public Sub New(dummy As String)
			' Me.New() zeroes every field first, so all scalar fields start as Nothing, zero or
			' the default DateTime.
			Me.New()
			' Tag gets a new placeholder object, and ExtraData gets an empty dictionary, so
			' callers can add entries without a null check.
			Tag = New Object()
			ExtraData = New Dictionary(Of String, Object)()
			' In Visual Basic, New String(12) {} sets an upper bound of 12, so each array below
			' has 13 elements, with indexes 0 through 12.
			MpsPayroll = New String(12) {}
			MpsPayDefer = New String(12) {}
			' Because the record is a value type, copying it copies only these array references.
			' Two copies therefore share and change the same array contents.
			MpsDateStart = New DateTime(12) {}
			MpsDateEnd = New DateTime(12) {}
			MpsDatePaid = New DateTime(12) {}
			MpsPayDays = New Double(12) {}
			MpsPayHours = New Double(12) {}
			MpsPayWeeks = New Double(12) {}
			MpsUserField = New String(12) {}
		End Sub
	End Structure
#End Region
#End Region

End Class
