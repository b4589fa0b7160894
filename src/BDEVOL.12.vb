' Converts a budget record between its typed fields and a fixed-width record string, in the "QDBI"
' layout or, for any other format name, the HP layout. AsString fills a Shared layout structure
' (sQDBIInt or sHPInt) field by field through QSSHPNET converters and returns that structure's
' string. FromString parses a string into the same Shared structure and converts each field back
' into a new D_BUDGET. GetSize reports the marshalled size of the matching layout, and the two
' interface members only forward to AsString and FromString. Every failure shows a message box and
' is then rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class BDEVOL

#Region "   BUDGET (D_BUDGET)  "
      Partial Public Structure D_BUDGET
          Implements TELTANORNetBase.IMasterfileRetriever
          ''' <summary>
          ''' Tag and ExtraData are created only by New(dummy); a D_BUDGET made with its default
          ''' value leaves both as Nothing.
          ''' </summary>
          Public Tag As Object
          Public ExtraData As Generic.Dictionary(Of String, Object)
          Public IsDirty As Boolean
          ''' <summary>
          ''' DiNo is written 3 wide through InflateString in QDBI but 2 wide in HP, and a QDBI read
          ''' deflates it back to 2, so both formats give callers a 2-character value.
          ''' </summary>
          Public DiNo As String
          ''' <summary>
          ''' In QDBI, YrNo is written as a 4-wide year through VBStrToQDBIYear with "XXXX" and read
          ''' back with QDBIYearToVBStr with "XX"; HP stores it as plain 2-character text.
          ''' </summary>
          Public YrNo As String
          Public Model As String
          Public Acctclass As String
          ''' <summary>
          ''' DiNo2, YrNo2, Acctclass2, DiNo3, YrNo3 and Model3 are written only in the HP layout; a
          ''' QDBI read fills them from the primary DiNo, YrNo, Acctclass and Model fields.
          ''' </summary>
          Public DiNo2 As String
          Public YrNo2 As String
          Public Acctclass2 As String
          Public DiNo3 As String
          Public YrNo3 As String
          Public Model3 As String
          ''' <summary>
          ''' Line is written as an unsigned number with 4 digits and 0 decimals in both layouts.
          ''' </summary>
          Public Line As Integer
          Public Desc As String
          Public Status1 As String
          Public Status2 As String
          ''' <summary>
          ''' Amount and Fte are passed with (13, 2) and (3, 4) on write; the read side uses the
          ''' same scale, so the two sides must change together.
          ''' </summary>
          Public Amount As Double
          Public Fte As Double
          Public SourceId As String
          ''' <summary>
          ''' AuditId is 8 wide in QDBI but 4 wide in HP.
          ''' </summary>
          Public AuditId As String
          Public AuditDate As Date
          Public AuditTime As Integer
          Public OdoNumber As Integer
          Public Desc2 As String
	''' <summary>
	''' Creates the reference members so that Tag and ExtraData can be used without a null check;
	''' FromString builds its result this way.
	''' </summary>
	Public Sub New(ByVal dummy As String)
		Tag = New Object()
		ExtraData = New Generic.Dictionary(Of String, Object)()
	End Sub
	''' <summary>
	''' Picks the layout with the same trimmed, upper-cased test as AsString and FromString, so "
	''' qdbi " selects QDBI. Any other value, including an empty one, selects HP.
	''' </summary>
	Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
		Select Case Trim(UCase(DataFormatString))
			Case "QDBI"
				Try
					' Measures the Shared layout instance, which gives the size of the QDBI
					' structure type, not of this record's fields.
					Return Marshal.SizeOf(sQDBIInt)
				Catch EX As Exception
					' The message box appears before the throw. The ApplicationException carries
					' the original message and stack trace only as text, without an inner
					' exception.
					MsgBox("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_BUDGET.  message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_BUDGET.  message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
				End Try
			Case Else
				Try
					Return Marshal.SizeOf(sHPInt)
				Catch EX As Exception
					MsgBox("Error in GetSizeMPE.  Class>BDEVOL and structure>D_BUDGET.  message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>BDEVOL and structure>D_BUDGET.  message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
				End Try
		End Select
	End Function

	''' <summary>
	''' Every text field is padded to its width before conversion. A Nothing field becomes that many
	''' spaces, so a missing value still takes its full slot; for example, a Desc of "ABC" is passed
	''' on as "ABC" plus 27 spaces.
	''' </summary>
	Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
		Select Case Trim(UCase(DataFormatString))
			Case "QDBI"
				Try
					' Results are written into the Shared sQDBIInt, which every D_BUDGET instance
					' reuses for each QDBI conversion.
					With sQDBIInt
						If DiNo IsNot Nothing Then
							' PadRight only ensures a minimum length and never shortens, so a
							' value longer than the width reaches the converter in full.
							.DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False).ToCharArray
						Else
							.DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
						End If
						If YrNo IsNot Nothing Then
							.YrNo = QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX").ToCharArray
						Else
							.YrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX").ToCharArray
						End If
						If Model IsNot Nothing Then
							.Model = QSSHPNET.VBStrToHPStr(Model.PadRight(2), 2).ToCharArray
						Else
							.Model = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						If Acctclass IsNot Nothing Then
							' Acctclass is 50 wide in QDBI but 40 wide in HP.
							.Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50).ToCharArray
						Else
							.Acctclass = QSSHPNET.VBStrToHPStr(Space(50), 50).ToCharArray
						End If
						.Line = QSSHPNET.VarToHPUnsignedNum(Line, 4, 0).ToCharArray
						If Desc IsNot Nothing Then
							.Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30).ToCharArray
						Else
							.Desc = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
						End If
						If Status1 IsNot Nothing Then
							.Status1 = QSSHPNET.VBStrToHPStr(Status1.PadRight(1), 1).ToCharArray
						Else
							.Status1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
						End If
						If Status2 IsNot Nothing Then
							.Status2 = QSSHPNET.VBStrToHPStr(Status2.PadRight(1), 1).ToCharArray
						Else
							.Status2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
						End If
						' QDBI numeric fields use the QDBI signed and HP unsigned converters,
						' while the HP branch uses the COMP3 and COMP converters for the same
						' fields.
						.Amount = QSSHPNET.VarToQDBISignedNum(Amount, 13, 2).ToCharArray
						.Fte = QSSHPNET.VarToQDBISignedNum(Fte, 3, 4).ToCharArray
						If SourceId IsNot Nothing Then
							.SourceId = QSSHPNET.VBStrToHPStr(SourceId.PadRight(8), 8).ToCharArray
						Else
							.SourceId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If AuditId IsNot Nothing Then
							.AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8).ToCharArray
						Else
							.AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						' The Date field is converted by its own helper; a structure whose
						' AuditDate was never set still passes Date's default value.
						.AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate).ToCharArray
						.AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0).ToCharArray
						.OdoNumber = QSSHPNET.VarToHPUnsignedNum(OdoNumber, 8, 0).ToCharArray
						If Desc2 IsNot Nothing Then
							.Desc2 = QSSHPNET.VBStrToHPStr(Desc2.PadRight(30), 30).ToCharArray
						Else
							.Desc2 = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
						End If
						' Returns the string form of the shared structure as it stands after all
						' the assignments above.
						Return sQDBIInt.AsString
					End With
				Catch EX As Exception
					MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_BUDGET.  message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
					Throw New ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_BUDGET.  message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
				End Try
			Case Else
				Try
					' The HP branch writes the secondary 2/3 fields that the QDBI branch omits,
					' which makes the HP record carry three key groups.
					With sHPInt
						If DiNo IsNot Nothing Then
							.DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2).ToCharArray
						Else
							.DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						If YrNo IsNot Nothing Then
							.YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2).ToCharArray
						Else
							.YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						If Model IsNot Nothing Then
							.Model = QSSHPNET.VBStrToHPStr(Model.PadRight(2), 2).ToCharArray
						Else
							.Model = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						If Acctclass IsNot Nothing Then
							.Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40), 40).ToCharArray
						Else
							.Acctclass = QSSHPNET.VBStrToHPStr(Space(40), 40).ToCharArray
						End If
						If DiNo2 IsNot Nothing Then
							.DiNo2 = QSSHPNET.VBStrToHPStr(DiNo2.PadRight(2), 2).ToCharArray
						Else
							.DiNo2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						If YrNo2 IsNot Nothing Then
							.YrNo2 = QSSHPNET.VBStrToHPStr(YrNo2.PadRight(2), 2).ToCharArray
						Else
							.YrNo2 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						If Acctclass2 IsNot Nothing Then
							.Acctclass2 = QSSHPNET.VBStrToHPStr(Acctclass2.PadRight(40), 40).ToCharArray
						Else
							.Acctclass2 = QSSHPNET.VBStrToHPStr(Space(40), 40).ToCharArray
						End If
						If DiNo3 IsNot Nothing Then
							.DiNo3 = QSSHPNET.VBStrToHPStr(DiNo3.PadRight(2), 2).ToCharArray
						Else
							.DiNo3 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						If YrNo3 IsNot Nothing Then
							.YrNo3 = QSSHPNET.VBStrToHPStr(YrNo3.PadRight(2), 2).ToCharArray
						Else
							.YrNo3 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						If Model3 IsNot Nothing Then
							.Model3 = QSSHPNET.VBStrToHPStr(Model3.PadRight(2), 2).ToCharArray
						Else
							.Model3 = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
						End If
						.Line = QSSHPNET.VarToHPUnsignedNum(Line, 4, 0).ToCharArray
						If Desc IsNot Nothing Then
							.Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30).ToCharArray
						Else
							.Desc = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
						End If
						If Status1 IsNot Nothing Then
							.Status1 = QSSHPNET.VBStrToHPStr(Status1.PadRight(1), 1).ToCharArray
						Else
							.Status1 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
						End If
						If Status2 IsNot Nothing Then
							.Status2 = QSSHPNET.VBStrToHPStr(Status2.PadRight(1), 1).ToCharArray
						Else
							.Status2 = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
						End If
						' The widths and scales here must match those passed to COMP3ToVar in
						' FromString for values to survive a round trip.
						.Amount = QSSHPNET.VarToCOMP3(Amount, 13, 2).ToCharArray
						.Fte = QSSHPNET.VarToCOMP3(Fte, 3, 4).ToCharArray
						If SourceId IsNot Nothing Then
							.SourceId = QSSHPNET.VBStrToHPStr(SourceId.PadRight(8), 8).ToCharArray
						Else
							.SourceId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
						End If
						If AuditId IsNot Nothing Then
							' AuditId is only 4 wide in this layout, compared with 8 in QDBI.
							.AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4).ToCharArray
						Else
							.AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray
						End If
						' Date, time and odometer values use COMP conversion in HP, rather than
						' the unsigned-number text used in QDBI.
						.AuditDate = QSSHPNET.VBDateToCOMP(AuditDate).ToCharArray
						.AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0).ToCharArray
						.OdoNumber = QSSHPNET.VarToCOMP(OdoNumber, 8, 0).ToCharArray
						If Desc2 IsNot Nothing Then
							.Desc2 = QSSHPNET.VBStrToHPStr(Desc2.PadRight(30), 30).ToCharArray
						Else
							.Desc2 = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
						End If
						Return sHPInt.AsString
					End With
				Catch EX As Exception
					MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_BUDGET.  message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
					Throw New ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_BUDGET.  message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
				End Try
		End Select
	End Function

	''' <summary>
	''' Builds and returns a new D_BUDGET instead of changing the instance it is called on; only the
	''' shared layout buffer is overwritten.
	''' </summary>
	Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_BUDGET
		Try
			' Using New with an argument ensures the result has Tag and ExtraData created, unlike
			' a default D_BUDGET.
			Dim returnData As New D_BUDGET(Nothing)
			Select Case Trim(UCase(DataFormatString))
				Case "QDBI"
					' Parses into the Shared buffer, so the field reads below depend on no other
					' conversion running in between.
					sQDBIInt = sQDBIInt.FromString(str)
					' DeflateString to width 2 reverses the 3-wide InflateString done on write.
					returnData.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
					returnData.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
					returnData.Model = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Model))
					returnData.Acctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Acctclass))
					' QDBI AsString stores no secondary fields, so these reads reuse the primary
					' DiNo, YrNo, Acctclass and Model slots. As a result, the 2 and 3 fields
					' always equal the primary ones after a QDBI read.
					returnData.DiNo2 = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
					returnData.YrNo2 = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
					returnData.Acctclass2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Acctclass))
					returnData.DiNo3 = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
					returnData.YrNo3 = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
					returnData.Model3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Model))
					returnData.Line = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Line), 0)
					returnData.Desc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Desc))
					returnData.Status1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Status1))
					returnData.Status2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Status2))
					' The scale passed here (2 for Amount, 4 for Fte) matches the decimals used on
					' write.
					returnData.Amount = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Amount), 2)
					returnData.Fte = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Fte), 4)
					returnData.SourceId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SourceId))
					returnData.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
					returnData.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
					returnData.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
					returnData.OdoNumber = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.OdoNumber), 0)
					returnData.Desc2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Desc2))
				Case Else
					' HP reads convert every field from its own slot, including the secondary 2/3
					' groups.
					sHPInt = sHPInt.FromString(str)
					returnData.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
					returnData.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
					returnData.Model = QSSHPNET.HPStrToVBStr(New String(sHPInt.Model))
					returnData.Acctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.Acctclass))
					returnData.DiNo2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo2))
					returnData.YrNo2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo2))
					returnData.Acctclass2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Acctclass2))
					returnData.DiNo3 = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo3))
					returnData.YrNo3 = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo3))
					returnData.Model3 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Model3))
					returnData.Line = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Line), 0)
					returnData.Desc = QSSHPNET.HPStrToVBStr(New String(sHPInt.Desc))
					returnData.Status1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Status1))
					returnData.Status2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Status2))
					' The same (13, 2) and (3, 4) used in AsString are passed here, so the two
					' sides stay symmetric.
					returnData.Amount = QSSHPNET.COMP3ToVar(New String(sHPInt.Amount), 13, 2)
					returnData.Fte = QSSHPNET.COMP3ToVar(New String(sHPInt.Fte), 3, 4)
					returnData.SourceId = QSSHPNET.HPStrToVBStr(New String(sHPInt.SourceId))
					returnData.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
					returnData.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
					returnData.AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
					returnData.OdoNumber = QSSHPNET.COMPToVar(New String(sHPInt.OdoNumber), 0)
					returnData.Desc2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Desc2))
			End Select
			' Returned by value, so the caller receives its own copy of the structure.
			Return returnData
		Catch EX As Exception
			MsgBox("Error in Public FromString.  Class>BDEVOL and structure>D_BUDGET.  message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
			Throw New ApplicationException("Error in Public FromString.  Class>BDEVOL and structure>D_BUDGET.  message>" + EX.Message.ToString + "<stacktrace>" + EX.StackTrace.ToString)
		End Try
	End Function

	''' <summary>
	''' Serialises this instance with AsString using the given format.
	''' </summary>
	Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
		Return AsString(DataFormatString)
	End Function

	''' <summary>
	''' The D_BUDGET returned by FromString is boxed when returned as the interface, so the caller
	''' holds a separate boxed copy.
	''' </summary>
	Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
		Return FromString(str, DataFormatString)
	End Function


	''' <summary>
	''' These Shared buffers hold the fixed layouts for the HP and QDBI formats. Every instance and
	''' every call overwrites them, so a conversion's result depends on no other conversion running
	''' between its write and its read.
	''' </summary>
	Private Shared sHPInt As New HPStruct
	Private Shared sQDBIInt As New QDBIStruct
End Structure
#End Region

End Class
