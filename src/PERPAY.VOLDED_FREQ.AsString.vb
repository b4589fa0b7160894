' Turns a VOLDED_FREQ record into one of two fixed-width string layouts through a single AsString
' method, which fulfils the IMasterfileRetriever contract. The caller's format name picks the
' layout: QDBI fills sQDBIInt, and any other value fills sHPInt. The chosen layout's own AsString
' then produces the returned text. Every string field is right-padded with spaces to its width,
' and a Nothing field becomes that many spaces. The two layouts differ only in the AuditId width
' (8 or 4) and in the converters used for the audit date and time.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


	Partial Public Structure VOLDED_FREQ
		Implements TELTANORNetBase.IMasterfileRetriever
		''' <summary>
		''' Reads the structure's own fields, writes them into one of two layout members, and
		''' returns that member's AsString result. The chosen member keeps the written values after
		''' the call, because the assignments go straight to a field of this structure instance. An
		''' unrecognised format raises no error; it selects the second layout.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
			' It will take the data stored in the class's properties and format it
			' into an string that conforms to the way it must be stored in the database.
			Dim lString As String
			Dim lFormat As String

			' UCase and Trim turn an input such as ' qdbi ' into 'QDBI', so callers may pass any
			' casing and surrounding spaces. A Nothing or empty argument cannot produce QDBI, so
			' it goes to the second layout.
			lFormat = Trim(UCase(DataFormatString))

			' Only the exact normalized text QDBI selects this branch. Every other value,
			' including an empty string, uses the sHPInt branch after Else.
			If lFormat = "QDBI" Then
				' The Try covers every field conversion and the final AsString. A failure in any
				' single field aborts the whole record, and no partly built string is returned.
				Try
					' With targets the sQDBIInt member, so each dotted name below is a member of
					' that layout, not of VOLDED_FREQ itself.
					With sQDBIInt
						' Each string field follows the same pattern: a non-Nothing value is
						' right-padded to the field width, and Nothing is replaced by that many
						' spaces. The result goes to QSSHPNET.VBStrToHPStr with the same width.
						' For a Freq of 'W' the converter receives 'W ' (two characters); for
						' Nothing it receives two spaces.
						If Not Freq Is Nothing Then
							' PadRight only lengthens a string. A three-character Freq reaches the
							' converter still three characters long, so any cut to width 2 depends
							' on VBStrToHPStr itself.
							.Freq = QSSHPNET.VBStrToHPStr(Freq.PadRight(2), 2) 'char
						Else
							' Space(2) equals what PadRight(2) gives for an empty string, so a
							' Nothing Freq and an empty Freq produce the same two blanks.
							.Freq = QSSHPNET.VBStrToHPStr(Space(2), 2) 'char
						End If
						If Not Name Is Nothing Then
							' Worked example: a Name of 'WEEKLY DEDUCTION' (16 characters) gets 14
							' trailing spaces to reach 30 before conversion.
							.Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30) 'char
						Else
							.Name = QSSHPNET.VBStrToHPStr(Space(30), 30) 'char
						End If
						' Abbr is 8 characters wide in both layouts, unlike AuditId, whose width
						' differs between the branches.
						If Not Abbr Is Nothing Then
							.Abbr = QSSHPNET.VBStrToHPStr(Abbr.PadRight(8), 8) 'char
						Else
							.Abbr = QSSHPNET.VBStrToHPStr(Space(8), 8) 'char
						End If
						' PayCycle, Flag2, Flag3 and Flag4 all use width 2, the same as Freq, with
						' the same Nothing-to-spaces rule.
						If Not PayCycle Is Nothing Then
							.PayCycle = QSSHPNET.VBStrToHPStr(PayCycle.PadRight(2), 2) 'char
						Else
							.PayCycle = QSSHPNET.VBStrToHPStr(Space(2), 2) 'char
						End If
						If Not Flag2 Is Nothing Then
							.Flag2 = QSSHPNET.VBStrToHPStr(Flag2.PadRight(2), 2) 'char
						Else
							.Flag2 = QSSHPNET.VBStrToHPStr(Space(2), 2) 'char
						End If
						If Not Flag3 Is Nothing Then
							.Flag3 = QSSHPNET.VBStrToHPStr(Flag3.PadRight(2), 2) 'char
						Else
							.Flag3 = QSSHPNET.VBStrToHPStr(Space(2), 2) 'char
						End If
						If Not Flag4 Is Nothing Then
							.Flag4 = QSSHPNET.VBStrToHPStr(Flag4.PadRight(2), 2) 'char
						Else
							.Flag4 = QSSHPNET.VBStrToHPStr(Space(2), 2) 'char
						End If
						' PeriodFlags is read at indexes 0 through 51, so it must hold at least 52
						' elements. A shorter array raises IndexOutOfRangeException and a Nothing
						' array raises NullReferenceException; both end up in the Catch below.
						If Not PeriodFlags(0) Is Nothing Then
							' Array index and member suffix differ by one: PeriodFlags(0) fills
							' PeriodFlags_1, and in general PeriodFlags(i) fills
							' PeriodFlags_(i+1). Keep that offset if a slot is added or moved.
							.PeriodFlags_1 = QSSHPNET.VBStrToHPStr(PeriodFlags(0).PadRight(1), 1) 'char
						Else
							' A Nothing element becomes one space, the same result an empty string
							' gives after PadRight(1).
							.PeriodFlags_1 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(1) Is Nothing Then
							' An element longer than one character passes through PadRight(1)
							' unchanged, so holding it to one character rests on VBStrToHPStr.
							.PeriodFlags_2 = QSSHPNET.VBStrToHPStr(PeriodFlags(1).PadRight(1), 1) 'char
						Else
							.PeriodFlags_2 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(2) Is Nothing Then
							.PeriodFlags_3 = QSSHPNET.VBStrToHPStr(PeriodFlags(2).PadRight(1), 1) 'char
						Else
							.PeriodFlags_3 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(3) Is Nothing Then
							.PeriodFlags_4 = QSSHPNET.VBStrToHPStr(PeriodFlags(3).PadRight(1), 1) 'char
						Else
							.PeriodFlags_4 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(4) Is Nothing Then
							.PeriodFlags_5 = QSSHPNET.VBStrToHPStr(PeriodFlags(4).PadRight(1), 1) 'char
						Else
							.PeriodFlags_5 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(5) Is Nothing Then
							.PeriodFlags_6 = QSSHPNET.VBStrToHPStr(PeriodFlags(5).PadRight(1), 1) 'char
						Else
							.PeriodFlags_6 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(6) Is Nothing Then
							.PeriodFlags_7 = QSSHPNET.VBStrToHPStr(PeriodFlags(6).PadRight(1), 1) 'char
						Else
							.PeriodFlags_7 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(7) Is Nothing Then
							.PeriodFlags_8 = QSSHPNET.VBStrToHPStr(PeriodFlags(7).PadRight(1), 1) 'char
						Else
							.PeriodFlags_8 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(8) Is Nothing Then
							.PeriodFlags_9 = QSSHPNET.VBStrToHPStr(PeriodFlags(8).PadRight(1), 1) 'char
						Else
							.PeriodFlags_9 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(9) Is Nothing Then
							.PeriodFlags_10 = QSSHPNET.VBStrToHPStr(PeriodFlags(9).PadRight(1), 1) 'char
						Else
							.PeriodFlags_10 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(10) Is Nothing Then
							.PeriodFlags_11 = QSSHPNET.VBStrToHPStr(PeriodFlags(10).PadRight(1), 1) 'char
						Else
							.PeriodFlags_11 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(11) Is Nothing Then
							.PeriodFlags_12 = QSSHPNET.VBStrToHPStr(PeriodFlags(11).PadRight(1), 1) 'char
						Else
							.PeriodFlags_12 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(12) Is Nothing Then
							.PeriodFlags_13 = QSSHPNET.VBStrToHPStr(PeriodFlags(12).PadRight(1), 1) 'char
						Else
							.PeriodFlags_13 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(13) Is Nothing Then
							.PeriodFlags_14 = QSSHPNET.VBStrToHPStr(PeriodFlags(13).PadRight(1), 1) 'char
						Else
							.PeriodFlags_14 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(14) Is Nothing Then
							.PeriodFlags_15 = QSSHPNET.VBStrToHPStr(PeriodFlags(14).PadRight(1), 1) 'char
						Else
							.PeriodFlags_15 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(15) Is Nothing Then
							.PeriodFlags_16 = QSSHPNET.VBStrToHPStr(PeriodFlags(15).PadRight(1), 1) 'char
						Else
							.PeriodFlags_16 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(16) Is Nothing Then
							.PeriodFlags_17 = QSSHPNET.VBStrToHPStr(PeriodFlags(16).PadRight(1), 1) 'char
						Else
							.PeriodFlags_17 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(17) Is Nothing Then
							.PeriodFlags_18 = QSSHPNET.VBStrToHPStr(PeriodFlags(17).PadRight(1), 1) 'char
						Else
							.PeriodFlags_18 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(18) Is Nothing Then
							.PeriodFlags_19 = QSSHPNET.VBStrToHPStr(PeriodFlags(18).PadRight(1), 1) 'char
						Else
							.PeriodFlags_19 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(19) Is Nothing Then
							.PeriodFlags_20 = QSSHPNET.VBStrToHPStr(PeriodFlags(19).PadRight(1), 1) 'char
						Else
							.PeriodFlags_20 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(20) Is Nothing Then
							.PeriodFlags_21 = QSSHPNET.VBStrToHPStr(PeriodFlags(20).PadRight(1), 1) 'char
						Else
							.PeriodFlags_21 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(21) Is Nothing Then
							.PeriodFlags_22 = QSSHPNET.VBStrToHPStr(PeriodFlags(21).PadRight(1), 1) 'char
						Else
							.PeriodFlags_22 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(22) Is Nothing Then
							.PeriodFlags_23 = QSSHPNET.VBStrToHPStr(PeriodFlags(22).PadRight(1), 1) 'char
						Else
							.PeriodFlags_23 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(23) Is Nothing Then
							.PeriodFlags_24 = QSSHPNET.VBStrToHPStr(PeriodFlags(23).PadRight(1), 1) 'char
						Else
							.PeriodFlags_24 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(24) Is Nothing Then
							.PeriodFlags_25 = QSSHPNET.VBStrToHPStr(PeriodFlags(24).PadRight(1), 1) 'char
						Else
							.PeriodFlags_25 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(25) Is Nothing Then
							.PeriodFlags_26 = QSSHPNET.VBStrToHPStr(PeriodFlags(25).PadRight(1), 1) 'char
						Else
							.PeriodFlags_26 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(26) Is Nothing Then
							.PeriodFlags_27 = QSSHPNET.VBStrToHPStr(PeriodFlags(26).PadRight(1), 1) 'char
						Else
							.PeriodFlags_27 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(27) Is Nothing Then
							.PeriodFlags_28 = QSSHPNET.VBStrToHPStr(PeriodFlags(27).PadRight(1), 1) 'char
						Else
							.PeriodFlags_28 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(28) Is Nothing Then
							.PeriodFlags_29 = QSSHPNET.VBStrToHPStr(PeriodFlags(28).PadRight(1), 1) 'char
						Else
							.PeriodFlags_29 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(29) Is Nothing Then
							.PeriodFlags_30 = QSSHPNET.VBStrToHPStr(PeriodFlags(29).PadRight(1), 1) 'char
						Else
							.PeriodFlags_30 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(30) Is Nothing Then
							.PeriodFlags_31 = QSSHPNET.VBStrToHPStr(PeriodFlags(30).PadRight(1), 1) 'char
						Else
							.PeriodFlags_31 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(31) Is Nothing Then
							.PeriodFlags_32 = QSSHPNET.VBStrToHPStr(PeriodFlags(31).PadRight(1), 1) 'char
						Else
							.PeriodFlags_32 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(32) Is Nothing Then
							.PeriodFlags_33 = QSSHPNET.VBStrToHPStr(PeriodFlags(32).PadRight(1), 1) 'char
						Else
							.PeriodFlags_33 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(33) Is Nothing Then
							.PeriodFlags_34 = QSSHPNET.VBStrToHPStr(PeriodFlags(33).PadRight(1), 1) 'char
						Else
							.PeriodFlags_34 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(34) Is Nothing Then
							.PeriodFlags_35 = QSSHPNET.VBStrToHPStr(PeriodFlags(34).PadRight(1), 1) 'char
						Else
							.PeriodFlags_35 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(35) Is Nothing Then
							.PeriodFlags_36 = QSSHPNET.VBStrToHPStr(PeriodFlags(35).PadRight(1), 1) 'char
						Else
							.PeriodFlags_36 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(36) Is Nothing Then
							.PeriodFlags_37 = QSSHPNET.VBStrToHPStr(PeriodFlags(36).PadRight(1), 1) 'char
						Else
							.PeriodFlags_37 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(37) Is Nothing Then
							.PeriodFlags_38 = QSSHPNET.VBStrToHPStr(PeriodFlags(37).PadRight(1), 1) 'char
						Else
							.PeriodFlags_38 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(38) Is Nothing Then
							.PeriodFlags_39 = QSSHPNET.VBStrToHPStr(PeriodFlags(38).PadRight(1), 1) 'char
						Else
							.PeriodFlags_39 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(39) Is Nothing Then
							.PeriodFlags_40 = QSSHPNET.VBStrToHPStr(PeriodFlags(39).PadRight(1), 1) 'char
						Else
							.PeriodFlags_40 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(40) Is Nothing Then
							.PeriodFlags_41 = QSSHPNET.VBStrToHPStr(PeriodFlags(40).PadRight(1), 1) 'char
						Else
							.PeriodFlags_41 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(41) Is Nothing Then
							.PeriodFlags_42 = QSSHPNET.VBStrToHPStr(PeriodFlags(41).PadRight(1), 1) 'char
						Else
							.PeriodFlags_42 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(42) Is Nothing Then
							.PeriodFlags_43 = QSSHPNET.VBStrToHPStr(PeriodFlags(42).PadRight(1), 1) 'char
						Else
							.PeriodFlags_43 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(43) Is Nothing Then
							.PeriodFlags_44 = QSSHPNET.VBStrToHPStr(PeriodFlags(43).PadRight(1), 1) 'char
						Else
							.PeriodFlags_44 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(44) Is Nothing Then
							.PeriodFlags_45 = QSSHPNET.VBStrToHPStr(PeriodFlags(44).PadRight(1), 1) 'char
						Else
							.PeriodFlags_45 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(45) Is Nothing Then
							.PeriodFlags_46 = QSSHPNET.VBStrToHPStr(PeriodFlags(45).PadRight(1), 1) 'char
						Else
							.PeriodFlags_46 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(46) Is Nothing Then
							.PeriodFlags_47 = QSSHPNET.VBStrToHPStr(PeriodFlags(46).PadRight(1), 1) 'char
						Else
							.PeriodFlags_47 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(47) Is Nothing Then
							.PeriodFlags_48 = QSSHPNET.VBStrToHPStr(PeriodFlags(47).PadRight(1), 1) 'char
						Else
							.PeriodFlags_48 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(48) Is Nothing Then
							.PeriodFlags_49 = QSSHPNET.VBStrToHPStr(PeriodFlags(48).PadRight(1), 1) 'char
						Else
							.PeriodFlags_49 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(49) Is Nothing Then
							.PeriodFlags_50 = QSSHPNET.VBStrToHPStr(PeriodFlags(49).PadRight(1), 1) 'char
						Else
							.PeriodFlags_50 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(50) Is Nothing Then
							.PeriodFlags_51 = QSSHPNET.VBStrToHPStr(PeriodFlags(50).PadRight(1), 1) 'char
						Else
							.PeriodFlags_51 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						' Last period slot: index 51 fills PeriodFlags_52, for 52 slots in all.
						' Elements past index 51, if the array has any, are never written.
						If Not PeriodFlags(51) Is Nothing Then
							.PeriodFlags_52 = QSSHPNET.VBStrToHPStr(PeriodFlags(51).PadRight(1), 1) 'char
						Else
							.PeriodFlags_52 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						' Unused is still copied through, padded to 48 characters, so whatever
						' text the field holds appears in the output rather than being blanked.
						If Not Unused Is Nothing Then
							.Unused = QSSHPNET.VBStrToHPStr(Unused.PadRight(48), 48) 'char
						Else
							.Unused = QSSHPNET.VBStrToHPStr(Space(48), 48) 'char
						End If
						' In this layout AuditId is 8 characters wide; the other branch uses 4 for
						' the same field.
						If Not AuditId Is Nothing Then
							.AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8) 'char
						Else
							.AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8) 'char
						End If
						' AuditDate is written without a Nothing check. It goes through
						' VBDateToHPUnsignedNum here, while the other layout uses VBDateToCOMP for
						' the same value.
						.AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate) 'char
						' AuditTime is passed with the arguments 8 and 0. The other branch passes
						' the same pair to VarToCOMP.
						.AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0) 'char
						' The layout's own AsString builds the text from the members just set.
						' lString is assigned here only if every conversion before it succeeded.
						lString = sQDBIInt.AsString
					End With
				Catch ex As Exception
					' MsgBox shows a dialog before the rethrow, so in an interactive process the
					' caller waits until the user closes it. The text names the class, the
					' structure, the original message and the stack trace.
					MsgBox("Error in public AsString.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					' The new ApplicationException carries the original details only as text in
					' its message. The caught exception is not attached as InnerException, so
					' callers cannot inspect its type.
					Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			Else
				' This second layout is chosen for every format value other than QDBI. Its field
				' order and widths match the QDBI branch except for AuditId and the two audit
				' converters.
				Try
					' With targets sHPInt, leaving sQDBIInt holding whatever an earlier QDBI call
					' wrote into it.
					With sHPInt
						' Freq, Name, Abbr, PayCycle and the flags use the same widths and Nothing
						' handling as the QDBI branch. Changing a width in one branch leaves the
						' other branch's width as it was.
						If Not Freq Is Nothing Then
							.Freq = QSSHPNET.VBStrToHPStr(Freq.PadRight(2), 2) 'char
						Else
							.Freq = QSSHPNET.VBStrToHPStr(Space(2), 2) 'char
						End If
						If Not Name Is Nothing Then
							.Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30) 'char
						Else
							.Name = QSSHPNET.VBStrToHPStr(Space(30), 30) 'char
						End If
						If Not Abbr Is Nothing Then
							.Abbr = QSSHPNET.VBStrToHPStr(Abbr.PadRight(8), 8) 'char
						Else
							.Abbr = QSSHPNET.VBStrToHPStr(Space(8), 8) 'char
						End If
						If Not PayCycle Is Nothing Then
							.PayCycle = QSSHPNET.VBStrToHPStr(PayCycle.PadRight(2), 2) 'char
						Else
							.PayCycle = QSSHPNET.VBStrToHPStr(Space(2), 2) 'char
						End If
						If Not Flag2 Is Nothing Then
							.Flag2 = QSSHPNET.VBStrToHPStr(Flag2.PadRight(2), 2) 'char
						Else
							.Flag2 = QSSHPNET.VBStrToHPStr(Space(2), 2) 'char
						End If
						If Not Flag3 Is Nothing Then
							.Flag3 = QSSHPNET.VBStrToHPStr(Flag3.PadRight(2), 2) 'char
						Else
							.Flag3 = QSSHPNET.VBStrToHPStr(Space(2), 2) 'char
						End If
						If Not Flag4 Is Nothing Then
							.Flag4 = QSSHPNET.VBStrToHPStr(Flag4.PadRight(2), 2) 'char
						Else
							.Flag4 = QSSHPNET.VBStrToHPStr(Space(2), 2) 'char
						End If
						' The same plus-one mapping applies here: PeriodFlags(0) fills
						' PeriodFlags_1, and so on through PeriodFlags(51) to PeriodFlags_52, each
						' one character wide. The same 52-element requirement holds.
						If Not PeriodFlags(0) Is Nothing Then
							.PeriodFlags_1 = QSSHPNET.VBStrToHPStr(PeriodFlags(0).PadRight(1), 1) 'char
						Else
							.PeriodFlags_1 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(1) Is Nothing Then
							.PeriodFlags_2 = QSSHPNET.VBStrToHPStr(PeriodFlags(1).PadRight(1), 1) 'char
						Else
							.PeriodFlags_2 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(2) Is Nothing Then
							.PeriodFlags_3 = QSSHPNET.VBStrToHPStr(PeriodFlags(2).PadRight(1), 1) 'char
						Else
							.PeriodFlags_3 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(3) Is Nothing Then
							.PeriodFlags_4 = QSSHPNET.VBStrToHPStr(PeriodFlags(3).PadRight(1), 1) 'char
						Else
							.PeriodFlags_4 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(4) Is Nothing Then
							.PeriodFlags_5 = QSSHPNET.VBStrToHPStr(PeriodFlags(4).PadRight(1), 1) 'char
						Else
							.PeriodFlags_5 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(5) Is Nothing Then
							.PeriodFlags_6 = QSSHPNET.VBStrToHPStr(PeriodFlags(5).PadRight(1), 1) 'char
						Else
							.PeriodFlags_6 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(6) Is Nothing Then
							.PeriodFlags_7 = QSSHPNET.VBStrToHPStr(PeriodFlags(6).PadRight(1), 1) 'char
						Else
							.PeriodFlags_7 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(7) Is Nothing Then
							.PeriodFlags_8 = QSSHPNET.VBStrToHPStr(PeriodFlags(7).PadRight(1), 1) 'char
						Else
							.PeriodFlags_8 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(8) Is Nothing Then
							.PeriodFlags_9 = QSSHPNET.VBStrToHPStr(PeriodFlags(8).PadRight(1), 1) 'char
						Else
							.PeriodFlags_9 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(9) Is Nothing Then
							.PeriodFlags_10 = QSSHPNET.VBStrToHPStr(PeriodFlags(9).PadRight(1), 1) 'char
						Else
							.PeriodFlags_10 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(10) Is Nothing Then
							.PeriodFlags_11 = QSSHPNET.VBStrToHPStr(PeriodFlags(10).PadRight(1), 1) 'char
						Else
							.PeriodFlags_11 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(11) Is Nothing Then
							.PeriodFlags_12 = QSSHPNET.VBStrToHPStr(PeriodFlags(11).PadRight(1), 1) 'char
						Else
							.PeriodFlags_12 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(12) Is Nothing Then
							.PeriodFlags_13 = QSSHPNET.VBStrToHPStr(PeriodFlags(12).PadRight(1), 1) 'char
						Else
							.PeriodFlags_13 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(13) Is Nothing Then
							.PeriodFlags_14 = QSSHPNET.VBStrToHPStr(PeriodFlags(13).PadRight(1), 1) 'char
						Else
							.PeriodFlags_14 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(14) Is Nothing Then
							.PeriodFlags_15 = QSSHPNET.VBStrToHPStr(PeriodFlags(14).PadRight(1), 1) 'char
						Else
							.PeriodFlags_15 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(15) Is Nothing Then
							.PeriodFlags_16 = QSSHPNET.VBStrToHPStr(PeriodFlags(15).PadRight(1), 1) 'char
						Else
							.PeriodFlags_16 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(16) Is Nothing Then
							.PeriodFlags_17 = QSSHPNET.VBStrToHPStr(PeriodFlags(16).PadRight(1), 1) 'char
						Else
							.PeriodFlags_17 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(17) Is Nothing Then
							.PeriodFlags_18 = QSSHPNET.VBStrToHPStr(PeriodFlags(17).PadRight(1), 1) 'char
						Else
							.PeriodFlags_18 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(18) Is Nothing Then
							.PeriodFlags_19 = QSSHPNET.VBStrToHPStr(PeriodFlags(18).PadRight(1), 1) 'char
						Else
							.PeriodFlags_19 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(19) Is Nothing Then
							.PeriodFlags_20 = QSSHPNET.VBStrToHPStr(PeriodFlags(19).PadRight(1), 1) 'char
						Else
							.PeriodFlags_20 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(20) Is Nothing Then
							.PeriodFlags_21 = QSSHPNET.VBStrToHPStr(PeriodFlags(20).PadRight(1), 1) 'char
						Else
							.PeriodFlags_21 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(21) Is Nothing Then
							.PeriodFlags_22 = QSSHPNET.VBStrToHPStr(PeriodFlags(21).PadRight(1), 1) 'char
						Else
							.PeriodFlags_22 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(22) Is Nothing Then
							.PeriodFlags_23 = QSSHPNET.VBStrToHPStr(PeriodFlags(22).PadRight(1), 1) 'char
						Else
							.PeriodFlags_23 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(23) Is Nothing Then
							.PeriodFlags_24 = QSSHPNET.VBStrToHPStr(PeriodFlags(23).PadRight(1), 1) 'char
						Else
							.PeriodFlags_24 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(24) Is Nothing Then
							.PeriodFlags_25 = QSSHPNET.VBStrToHPStr(PeriodFlags(24).PadRight(1), 1) 'char
						Else
							.PeriodFlags_25 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(25) Is Nothing Then
							.PeriodFlags_26 = QSSHPNET.VBStrToHPStr(PeriodFlags(25).PadRight(1), 1) 'char
						Else
							.PeriodFlags_26 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(26) Is Nothing Then
							.PeriodFlags_27 = QSSHPNET.VBStrToHPStr(PeriodFlags(26).PadRight(1), 1) 'char
						Else
							.PeriodFlags_27 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(27) Is Nothing Then
							.PeriodFlags_28 = QSSHPNET.VBStrToHPStr(PeriodFlags(27).PadRight(1), 1) 'char
						Else
							.PeriodFlags_28 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(28) Is Nothing Then
							.PeriodFlags_29 = QSSHPNET.VBStrToHPStr(PeriodFlags(28).PadRight(1), 1) 'char
						Else
							.PeriodFlags_29 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(29) Is Nothing Then
							.PeriodFlags_30 = QSSHPNET.VBStrToHPStr(PeriodFlags(29).PadRight(1), 1) 'char
						Else
							.PeriodFlags_30 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(30) Is Nothing Then
							.PeriodFlags_31 = QSSHPNET.VBStrToHPStr(PeriodFlags(30).PadRight(1), 1) 'char
						Else
							.PeriodFlags_31 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(31) Is Nothing Then
							.PeriodFlags_32 = QSSHPNET.VBStrToHPStr(PeriodFlags(31).PadRight(1), 1) 'char
						Else
							.PeriodFlags_32 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(32) Is Nothing Then
							.PeriodFlags_33 = QSSHPNET.VBStrToHPStr(PeriodFlags(32).PadRight(1), 1) 'char
						Else
							.PeriodFlags_33 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(33) Is Nothing Then
							.PeriodFlags_34 = QSSHPNET.VBStrToHPStr(PeriodFlags(33).PadRight(1), 1) 'char
						Else
							.PeriodFlags_34 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(34) Is Nothing Then
							.PeriodFlags_35 = QSSHPNET.VBStrToHPStr(PeriodFlags(34).PadRight(1), 1) 'char
						Else
							.PeriodFlags_35 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(35) Is Nothing Then
							.PeriodFlags_36 = QSSHPNET.VBStrToHPStr(PeriodFlags(35).PadRight(1), 1) 'char
						Else
							.PeriodFlags_36 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(36) Is Nothing Then
							.PeriodFlags_37 = QSSHPNET.VBStrToHPStr(PeriodFlags(36).PadRight(1), 1) 'char
						Else
							.PeriodFlags_37 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(37) Is Nothing Then
							.PeriodFlags_38 = QSSHPNET.VBStrToHPStr(PeriodFlags(37).PadRight(1), 1) 'char
						Else
							.PeriodFlags_38 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(38) Is Nothing Then
							.PeriodFlags_39 = QSSHPNET.VBStrToHPStr(PeriodFlags(38).PadRight(1), 1) 'char
						Else
							.PeriodFlags_39 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(39) Is Nothing Then
							.PeriodFlags_40 = QSSHPNET.VBStrToHPStr(PeriodFlags(39).PadRight(1), 1) 'char
						Else
							.PeriodFlags_40 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(40) Is Nothing Then
							.PeriodFlags_41 = QSSHPNET.VBStrToHPStr(PeriodFlags(40).PadRight(1), 1) 'char
						Else
							.PeriodFlags_41 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(41) Is Nothing Then
							.PeriodFlags_42 = QSSHPNET.VBStrToHPStr(PeriodFlags(41).PadRight(1), 1) 'char
						Else
							.PeriodFlags_42 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(42) Is Nothing Then
							.PeriodFlags_43 = QSSHPNET.VBStrToHPStr(PeriodFlags(42).PadRight(1), 1) 'char
						Else
							.PeriodFlags_43 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(43) Is Nothing Then
							.PeriodFlags_44 = QSSHPNET.VBStrToHPStr(PeriodFlags(43).PadRight(1), 1) 'char
						Else
							.PeriodFlags_44 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(44) Is Nothing Then
							.PeriodFlags_45 = QSSHPNET.VBStrToHPStr(PeriodFlags(44).PadRight(1), 1) 'char
						Else
							.PeriodFlags_45 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(45) Is Nothing Then
							.PeriodFlags_46 = QSSHPNET.VBStrToHPStr(PeriodFlags(45).PadRight(1), 1) 'char
						Else
							.PeriodFlags_46 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(46) Is Nothing Then
							.PeriodFlags_47 = QSSHPNET.VBStrToHPStr(PeriodFlags(46).PadRight(1), 1) 'char
						Else
							.PeriodFlags_47 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(47) Is Nothing Then
							.PeriodFlags_48 = QSSHPNET.VBStrToHPStr(PeriodFlags(47).PadRight(1), 1) 'char
						Else
							.PeriodFlags_48 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(48) Is Nothing Then
							.PeriodFlags_49 = QSSHPNET.VBStrToHPStr(PeriodFlags(48).PadRight(1), 1) 'char
						Else
							.PeriodFlags_49 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(49) Is Nothing Then
							.PeriodFlags_50 = QSSHPNET.VBStrToHPStr(PeriodFlags(49).PadRight(1), 1) 'char
						Else
							.PeriodFlags_50 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(50) Is Nothing Then
							.PeriodFlags_51 = QSSHPNET.VBStrToHPStr(PeriodFlags(50).PadRight(1), 1) 'char
						Else
							.PeriodFlags_51 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						If Not PeriodFlags(51) Is Nothing Then
							.PeriodFlags_52 = QSSHPNET.VBStrToHPStr(PeriodFlags(51).PadRight(1), 1) 'char
						Else
							.PeriodFlags_52 = QSSHPNET.VBStrToHPStr(Space(1), 1) 'char
						End If
						' Unused keeps its 48-character width in this layout too.
						If Not Unused Is Nothing Then
							.Unused = QSSHPNET.VBStrToHPStr(Unused.PadRight(48), 48) 'char
						Else
							.Unused = QSSHPNET.VBStrToHPStr(Space(48), 48) 'char
						End If
						' AuditId is 4 characters wide in this layout. For example, 'ABC' is
						' padded to 'ABC ' (four characters). An 8-character AuditId such as
						' 'ABCDEFGH' stays at 8 after PadRight(4), so fitting it into 4 depends on
						' VBStrToHPStr.
						If Not AuditId Is Nothing Then
							.AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4) 'char
						Else
							.AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4) 'char
						End If
						' VBDateToCOMP takes the place of the VBDateToHPUnsignedNum call that the
						' QDBI branch makes for the same AuditDate value.
						.AuditDate = QSSHPNET.VBDateToCOMP(AuditDate) 'char
						' VarToCOMP receives the same 8 and 0 arguments that VarToHPUnsignedNum
						' gets in the QDBI branch.
						.AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0) 'char
						' The result comes from sHPInt.AsString. As in the other branch, lString
						' is set only after all fields have converted.
						lString = sHPInt.AsString
					End With
				Catch ex As Exception
					' This handler shows the same dialog text as the QDBI branch, so the message
					' alone does not tell which layout was being built.
					MsgBox("Error in public AsString.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					' Any exception from the field conversions, the array indexing or
					' sHPInt.AsString reaches the caller wrapped in this ApplicationException.
					Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End If
			' This line is reached only when the selected branch finished without an exception, so
			' lString holds that layout's AsString result here; both error paths leave by Throw.
			Return lString
		End Function


	End Structure

End Class
