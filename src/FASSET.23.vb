Imports LorroZo.TELTANORNetBase

Partial Public Class FASSET

	Partial Public Structure D_RCPT_GRP_DET
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

		''' <summary>
		''' Builds one fixed-width record from this instance. After trimming and upper-casing,
		''' "QDBI" selects the plain-text layout. Any other value selects the packed layout,
		''' including empty or Nothing.
		''' </summary>
		Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

			Dim lstr As String

			Const mstrMETHOD_NAME As String = "public AsString"

			' Trim and UCase make the choice case- and space-insensitive, so " qdbi " also
			' selects the plain-text layout.
			lstr = Trim(UCase(DataFormatString))

			If lstr = "QDBI" Then
				Try
					' FargRefDix - QDBI - XXX - data conversion for: Optional, FargRefDi, 3, 0
					If FargRefDi IsNot Nothing Then
						' The plain-text layout stores this code three characters wide, while
						' the packed layout stores it two wide. The value is padded to three
						' before inflating, so the converter always gets at least the full
						' width.
						sQDBIInt.FargRefDi = QSSHPNET.InflateString(FargRefDi.PadRight(3), 3, "0", False).ToCharArray
					Else
						' Nothing is encoded as an all-blank field of the same width. Because
						' PadRight of "" gives the same spaces, Nothing and "" produce
						' identical output in every string field.
						sQDBIInt.FargRefDi = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
					End If
					' FargIdNox - QDBI - XXX - data conversion for: Optional, FargIdNo, 10, 0
					If FargIdNo IsNot Nothing Then
						' PadRight only lengthens and never shortens, so a value longer than
						' 10 reaches the converter at its full length.
						sQDBIInt.FargIdNo = QSSHPNET.VBStrToHPStr(FargIdNo.PadRight(10), 10).ToCharArray
					Else
						sQDBIInt.FargIdNo = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
					End If
					' FargReqDistx - QDBI - XXX - data conversion for: Optional, FargRefDi, 2, 0

					' FargReqYearx - QDBI - XXXX - data conversion for: Optional, FargReqYear, 4, 0
					If FargReqYear IsNot Nothing Then
						' The year is written with the four-character mask "XXXX", but
						' FromString reads this layout back with the two-character mask "XX".
						sQDBIInt.FargReqYear = QSSHPNET.VBStrToQDBIYear(FargReqYear.PadRight(4), "XXXX").ToCharArray
					Else
						sQDBIInt.FargReqYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX").ToCharArray
					End If
					' FargReqNox - QDBI - XXXXXX - data conversion for: Optional, FargReqNo, 6, 0
					If FargReqNo IsNot Nothing Then
						' This field is six characters in both layouts.
						sQDBIInt.FargReqNo = QSSHPNET.VBStrToHPStr(FargReqNo.PadRight(6), 6).ToCharArray
					Else
						sQDBIInt.FargReqNo = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
					End If
					' FargPoDistx - QDBI - XXX - data conversion for: Optional, FargRefDi, 2, 0

					' FargPoYearx - QDBI - XXXX - data conversion for: Optional, FargReqYear, 2, 0

					' FargPoNox - QDBI - XXXXXX - data conversion for: Optional, FargPoNo, 6, 0
					If FargPoNo IsNot Nothing Then
						' This field is six characters in both layouts.
						sQDBIInt.FargPoNo = QSSHPNET.VBStrToHPStr(FargPoNo.PadRight(6), 6).ToCharArray
					Else
						sQDBIInt.FargPoNo = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
					End If
					' FargAuditDatex - QDBI - XXXXXXXX - data conversion for: Optional, FargAuditDate, 4, 0
					sQDBIInt.FargAuditDate = QSSHPNET.VBDateToHPUnsignedNum(FargAuditDate).ToCharArray
					' FargAuditTimex - QDBI - XXXXXXXX - data conversion for: Optional, FargAuditTime, 4, 0
					sQDBIInt.FargAuditTime = QSSHPNET.VarToHPUnsignedNum(FargAuditTime, 8, 0).ToCharArray
					' FargAuditIdx - QDBI - XXXX - data conversion for: Optional, FargAuditId, 4, 0
					If FargAuditId IsNot Nothing Then
						' The audit id is eight characters wide here but four in the packed
						' layout. The same value can be cut differently depending on the
						' layout chosen.
						sQDBIInt.FargAuditId = QSSHPNET.VBStrToHPStr(FargAuditId.PadRight(8), 8).ToCharArray
					Else
						sQDBIInt.FargAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
					End If
					' FargItemNox - QDBI - XXXX - data conversion for: Optional, FargItemNo, 2, 0
					sQDBIInt.FargItemNo = QSSHPNET.VarToHPUnsignedNum(FargItemNo, 4, 0).ToCharArray
					' FargGroupx - QDBI - X - data conversion for: Optional, FargGroup, 1, 0 -->
					If FargGroup IsNot Nothing Then
						' The group is a single character, so only the first character of
						' FargGroup is meaningful in the record.
						sQDBIInt.FargGroup = QSSHPNET.VBStrToHPStr(FargGroup.PadRight(1), 1).ToCharArray
					Else
						sQDBIInt.FargGroup = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
					End If
					' FargRfu1x - QDBI - X - data conversion for: Optional, FargRfu1, 1, 0
					If FargRfu1 IsNot Nothing Then
						sQDBIInt.FargRfu1 = QSSHPNET.VBStrToHPStr(FargRfu1.PadRight(1), 1).ToCharArray
					Else
						sQDBIInt.FargRfu1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
					End If
					' FargQtyAssetx - QDBI - XXXX - data conversion for: Optional, FargQtyAsset, 2, 0
					sQDBIInt.FargQtyAsset = QSSHPNET.VarToHPUnsignedNum(FargQtyAsset, 4, 0).ToCharArray
					' FargAmountx - QDBI - XXXXXXXXX - data conversion for: Optional, FargAmount, 4.5, 0
					sQDBIInt.FargAmount = QSSHPNET.VarToQDBISignedNum(FargAmount, 9, 2).ToCharArray

					' The record length is whatever the plain-text structure marshals to, not
					' the sum of the widths passed above.
					Return sQDBIInt.AsString()
				Catch ex As Exception
					' The user sees a message box before the exception propagates, so every
					' caller up the stack also gets the wrapped error.
					MsgBox("Error in " + mstrMETHOD_NAME + ".  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
					' Only the message and stack-trace text survive the rethrow. The original
					' exception type is not kept as an inner exception, so callers cannot
					' catch by the original type.
					Throw New ApplicationException("Error in " + mstrMETHOD_NAME + ".  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			Else

				' Packed layout: field widths here must match the SizeConst values declared in
				' HPStruct.
				Try
					' FargRefDix - COMP - XX - data conversion for: Optional, FargRefDi, 2, 0

					If FargRefDi IsNot Nothing Then
						' Two characters here versus three in the plain-text layout. A
						' three-character code keeps only what the converter fits into two.
						sHPInt.FargRefDi = QSSHPNET.VBStrToHPStr(FargRefDi.PadRight(2), 2).ToCharArray
					Else
						sHPInt.FargRefDi = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
					End If
					' FargIdNox - COMP - XXXXXXXXXX - data conversion for: Optional, FargIdNo, 10, 0
					If FargIdNo IsNot Nothing Then
						sHPInt.FargIdNo = QSSHPNET.VBStrToHPStr(FargIdNo.PadRight(10), 10).ToCharArray
					Else
						sHPInt.FargIdNo = QSSHPNET.VBStrToHPStr(Space(10), 10).ToCharArray
					End If
					' FargReqDistx - COMP - XX - data conversion for: Optional, FargRefDi, 2, 0
					If FargReqDist IsNot Nothing Then
						sHPInt.FargReqDist = QSSHPNET.VBStrToHPStr(FargReqDist.PadRight(2), 2).ToCharArray
					Else
						sHPInt.FargReqDist = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
					End If
					' FargReqYearx - COMP - XX - data conversion for: Optional, FargReqYear, 2, 0
					If FargReqYear IsNot Nothing Then
						sHPInt.FargReqYear = QSSHPNET.VBStrToHPStr(FargReqYear.PadRight(2), 2).ToCharArray
					Else
						sHPInt.FargReqYear = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
					End If
					' FargReqNox - COMP - XXXXXX - data conversion for: Optional, FargReqNo, 6, 0
					If FargReqNo IsNot Nothing Then
						sHPInt.FargReqNo = QSSHPNET.VBStrToHPStr(FargReqNo.PadRight(6), 6).ToCharArray
					Else
						sHPInt.FargReqNo = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
					End If
					' FargPoDistx - COMP - XX - data conversion for: Optional, FargRefDi, 2, 0
					If FargPoDist IsNot Nothing Then
						sHPInt.FargPoDist = QSSHPNET.VBStrToHPStr(FargPoDist.PadRight(2), 2).ToCharArray
					Else
						sHPInt.FargPoDist = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
					End If
					' FargPoYearx - COMP - XX - data conversion for: Optional, FargReqYear, 2, 0
					If FargPoYear IsNot Nothing Then
						sHPInt.FargPoYear = QSSHPNET.VBStrToHPStr(FargPoYear.PadRight(2), 2).ToCharArray
					Else
						sHPInt.FargPoYear = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
					End If
					' FargPoNox - COMP - XXXXXX - data conversion for: Optional, FargPoNo, 6, 0
					If FargPoNo IsNot Nothing Then
						sHPInt.FargPoNo = QSSHPNET.VBStrToHPStr(FargPoNo.PadRight(6), 6).ToCharArray
					Else
						sHPInt.FargPoNo = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
					End If
					' FargAuditDatex - COMP - XXXXXXXX - data conversion for: Optional, FargAuditDate, 4, 0
					sHPInt.FargAuditDate = QSSHPNET.VBDateToCOMP(FargAuditDate).ToCharArray
					' FargAuditTimex - COMP - XXXXXXXX - data conversion for: Optional, FargAuditTime, 4, 0
					sHPInt.FargAuditTime = QSSHPNET.VarToCOMP(FargAuditTime, 8, 0).ToCharArray
					' FargAuditIdx - COMP - XXXX - data conversion for: Optional, FargAuditId, 4, 0

					If FargAuditId IsNot Nothing Then
						' Four characters here versus eight in the plain-text layout. For
						' example, "AB12CD34" is passed in unshortened, and the fixed
						' four-character slot receives it.
						sHPInt.FargAuditId = QSSHPNET.VBStrToHPStr(FargAuditId.PadRight(4), 4).ToCharArray
					Else
						sHPInt.FargAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
					End If
					' FargItemNox - COMP - X - data conversion for: Optional, FargItemNo, 2, 0
					sHPInt.FargItemNo = QSSHPNET.VarToCOMP(FargItemNo, 4, 0).ToCharArray
					' FargGroupx - COMP - X - data conversion for: Optional, FargGroup, 1, 0 -->
					If FargGroup IsNot Nothing Then
						sHPInt.FargGroup = QSSHPNET.VBStrToHPStr(FargGroup.PadRight(1), 1).ToCharArray
					Else
						sHPInt.FargGroup = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
					End If
					' FargRfu1x - COMP - X - data conversion for: Optional, FargRfu1, 1, 0
					If FargRfu1 IsNot Nothing Then
						sHPInt.FargRfu1 = QSSHPNET.VBStrToHPStr(FargRfu1.PadRight(1), 1).ToCharArray
					Else
						sHPInt.FargRfu1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
					End If
					' FargQtyAssetx - COMP - XX - data conversion for: Optional, FargQtyAsset, 2, 0
					sHPInt.FargQtyAsset = QSSHPNET.VarToCOMP(FargQtyAsset, 4, 0).ToCharArray
					' FargAmountx - COMP3 - XXXXXX - data conversion for: Optional, FargAmount, 4.5, 0
					sHPInt.FargAmount = QSSHPNET.VarToCOMP3(FargAmount, 9, 2).ToCharArray

					If FargRfu IsNot Nothing Then
						' FargRfu is written only in the packed layout, as a 50-character
						' block.
						sHPInt.FargRfu = QSSHPNET.VBStrToHPStr(FargRfu.PadRight(50), 50).ToCharArray
					Else
						sHPInt.FargRfu = QSSHPNET.VBStrToHPStr(Space(50), 50).ToCharArray
					End If


					' The marshalled HPStruct fields sum to
					' 2+10+2+2+6+2+2+6+4+4+4+2+1+1+2+6+50 = 106 characters, at one byte per
					' Char.
					Return sHPInt.AsString
				Catch ex As Exception
					MsgBox("Error in " + mstrMETHOD_NAME + ".  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in " + mstrMETHOD_NAME + ".  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End If
		End Function

		''' <summary>
		''' Returns a new structure and leaves this instance untouched, apart from the Shared
		''' buffer. Any field that the chosen layout does not carry keeps its default value.
		''' </summary>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_RCPT_GRP_DET

			Const mstrMETHOD_NAME As String = "Public FromString"

			Dim lstr As String

			Try
				Dim struct As New D_RCPT_GRP_DET(Nothing)

				' The same format rule as AsString applies: only a trimmed, case-insensitive
				' "QDBI" selects the plain-text parse.
				lstr = Trim(UCase(DataFormatString))

				If lstr = "QDBI" Then

					' The record is first parsed into the Shared buffer, and each field is
					' then converted out of it into struct.
					sQDBIInt = sQDBIInt.FromString(str)
					' FargRefDix - QDBI - XXX - data conversion for: Optional, FargRefDi, 3, 0
					struct.FargRefDi = QSSHPNET.DeflateString(New String(sQDBIInt.FargRefDi), 2, "0", True)
					' FargIdNox - QDBI - XXX - data conversion for: Optional, FargIdNo, 10, 0
					struct.FargIdNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FargIdNo))
					' FargReqDistx - QDBI - XXX - data conversion for: Optional, FargRefDi, 2, 0
					struct.FargReqDist = QSSHPNET.DeflateString(New String(sQDBIInt.FargRefDi), 2, "0", True)
					' FargReqYearx - QDBI - XXXX - data conversion for: Optional, FargReqYear, 4, 0
					struct.FargReqYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.FargReqYear), "XX")
					' FargReqNox - QDBI - XXXXXX - data conversion for: Optional, FargReqNo, 6, 0
					struct.FargReqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FargReqNo))
					' FargPoDistx - QDBI - XXX - data conversion for: Optional, FargRefDi, 2, 0
					struct.FargPoDist = QSSHPNET.DeflateString(New String(sQDBIInt.FargRefDi), 2, "0", True)
					' FargPoYearx - QDBI - XXXX - data conversion for: Optional, FargReqYear, 2, 0
					struct.FargPoYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.FargReqYear), "XX")
					' FargPoNox - QDBI - XXXXXX - data conversion for: Optional, FargPoNo, 6, 0
					struct.FargPoNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FargPoNo))
					' FargAuditDatex - QDBI - XXXXXXXX - data conversion for: Optional, FargAuditDate, 4, 0
					struct.FargAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.FargAuditDate))
					' FargAuditTimex - QDBI - XXXXXXXX - data conversion for: Optional, FargAuditTime, 4, 0
					struct.FargAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.FargAuditTime), 0)
					' FargAuditIdx - QDBI - XXXX - data conversion for: Optional, FargAuditId, 4, 0
					struct.FargAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FargAuditId))
					' FargItemNox - QDBI - XXXX - data conversion for: Optional, FargItemNo, 2, 0
					struct.FargItemNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.FargItemNo), 0)
					' FargGroupx - QDBI - X - data conversion for: Optional, FargGroup, 1, 0 -->

					struct.FargGroup = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FargGroup))
					' FargRfu1x - QDBI - X - data conversion for: Optional, FargRfu1, 1, 0

					struct.FargRfu1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FargRfu1))
					' FargQtyAssetx - QDBI - XXXX - data conversion for: Optional, FargQtyAsset, 2, 0
					struct.FargQtyAsset = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.FargQtyAsset), 0)
					' FargAmountx - QDBI - XXXXXXXXX - data conversion for: Optional, FargAmount, 4.5, 0
					struct.FargAmount = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.FargAmount), 2))
				Else
					' The string is read from its first character in HPStruct field order.
					' Each field slot in str must line up with the SizeConst widths.
					sHPInt = sHPInt.FromString(str)
					' FargRefDix - COMP - XX - data conversion for: Optional, FargRefDi, 2, 0
					struct.FargRefDi = QSSHPNET.HPStrToVBStr(New String(sHPInt.FargRefDi))
					' FargIdNox - COMP - XXXXXXXXXX - data conversion for: Optional, FargIdNo, 10, 0
					struct.FargIdNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.FargIdNo))
					' FargReqDistx - COMP - XX - data conversion for: Optional, FargRefDi, 2, 0
					struct.FargReqDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.FargReqDist))
					' FargReqYearx - COMP - XX - data conversion for: Optional, FargReqYear, 2, 0
					struct.FargReqYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.FargReqYear))
					' FargReqNox - COMP - XXXXXX - data conversion for: Optional, FargReqNo, 6, 0
					struct.FargReqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.FargReqNo))
					' FargPoDistx - COMP - XX - data conversion for: Optional, FargRefDi, 2, 0
					struct.FargPoDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.FargPoDist))
					' FargPoYearx - COMP - XX - data conversion for: Optional, FargReqYear, 2, 0
					struct.FargPoYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.FargPoYear))
					' FargPoNox - COMP - XXXXXX - data conversion for: Optional, FargPoNo, 6, 0
					struct.FargPoNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.FargPoNo))
					' FargAuditDatex - COMP - XXXXXXXX - data conversion for: Optional, FargAuditDate, 4, 0
					struct.FargAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.FargAuditDate))
					' FargAuditTimex - COMP - XXXXXXXX - data conversion for: Optional, FargAuditTime, 4, 0
					struct.FargAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.FargAuditTime), 0)
					' FargAuditIdx - COMP - XXXX - data conversion for: Optional, FargAuditId, 4, 0
					struct.FargAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.FargAuditId))
					' FargItemNox - COMP - X - data conversion for: Optional, FargItemNo, 2, 0
					struct.FargItemNo = QSSHPNET.COMPToVar(New String(sHPInt.FargItemNo), 0)
					' FargGroupx - COMP - X - data conversion for: Optional, FargGroup, 1, 0 -->

					struct.FargGroup = QSSHPNET.HPStrToVBStr(New String(sHPInt.FargGroup))
					' FargRfu1x - COMP - X - data conversion for: Optional, FargRfu1, 1, 0

					struct.FargRfu1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.FargRfu1))
					' FargQtyAssetx - COMP - XX - data conversion for: Optional, FargQtyAsset, 2, 0
					struct.FargQtyAsset = QSSHPNET.COMPToVar(New String(sHPInt.FargQtyAsset), 0)
					' FargAmountx - COMP3 - XXXXXX - data conversion for: Optional, FargAmount, 4.5, 0
					struct.FargAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.FargAmount), 9, 2)
					' FargRfux - COMP - XXXX - data conversion for: Optional, FargRfu, 4, 0
					struct.FargRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.FargRfu))
				End If

				' This is a value-type copy. Callers need the return value, because calling
				' FromString on an instance does not fill that instance.
				Return struct
			Catch ex As Exception
				MsgBox("Error in " + mstrMETHOD_NAME + ".  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				' Only the message and stack-trace text survive here, just as in AsString. The
				' original exception type is not kept as an inner exception.
				Throw New ApplicationException("Error in " + mstrMETHOD_NAME + ".  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' The declaration order and SizeConst of each field define the byte layout of the
		''' packed record. Reordering or resizing any field shifts every later field in stored
		''' data.
		''' </summary>
		Private Structure HPStruct
			' **** DATA DEFINITIONS ****
			' FargRefDix - COMP - XX
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend FargRefDi() As Char
			' FargIdNox - COMP - XXXXXXXXXX
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend FargIdNo() As Char
			' FargReqDistx - COMP - XX
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend FargReqDist() As Char
			' FargReqYearx - COMP - XX
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend FargReqYear() As Char
			' FargReqNox - COMP - XXXXXX
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend FargReqNo() As Char
			' FargPoDistx - COMP - XX
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend FargPoDist() As Char
			' FargPoYearx - COMP - XX
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend FargPoYear() As Char
			' FargPoNox - COMP - XXXXXX
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend FargPoNo() As Char
			' FargAuditDatex - COMP - XXXXXXXX
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend FargAuditDate() As Char
			' FargAuditTimex - COMP - XXXXXXXX
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend FargAuditTime() As Char
			' FargAuditIdx - COMP - XXXX
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend FargAuditId() As Char
			' FargItemNox - COMP - X
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend FargItemNo() As Char
			' FargGroupx - COMP - X -->
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend FargGroup() As Char
			' FargRfu1x - COMP - X
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend FargRfu1() As Char
			' FargQtyAssetx - COMP - XX
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend FargQtyAsset() As Char
			' FargAmountx - COMP3 - XXXXXX
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend FargAmount() As Char
			' FargRfux - COMP - XXXX
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend FargRfu() As Char

			''' <summary>
			''' Marshals the structure to unmanaged memory and copies it back as bytes, so each
			''' Char field becomes exactly its SizeConst bytes.
			''' </summary>
			Friend Function AsString() As String

				Const mstrMETHOD_NAME As String = "Internal AsString"

				Dim lsize As Integer
				Dim larr() As Byte

				Try
					' Both the buffer and the byte array are sized from the same marshalled
					' size, so the copy moves the whole record and no more.
					lsize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					ReDim larr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)

					Dim lptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lsize)
					Try
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, lptr, True)
						System.Runtime.InteropServices.Marshal.Copy(lptr, larr, 0, lsize)
					Finally
						System.Runtime.InteropServices.Marshal.FreeHGlobal(lptr)
					End Try

					' Each byte becomes one character, so the result has exactly one character
					' per record byte.
					Return (ByteArrayToString(larr))

				Catch ex As Exception
					MsgBox("Error in " + mstrMETHOD_NAME + ".  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in " + mstrMETHOD_NAME + ".  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' The input string is converted to ANSI, one byte per character, and the structure
			''' is read from the start of that buffer.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct

				Const mstrMETHOD_NAME As String = "Internal FromString"

				Try
					Dim lsize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' Allocate an unmanaged memory buffer 
					Dim lptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lsize)))
					' This value is replaced by the PtrToStructure result. The New only
					' declares the type.
					Dim lobj As New HPStruct
					' Copy the unmanaged memory to the struct.
					lobj = System.Runtime.InteropServices.Marshal.PtrToStructure(lptr, Me.GetType)
					' The unmanaged copy of the input is released once the structure has been
					' read out of it.
					System.Runtime.InteropServices.Marshal.FreeHGlobal(lptr)

					Return (lobj)

				Catch ex As Exception
					MsgBox("Error in " + mstrMETHOD_NAME + ".  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in " + mstrMETHOD_NAME + ".  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
				End Try

			End Function

			''' <summary>
			''' Converts record bytes to characters one-for-one, so the character count always
			''' equals the byte count.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

				Const mstrMETHOD_NAME As String = "ByteArrayToString"

				Try
					' The length is taken from the layout, 106 characters, rather than from
					' the array, so the Nothing case still yields a full-length record.
					Dim lintLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
					If byteArray Is Nothing Then
						' A null array gives a record of blanks. The first character of
						' Space(1) is repeated lintLen times.
						Return (New String(Space(1), lintLen))
					Else
						Dim builder As New System.Text.StringBuilder()
						For Each intByte As Byte In byteArray
							' Chr maps bytes above 127 through the current ANSI code page.
							' This mirrors StringToHGlobalAnsi in FromString, so a round trip
							' on the same machine returns the same bytes.
							builder.Append(Chr(intByte))
						Next
						Return (builder.ToString())
					End If

				Catch ex As Exception
					MsgBox("Error in " + mstrMETHOD_NAME + ".  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in " + mstrMETHOD_NAME + ".  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' Uses UTF-16, two bytes per character, so a 106-character record gives 212 bytes.
			''' This is not the one-byte-per-character form the layout marshals.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()

				Const mstrMETHOD_NAME As String = "StringToByteArray"

				Try
					Return New System.Text.UnicodeEncoding().GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in " + mstrMETHOD_NAME + ".  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in " + mstrMETHOD_NAME + ".  Class>FASSET and structure>D_RCPT_GRP_DET.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function
		End Structure
		' QDBI implementation of string 
		Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString

			' Serializes this instance with the same format selection as AsString.
			Return AsString(DataFormatString)
		End Function

		' QDBI implementation of object
		Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
			' The structure is boxed into the interface type on return. The caller receives
			' the new copy, and this instance is not updated.
			Return (FromString(str, DataFormatString))
		End Function

	End Structure

End Class
