' Serialises one D_EMP_DED_SCHED record into a fixed-width string, in one of two layouts picked by
' the format name passed to the IMasterfileRetriever.AsString member. Each public field is copied
' into one of two internal layout structures: sQDBIInt for "QDBI" and sHPInt for every other name.
' A field that is Nothing is sent as blanks, and every string is padded to its width. The chosen
' structure's own AsString then produces the returned text. The layouts differ in the width of
' BdsDiSsn and BdsAuditId, in whether BdsSsn0 is written, and in the helpers used for the audit
' date and time.
#Region "Imports statements"

Imports LorroZo.TELTANORNetBase
Imports TELTANORNetBase 'This is a temporary hack until the client implementation is finished
Imports LorroZo.TELTANORNotificationCenter
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports LorroZo.TELTANORNetShared
#End Region

Partial Public Class BENMGT

	'Rev001b
	Partial Structure D_EMP_DED_SCHED
		Implements IMasterfileRetriever

		#Region "Properties"


		#End Region

		#Region "TELTANOR system Public functions"

		''' <summary>
		''' Returns the record as one string in the layout named by DataFormatString. It writes
		''' every field of this structure into the internal layout field for that format, then takes
		''' that field's AsString, so the internal field still holds the last values written after
		''' the call returns. BdsEmpeDs and BdsEmprDs are both read at indexes 0 to 19, so each must
		''' exist and hold at least 20 elements; otherwise the indexing throws and the error path
		''' below runs.
		''' </summary>
		Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString

			' Convert the structure into a string formatted
			' for the TELTANOR relational engine. Overload 1
			' in the series.

			Dim bAns As String

			' Upper-casing and trimming make the match ignore case and surrounding spaces, so
			' "qdbi" or " QDBI " both pick the first layout; any other text goes to Case Else.
			Select Case Trim(UCase(DataFormatString))

				Case "QDBI"

					' One Try covers the whole copy, so a failure on any single field abandons the
					' string and jumps to the Catch; no partly built result is ever returned.
					Try

						' Each dotted name below is a member of sQDBIInt, while the undotted name
						' on the right side is the same-named field of this record.
						With sQDBIInt

							' A Nothing value cannot be padded, so each string field has a Nothing
							' branch that sends blanks of the same width instead; both branches
							' give the helper a string of the width it is told.
							If BdsDiSsn IsNot Nothing Then
                                ' In this layout BdsDiSsn is 3 wide and goes through InflateString
                                ' with "0" and False rather than VBStrToHPStr. Example: "7" pads
                                ' to "7" plus two spaces, and that 3-character string is passed
                                ' with width 3. PadRight never shortens, so a value longer than 3
                                ' characters reaches InflateString at its full length.
                                .BdsDiSsn = QSSHPNET.InflateString(BdsDiSsn.PadRight(3), 3, "0", False).ToCharArray
							Else
                                ' Nothing gives three spaces, which go through the same
                                ' InflateString call with the same arguments as a real value.
                                .BdsDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
							End If
							
							' BdsSsn is 9 wide in both layouts: "12345" becomes "12345" followed
							' by four spaces before VBStrToHPStr receives it with width 9.
							If BdsSsn IsNot Nothing Then
                                .BdsSsn = QSSHPNET.VBStrToHPStr(BdsSsn.PadRight(9), 9).ToCharArray
							Else
                                ' A Nothing BdsSsn becomes nine spaces.
                                .BdsSsn = QSSHPNET.VBStrToHPStr(Space(9), 9).ToCharArray
							End If
							
							' The 20 BdsEmpeDs entries are copied one by one, array index i going
							' to member BdsEmpeDs_(i+1), so index 0 fills BdsEmpeDs_1 and index 19
							' fills BdsEmpeDs_20. Each is 2 wide: "A" becomes "A " and Nothing
							' becomes two spaces. If the BdsEmpeDs array itself is Nothing, this
							' first access throws a NullReferenceException, which the Catch turns
							' into an ApplicationException.
							If BdsEmpeDs(0) IsNot Nothing Then
                                .BdsEmpeDs_1 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(0).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_1 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(1) IsNot Nothing Then
                                .BdsEmpeDs_2 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(1).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(2) IsNot Nothing Then
                                .BdsEmpeDs_3 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(2).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_3 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(3) IsNot Nothing Then
                                .BdsEmpeDs_4 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(3).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_4 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(4) IsNot Nothing Then
                                .BdsEmpeDs_5 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(4).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_5 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(5) IsNot Nothing Then
                                .BdsEmpeDs_6 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(5).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_6 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(6) IsNot Nothing Then
                                .BdsEmpeDs_7 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(6).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_7 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(7) IsNot Nothing Then
                                .BdsEmpeDs_8 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(7).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_8 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(8) IsNot Nothing Then
                                .BdsEmpeDs_9 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(8).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_9 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(9) IsNot Nothing Then
                                .BdsEmpeDs_10 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(9).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_10 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							' Entries 10 to 19 follow the same rule; a 2-character value such as
							' "AB" passes through PadRight unchanged.
							If BdsEmpeDs(10) IsNot Nothing Then
                                .BdsEmpeDs_11 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(10).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_11 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(11) IsNot Nothing Then
                                .BdsEmpeDs_12 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(11).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_12 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(12) IsNot Nothing Then
                                .BdsEmpeDs_13 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(12).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_13 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(13) IsNot Nothing Then
                                .BdsEmpeDs_14 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(13).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_14 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(14) IsNot Nothing Then
                                .BdsEmpeDs_15 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(14).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_15 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(15) IsNot Nothing Then
                                .BdsEmpeDs_16 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(15).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_16 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(16) IsNot Nothing Then
                                .BdsEmpeDs_17 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(16).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_17 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(17) IsNot Nothing Then
                                .BdsEmpeDs_18 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(17).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_18 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(18) IsNot Nothing Then
                                .BdsEmpeDs_19 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(18).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_19 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(19) IsNot Nothing Then
                                .BdsEmpeDs_20 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(19).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_20 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							' BdsEmprDs repeats the same 20-entry, 2-wide mapping into BdsEmprDs_1
							' to BdsEmprDs_20, and needs the same non-Nothing array of at least 20
							' elements.
							If BdsEmprDs(0) IsNot Nothing Then
                                .BdsEmprDs_1 = QSSHPNET.VBStrToHPStr(BdsEmprDs(0).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_1 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(1) IsNot Nothing Then
                                .BdsEmprDs_2 = QSSHPNET.VBStrToHPStr(BdsEmprDs(1).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(2) IsNot Nothing Then
                                .BdsEmprDs_3 = QSSHPNET.VBStrToHPStr(BdsEmprDs(2).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_3 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(3) IsNot Nothing Then
                                .BdsEmprDs_4 = QSSHPNET.VBStrToHPStr(BdsEmprDs(3).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_4 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(4) IsNot Nothing Then
                                .BdsEmprDs_5 = QSSHPNET.VBStrToHPStr(BdsEmprDs(4).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_5 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(5) IsNot Nothing Then
                                .BdsEmprDs_6 = QSSHPNET.VBStrToHPStr(BdsEmprDs(5).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_6 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(6) IsNot Nothing Then
                                .BdsEmprDs_7 = QSSHPNET.VBStrToHPStr(BdsEmprDs(6).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_7 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(7) IsNot Nothing Then
                                .BdsEmprDs_8 = QSSHPNET.VBStrToHPStr(BdsEmprDs(7).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_8 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(8) IsNot Nothing Then
                                .BdsEmprDs_9 = QSSHPNET.VBStrToHPStr(BdsEmprDs(8).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_9 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(9) IsNot Nothing Then
                                .BdsEmprDs_10 = QSSHPNET.VBStrToHPStr(BdsEmprDs(9).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_10 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(10) IsNot Nothing Then
                                .BdsEmprDs_11 = QSSHPNET.VBStrToHPStr(BdsEmprDs(10).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_11 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(11) IsNot Nothing Then
                                .BdsEmprDs_12 = QSSHPNET.VBStrToHPStr(BdsEmprDs(11).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_12 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(12) IsNot Nothing Then
                                .BdsEmprDs_13 = QSSHPNET.VBStrToHPStr(BdsEmprDs(12).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_13 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(13) IsNot Nothing Then
                                .BdsEmprDs_14 = QSSHPNET.VBStrToHPStr(BdsEmprDs(13).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_14 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(14) IsNot Nothing Then
                                .BdsEmprDs_15 = QSSHPNET.VBStrToHPStr(BdsEmprDs(14).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_15 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(15) IsNot Nothing Then
                                .BdsEmprDs_16 = QSSHPNET.VBStrToHPStr(BdsEmprDs(15).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_16 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(16) IsNot Nothing Then
                                .BdsEmprDs_17 = QSSHPNET.VBStrToHPStr(BdsEmprDs(16).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_17 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(17) IsNot Nothing Then
                                .BdsEmprDs_18 = QSSHPNET.VBStrToHPStr(BdsEmprDs(17).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_18 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(18) IsNot Nothing Then
                                .BdsEmprDs_19 = QSSHPNET.VBStrToHPStr(BdsEmprDs(18).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_19 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(19) IsNot Nothing Then
                                .BdsEmprDs_20 = QSSHPNET.VBStrToHPStr(BdsEmprDs(19).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_20 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
                            ' The audit date has no Nothing check: it goes straight to
                            ' VBDateToHPUnsignedNum, and the returned string's characters become
                            ' the member. Only the other layout uses VBDateToCOMP for this field.
                            .BdsAuditDate = QSSHPNET.VBDateToHPUnsignedNum(BdsAuditDate).ToCharArray
							
                            ' Audit time is passed with 8 and 0 through VarToHPUnsignedNum, while
                            ' the other layout uses VarToCOMP with 6 and 0. The two layouts
                            ' therefore encode this field with different helpers and widths.
                            .BdsAuditTime = QSSHPNET.VarToHPUnsignedNum(BdsAuditTime, 8, 0).ToCharArray
							
							' BdsAuditId is 8 wide in this layout and 4 in the other, so "AB"
							' becomes "AB" plus six spaces here.
							If BdsAuditId IsNot Nothing Then
                                .BdsAuditId = QSSHPNET.VBStrToHPStr(BdsAuditId.PadRight(8), 8).ToCharArray
							Else
                                .BdsAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
							End If
							
							' The text comes from the filled internal structure's own AsString,
							' not from this record's fields directly, so the result reflects the
							' members as assigned in this With block.
							bAns = sQDBIInt.AsString

						End With

					Catch ex As Exception

						' MsgBox shows the class, structure, message and stack trace before the
						' exception leaves. Because the box is modal, the calling thread waits
						' until it is closed.
						MsgBox("Error in public AsString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

						' The new ApplicationException carries the same text, so callers see the
						' first exception's message and stack trace only inside its message
						' string; the first exception object itself is not passed on.
						Throw New ApplicationException("Error in public AsString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

					End Try

				' Every format name other than QDBI, however spelled, lands here and uses the
				' sHPInt layout.
				Case Else

					Try

						' The copying pattern is the same as in the QDBI branch, written into
						' sHPInt; only the differences are noted below.
						With sHPInt

							' Here BdsDiSsn is 2 wide and uses VBStrToHPStr, where the QDBI branch
							' uses InflateString with width 3; "7" becomes "7 ".
							If BdsDiSsn IsNot Nothing Then
                                .BdsDiSsn = QSSHPNET.VBStrToHPStr(BdsDiSsn.PadRight(2), 2).ToCharArray
							Else
                                .BdsDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							' BdsSsn0 is written only in this layout and is 1 character wide. A
							' value such as "X" passes unchanged, Nothing becomes one space, and a
							' longer string keeps its full length after PadRight(1).
							If BdsSsn0 IsNot Nothing Then
                                .BdsSsn0 = QSSHPNET.VBStrToHPStr(BdsSsn0.PadRight(1), 1).ToCharArray
							Else
                                .BdsSsn0 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
							End If
							
							If BdsSsn IsNot Nothing Then
                                .BdsSsn = QSSHPNET.VBStrToHPStr(BdsSsn.PadRight(9), 9).ToCharArray
							Else
                                .BdsSsn = QSSHPNET.VBStrToHPStr(Space(9), 9).ToCharArray
							End If
							
							' Entries at indexes 0 to 19 map onto BdsEmpeDs_1 to BdsEmpeDs_20, 2
							' wide, exactly as in the QDBI branch, with the same need for a
							' 20-element array.
							If BdsEmpeDs(0) IsNot Nothing Then
                                .BdsEmpeDs_1 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(0).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_1 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(1) IsNot Nothing Then
                                .BdsEmpeDs_2 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(1).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(2) IsNot Nothing Then
                                .BdsEmpeDs_3 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(2).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_3 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(3) IsNot Nothing Then
                                .BdsEmpeDs_4 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(3).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_4 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(4) IsNot Nothing Then
                                .BdsEmpeDs_5 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(4).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_5 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(5) IsNot Nothing Then
                                .BdsEmpeDs_6 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(5).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_6 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(6) IsNot Nothing Then
                                .BdsEmpeDs_7 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(6).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_7 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(7) IsNot Nothing Then
                                .BdsEmpeDs_8 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(7).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_8 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(8) IsNot Nothing Then
                                .BdsEmpeDs_9 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(8).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_9 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(9) IsNot Nothing Then
                                .BdsEmpeDs_10 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(9).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_10 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(10) IsNot Nothing Then
                                .BdsEmpeDs_11 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(10).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_11 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(11) IsNot Nothing Then
                                .BdsEmpeDs_12 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(11).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_12 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(12) IsNot Nothing Then
                                .BdsEmpeDs_13 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(12).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_13 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(13) IsNot Nothing Then
                                .BdsEmpeDs_14 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(13).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_14 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(14) IsNot Nothing Then
                                .BdsEmpeDs_15 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(14).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_15 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(15) IsNot Nothing Then
                                .BdsEmpeDs_16 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(15).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_16 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(16) IsNot Nothing Then
                                .BdsEmpeDs_17 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(16).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_17 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(17) IsNot Nothing Then
                                .BdsEmpeDs_18 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(17).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_18 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(18) IsNot Nothing Then
                                .BdsEmpeDs_19 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(18).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_19 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmpeDs(19) IsNot Nothing Then
                                .BdsEmpeDs_20 = QSSHPNET.VBStrToHPStr(BdsEmpeDs(19).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmpeDs_20 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							' BdsEmprDs entries follow the same index-plus-one mapping into
							' BdsEmprDs_1 to BdsEmprDs_20.
							If BdsEmprDs(0) IsNot Nothing Then
                                .BdsEmprDs_1 = QSSHPNET.VBStrToHPStr(BdsEmprDs(0).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_1 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(1) IsNot Nothing Then
                                .BdsEmprDs_2 = QSSHPNET.VBStrToHPStr(BdsEmprDs(1).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(2) IsNot Nothing Then
                                .BdsEmprDs_3 = QSSHPNET.VBStrToHPStr(BdsEmprDs(2).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_3 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(3) IsNot Nothing Then
                                .BdsEmprDs_4 = QSSHPNET.VBStrToHPStr(BdsEmprDs(3).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_4 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(4) IsNot Nothing Then
                                .BdsEmprDs_5 = QSSHPNET.VBStrToHPStr(BdsEmprDs(4).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_5 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(5) IsNot Nothing Then
                                .BdsEmprDs_6 = QSSHPNET.VBStrToHPStr(BdsEmprDs(5).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_6 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(6) IsNot Nothing Then
                                .BdsEmprDs_7 = QSSHPNET.VBStrToHPStr(BdsEmprDs(6).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_7 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(7) IsNot Nothing Then
                                .BdsEmprDs_8 = QSSHPNET.VBStrToHPStr(BdsEmprDs(7).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_8 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(8) IsNot Nothing Then
                                .BdsEmprDs_9 = QSSHPNET.VBStrToHPStr(BdsEmprDs(8).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_9 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(9) IsNot Nothing Then
                                .BdsEmprDs_10 = QSSHPNET.VBStrToHPStr(BdsEmprDs(9).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_10 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(10) IsNot Nothing Then
                                .BdsEmprDs_11 = QSSHPNET.VBStrToHPStr(BdsEmprDs(10).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_11 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(11) IsNot Nothing Then
                                .BdsEmprDs_12 = QSSHPNET.VBStrToHPStr(BdsEmprDs(11).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_12 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(12) IsNot Nothing Then
                                .BdsEmprDs_13 = QSSHPNET.VBStrToHPStr(BdsEmprDs(12).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_13 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(13) IsNot Nothing Then
                                .BdsEmprDs_14 = QSSHPNET.VBStrToHPStr(BdsEmprDs(13).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_14 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(14) IsNot Nothing Then
                                .BdsEmprDs_15 = QSSHPNET.VBStrToHPStr(BdsEmprDs(14).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_15 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(15) IsNot Nothing Then
                                .BdsEmprDs_16 = QSSHPNET.VBStrToHPStr(BdsEmprDs(15).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_16 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(16) IsNot Nothing Then
                                .BdsEmprDs_17 = QSSHPNET.VBStrToHPStr(BdsEmprDs(16).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_17 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(17) IsNot Nothing Then
                                .BdsEmprDs_18 = QSSHPNET.VBStrToHPStr(BdsEmprDs(17).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_18 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(18) IsNot Nothing Then
                                .BdsEmprDs_19 = QSSHPNET.VBStrToHPStr(BdsEmprDs(18).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_19 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
							If BdsEmprDs(19) IsNot Nothing Then
                                .BdsEmprDs_20 = QSSHPNET.VBStrToHPStr(BdsEmprDs(19).PadRight(2), 2).ToCharArray
							Else
                                .BdsEmprDs_20 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
							End If
							
                            ' In this layout the audit date goes through VBDateToCOMP, again with
                            ' no Nothing branch.
                            .BdsAuditDate = QSSHPNET.VBDateToCOMP(BdsAuditDate).ToCharArray
							
                            ' Audit time uses VarToCOMP with 6 and 0, narrower than the 8 used for
                            ' QDBI.
                            .BdsAuditTime = QSSHPNET.VarToCOMP(BdsAuditTime, 6, 0).ToCharArray
							
							' BdsAuditId is 4 wide here, so "AB" becomes "AB" plus two spaces.
							' "ABCDEFGH" keeps all 8 characters after PadRight(4) and reaches
							' VBStrToHPStr with width 4.
							If BdsAuditId IsNot Nothing Then
                                .BdsAuditId = QSSHPNET.VBStrToHPStr(BdsAuditId.PadRight(4), 4).ToCharArray
							Else
                                .BdsAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
							End If
							
							' The returned text is built by sHPInt's AsString only after every
							' member above has been set.
							bAns = sHPInt.AsString

						End With

					Catch ex As Exception

						' The report and rethrow match the QDBI branch word for word, so the
						' message does not say which layout was being built.
						MsgBox("Error in public AsString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

						Throw New ApplicationException("Error in public AsString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

					End Try

			End Select

			' bAns is assigned on both paths that do not throw, so the value returned is always
			' the string from one of the two layouts.
			Return bAns

		End Function

		#End Region

	End Structure	'Rev001b

End Class
