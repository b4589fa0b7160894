' Serializes one transaction record into a fixed-layout string, in one of two layouts chosen by a
' format name. Callers fill the public fields, then call AsString. It copies each field into the
' internal record sQDBIInt or sHPInt and returns that record's own AsString. Text fields are
' padded to their column width, and Nothing becomes spaces, before the QSSHPNET converters run.
' Dates and integers go through converters that differ between the two layouts.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class RETSYS


        Partial Public Structure D_MR87_TRANS
		
		Implements IMasterfileRetriever
		
		''' <summary>
		''' Written at width 3 with a "0" fill on the QDBI layout, and at width 2 through the plain
		''' text converter on the other layout.
		''' </summary>
		Public DmrDiSsn As String '  Numeric:PIC 9(03)
		''' <summary>
		''' Only the non-QDBI layout carries this field; the QDBI branch never reads it.
		''' </summary>
		Public DmrSsn0 As String '  Numeric:PIC 9(01)
		Public DmrSsn As String '  Char:X(09)
		Public DmrLastName As String '  Char:X(10)
		Public DmrFirstName As String '  Char:X(08)
		Public DmrMidInit As String '  Char:X(02)
		Public DmrTransCode As String '  Char:X(02)
		Public DmrSex As String '  Char:X(01)
		Public DmrAssignmentFlag As String '  Char:X(01)
		''' <summary>
		''' Date and Integer fields are value types, so they have no Nothing check; an unset one is
		''' passed to its converter at its default value.
		''' </summary>
		Public DmrBirthDate As Date '  Date:PIC 9(08)
		Public DmrEmplDate As Date '  Date:PIC 9(08)
		Public DmrStatus As String '  Char:X(02)
		Public DmrSourceId As String '  Char:X(06)
		Public DmrDateCreated As Date '  Date:PIC 9(08)
		Public DmrTimeCreated As Integer '  NumericNosign:PIC 9(08)
		Public DmrDateReported As Date '  Date:PIC 9(08)
		Public DmrTimeReported As Integer '  NumericNosign:PIC 9(08)
		Public DmrAuditId As String '  Char:X(08)
		Public DmrAuditDate As Date '  Date:PIC 9(08)
		Public DmrAuditTime As Integer '  NumericNosign:PIC 9(08)
		Public DmrRfuFlag1 As String '  Char:X(02)
		Public DmrRfuFlag2 As String '  Char:X(02)
		Public DmrBatchNo As String '  Char:X(03)
		Public DmrStrsResolved As Integer '  NumericNosign:PIC 9(08)
		''' <summary>
		''' Only the non-QDBI layout writes this field.
		''' </summary>
		Public DmrRfu As String '  Char:X(09)
		

		''' <summary>
		''' Fills whichever internal record the format selects and returns that record's AsString.
		''' Every field the branch lists is reassigned on each call. Both branches catch any
		''' failure, show it, and rethrow.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			' The match ignores case and surrounding spaces, so " qdbi " picks this branch. Every
			' other value, whatever it is, takes the Else layout.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					With sQDBIInt
						
						' A Nothing string is replaced by a blank run of the column width, so the
						' converters never receive Nothing.
						If DmrDiSsn Is Nothing Then
							.DmrDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
						Else
							' PadRight only lengthens, so "7" becomes "7  " before it is inflated
							' with the "0" fill. A value longer than 3 reaches InflateString
							' unshortened.
							.DmrDiSsn = QSSHPNET.InflateString(DmrDiSsn.PadRight(3), 3, "0", False)
						End If
						If DmrSsn Is Nothing Then
							.DmrSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
						Else
							' For example, "12345" is padded to "12345    " so the converter
							' always gets at least 9 characters.
							.DmrSsn = QSSHPNET.VBStrToHPStr(DmrSsn.PadRight(9), 9)
						End If
						If DmrLastName Is Nothing Then
							.DmrLastName = QSSHPNET.VBStrToHPStr(Space(10), 10)
						Else
							.DmrLastName = QSSHPNET.VBStrToHPStr(DmrLastName.PadRight(10), 10)
						End If
						If DmrFirstName Is Nothing Then
							.DmrFirstName = QSSHPNET.VBStrToHPStr(Space(8), 8)
						Else
							.DmrFirstName = QSSHPNET.VBStrToHPStr(DmrFirstName.PadRight(8), 8)
						End If
						If DmrMidInit Is Nothing Then
							.DmrMidInit = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.DmrMidInit = QSSHPNET.VBStrToHPStr(DmrMidInit.PadRight(2), 2)
						End If
						If DmrTransCode Is Nothing Then
							.DmrTransCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.DmrTransCode = QSSHPNET.VBStrToHPStr(DmrTransCode.PadRight(2), 2)
						End If
						If DmrSex Is Nothing Then
							.DmrSex = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.DmrSex = QSSHPNET.VBStrToHPStr(DmrSex.PadRight(1), 1)
						End If
						If DmrAssignmentFlag Is Nothing Then
							.DmrAssignmentFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.DmrAssignmentFlag = QSSHPNET.VBStrToHPStr(DmrAssignmentFlag.PadRight(1), 1)
						End If
						' QDBI dates use the unsigned-number converter, where the other layout
						' uses VBDateToCOMP.
						.DmrBirthDate = QSSHPNET.VBDateToHPUnsignedNum(DmrBirthDate)
						.DmrEmplDate = QSSHPNET.VBDateToHPUnsignedNum(DmrEmplDate)
						If DmrStatus Is Nothing Then
							.DmrStatus = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.DmrStatus = QSSHPNET.VBStrToHPStr(DmrStatus.PadRight(2), 2)
						End If
						If DmrSourceId Is Nothing Then
							.DmrSourceId = QSSHPNET.VBStrToHPStr(Space(6), 6)
						Else
							.DmrSourceId = QSSHPNET.VBStrToHPStr(DmrSourceId.PadRight(6), 6)
						End If
						.DmrDateCreated = QSSHPNET.VBDateToHPUnsignedNum(DmrDateCreated)
						' Times are passed as 8-digit, 0-decimal unsigned numbers.
						.DmrTimeCreated = QSSHPNET.VarToHPUnsignedNum(DmrTimeCreated, 8, 0)
						.DmrDateReported = QSSHPNET.VBDateToHPUnsignedNum(DmrDateReported)
						.DmrTimeReported = QSSHPNET.VarToHPUnsignedNum(DmrTimeReported, 8, 0)
						If DmrAuditId Is Nothing Then
							.DmrAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
						Else
							' The QDBI layout gives the audit id 8 characters, where the other
							' layout gives it 4.
							.DmrAuditId = QSSHPNET.VBStrToHPStr(DmrAuditId.PadRight(8), 8)
						End If
						.DmrAuditDate = QSSHPNET.VBDateToHPUnsignedNum(DmrAuditDate)
						.DmrAuditTime = QSSHPNET.VarToHPUnsignedNum(DmrAuditTime, 8, 0)
						If DmrRfuFlag1 Is Nothing Then
							.DmrRfuFlag1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.DmrRfuFlag1 = QSSHPNET.VBStrToHPStr(DmrRfuFlag1.PadRight(2), 2)
						End If
						If DmrRfuFlag2 Is Nothing Then
							.DmrRfuFlag2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.DmrRfuFlag2 = QSSHPNET.VBStrToHPStr(DmrRfuFlag2.PadRight(2), 2)
						End If
						If DmrBatchNo Is Nothing Then
							.DmrBatchNo = QSSHPNET.VBStrToHPStr(Space(3), 3)
						Else
							.DmrBatchNo = QSSHPNET.VBStrToHPStr(DmrBatchNo.PadRight(3), 3)
						End If
						' This is the last field the QDBI layout receives; DmrSsn0 and DmrRfu are
						' not part of it.
						.DmrStrsResolved = QSSHPNET.VarToHPUnsignedNum(DmrStrsResolved, 8, 0)

						' The returned text is built by the record's own AsString, from the values
						' assigned above.
						Return sQDBIInt.AsString
						
					End With
				Catch ex As Exception
					' The message box blocks until it is dismissed. Only the message and
					' stack-trace text go into the new exception; the original exception object is
					' not attached.
					MsgBox("Error in public AsString.  Class>RETSYS and structure>D_MR87_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_MR87_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			Else
				' This is the default layout. It differs from QDBI in the DiSsn width, the extra
				' DmrSsn0 and DmrRfu fields, COMP dates and times, and a 4-wide audit id.
				Try
					With sHPInt
						
						' Here DmrDiSsn is a plain 2-wide text column with no zero fill, unlike
						' the 3-wide inflated QDBI column.
						If DmrDiSsn Is Nothing Then
							.DmrDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.DmrDiSsn = QSSHPNET.VBStrToHPStr(DmrDiSsn.PadRight(2), 2)
						End If
						If DmrSsn0 Is Nothing Then
							.DmrSsn0 = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.DmrSsn0 = QSSHPNET.VBStrToHPStr(DmrSsn0.PadRight(1), 1)
						End If
						If DmrSsn Is Nothing Then
							.DmrSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
						Else
							.DmrSsn = QSSHPNET.VBStrToHPStr(DmrSsn.PadRight(9), 9)
						End If
						If DmrLastName Is Nothing Then
							.DmrLastName = QSSHPNET.VBStrToHPStr(Space(10), 10)
						Else
							.DmrLastName = QSSHPNET.VBStrToHPStr(DmrLastName.PadRight(10), 10)
						End If
						If DmrFirstName Is Nothing Then
							.DmrFirstName = QSSHPNET.VBStrToHPStr(Space(8), 8)
						Else
							.DmrFirstName = QSSHPNET.VBStrToHPStr(DmrFirstName.PadRight(8), 8)
						End If
						If DmrMidInit Is Nothing Then
							.DmrMidInit = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.DmrMidInit = QSSHPNET.VBStrToHPStr(DmrMidInit.PadRight(2), 2)
						End If
						If DmrTransCode Is Nothing Then
							.DmrTransCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.DmrTransCode = QSSHPNET.VBStrToHPStr(DmrTransCode.PadRight(2), 2)
						End If
						If DmrSex Is Nothing Then
							.DmrSex = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.DmrSex = QSSHPNET.VBStrToHPStr(DmrSex.PadRight(1), 1)
						End If
						If DmrAssignmentFlag Is Nothing Then
							.DmrAssignmentFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
						Else
							.DmrAssignmentFlag = QSSHPNET.VBStrToHPStr(DmrAssignmentFlag.PadRight(1), 1)
						End If
						' Dates on this layout are converted with VBDateToCOMP rather than the
						' unsigned-number form.
						.DmrBirthDate = QSSHPNET.VBDateToCOMP(DmrBirthDate)
						.DmrEmplDate = QSSHPNET.VBDateToCOMP(DmrEmplDate)
						If DmrStatus Is Nothing Then
							.DmrStatus = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.DmrStatus = QSSHPNET.VBStrToHPStr(DmrStatus.PadRight(2), 2)
						End If
						If DmrSourceId Is Nothing Then
							.DmrSourceId = QSSHPNET.VBStrToHPStr(Space(6), 6)
						Else
							.DmrSourceId = QSSHPNET.VBStrToHPStr(DmrSourceId.PadRight(6), 6)
						End If
						.DmrDateCreated = QSSHPNET.VBDateToCOMP(DmrDateCreated)
						' Times use VarToCOMP with 8 digits and 0 decimals, matching the COMP date
						' columns.
						.DmrTimeCreated = QSSHPNET.VarToCOMP(DmrTimeCreated, 8, 0)
						.DmrDateReported = QSSHPNET.VBDateToCOMP(DmrDateReported)
						.DmrTimeReported = QSSHPNET.VarToCOMP(DmrTimeReported, 8, 0)
						If DmrAuditId Is Nothing Then
							' The audit id is padded to 4 here, so a short id such as "AB" becomes
							' "AB  ". A longer id is passed to the converter without shortening.
							.DmrAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
						Else
							.DmrAuditId = QSSHPNET.VBStrToHPStr(DmrAuditId.PadRight(4), 4)
						End If
						.DmrAuditDate = QSSHPNET.VBDateToCOMP(DmrAuditDate)
						.DmrAuditTime = QSSHPNET.VarToCOMP(DmrAuditTime, 8, 0)
						If DmrRfuFlag1 Is Nothing Then
							.DmrRfuFlag1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.DmrRfuFlag1 = QSSHPNET.VBStrToHPStr(DmrRfuFlag1.PadRight(2), 2)
						End If
						If DmrRfuFlag2 Is Nothing Then
							.DmrRfuFlag2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
						Else
							.DmrRfuFlag2 = QSSHPNET.VBStrToHPStr(DmrRfuFlag2.PadRight(2), 2)
						End If
						If DmrBatchNo Is Nothing Then
							.DmrBatchNo = QSSHPNET.VBStrToHPStr(Space(3), 3)
						Else
							.DmrBatchNo = QSSHPNET.VBStrToHPStr(DmrBatchNo.PadRight(3), 3)
						End If
						' Unlike the other numeric columns on this layout, this count uses the
						' same unsigned-number converter as the QDBI branch.
						.DmrStrsResolved = QSSHPNET.VarToHPUnsignedNum(DmrStrsResolved, 8, 0)
						' DmrRfu is last in this layout and is filled to 9 columns like the other
						' text fields.
						If DmrRfu Is Nothing Then
							.DmrRfu = QSSHPNET.VBStrToHPStr(Space(9), 9)
						Else
							.DmrRfu = QSSHPNET.VBStrToHPStr(DmrRfu.PadRight(9), 9)
						End If

						' Returns the non-QDBI serialization built from the values assigned in
						' this With block.
						Return sHPInt.AsString
						
					End With
				Catch ex As Exception
					' This handler matches the QDBI branch's handler word for word, so the two
					' branches raise identical messages.
					MsgBox("Error in public AsString.  Class>RETSYS and structure>D_MR87_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_MR87_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End If
		End Function
		
	End Structure
End Class
