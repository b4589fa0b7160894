' Serializes an M_ABT_INDICES record into a fixed-width string in one of two layouts, chosen by
' the caller's format argument. AsString, the structure's implementation of
' IMasterfileRetriever.AsString, copies each field of the record into one of two member
' structures, sQDBIInt or sHPInt. Each value is converted through an HPNET routine with a fixed
' width, and the method then returns that member structure's own AsString. String fields are
' padded with blanks to their width and null strings become all blanks, while the ninety numeric
' AbiAddlIndices entries go through an unsigned-number conversion. The two layouts differ only in
' the widths of AbiDiNo and AbiAuditId and in how the audit date and time are encoded, and any
' failure shows a message box before being rethrown as an ApplicationException.
Imports HPNET = LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

	''' <summary>
	''' Here's a typical IMS-91 Abutment-Indices segment structure; 
	''' </summary>
	''' <remarks>
	''' </remarks>
	Partial Public Structure M_ABT_INDICES

		Implements TELTANORNetBase.IMasterfileRetriever

		''' <summary>
		''' Picks the layout from DataFormatString, fills the matching member structure field by
		''' field, and returns that structure's text. Both branches write into sQDBIInt or sHPInt as
		''' stored members rather than into a local copy. After a successful call, the chosen one
		''' keeps this record's values until the next call overwrites them. A call that fails
		''' partway leaves it holding a mix of new values and values from an earlier call.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String _
	 Implements TELTANORNetBase.IMasterfileRetriever.AsString

			Dim uStr As String
			' Trimming and upper-casing make the match ignore case and surrounding blanks, so "
			' qdbi " and "QDBI" both select the first branch. "Q DBI", a blank string or any other
			' text falls through to the default branch.
			uStr = Trim(UCase(DataFormatString))
			If uStr = "QDBI" Then 'return the qdbi-friendly version in "X"s.

				' The Try spans every conversion in this branch. An exception from any field ends
				' in the Catch below rather than in a partial return, including one raised by
				' reading an array that is Nothing or indexing past its end.
				Try

					' Inside this With, each .Field on the left is the sQDBIInt field being set.
					' The bare name on the right is this record's own field of the same name.
					With sQDBIInt
						' A Nothing value is replaced by an all-blank string of the field's width,
						' so the target field is set on both paths and never keeps a value from an
						' earlier call.
						If AbiDiNo IsNot Nothing Then
							' AbiDiNo alone goes through InflateString here, at width 3, one wider
							' than in the default layout. PadRight(3) lengthens a short value with
							' trailing blanks, so "7" becomes "7" plus two blanks, while a value
							' of three or more characters is passed on by PadRight unchanged.
							.AbiDiNo = HPNET.InflateString(AbiDiNo.PadRight(3), 3)
						Else
							.AbiDiNo = HPNET.InflateString(Space(3), 3)
						End If
						If AbiLeaveGroup IsNot Nothing Then
							' The remaining string fields follow one pattern: pad right with
							' blanks to the width, pass that same width to VBStrToHPStr, and
							' substitute Space(width) for Nothing. At width 2, "A" becomes "A"
							' followed by one blank.
							.AbiLeaveGroup = HPNET.VBStrToHPStr(AbiLeaveGroup.PadRight(2), 2)
						Else
							.AbiLeaveGroup = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiArNo IsNot Nothing Then
							.AbiArNo = HPNET.VBStrToHPStr(AbiArNo.PadRight(2), 2)
						Else
							.AbiArNo = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						' AbiIndices is read by zero-based index 0 to 9 and written to fields
						' suffixed _1 to _10, so element k lands in the field numbered k + 1. The
						' array needs at least ten elements, and any element past index 9 is not
						' copied. A null element becomes two blanks, but a null array raises an
						' exception here, which the Catch handles.
						If AbiIndices(0) IsNot Nothing Then
							.AbiIndices_1 = HPNET.VBStrToHPStr(AbiIndices(0).PadRight(2), 2)
						Else
							.AbiIndices_1 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(1) IsNot Nothing Then
							.AbiIndices_2 = HPNET.VBStrToHPStr(AbiIndices(1).PadRight(2), 2)
						Else
							.AbiIndices_2 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(2) IsNot Nothing Then
							.AbiIndices_3 = HPNET.VBStrToHPStr(AbiIndices(2).PadRight(2), 2)
						Else
							.AbiIndices_3 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(3) IsNot Nothing Then
							.AbiIndices_4 = HPNET.VBStrToHPStr(AbiIndices(3).PadRight(2), 2)
						Else
							.AbiIndices_4 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(4) IsNot Nothing Then
							.AbiIndices_5 = HPNET.VBStrToHPStr(AbiIndices(4).PadRight(2), 2)
						Else
							.AbiIndices_5 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(5) IsNot Nothing Then
							.AbiIndices_6 = HPNET.VBStrToHPStr(AbiIndices(5).PadRight(2), 2)
						Else
							.AbiIndices_6 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(6) IsNot Nothing Then
							.AbiIndices_7 = HPNET.VBStrToHPStr(AbiIndices(6).PadRight(2), 2)
						Else
							.AbiIndices_7 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(7) IsNot Nothing Then
							.AbiIndices_8 = HPNET.VBStrToHPStr(AbiIndices(7).PadRight(2), 2)
						Else
							.AbiIndices_8 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(8) IsNot Nothing Then
							.AbiIndices_9 = HPNET.VBStrToHPStr(AbiIndices(8).PadRight(2), 2)
						Else
							.AbiIndices_9 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(9) IsNot Nothing Then
							.AbiIndices_10 = HPNET.VBStrToHPStr(AbiIndices(9).PadRight(2), 2)
						Else
							.AbiIndices_10 = HPNET.VBStrToHPStr(Space(2), 2)
						End If

						' AbiAddlIndFlag is mapped the same way, elements 0 to 9 into _1 to _10 at
						' width 2, with blanks for Nothing. It likewise needs at least ten
						' elements.
						If AbiAddlIndFlag(0) IsNot Nothing Then
							.AbiAddlIndFlag_1 = HPNET.VBStrToHPStr(AbiAddlIndFlag(0).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_1 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(1) IsNot Nothing Then
							.AbiAddlIndFlag_2 = HPNET.VBStrToHPStr(AbiAddlIndFlag(1).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_2 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(2) IsNot Nothing Then
							.AbiAddlIndFlag_3 = HPNET.VBStrToHPStr(AbiAddlIndFlag(2).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_3 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(3) IsNot Nothing Then
							.AbiAddlIndFlag_4 = HPNET.VBStrToHPStr(AbiAddlIndFlag(3).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_4 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(4) IsNot Nothing Then
							.AbiAddlIndFlag_5 = HPNET.VBStrToHPStr(AbiAddlIndFlag(4).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_5 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(5) IsNot Nothing Then
							.AbiAddlIndFlag_6 = HPNET.VBStrToHPStr(AbiAddlIndFlag(5).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_6 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(6) IsNot Nothing Then
							.AbiAddlIndFlag_7 = HPNET.VBStrToHPStr(AbiAddlIndFlag(6).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_7 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(7) IsNot Nothing Then
							.AbiAddlIndFlag_8 = HPNET.VBStrToHPStr(AbiAddlIndFlag(7).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_8 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(8) IsNot Nothing Then
							.AbiAddlIndFlag_9 = HPNET.VBStrToHPStr(AbiAddlIndFlag(8).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_9 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(9) IsNot Nothing Then
							.AbiAddlIndFlag_10 = HPNET.VBStrToHPStr(AbiAddlIndFlag(9).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_10 = HPNET.VBStrToHPStr(Space(2), 2)
						End If

						' The ninety AbiAddlIndices entries, indexes 0 to 89, go to fields _1 to
						' _90 through VarToHPUnsignedNum at width 2. There is no Nothing test
						' here, so each element reaches the conversion as it stands. The array
						' must hold at least ninety elements or the indexing throws.
						.AbiAddlIndices_1 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(0), 2)
						.AbiAddlIndices_2 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(1), 2)
						.AbiAddlIndices_3 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(2), 2)
						.AbiAddlIndices_4 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(3), 2)
						.AbiAddlIndices_5 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(4), 2)
						.AbiAddlIndices_6 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(5), 2)
						.AbiAddlIndices_7 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(6), 2)
						.AbiAddlIndices_8 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(7), 2)
						.AbiAddlIndices_9 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(8), 2)
						.AbiAddlIndices_10 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(9), 2)

						.AbiAddlIndices_11 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(10), 2)
						.AbiAddlIndices_12 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(11), 2)
						.AbiAddlIndices_13 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(12), 2)
						.AbiAddlIndices_14 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(13), 2)
						.AbiAddlIndices_15 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(14), 2)
						.AbiAddlIndices_16 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(15), 2)
						.AbiAddlIndices_17 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(16), 2)
						.AbiAddlIndices_18 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(17), 2)
						.AbiAddlIndices_19 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(18), 2)
						.AbiAddlIndices_20 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(19), 2)

						.AbiAddlIndices_21 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(20), 2)
						.AbiAddlIndices_22 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(21), 2)
						.AbiAddlIndices_23 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(22), 2)
						.AbiAddlIndices_24 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(23), 2)
						.AbiAddlIndices_25 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(24), 2)
						.AbiAddlIndices_26 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(25), 2)
						.AbiAddlIndices_27 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(26), 2)
						.AbiAddlIndices_28 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(27), 2)
						.AbiAddlIndices_29 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(28), 2)
						.AbiAddlIndices_30 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(29), 2)

						.AbiAddlIndices_31 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(30), 2)
						.AbiAddlIndices_32 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(31), 2)
						.AbiAddlIndices_33 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(32), 2)
						.AbiAddlIndices_34 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(33), 2)
						.AbiAddlIndices_35 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(34), 2)
						.AbiAddlIndices_36 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(35), 2)
						.AbiAddlIndices_37 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(36), 2)
						.AbiAddlIndices_38 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(37), 2)
						.AbiAddlIndices_39 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(38), 2)
						.AbiAddlIndices_40 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(39), 2)

						.AbiAddlIndices_41 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(40), 2)
						.AbiAddlIndices_42 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(41), 2)
						.AbiAddlIndices_43 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(42), 2)
						.AbiAddlIndices_44 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(43), 2)
						.AbiAddlIndices_45 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(44), 2)
						.AbiAddlIndices_46 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(45), 2)
						.AbiAddlIndices_47 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(46), 2)
						.AbiAddlIndices_48 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(47), 2)
						.AbiAddlIndices_49 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(48), 2)
						' The pattern of suffix equal to index plus one holds through every group
						' of ten; for example, AbiAddlIndices(49) fills AbiAddlIndices_50.
						.AbiAddlIndices_50 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(49), 2)

						.AbiAddlIndices_51 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(50), 2)
						.AbiAddlIndices_52 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(51), 2)
						.AbiAddlIndices_53 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(52), 2)
						.AbiAddlIndices_54 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(53), 2)
						.AbiAddlIndices_55 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(54), 2)
						.AbiAddlIndices_56 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(55), 2)
						.AbiAddlIndices_57 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(56), 2)
						.AbiAddlIndices_58 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(57), 2)
						.AbiAddlIndices_59 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(58), 2)
						.AbiAddlIndices_60 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(59), 2)

						.AbiAddlIndices_61 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(60), 2)
						.AbiAddlIndices_62 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(61), 2)
						.AbiAddlIndices_63 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(62), 2)
						.AbiAddlIndices_64 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(63), 2)
						.AbiAddlIndices_65 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(64), 2)
						.AbiAddlIndices_66 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(65), 2)
						.AbiAddlIndices_67 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(66), 2)
						.AbiAddlIndices_68 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(67), 2)
						.AbiAddlIndices_69 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(68), 2)
						.AbiAddlIndices_70 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(69), 2)

						.AbiAddlIndices_71 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(70), 2)
						.AbiAddlIndices_72 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(71), 2)
						.AbiAddlIndices_73 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(72), 2)
						.AbiAddlIndices_74 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(73), 2)
						.AbiAddlIndices_75 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(74), 2)
						.AbiAddlIndices_76 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(75), 2)
						.AbiAddlIndices_77 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(76), 2)
						.AbiAddlIndices_78 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(77), 2)
						.AbiAddlIndices_79 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(78), 2)
						.AbiAddlIndices_80 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(79), 2)

						.AbiAddlIndices_81 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(80), 2)
						.AbiAddlIndices_82 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(81), 2)
						.AbiAddlIndices_83 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(82), 2)
						.AbiAddlIndices_84 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(83), 2)
						.AbiAddlIndices_85 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(84), 2)
						.AbiAddlIndices_86 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(85), 2)
						.AbiAddlIndices_87 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(86), 2)
						.AbiAddlIndices_88 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(87), 2)
						.AbiAddlIndices_89 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(88), 2)
						' Index 89 into _90 is the last entry copied; elements beyond it, if any,
						' are not written.
						.AbiAddlIndices_90 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(89), 2)

						If AbiAuditId IsNot Nothing Then
							' AbiAuditId takes width 8 in this layout, twice the 4 used by the
							' default layout, so "AB" gets six trailing blanks here but only two
							' there.
							.AbiAuditId = HPNET.VBStrToHPStr(AbiAuditId.PadRight(8), 8)
						Else
							.AbiAuditId = HPNET.VBStrToHPStr(Space(8), 8)
						End If
						' In this layout the audit date goes through a VB-date-to-unsigned-number
						' routine, and the time through the same unsigned conversion as the
						' indices but at width 8. The default layout encodes both with the COMP
						' routines instead.
						.AbiAuditDate = HPNET.VBDateToHPUnsignedNum(AbiAuditDate)
						.AbiAuditTime = HPNET.VarToHPUnsignedNum(AbiAuditTime, 8)
						' AbiDockRateSource is the last field filled. It has width 2 and a blank
						' fallback in both layouts.
						If AbiDockRateSource IsNot Nothing Then
							.AbiDockRateSource = HPNET.VBStrToHPStr(AbiDockRateSource.PadRight(2), 2)
						Else
							.AbiDockRateSource = HPNET.VBStrToHPStr(Space(2), 2)
						End If

						' The return comes only after every field has been assigned, so the string
						' reflects the whole record. Returning from inside With and Try is legal
						' VB and leaves the Try normally.
						Return sQDBIInt.AsString
					End With
				Catch ex As Exception
					' MsgBox is modal, so the rethrow on the next line runs only after the box is
					' closed. The text names the class and structure and embeds the original
					' message and stack trace.
					MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					' The original exception is not passed as InnerException; only its message and
					' stack trace reach the caller, as text inside this message. Callers therefore
					' see an ApplicationException whatever the original exception type was.
					Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try

			Else 'return the normal version in a lot of bytes.

				' The default layout mirrors the first branch field for field and in the same
				' order. Only AbiDiNo, AbiAuditId, AbiAuditDate and AbiAuditTime are encoded
				' differently, so a change to a shared field above has to be repeated here for the
				' two layouts to stay in step.
				Try

					' With now targets sHPInt, so nothing in this branch touches sQDBIInt, and the
					' two member structures can hold different records.
					With sHPInt
						If AbiDiNo IsNot Nothing Then
							' Here AbiDiNo goes through VBStrToHPStr at width 2, where the first
							' branch used InflateString at width 3, so "7" becomes "7" plus one
							' blank.
							.AbiDiNo = HPNET.VBStrToHPStr(AbiDiNo.PadRight(2), 2)
						Else
							.AbiDiNo = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiLeaveGroup IsNot Nothing Then
							.AbiLeaveGroup = HPNET.VBStrToHPStr(AbiLeaveGroup.PadRight(2), 2)
						Else
							.AbiLeaveGroup = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiArNo IsNot Nothing Then
							.AbiArNo = HPNET.VBStrToHPStr(AbiArNo.PadRight(2), 2)
						Else
							.AbiArNo = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						' This uses the same index-to-suffix mapping as the first branch:
						' AbiIndices(0) to (9) fill _1 to _10, two characters each, with blanks
						' for Nothing. The array again needs at least ten elements.
						If AbiIndices(0) IsNot Nothing Then
							.AbiIndices_1 = HPNET.VBStrToHPStr(AbiIndices(0).PadRight(2), 2)
						Else
							.AbiIndices_1 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(1) IsNot Nothing Then
							.AbiIndices_2 = HPNET.VBStrToHPStr(AbiIndices(1).PadRight(2), 2)
						Else
							.AbiIndices_2 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(2) IsNot Nothing Then
							.AbiIndices_3 = HPNET.VBStrToHPStr(AbiIndices(2).PadRight(2), 2)
						Else
							.AbiIndices_3 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(3) IsNot Nothing Then
							.AbiIndices_4 = HPNET.VBStrToHPStr(AbiIndices(3).PadRight(2), 2)
						Else
							.AbiIndices_4 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(4) IsNot Nothing Then
							.AbiIndices_5 = HPNET.VBStrToHPStr(AbiIndices(4).PadRight(2), 2)
						Else
							.AbiIndices_5 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(5) IsNot Nothing Then
							.AbiIndices_6 = HPNET.VBStrToHPStr(AbiIndices(5).PadRight(2), 2)
						Else
							.AbiIndices_6 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(6) IsNot Nothing Then
							.AbiIndices_7 = HPNET.VBStrToHPStr(AbiIndices(6).PadRight(2), 2)
						Else
							.AbiIndices_7 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(7) IsNot Nothing Then
							.AbiIndices_8 = HPNET.VBStrToHPStr(AbiIndices(7).PadRight(2), 2)
						Else
							.AbiIndices_8 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(8) IsNot Nothing Then
							.AbiIndices_9 = HPNET.VBStrToHPStr(AbiIndices(8).PadRight(2), 2)
						Else
							.AbiIndices_9 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiIndices(9) IsNot Nothing Then
							.AbiIndices_10 = HPNET.VBStrToHPStr(AbiIndices(9).PadRight(2), 2)
						Else
							.AbiIndices_10 = HPNET.VBStrToHPStr(Space(2), 2)
						End If

						' AbiAddlIndFlag elements 0 to 9 are copied exactly as in the first
						' branch, at width 2 with a blank fallback.
						If AbiAddlIndFlag(0) IsNot Nothing Then
							.AbiAddlIndFlag_1 = HPNET.VBStrToHPStr(AbiAddlIndFlag(0).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_1 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(1) IsNot Nothing Then
							.AbiAddlIndFlag_2 = HPNET.VBStrToHPStr(AbiAddlIndFlag(1).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_2 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(2) IsNot Nothing Then
							.AbiAddlIndFlag_3 = HPNET.VBStrToHPStr(AbiAddlIndFlag(2).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_3 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(3) IsNot Nothing Then
							.AbiAddlIndFlag_4 = HPNET.VBStrToHPStr(AbiAddlIndFlag(3).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_4 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(4) IsNot Nothing Then
							.AbiAddlIndFlag_5 = HPNET.VBStrToHPStr(AbiAddlIndFlag(4).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_5 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(5) IsNot Nothing Then
							.AbiAddlIndFlag_6 = HPNET.VBStrToHPStr(AbiAddlIndFlag(5).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_6 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(6) IsNot Nothing Then
							.AbiAddlIndFlag_7 = HPNET.VBStrToHPStr(AbiAddlIndFlag(6).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_7 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(7) IsNot Nothing Then
							.AbiAddlIndFlag_8 = HPNET.VBStrToHPStr(AbiAddlIndFlag(7).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_8 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(8) IsNot Nothing Then
							.AbiAddlIndFlag_9 = HPNET.VBStrToHPStr(AbiAddlIndFlag(8).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_9 = HPNET.VBStrToHPStr(Space(2), 2)
						End If
						If AbiAddlIndFlag(9) IsNot Nothing Then
							.AbiAddlIndFlag_10 = HPNET.VBStrToHPStr(AbiAddlIndFlag(9).PadRight(2), 2)
						Else
							.AbiAddlIndFlag_10 = HPNET.VBStrToHPStr(Space(2), 2)
						End If

						' AbiAddlIndices uses the same unsigned conversion and width 2 as the
						' first branch, again with no Nothing test. Only the audit date and time
						' change their numeric encoding between the layouts.
						.AbiAddlIndices_1 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(0), 2)
						.AbiAddlIndices_2 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(1), 2)
						.AbiAddlIndices_3 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(2), 2)
						.AbiAddlIndices_4 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(3), 2)
						.AbiAddlIndices_5 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(4), 2)
						.AbiAddlIndices_6 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(5), 2)
						.AbiAddlIndices_7 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(6), 2)
						.AbiAddlIndices_8 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(7), 2)
						.AbiAddlIndices_9 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(8), 2)
						.AbiAddlIndices_10 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(9), 2)

						.AbiAddlIndices_11 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(10), 2)
						.AbiAddlIndices_12 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(11), 2)
						.AbiAddlIndices_13 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(12), 2)
						.AbiAddlIndices_14 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(13), 2)
						.AbiAddlIndices_15 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(14), 2)
						.AbiAddlIndices_16 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(15), 2)
						.AbiAddlIndices_17 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(16), 2)
						.AbiAddlIndices_18 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(17), 2)
						.AbiAddlIndices_19 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(18), 2)
						.AbiAddlIndices_20 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(19), 2)

						.AbiAddlIndices_21 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(20), 2)
						.AbiAddlIndices_22 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(21), 2)
						.AbiAddlIndices_23 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(22), 2)
						.AbiAddlIndices_24 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(23), 2)
						.AbiAddlIndices_25 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(24), 2)
						.AbiAddlIndices_26 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(25), 2)
						.AbiAddlIndices_27 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(26), 2)
						.AbiAddlIndices_28 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(27), 2)
						.AbiAddlIndices_29 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(28), 2)
						.AbiAddlIndices_30 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(29), 2)

						.AbiAddlIndices_31 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(30), 2)
						.AbiAddlIndices_32 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(31), 2)
						.AbiAddlIndices_33 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(32), 2)
						.AbiAddlIndices_34 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(33), 2)
						.AbiAddlIndices_35 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(34), 2)
						.AbiAddlIndices_36 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(35), 2)
						.AbiAddlIndices_37 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(36), 2)
						.AbiAddlIndices_38 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(37), 2)
						.AbiAddlIndices_39 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(38), 2)
						.AbiAddlIndices_40 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(39), 2)

						.AbiAddlIndices_41 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(40), 2)
						.AbiAddlIndices_42 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(41), 2)
						.AbiAddlIndices_43 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(42), 2)
						.AbiAddlIndices_44 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(43), 2)
						.AbiAddlIndices_45 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(44), 2)
						.AbiAddlIndices_46 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(45), 2)
						.AbiAddlIndices_47 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(46), 2)
						.AbiAddlIndices_48 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(47), 2)
						.AbiAddlIndices_49 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(48), 2)
						.AbiAddlIndices_50 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(49), 2)

						.AbiAddlIndices_51 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(50), 2)
						.AbiAddlIndices_52 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(51), 2)
						.AbiAddlIndices_53 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(52), 2)
						.AbiAddlIndices_54 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(53), 2)
						.AbiAddlIndices_55 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(54), 2)
						.AbiAddlIndices_56 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(55), 2)
						.AbiAddlIndices_57 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(56), 2)
						.AbiAddlIndices_58 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(57), 2)
						.AbiAddlIndices_59 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(58), 2)
						.AbiAddlIndices_60 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(59), 2)

						.AbiAddlIndices_61 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(60), 2)
						.AbiAddlIndices_62 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(61), 2)
						.AbiAddlIndices_63 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(62), 2)
						.AbiAddlIndices_64 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(63), 2)
						.AbiAddlIndices_65 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(64), 2)
						.AbiAddlIndices_66 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(65), 2)
						.AbiAddlIndices_67 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(66), 2)
						.AbiAddlIndices_68 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(67), 2)
						.AbiAddlIndices_69 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(68), 2)
						.AbiAddlIndices_70 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(69), 2)

						.AbiAddlIndices_71 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(70), 2)
						.AbiAddlIndices_72 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(71), 2)
						.AbiAddlIndices_73 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(72), 2)
						.AbiAddlIndices_74 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(73), 2)
						.AbiAddlIndices_75 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(74), 2)
						.AbiAddlIndices_76 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(75), 2)
						.AbiAddlIndices_77 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(76), 2)
						.AbiAddlIndices_78 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(77), 2)
						.AbiAddlIndices_79 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(78), 2)
						.AbiAddlIndices_80 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(79), 2)

						.AbiAddlIndices_81 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(80), 2)
						.AbiAddlIndices_82 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(81), 2)
						.AbiAddlIndices_83 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(82), 2)
						.AbiAddlIndices_84 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(83), 2)
						.AbiAddlIndices_85 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(84), 2)
						.AbiAddlIndices_86 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(85), 2)
						.AbiAddlIndices_87 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(86), 2)
						.AbiAddlIndices_88 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(87), 2)
						.AbiAddlIndices_89 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(88), 2)
						.AbiAddlIndices_90 = HPNET.VarToHPUnsignedNum(AbiAddlIndices(89), 2)

						If AbiAuditId IsNot Nothing Then
							' Width 4 here, against 8 in the first branch, so "AB" becomes "AB"
							' plus two blanks. The null fallback shrinks to four blanks to match.
							.AbiAuditId = HPNET.VBStrToHPStr(AbiAuditId.PadRight(4), 4)
						Else
							.AbiAuditId = HPNET.VBStrToHPStr(Space(4), 4)
						End If
						' The audit date is encoded by VBDateToCOMP, which takes no width
						' argument. The time goes through VarToCOMP at width 8, in place of the
						' unsigned-number routines used by the first branch.
						.AbiAuditDate = HPNET.VBDateToCOMP(AbiAuditDate)
						.AbiAuditTime = HPNET.VarToCOMP(AbiAuditTime, 8)
						If AbiDockRateSource IsNot Nothing Then
							.AbiDockRateSource = HPNET.VBStrToHPStr(AbiDockRateSource.PadRight(2), 2)
						Else
							.AbiDockRateSource = HPNET.VBStrToHPStr(Space(2), 2)
						End If

						' As in the first branch, the text comes from the member structure's own
						' AsString, once every field has been filled.
						Return sHPInt.AsString
					End With
				Catch ex As Exception
					' This handler is identical to the one in the first branch: a modal box first,
					' then an ApplicationException whose message embeds the original message and
					' stack trace without keeping the original exception object.
					MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try

			End If

		End Function

	End Structure
End Class
