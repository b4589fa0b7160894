' Turns a TXSIT36 record held as .NET values into one of two fixed-layout record strings, picked
' by a format name: "QDBI" picks one layout and any other name picks the HP layout. AsString
' copies each field into a staging member (sQDBIInt or sHPInt), converting dates, padding text to
' fixed widths and encoding numbers with set digit counts, then returns that member's own
' AsString. GetSize reports the marshalled size of the same staging member under the same format
' choice. GetSize is Shared and reads those members unqualified, so they are shared members, and
' every TXSIT36 instance fills the same ones in AsString. On failure each method shows a message
' box and then throws an ApplicationException.
Partial Public Class PERPAY

	Partial Public Structure TXSIT36
		Implements TELTANORNetBase.IMasterfileRetriever

		''' <summary>
		''' Returns the unmanaged byte size of the staging layout for the format. Marshal.SizeOf
		''' measures the layout's type, not its content, so the result is the same whether or not
		''' AsString has run.
		''' </summary>
		Shared Function GetSize(ByVal DataFormatString As String) As Integer


			' Trimmed and upper-cased before the compare, as AsString does, so "qdbi" or
			' " QDBI" returns the QDBI size here, matching the QDBI layout AsString builds.
			Select Case Trim(UCase(DataFormatString))
				Case "QDBI"
					Try

						' Marshal.SizeOf throws ArgumentException when the structure cannot be
						' marshalled as unmanaged data, and that exception lands in the Catch
						' below.
						Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
					Catch ex As Exception

						' The box is modal, so the throw on the next line waits until a user
						' dismisses it. The new exception carries the message and stack trace only
						' as text, with no InnerException set.
						MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

						Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					End Try
				' Every name other than "QDBI" lands here, including an empty string or a
				' misspelling, and gets the HP layout size.
				Case Else
					Try

						Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
					Catch ex As Exception

						MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXSIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

						Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXSIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					End Try
			End Select


		End Function

		''' <summary>
		''' Chooses the layout the same way GetSize does. Every field of the chosen staging member
		''' is overwritten before it is serialised, so no value left over from an earlier record
		''' reaches the output.
		''' </summary>
		Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString

			Select Case Trim(UCase(DataFormatString))
				Case "QDBI"
					Try

						With sQDBIInt
							' The QDBI layout stores both dates through the unsigned-number
							' converter. The HP branch uses VBDateToCOMP for the same two dates.
							.Txsit36EffDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Txsit36EffDate)
							.Txsit36AuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Txsit36AuditDate)
							' A Nothing id becomes eight spaces. PadRight only lengthens, so "JS"
							' becomes "JS" plus six spaces, while a ten-character id stays ten
							' characters and any cut to 8 is left to VBStrToHPStr.
							If Not Txsit36AuditId Is Nothing Then
								.Txsit36AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit36AuditId.PadRight(8), 8)
							Else
								.Txsit36AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)

							End If
							If Not Txsit36Comment Is Nothing Then
								' The comment is 30 characters wide in both layouts and gets the
								' same padding and Nothing rule as the audit id.
								.Txsit36Comment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit36Comment.PadRight(30), 30)
							Else
								.Txsit36Comment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)

							End If
							' SupRate here and the TaxPct fields below use the unsigned converter,
							' while the amount fields use the signed one. Each field passes the
							' same digit pair in the HP branch, so changing a pair in only one
							' branch makes the two layouts disagree.
							.Txsit36SupRate = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit36SupRate, 0, 4)
							.Txsit36Whallow = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36Whallow, 5, 2)
							.Txsit36Adjustment = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36Adjustment, 3, 4)
							' Txsit36Over indexes 0 to 9 fill the fields _1 to _10. An array with
							' fewer than ten elements, or a Nothing array, throws here and goes to
							' the Catch.
							.Txsit36Over_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36Over(0), 6, 2)
							.Txsit36Over_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36Over(1), 6, 2)
							.Txsit36Over_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36Over(2), 6, 2)
							.Txsit36Over_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36Over(3), 6, 2)
							.Txsit36Over_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36Over(4), 6, 2)
							.Txsit36Over_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36Over(5), 6, 2)
							.Txsit36Over_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36Over(6), 6, 2)
							.Txsit36Over_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36Over(7), 6, 2)
							.Txsit36Over_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36Over(8), 6, 2)
							.Txsit36Over_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36Over(9), 6, 2)
							' Same ten-slot mapping and digit pair (6, 2) as Over, applied to
							' NotOver.
							.Txsit36NotOver_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36NotOver(0), 6, 2)
							.Txsit36NotOver_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36NotOver(1), 6, 2)
							.Txsit36NotOver_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36NotOver(2), 6, 2)
							.Txsit36NotOver_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36NotOver(3), 6, 2)
							.Txsit36NotOver_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36NotOver(4), 6, 2)
							.Txsit36NotOver_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36NotOver(5), 6, 2)
							.Txsit36NotOver_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36NotOver(6), 6, 2)
							.Txsit36NotOver_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36NotOver(7), 6, 2)
							.Txsit36NotOver_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36NotOver(8), 6, 2)
							.Txsit36NotOver_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36NotOver(9), 6, 2)
							' TaxBase uses one fewer leading digit (5, 2) than Over and NotOver,
							' matching Whallow.
							.Txsit36TaxBase_1 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36TaxBase(0), 5, 2)
							.Txsit36TaxBase_2 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36TaxBase(1), 5, 2)
							.Txsit36TaxBase_3 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36TaxBase(2), 5, 2)
							.Txsit36TaxBase_4 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36TaxBase(3), 5, 2)
							.Txsit36TaxBase_5 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36TaxBase(4), 5, 2)
							.Txsit36TaxBase_6 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36TaxBase(5), 5, 2)
							.Txsit36TaxBase_7 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36TaxBase(6), 5, 2)
							.Txsit36TaxBase_8 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36TaxBase(7), 5, 2)
							.Txsit36TaxBase_9 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36TaxBase(8), 5, 2)
							.Txsit36TaxBase_10 = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Txsit36TaxBase(9), 5, 2)
							' Tax percentages go through the unsigned converter with the pair (0,
							' 6), the same pair the HP branch passes to VarToCOMP.
							.Txsit36TaxPct_1 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit36TaxPct(0), 0, 6)
							.Txsit36TaxPct_2 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit36TaxPct(1), 0, 6)
							.Txsit36TaxPct_3 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit36TaxPct(2), 0, 6)
							.Txsit36TaxPct_4 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit36TaxPct(3), 0, 6)
							.Txsit36TaxPct_5 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit36TaxPct(4), 0, 6)
							.Txsit36TaxPct_6 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit36TaxPct(5), 0, 6)
							.Txsit36TaxPct_7 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit36TaxPct(6), 0, 6)
							.Txsit36TaxPct_8 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit36TaxPct(7), 0, 6)
							.Txsit36TaxPct_9 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit36TaxPct(8), 0, 6)
							.Txsit36TaxPct_10 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Txsit36TaxPct(9), 0, 6)
						End With

						' The string is built by the staging structure's own AsString, so its
						' content follows that structure's field order, not the assignment order
						' above.
						Return sQDBIInt.AsString
					Catch ex As Exception

						' Both branches use the same text, so the message alone does not tell
						' which layout failed. Only the stack trace shows which converter threw.
						MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

						Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					End Try
				' Any format other than "QDBI" builds the HP layout. It takes the same values with
				' COMP for unsigned numbers and dates and COMP3 for signed amounts.
				Case Else
					Try

						With sHPInt
							.Txsit36EffDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(Txsit36EffDate)
							.Txsit36AuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(Txsit36AuditDate)
							If Not Txsit36AuditId Is Nothing Then
								' The HP audit id is only 4 characters wide, against 8 in QDBI.
								' "JS" becomes "JS" plus two spaces, and Nothing becomes four
								' spaces.
								.Txsit36AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit36AuditId.PadRight(4), 4)
							Else
								.Txsit36AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)

							End If
							If Not Txsit36Comment Is Nothing Then
								.Txsit36Comment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Txsit36Comment.PadRight(30), 30)
							Else
								.Txsit36Comment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)

							End If
							' VarToCOMP takes the fields that use the unsigned converter in QDBI,
							' and VarToCOMP3 takes the signed ones. The digit pairs match the QDBI
							' branch field by field.
							.Txsit36SupRate = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit36SupRate, 0, 4)
							.Txsit36Whallow = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36Whallow, 5, 2)
							.Txsit36Adjustment = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36Adjustment, 3, 4)
							' The ten-element requirement on the Over, NotOver, TaxBase and TaxPct
							' arrays holds here too.
							.Txsit36Over_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36Over(0), 6, 2)
							.Txsit36Over_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36Over(1), 6, 2)
							.Txsit36Over_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36Over(2), 6, 2)
							.Txsit36Over_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36Over(3), 6, 2)
							.Txsit36Over_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36Over(4), 6, 2)
							.Txsit36Over_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36Over(5), 6, 2)
							.Txsit36Over_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36Over(6), 6, 2)
							.Txsit36Over_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36Over(7), 6, 2)
							.Txsit36Over_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36Over(8), 6, 2)
							.Txsit36Over_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36Over(9), 6, 2)
							.Txsit36NotOver_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36NotOver(0), 6, 2)
							.Txsit36NotOver_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36NotOver(1), 6, 2)
							.Txsit36NotOver_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36NotOver(2), 6, 2)
							.Txsit36NotOver_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36NotOver(3), 6, 2)
							.Txsit36NotOver_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36NotOver(4), 6, 2)
							.Txsit36NotOver_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36NotOver(5), 6, 2)
							.Txsit36NotOver_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36NotOver(6), 6, 2)
							.Txsit36NotOver_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36NotOver(7), 6, 2)
							.Txsit36NotOver_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36NotOver(8), 6, 2)
							.Txsit36NotOver_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36NotOver(9), 6, 2)
							.Txsit36TaxBase_1 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36TaxBase(0), 5, 2)
							.Txsit36TaxBase_2 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36TaxBase(1), 5, 2)
							.Txsit36TaxBase_3 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36TaxBase(2), 5, 2)
							.Txsit36TaxBase_4 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36TaxBase(3), 5, 2)
							.Txsit36TaxBase_5 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36TaxBase(4), 5, 2)
							.Txsit36TaxBase_6 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36TaxBase(5), 5, 2)
							.Txsit36TaxBase_7 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36TaxBase(6), 5, 2)
							.Txsit36TaxBase_8 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36TaxBase(7), 5, 2)
							.Txsit36TaxBase_9 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36TaxBase(8), 5, 2)
							.Txsit36TaxBase_10 = TELTANORNetBase.QSSHPNET.VarToCOMP3(Txsit36TaxBase(9), 5, 2)
							.Txsit36TaxPct_1 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit36TaxPct(0), 0, 6)
							.Txsit36TaxPct_2 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit36TaxPct(1), 0, 6)
							.Txsit36TaxPct_3 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit36TaxPct(2), 0, 6)
							.Txsit36TaxPct_4 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit36TaxPct(3), 0, 6)
							.Txsit36TaxPct_5 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit36TaxPct(4), 0, 6)
							.Txsit36TaxPct_6 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit36TaxPct(5), 0, 6)
							.Txsit36TaxPct_7 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit36TaxPct(6), 0, 6)
							.Txsit36TaxPct_8 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit36TaxPct(7), 0, 6)
							.Txsit36TaxPct_9 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit36TaxPct(8), 0, 6)
							.Txsit36TaxPct_10 = TELTANORNetBase.QSSHPNET.VarToCOMP(Txsit36TaxPct(9), 0, 6)
						End With

						' Returns the HP staging member serialised by its own AsString. Any
						' failure above reaches the Catch, which shows the error and then throws.
						Return sHPInt.AsString
					Catch ex As Exception

						MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

						Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSIT36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					End Try
			End Select


		End Function


	End Structure

End Class
