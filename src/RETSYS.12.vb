' Serializes a D_PERS_EXTRA record into one of two fixed-width text layouts, chosen by a format
' string. AsString copies each field of the structure into either the sQDBIInt or the sHPInt
' buffer. QSSHPNET helpers convert the text, numbers and dates on the way, and the method returns
' that buffer's own AsString result. The two layouts differ in field set, widths and numeric
' encoding, so a change to one field usually has to be made in both branches. Each successful call
' overwrites every field of the chosen buffer.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class RETSYS

#Region "Structure D_PERS_EXTRA"

	Partial Public Structure D_PERS_EXTRA
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


#Region "AsString"
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
			' Trimming and uppercasing makes the match ignore case and surrounding spaces, so "
			' qdbi " selects the QDBI layout. Any other value, the empty string included, falls
			' through to the HP layout.
			Dim sTrimString As String = Trim(UCase(DataFormatString))
			If sTrimString = "QDBI" Then
				Try
					' Fields are written into the sQDBIInt buffer in record order. A string field
					' that is Nothing becomes spaces of its full width; otherwise it is
					' right-padded, so an RpeSsn of "12345" reaches the helper as "12345" plus
					' four spaces. PadRight never shortens a longer value, so any cutting to width
					' is left to the helper.
					With sQDBIInt
						If RpeSsn IsNot Nothing Then
							.RpeSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeSsn.PadRight(9), 9)
						Else
							.RpeSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(9), 9)
						End If
						If RpeRepYear IsNot Nothing Then
							' The QDBI year is four characters and goes through VBStrToQDBIYear
							' with the "XXXX" argument, whereas the HP branch keeps a
							' two-character year through the plain string helper.
							.RpeRepYear = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(RpeRepYear.PadRight(4), "XXXX")
						Else
							.RpeRepYear = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
						End If
						If RpeRepMonth IsNot Nothing Then
							.RpeRepMonth = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeRepMonth.PadRight(2), 2)
						Else
							.RpeRepMonth = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
						If RpeDiNo IsNot Nothing Then
							' RpeDiNo is three characters here and passes through InflateString
							' with "0" and False rather than the plain string helper; the HP
							' layout stores it as two plain characters.
							.RpeDiNo = TELTANORNetBase.QSSHPNET.InflateString(RpeDiNo.PadRight(3), 3, "0", False)
						Else
							.RpeDiNo = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
						End If
						' RpeSeqNo is passed without a Nothing check, unlike the string fields, so
						' a missing value is handled by the helper.
						.RpeSeqNo = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(RpeSeqNo, 4, 0)
						If RpeStatus IsNot Nothing Then
							.RpeStatus = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeStatus.PadRight(2), 2)
						Else
							.RpeStatus = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
						If RpeTransType IsNot Nothing Then
							.RpeTransType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeTransType.PadRight(8), 8)
						Else
							.RpeTransType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
						End If
						.RpeServBegDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(RpeServBegDate)
						.RpeServEndDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(RpeServEndDate)
						' All five amount fields use the same 5, 2 arguments. The HP branch passes
						' the same arguments to VarToCOMP3 instead, so both layouts keep matching
						' digit settings for these fields.
						.RpeRetBase = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RpeRetBase, 5, 2)
						.RpeRetGross = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RpeRetGross, 5, 2)
						.RpeUnits = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RpeUnits, 5, 2)
						.RpeContAmt = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RpeContAmt, 5, 2)
						.RpeBoContAmt = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(RpeBoContAmt, 5, 2)
						If RpeFlag01 IsNot Nothing Then
							.RpeFlag01 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeFlag01.PadRight(1), 1)
						Else
							.RpeFlag01 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
						If RpeFlag02 IsNot Nothing Then
							.RpeFlag02 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeFlag02.PadRight(1), 1)
						Else
							.RpeFlag02 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
						If RpeFlag03 IsNot Nothing Then
							.RpeFlag03 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeFlag03.PadRight(1), 1)
						Else
							.RpeFlag03 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
						If RpeFlag04 IsNot Nothing Then
							.RpeFlag04 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeFlag04.PadRight(1), 1)
						Else
							.RpeFlag04 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
						If RpeFlag05 IsNot Nothing Then
							.RpeFlag05 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeFlag05.PadRight(1), 1)
						Else
							.RpeFlag05 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
						If RpeFlagsRfu IsNot Nothing Then
							.RpeFlagsRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeFlagsRfu.PadRight(15), 15)
						Else
							.RpeFlagsRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(15), 15)
						End If
						If RpeRfu IsNot Nothing Then
							.RpeRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeRfu.PadRight(30), 30)
						Else
							.RpeRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
						End If
						If RpeAuditId IsNot Nothing Then
							.RpeAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeAuditId.PadRight(8), 8)
						Else
							.RpeAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
						End If
						' Audit date and time use the unsigned-number helpers here, while the HP
						' branch uses the COMP helpers for the same two fields.
						.RpeAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(RpeAuditDate)
						.RpeAuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(RpeAuditTime, 8, 0)
						' The return sits inside the With and Try blocks, so it runs only after
						' every field has been set without error.
						Return sQDBIInt.AsString
					end with
				Catch ex As Exception
					' A failure in any conversion is shown in a message box and then rethrown as
					' an ApplicationException. That exception carries the message and stack trace
					' only as text; the original exception is not attached as the inner exception,
					' so callers cannot see its type.
					MsgBox("Error in public AsString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw new ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			Else
				Try
					' The HP layout also writes RpeSsn0, RpeSsn02 and RpeSsn2, which the QDBI
					' layout does not. The remaining fields follow the same order and the same
					' rule of turning Nothing into spaces.
					With sHPInt
						If RpeSsn0 IsNot Nothing Then
							.RpeSsn0 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeSsn0.PadRight(1), 1)
						Else
							.RpeSsn0 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
						If RpeSsn IsNot Nothing Then
							.RpeSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeSsn.PadRight(9), 9)
						Else
							.RpeSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(9), 9)
						End If
						If RpeSsn02 IsNot Nothing Then
							.RpeSsn02 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeSsn02.PadRight(1), 1)
						Else
							.RpeSsn02 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
						If RpeSsn2 IsNot Nothing Then
							.RpeSsn2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeSsn2.PadRight(9), 9)
						Else
							.RpeSsn2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(9), 9)
						End If
						If RpeRepYear IsNot Nothing Then
							' Only width 2 is used for the year here, so a four-character value is
							' passed on unpadded and at full length; what happens to the extra
							' characters depends on VBStrToHPStr.
							.RpeRepYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeRepYear.PadRight(2), 2)
						Else
							.RpeRepYear = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
						If RpeRepMonth IsNot Nothing Then
							.RpeRepMonth = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeRepMonth.PadRight(2), 2)
						Else
							.RpeRepMonth = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
						If RpeDiNo IsNot Nothing Then
							.RpeDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeDiNo.PadRight(2), 2)
						Else
							.RpeDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
						' In this layout RpeSeqNo and the audit time are encoded as COMP and the
						' amounts as COMP3. These take the place of the unsigned and signed number
						' helpers used in the QDBI branch.
						.RpeSeqNo = TELTANORNetBase.QSSHPNET.VarToCOMP(RpeSeqNo, 4, 0)
						If RpeStatus IsNot Nothing Then
							.RpeStatus = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeStatus.PadRight(2), 2)
						Else
							.RpeStatus = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
						End If
						If RpeTransType IsNot Nothing Then
							.RpeTransType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeTransType.PadRight(8), 8)
						Else
							.RpeTransType = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
						End If
						.RpeServBegDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(RpeServBegDate)
						.RpeServEndDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(RpeServEndDate)
						.RpeRetBase = TELTANORNetBase.QSSHPNET.VarToCOMP3(RpeRetBase, 5, 2)
						.RpeRetGross = TELTANORNetBase.QSSHPNET.VarToCOMP3(RpeRetGross, 5, 2)
						.RpeUnits = TELTANORNetBase.QSSHPNET.VarToCOMP3(RpeUnits, 5, 2)
						.RpeContAmt = TELTANORNetBase.QSSHPNET.VarToCOMP3(RpeContAmt, 5, 2)
						.RpeBoContAmt = TELTANORNetBase.QSSHPNET.VarToCOMP3(RpeBoContAmt, 5, 2)
						If RpeFlag01 IsNot Nothing Then
							.RpeFlag01 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeFlag01.PadRight(1), 1)
						Else
							.RpeFlag01 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
						If RpeFlag02 IsNot Nothing Then
							.RpeFlag02 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeFlag02.PadRight(1), 1)
						Else
							.RpeFlag02 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
						If RpeFlag03 IsNot Nothing Then
							.RpeFlag03 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeFlag03.PadRight(1), 1)
						Else
							.RpeFlag03 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
						If RpeFlag04 IsNot Nothing Then
							.RpeFlag04 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeFlag04.PadRight(1), 1)
						Else
							.RpeFlag04 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
						If RpeFlag05 IsNot Nothing Then
							.RpeFlag05 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeFlag05.PadRight(1), 1)
						Else
							.RpeFlag05 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
						End If
						If RpeFlagsRfu IsNot Nothing Then
							.RpeFlagsRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeFlagsRfu.PadRight(15), 15)
						Else
							.RpeFlagsRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(15), 15)
						End If
						If RpeRfu IsNot Nothing Then
							.RpeRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeRfu.PadRight(30), 30)
						Else
							.RpeRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
						End If
						If RpeAuditId IsNot Nothing Then
							' RpeAuditId is four characters in this layout against eight in the
							' QDBI layout; a Nothing id still becomes spaces of this layout's
							' width.
							.RpeAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(RpeAuditId.PadRight(4), 4)
						Else
							.RpeAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
						End If
						.RpeAuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(RpeAuditDate)
						.RpeAuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(RpeAuditTime, 8, 0)
						' The text comes from sHPInt, so every format string other than QDBI
						' produces this layout.
						Return sHPInt.AsString
					end with
				Catch ex As Exception
					' Failures are reported and rethrown the same way as in the QDBI branch, with
					' an identical message, so the text alone does not show which layout failed.
					MsgBox("Error in public AsString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw new ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End If
		End Function
#End Region

	End Structure
#End Region

End Class
