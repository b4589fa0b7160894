' Converts a record between its public .NET fields and fixed-width text in one of two layouts,
' chosen by a format string. "QDBI" uses QDBIStruct, and any other value uses the nested HPStruct.
' On output, each public field is padded, passed to a QSSHPNET helper and stored in a shared
' layout instance, which is then marshaled to a string. On input, the string is marshaled into
' that shared layout and each slot is converted back into a fresh record. The IMasterfileRetriever
' members just forward to AsString and FromString.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class RETSYS

    Partial Public Structure D_RCA_PRL_CODES
        Implements IMasterfileRetriever

        ''' <summary>
        ''' The string fields may be Nothing; AsString writes a Nothing field as blanks of that
        ''' field's width.
        ''' </summary>
        Public DrpDiSsn As String
		Public DrpSsn0 As String
		Public DrpSsn As String
		Public DrpYrNo As String
		Public DrpSeqNo As Integer
		Public DrpPseudoCode As String
		''' <summary>
		''' AsString and FromString index entries 0 through 3, so the array must exist with four
		''' slots before either method uses it.
		''' </summary>
		<ArraySize(3)> Public DrpStatDedProfile() As String
		Public DrpMaxPayRate As Double
		Public DrpMaxEarnings As Double
		Public DrpUserNote As String
		Public DrpAuditId As String
		Public DrpAuditDate As Date
		Public DrpAuditTime As Integer
		Public DrpRfu As String

		Partial Private Structure HPStruct
			''' <summary>
			''' The layout is marshaled as by-value char arrays in declaration order, so field order
			''' and the SizeConst values define the record. The widths add up to 132 chars, and
			''' changing one SizeConst shifts every later field.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DrpDiSsn() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DrpSsn0() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend DrpSsn() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DrpYrNo() As Char
			''' <summary>
			''' DrpSeqNo gets VarToCOMP(value, 4, 0) in a 2-char slot, and DrpAuditTime gets
			''' VarToCOMP(value, 8, 0) in 4 chars. These slots are narrower than the digit counts
			''' passed, so they hold the helper's encoded form.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DrpSeqNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DrpPseudoCode() As Char
			''' <summary>
			''' The four slots map to DrpStatDedProfile(0) through (3).
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DrpStatDedProfile_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DrpStatDedProfile_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DrpStatDedProfile_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DrpStatDedProfile_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DrpMaxPayRate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DrpMaxEarnings() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend DrpUserNote() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DrpAuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DrpAuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DrpAuditTime() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend DrpRfu() As Char

			''' <summary>
			''' Marshals this layout into unmanaged memory and copies those bytes out, so the text
			''' follows the marshaled widths and field order.
			''' </summary>
			Friend Function AsString() As String
				Try

					Dim BuffLen As Integer
					' SizeOf is computed from the MarshalAs attributes, and the same value sizes
					' both the byte array and the unmanaged block.
					BuffLen = Marshal.SizeOf(Me)
					Dim b(Marshal.SizeOf(Me) - 1) As Byte
					Dim pnt As IntPtr = Marshal.AllocHGlobal(BuffLen)
					Try
						Marshal.StructureToPtr(Me, pnt, True)
						Marshal.Copy(pnt, b, 0, BuffLen)
					Finally
						' Freed in Finally, so the block is released even when StructureToPtr or
						' Copy throws.
						Marshal.FreeHGlobal(pnt)
					End Try
					AsString = ByteArrayToString(b)
				Catch ex As Exception
					' Shows a message box, then rethrows as ApplicationException with the message
					' and stack trace in its text. The original exception is not attached as
					' InnerException, so callers can only catch ApplicationException.
					MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Builds a new instance from the text and leaves Me unchanged; Me only provides the
			''' type. PtrToStructure reads the full record width, so a shorter str is first padded
			''' with spaces to that width.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					Dim BuffLen As Integer
					BuffLen = Marshal.SizeOf(Me)
					' A str longer than the record is not cut; PtrToStructure reads only the
					' record width from its start, so any extra characters are ignored.
					Dim pnt As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(BuffLen)))
					Dim tmpinst As Object = Marshal.PtrToStructure(pnt, Me.GetType)
					Dim newinst As HPStruct = CType(tmpinst, HPStruct)
					' Freed only after PtrToStructure has copied the data into a managed instance.
					Marshal.FreeHGlobal(pnt)
					FromString = newinst
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

		End Structure

		''' <summary>
		''' Every call on every instance reuses these scratch layouts, so each AsString or
		''' FromString overwrites what the previous call left there.
		''' </summary>
		Private Shared sHPInt As HPStruct
		Private Shared sQDBIInt As QDBIStruct
		''' <summary>
		''' The format text is trimmed and uppercased, so " qdbi " selects QDBI, while "HP" or an
		''' empty string falls to HPStruct.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
			Select Case Trim(UCase(DataFormatString))
				Case "QDBI"
					Try

						' The QDBI layout never writes DrpSsn0 or DrpRfu, and some widths differ
						' from HPStruct: DrpDiSsn is 3, the year 4 and the audit id 8.
						With sQDBIInt
							If Not DrpDiSsn Is Nothing Then
								' PadRight only lengthens, so "7" becomes "7  " before
								' InflateString with width 3 and fill "0", while a longer value
								' reaches the helper unshortened.
								.DrpDiSsn = QSSHPNET.InflateString(DrpDiSsn.PadRight(3), 3, "0", False)
							Else
								.DrpDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
							End If
							If Not DrpSsn Is Nothing Then
								.DrpSsn = QSSHPNET.VBStrToHpStr(DrpSsn.PadRight(9), 9)
							Else
								.DrpSsn = QSSHPNET.VBStrToHpStr(Space(9), 9)
							End If
							If Not DrpYrNo Is Nothing Then
								' The year is written with pattern "XXXX"; FromString reads it
								' back with "XX".
								.DrpYrNo = QSSHPNET.VBStrToQdbiYear(DrpYrNo.PadRight(4), "XXXX")
							Else
								.DrpYrNo = QSSHPNET.VBStrToQdbiYear(Space(4), "XXXX")
							End If
							' Value-type fields need no Nothing check and are passed straight to
							' the numeric helpers.
							.DrpSeqNo = QSSHPNET.VarToHPUnsignedNum(DrpSeqNo, 4, 0)
							If Not DrpPseudoCode Is Nothing Then
								.DrpPseudoCode = QSSHPNET.VBStrToHpStr(DrpPseudoCode.PadRight(6), 6)
							Else
								.DrpPseudoCode = QSSHPNET.VBStrToHpStr(Space(6), 6)
							End If

							' The array is indexed directly, so only a Nothing element, not a
							' Nothing array, is replaced by six blanks.
							If DrpStatDedProfile(0) IsNot Nothing Then
								.DrpStatDedProfile_1 = QSSHPNET.VBStrToHpStr(DrpStatDedProfile(0).PadRight(6), 6)
							Else
								.DrpStatDedProfile_1 = QSSHPNET.VBStrToHpStr(Space(6), 6)
							End If
							If DrpStatDedProfile(1) IsNot Nothing Then
								.DrpStatDedProfile_2 = QSSHPNET.VBStrToHpStr(DrpStatDedProfile(1).PadRight(6), 6)
							Else
								.DrpStatDedProfile_2 = QSSHPNET.VBStrToHpStr(Space(6), 6)
							End If
							If DrpStatDedProfile(2) IsNot Nothing Then
								.DrpStatDedProfile_3 = QSSHPNET.VBStrToHpStr(DrpStatDedProfile(2).PadRight(6), 6)
							Else
								.DrpStatDedProfile_3 = QSSHPNET.VBStrToHpStr(Space(6), 6)
							End If
							If DrpStatDedProfile(3) IsNot Nothing Then
								.DrpStatDedProfile_4 = QSSHPNET.VBStrToHpStr(DrpStatDedProfile(3).PadRight(6), 6)
							Else
								.DrpStatDedProfile_4 = QSSHPNET.VBStrToHpStr(Space(6), 6)
							End If
							' Both amounts get 5 and 2 as the remaining arguments, the same pair
							' the HP branch uses with VarToCOMP3.
							.DrpMaxPayRate = QSSHPNET.VarToQDBISignedNum(DrpMaxPayRate, 5, 2)
							.DrpMaxEarnings = QSSHPNET.VarToQDBISignedNum(DrpMaxEarnings, 5, 2)
							If Not DrpUserNote Is Nothing Then
								.DrpUserNote = QSSHPNET.VBStrToHpStr(DrpUserNote.PadRight(30), 30)
							Else
								.DrpUserNote = QSSHPNET.VBStrToHpStr(Space(30), 30)
							End If
							If Not DrpAuditId Is Nothing Then
								.DrpAuditId = QSSHPNET.VBStrToHpStr(DrpAuditId.PadRight(8), 8)
							Else
								.DrpAuditId = QSSHPNET.VBStrToHpStr(Space(8), 8)
							End If
							.DrpAuditDate = QSSHPNET.VBDateToHPUnsignedNum(DrpAuditDate)
							.DrpAuditTime = QSSHPNET.VarToHPUnsignedNum(DrpAuditTime, 8, 0)

							' The string comes from the shared instance just filled by the
							' assignments above.
							AsString = sQDBIInt.AsString
						End With
					Catch ex As Exception
						MsgBox("Error in public AsString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
						Throw New System.ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					End Try
				' Every non-QDBI format uses HPStruct and writes all fields, including DrpSsn0 and
				' DrpRfu.
				Case Else
					Try

						With sHPInt
							If Not DrpDiSsn Is Nothing Then
								.DrpDiSsn = QSSHPNET.VBStrToHpStr(DrpDiSsn.PadRight(2), 2)
							Else
								.DrpDiSsn = QSSHPNET.VBStrToHpStr(Space(2), 2)
							End If
							If Not DrpSsn0 Is Nothing Then
								.DrpSsn0 = QSSHPNET.VBStrToHpStr(DrpSsn0.PadRight(1), 1)
							Else
								.DrpSsn0 = QSSHPNET.VBStrToHpStr(Space(1), 1)
							End If
							If Not DrpSsn Is Nothing Then
								.DrpSsn = QSSHPNET.VBStrToHpStr(DrpSsn.PadRight(9), 9)
							Else
								.DrpSsn = QSSHPNET.VBStrToHpStr(Space(9), 9)
							End If
							If Not DrpYrNo Is Nothing Then
								.DrpYrNo = QSSHPNET.VBStrToHpStr(DrpYrNo.PadRight(2), 2)
							Else
								.DrpYrNo = QSSHPNET.VBStrToHpStr(Space(2), 2)
							End If
							' COMP and COMP3 helpers replace the QDBI numeric helpers here, and
							' FromString undoes them with COMPToVar, COMP3ToVar and COMPToVBDate.
							.DrpSeqNo = QSSHPNET.VarToCOMP(DrpSeqNo, 4, 0)
							If Not DrpPseudoCode Is Nothing Then
								.DrpPseudoCode = QSSHPNET.VBStrToHpStr(DrpPseudoCode.PadRight(6), 6)
							Else
								.DrpPseudoCode = QSSHPNET.VBStrToHpStr(Space(6), 6)
							End If

							If DrpStatDedProfile(0) IsNot Nothing Then
								.DrpStatDedProfile_1 = QSSHPNET.VBStrToHpStr(DrpStatDedProfile(0).PadRight(6), 6)
							Else
								.DrpStatDedProfile_1 = QSSHPNET.VBStrToHpStr(Space(6), 6)
							End If
							If DrpStatDedProfile(1) IsNot Nothing Then
								.DrpStatDedProfile_2 = QSSHPNET.VBStrToHpStr(DrpStatDedProfile(1).PadRight(6), 6)
							Else
								.DrpStatDedProfile_2 = QSSHPNET.VBStrToHpStr(Space(6), 6)
							End If
							If DrpStatDedProfile(2) IsNot Nothing Then
								.DrpStatDedProfile_3 = QSSHPNET.VBStrToHpStr(DrpStatDedProfile(2).PadRight(6), 6)
							Else
								.DrpStatDedProfile_3 = QSSHPNET.VBStrToHpStr(Space(6), 6)
							End If
							If DrpStatDedProfile(3) IsNot Nothing Then
								.DrpStatDedProfile_4 = QSSHPNET.VBStrToHpStr(DrpStatDedProfile(3).PadRight(6), 6)
							Else
								.DrpStatDedProfile_4 = QSSHPNET.VBStrToHpStr(Space(6), 6)
							End If
							.DrpMaxPayRate = QSSHPNET.VarToCOMP3(DrpMaxPayRate, 5, 2)
							.DrpMaxEarnings = QSSHPNET.VarToCOMP3(DrpMaxEarnings, 5, 2)
							If Not DrpUserNote Is Nothing Then
								.DrpUserNote = QSSHPNET.VBStrToHpStr(DrpUserNote.PadRight(30), 30)
							Else
								.DrpUserNote = QSSHPNET.VBStrToHpStr(Space(30), 30)
							End If
							If Not DrpAuditId Is Nothing Then
								' The audit id is 4 wide here, against 8 in QDBI, matching
								' HPStruct's SizeConst.
								.DrpAuditId = QSSHPNET.VBStrToHpStr(DrpAuditId.PadRight(4), 4)
							Else
								.DrpAuditId = QSSHPNET.VBStrToHpStr(Space(4), 4)
							End If
							.DrpAuditDate = QSSHPNET.VBDateToCOMP(DrpAuditDate)
							.DrpAuditTime = QSSHPNET.VarToCOMP(DrpAuditTime, 8, 0)
							If Not DrpRfu Is Nothing Then
								.DrpRfu = QSSHPNET.VBStrToHpStr(DrpRfu.PadRight(36), 36)
							Else
								.DrpRfu = QSSHPNET.VBStrToHpStr(Space(36), 36)
							End If

							AsString = sHPInt.AsString
						End With
					Catch ex As Exception
						MsgBox("Error in public AsString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
						Throw New System.ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					End Try
			End Select
		End Function

		''' <summary>
		''' Returns a new record and leaves Me unchanged, though it overwrites the shared layout for
		''' the chosen format.
		''' </summary>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_RCA_PRL_CODES
			Try
				' Fields the chosen format does not carry (DrpSsn0 and DrpRfu for QDBI) keep
				' whatever New(0) set. That constructor must also allocate DrpStatDedProfile
				' before the indexed writes below.
				Dim newinst As D_RCA_PRL_CODES = New D_RCA_PRL_CODES(0)

				Select Case Trim(UCase(DataFormatString))
					Case "QDBI"
						' The shared value only supplies the type; the newly built layout is
						' stored back into the shared field.
						sQDBIInt = sQDBIInt.FromString(str)
						With sQDBIInt
							' DrpDiSsn is stored 3 wide and reduced to 2 here with fill "0",
							' mirroring InflateString in AsString.
							newinst.DrpDiSsn = QSSHPNET.DeflateString(.DrpDiSsn, 2, "0", True)
							newinst.DrpSsn = QSSHPNET.HpStrToVBStr(.DrpSsn)
							newinst.DrpYrNo = QSSHPNET.QdbiYearToVBStr(.DrpYrNo, "XX")
							newinst.DrpSeqNo = CType(QSSHPNET.HPUnsignedNumToVar(.DrpSeqNo, 0), Integer)
							newinst.DrpPseudoCode = QSSHPNET.HpStrToVBStr(.DrpPseudoCode)
							newinst.DrpStatDedProfile(0) = QSSHPNET.HpStrToVBStr(.DrpStatDedProfile_1)
							newinst.DrpStatDedProfile(1) = QSSHPNET.HpStrToVBStr(.DrpStatDedProfile_2)
							newinst.DrpStatDedProfile(2) = QSSHPNET.HpStrToVBStr(.DrpStatDedProfile_3)
							newinst.DrpStatDedProfile(3) = QSSHPNET.HpStrToVBStr(.DrpStatDedProfile_4)
							newinst.DrpMaxPayRate = Convert.ToDouble(QSSHPNET.QdbiSignedNumToVar(.DrpMaxPayRate, 2))
							newinst.DrpMaxEarnings = Convert.ToDouble(QSSHPNET.QdbiSignedNumToVar(.DrpMaxEarnings, 2))
							newinst.DrpUserNote = QSSHPNET.HpStrToVBStr(.DrpUserNote)
							newinst.DrpAuditId = QSSHPNET.HpStrToVBStr(.DrpAuditId)
							newinst.DrpAuditDate = QSSHPNET.HPUnsignedNumToVBDate(.DrpAuditDate)
							newinst.DrpAuditTime = CType(QSSHPNET.HPUnsignedNumToVar(.DrpAuditTime, 0), Integer)
						End With
					Case Else
						sHPInt = sHPInt.FromString(str)
						With sHPInt
							newinst.DrpDiSsn = QSSHPNET.HpStrToVBStr(.DrpDiSsn)
							newinst.DrpSsn0 = QSSHPNET.HpStrToVBStr(.DrpSsn0)
							newinst.DrpSsn = QSSHPNET.HpStrToVBStr(.DrpSsn)
							newinst.DrpYrNo = QSSHPNET.HpStrToVBStr(.DrpYrNo)
							newinst.DrpSeqNo = CType(QSSHPNET.COMPToVar(.DrpSeqNo, 0), Integer)
							newinst.DrpPseudoCode = QSSHPNET.HpStrToVBStr(.DrpPseudoCode)
							newinst.DrpStatDedProfile(0) = QSSHPNET.HpStrToVBStr(.DrpStatDedProfile_1)
							newinst.DrpStatDedProfile(1) = QSSHPNET.HpStrToVBStr(.DrpStatDedProfile_2)
							newinst.DrpStatDedProfile(2) = QSSHPNET.HpStrToVBStr(.DrpStatDedProfile_3)
							newinst.DrpStatDedProfile(3) = QSSHPNET.HpStrToVBStr(.DrpStatDedProfile_4)
							' Passes the same 5 and 2 that AsString gives VarToCOMP3; keep both
							' sides in step when changing the layout.
							newinst.DrpMaxPayRate = QSSHPNET.COMP3ToVar(.DrpMaxPayRate, 5, 2)
							newinst.DrpMaxEarnings = QSSHPNET.COMP3ToVar(.DrpMaxEarnings, 5, 2)
							newinst.DrpUserNote = QSSHPNET.HpStrToVBStr(.DrpUserNote)
							newinst.DrpAuditId = QSSHPNET.HpStrToVBStr(.DrpAuditId)
							newinst.DrpAuditDate = QSSHPNET.COMPToVBDate(.DrpAuditDate)
							newinst.DrpAuditTime = CType(QSSHPNET.COMPToVar(.DrpAuditTime, 0), Integer)
							newinst.DrpRfu = QSSHPNET.HpStrToVBStr(.DrpRfu)
						End With
				End Select
				FromString = newinst
			Catch ex As Exception
				' Follows the same message-box-then-rethrow pattern as the other methods.
				MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				Throw New System.ApplicationException("Error in Public FromString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' Serializes this instance and never reads obj, so passing another record as obj still
		''' returns this record's text.
		''' </summary>
		Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
			Return AsString(DataFormatString)
		End Function

		''' <summary>
		''' The result is typed as IMasterfileRetriever, so callers must cast back to
		''' D_RCA_PRL_CODES to reach the fields.
		''' </summary>
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
			Return CType(FromString(str, DataFormatString), IMasterfileRetriever)
		End Function
	End Structure
End Class
