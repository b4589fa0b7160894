' Converts an AR_RECEIVED record between its field values and a fixed-layout record string, with
' the layout chosen by a format code: "QDBI" selects the sQDBIInt layout and any other code
' selects the sHPInt layout. AsString copies each field into the chosen buffer, padding strings
' and sending dates and amounts through QSSHPNET helpers, then returns that buffer's own string.
' FromString runs the reverse: it parses the text into the buffer and decodes each slot into a
' fresh AR_RECEIVED. ObjectToString and StringToObject expose the same two paths through
' IMasterfileRetriever. Both directions use the instance's sQDBIInt and sHPInt fields as working
' buffers, so after a call those fields hold the last record converted.
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

	Partial Public Structure AR_RECEIVED
		Implements IMasterfileRetriever

		'------------------------------------------------------------------------------
		' Name		:	AsString
		' Purpose	:	Instance procedure.This function returns an instance of the
		'               structure object as a string.
		'------------------------------------------------------------------------------
		Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
			' Case and surrounding spaces are ignored, so "qdbi" and " QDBI " both select the QDBI
			' layout. Every other value, including an empty string, falls to the HP layout in the
			' Else branch.
			Dim sFormat As String = Trim(UCase(DataFormatString))
			If sFormat = "QDBI" Then
				Try
					' Fields are written into the instance's sQDBIInt buffer in place. Inside the
					' With block a leading dot refers to that buffer, while this structure's own
					' fields appear without a dot.
					With sQDBIInt
						' Each string field follows one pattern: a Nothing value is replaced by
						' spaces of the slot width, and a shorter value is right-padded to that
						' width before conversion. RefDist uses a 3-wide slot here, filled through
						' InflateString with "0", while FromString reads it back to 2 characters
						' through DeflateString.
						If not (RefDist is nothing) Then .RefDist = QSSHPNET.InflateString(RefDist.PadRight(3), 3, "0", False) Else .RefDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
						' Years take a 4-character slot in this layout, written through
						' VBStrToQDBIYear with the "XXXX" pattern; the HP layout uses 2
						' characters. FromString reads them back with the "XX" pattern.
						If not (RefYear is nothing) Then .RefYear = QSSHPNET.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX") Else .RefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
						If not (No is nothing) Then .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6) Else .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
						If not (YrNo is nothing) Then .YrNo = QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX") Else .YrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
						' Dates, unlike strings, get no Nothing check and go straight to
						' VBDateToHPUnsignedNum.
						.DateStamp = QSSHPNET.VBDateToHPUnsignedNum(DateStamp)
						.DateEnt = QSSHPNET.VBDateToHPUnsignedNum(DateEnt)
						' Example: a Desc of "Cash sale" (9 characters) becomes "Cash sale"
						' followed by 21 spaces before VBStrToHPStr receives it with width 30.
						If not (Desc is nothing) Then .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30) Else .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
						' Acctclass is 50 wide in this layout and 40 in the HP layout, so the same
						' value lands in slots of different sizes depending on the format code.
						If not (Acctclass is nothing) Then .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50) Else .Acctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
						' Amounts are passed with 13 and 2. The HP branch hands the same pair to
						' VarToCOMP3, so both layouts get identical size arguments and differ only
						' in encoding.
						.Amount = QSSHPNET.VarToQDBISignedNum(Amount, 13, 2)
						If not (GlOb is nothing) Then .GlOb = QSSHPNET.VBStrToHPStr(GlOb.PadRight(8), 8) Else .GlOb = QSSHPNET.VBStrToHPStr(Space(8), 8)
						.ReconAmount = QSSHPNET.VarToQDBISignedNum(ReconAmount, 13, 2)
						If not (ReconOb is nothing) Then .ReconOb = QSSHPNET.VBStrToHPStr(ReconOb.PadRight(8), 8) Else .ReconOb = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If not (Kind is nothing) Then .Kind = QSSHPNET.VBStrToHPStr(Kind.PadRight(1), 1) Else .Kind = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If not (PostType is nothing) Then .PostType = QSSHPNET.VBStrToHPStr(PostType.PadRight(1), 1) Else .PostType = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If not (UseXrGlObFlag is nothing) Then .UseXrGlObFlag = QSSHPNET.VBStrToHPStr(UseXrGlObFlag.PadRight(1), 1) Else .UseXrGlObFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If not (DebitObjtFlag is nothing) Then .DebitObjtFlag = QSSHPNET.VBStrToHPStr(DebitObjtFlag.PadRight(1), 1) Else .DebitObjtFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If not (DebitObjt is nothing) Then .DebitObjt = QSSHPNET.VBStrToHPStr(DebitObjt.PadRight(1), 8) Else .DebitObjt = QSSHPNET.VBStrToHPStr(Space(1), 8)
						If not (Filler is nothing) Then .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(12), 12) Else .Filler = QSSHPNET.VBStrToHPStr(Space(12), 12)
						If not (Deposit is nothing) Then .Deposit = QSSHPNET.VBStrToHPStr(Deposit.PadRight(6), 6) Else .Deposit = QSSHPNET.VBStrToHPStr(Space(6), 6)
						.AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
						' AuditId gets 8 characters here but 4 in the HP layout.
						If not (AuditId is nothing) Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
						.AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
						' SeqNo is written only in this layout; the HP branch has no SeqNo
						' assignment.
						.SeqNo = QSSHPNET.VarToHPUnsignedNum(SeqNo, 4, 0)
						' The returned text comes from sQDBIInt.AsString after all the slots above
						' have been set.
						Return sQDBIInt.AsString
					End With
				Catch objException As Exception
					' A conversion failure is first shown in a message box and then rethrown as an
					' ApplicationException whose text carries the original message and stack
					' trace. The original exception object is not attached, so callers see only
					' the ApplicationException.
					MsgBox("Error in public AsString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
					Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
				End Try
			Else
				Try
					' The HP branch mirrors the QDBI one field by field. It uses COMP and COMP3
					' encodings for dates and numbers, and plain VBStrToHPStr for every string
					' slot, including the 2-character years and RefDist.
					With sHPInt
						If not (RefDist is nothing) Then .RefDist = QSSHPNET.VBStrToHPStr(RefDist.PadRight(2), 2) Else .RefDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If not (RefYear is nothing) Then .RefYear = QSSHPNET.VBStrToHPStr(RefYear.PadRight(2), 2) Else .RefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If not (No is nothing) Then .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6) Else .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
						' DiNo is written only in the HP layout; the QDBI branch assigns no DiNo
						' slot.
						If not (DiNo is nothing) Then .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2) Else .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
						If not (YrNo is nothing) Then .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2) Else .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
						' Dates are encoded here with VBDateToCOMP rather than as unsigned
						' numbers.
						.DateStamp = QSSHPNET.VBDateToCOMP(DateStamp)
						.DateEnt = QSSHPNET.VBDateToCOMP(DateEnt)
						If not (Desc is nothing) Then .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30) Else .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
						If not (Acctclass is nothing) Then .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40), 40) Else .Acctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
						.Amount = QSSHPNET.VarToCOMP3(Amount, 13, 2)
						If not (GlOb is nothing) Then .GlOb = QSSHPNET.VBStrToHPStr(GlOb.PadRight(8), 8) Else .GlOb = QSSHPNET.VBStrToHPStr(Space(8), 8)
						.ReconAmount = QSSHPNET.VarToCOMP3(ReconAmount, 13, 2)
						If not (ReconOb is nothing) Then .ReconOb = QSSHPNET.VBStrToHPStr(ReconOb.PadRight(8), 8) Else .ReconOb = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If not (Kind is nothing) Then .Kind = QSSHPNET.VBStrToHPStr(Kind.PadRight(1), 1) Else .Kind = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If not (PostType is nothing) Then .PostType = QSSHPNET.VBStrToHPStr(PostType.PadRight(1), 1) Else .PostType = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If not (UseXrGlObFlag is nothing) Then .UseXrGlObFlag = QSSHPNET.VBStrToHPStr(UseXrGlObFlag.PadRight(1), 1) Else .UseXrGlObFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If not (DebitObjtFlag is nothing) Then .DebitObjtFlag = QSSHPNET.VBStrToHPStr(DebitObjtFlag.PadRight(1), 1) Else .DebitObjtFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
						If not (DebitObjt is nothing) Then .DebitObjt = QSSHPNET.VBStrToHPStr(DebitObjt.PadRight(8), 8) Else .DebitObjt = QSSHPNET.VBStrToHPStr(Space(8), 8)
						If not (Filler is nothing) Then .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(12), 12) Else .Filler = QSSHPNET.VBStrToHPStr(Space(12), 12)
						If not (Deposit is nothing) Then .Deposit = QSSHPNET.VBStrToHPStr(Deposit.PadRight(6), 6) Else .Deposit = QSSHPNET.VBStrToHPStr(Space(6), 6)
						.AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
						If not (AuditId is nothing) Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
						' AuditTime is passed with 8 and 0, the same values the QDBI branch gives
						' VarToHPUnsignedNum.
						.AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
						Return sHPInt.AsString
					End With
				Catch objException As Exception
					MsgBox("Error in public AsString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
					Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
				End Try
			End If
		End Function

		'------------------------------------------------------------------------------
		' Name		:	FromString
		'------------------------------------------------------------------------------
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As AR_RECEIVED
			Try

                ' retStruct is a fresh record that collects the decoded values. The working
                ' buffers belong to the instance this method is called on, not to retStruct.
                Dim retStruct As AR_RECEIVED = New AR_RECEIVED(Nothing)
                Dim sFormat As String = Trim(UCase(DataFormatString))
                If sFormat = "QDBI" Then
                    ' Parsing replaces the instance's sQDBIInt with the buffer read from str, so
                    ' after this call that field holds the raw slots of the decoded record.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' RefDist comes back through DeflateString to 2 characters, the reverse of the
                    ' 3-wide InflateString used when writing.
                    retStruct.RefDist = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                    ' Years are decoded with the 2-character "XX" pattern, so a value written from
                    ' a 4-character slot returns in the short form the HP layout uses.
                    retStruct.RefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                    retStruct.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
                    retStruct.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                    retStruct.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                    ' Each slot is wrapped in New String(...), which builds a String from the
                    ' slot's characters before the helper decodes it.
                    retStruct.DateStamp = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))
                    retStruct.DateEnt = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateEnt))
                    retStruct.Desc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Desc))
                    retStruct.Acctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Acctclass))
                    ' Reading a signed amount passes only the scale 2, while the COMP3 reader in
                    ' the HP branch also takes the 13-digit size.
                    retStruct.Amount = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Amount), 2)
                    retStruct.GlOb = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.GlOb))
                    retStruct.ReconAmount = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.ReconAmount), 2)
                    retStruct.ReconOb = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReconOb))
                    retStruct.Kind = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Kind))
                    retStruct.PostType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PostType))
                    retStruct.UseXrGlObFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UseXrGlObFlag))
                    retStruct.DebitObjtFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DebitObjtFlag))
                    retStruct.DebitObjt = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DebitObjt))
                    retStruct.Filler = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Filler))
                    retStruct.Deposit = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Deposit))
                    retStruct.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    retStruct.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    retStruct.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                    ' SeqNo is assigned only from the QDBI layout; the HP branch does not set it
                    ' on retStruct.
                    retStruct.SeqNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.SeqNo), 0)
                Else
                    ' Parses into the instance's sHPInt in the same way, replacing that buffer.
                    sHPInt = sHPInt.FromString(str)
                    retStruct.RefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDist))
                    retStruct.RefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYear))
                    retStruct.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
                    retStruct.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                    retStruct.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
                    retStruct.DateStamp = QSSHPNET.COMPToVBDate(New String(sHPInt.DateStamp))
                    retStruct.DateEnt = QSSHPNET.COMPToVBDate(New String(sHPInt.DateEnt))
                    retStruct.Desc = QSSHPNET.HPStrToVBStr(New String(sHPInt.Desc))
                    retStruct.Acctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.Acctclass))
                    ' COMP3ToVar gets the same 13 and 2 that VarToCOMP3 used when writing, so the
                    ' digit count and scale match in both directions.
                    retStruct.Amount = QSSHPNET.COMP3ToVar(New String(sHPInt.Amount), 13, 2)
                    retStruct.GlOb = QSSHPNET.HPStrToVBStr(New String(sHPInt.GlOb))
                    retStruct.ReconAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.ReconAmount), 13, 2)
                    retStruct.ReconOb = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReconOb))
                    retStruct.Kind = QSSHPNET.HPStrToVBStr(New String(sHPInt.Kind))
                    retStruct.PostType = QSSHPNET.HPStrToVBStr(New String(sHPInt.PostType))
                    retStruct.UseXrGlObFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.UseXrGlObFlag))
                    retStruct.DebitObjtFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.DebitObjtFlag))
                    retStruct.DebitObjt = QSSHPNET.HPStrToVBStr(New String(sHPInt.DebitObjt))
                    retStruct.Filler = QSSHPNET.HPStrToVBStr(New String(sHPInt.Filler))
                    retStruct.Deposit = QSSHPNET.HPStrToVBStr(New String(sHPInt.Deposit))
                    retStruct.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                    retStruct.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                    ' AuditTime is decoded with scale 0, matching the 8 and 0 passed to VarToCOMP
                    ' when writing.
                    retStruct.AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                End If
                ' Only the decoded copy is returned. This instance's own record fields are not
                ' assigned here; only its buffers change.
                Return retStruct
			Catch objException As Exception
				' Failures are reported as in AsString: a message box first, then an
				' ApplicationException carrying the message and stack trace as text.
				MsgBox("Error in Public FromString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
				Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>AR_RECEIVED.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
			End Try
		End Function

		'------------------------------------------------------------------------------
		' Name		:	ObjectToString
		' Purpose	:	Interface function.  This function returns an object as a 
		'               string
		'------------------------------------------------------------------------------
		Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
			' The obj argument is never read. The text always comes from the instance this method
			' is called on, through AsString.
			Return AsString(DataFormatString)
		End Function

		'------------------------------------------------------------------------------
		' Name		:	StringToObject
		' Purpose	:	Interface function, this function returns a string as an object
		'------------------------------------------------------------------------------
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
			' FromString returns an AR_RECEIVED structure, which is boxed here to match the
			' IMasterfileRetriever return type. The calling instance's buffers are updated as a
			' side effect.
			Return FromString(str, DataFormatString)

		End Function
	End Structure


End Class
