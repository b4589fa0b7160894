' W2REC21 holds one record as public fields: identity and address strings, flag strings, Double
' money amounts, and a four-element Double array. It implements IMasterfileRetriever, and callers
' can attach their own state through Tag and ExtraData. Only the New(String) constructor gives the
' reference fields objects. GetSize reports the unmanaged byte size of one of two shared layout
' structures, chosen by a format string.
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
	Partial Public Structure W2REC21
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		Public Tag As Object
		''' <summary>
		''' This is Nothing when the structure comes from its implicit parameterless constructor or
		''' a default value. Only New(String) creates the dictionary, so code that adds entries
		''' needs that constructor first.
		''' </summary>
		Public ExtraData As Dictionary(Of String, Object)

		Public IsDirty As Boolean




#Region "Generate Declarations"
		Public DiNo As Integer
		Public Filler As Integer
		Public Ssn As Integer
		Public EmpType As String
		Public ExtrefNo As Integer
		Public TaxYear As String
		Public DateChanged As Date
		Public LastName As String
		Public FirstName As String
		Public Mi As String
		Public Suffix As String
		Public Street As String
		Public City As String
		Public State As String
		Public ZipCode As String
		Public ZipDash As String
		Public ZipExt As String
		Public PcNo As String
		Public RetSystem As String
		Public PayLoc As String
		Public PayLoc2 As String
		Public BirthYear As String
		Public ExemSit As String
		Public EmpInfoRfu As String
		Public ControlDi As Integer
		Public ControlSeq As String
		Public StateCode As String
		Public HandEnteredFlag As String
		Public RetFlag As String
		Public SsnFlag As String
		Public W23pSlFlag As String
		Public RetplanFlag As String
		Public StatEmployee As String
		Public RecordSource As String
		Public StateGrossIsValid As String
		Public SuffixIsValid As String
		Public SuppressW2Print As String
		Public SsnChgFlag As String
		Public FlagRfu As String
		Public FedGross As Double
		Public FicaGross As Double
		Public Fica As Double
		Public MedicareGross As Double
		Public Medicare As Double
		Public Fit As Double
		Public Sit As Double
		Public Sdi As Double
		Public Eic As Double
		Public CarAmount As Double
		Public FringeOther As Double
		Public NtxGross As Double
		Public Gli As Double
		Public Sui As Double
		Public NqpNon457 As Double
		Public Nqp457 As Double
		Public Eme As Double
		Public StateGross As Double
		Public RetAddBack As Double
		Public DepCare As Double
		Public LocalGross1 As Double
		Public LocalTax1 As Double
		Public LocalGross2 As Double
		Public LocalTax2 As Double
		Public LocalCode1 As String
		Public LocalCode2 As String
		Public DcCode As String
		Public DcEmpe As Double
		Public DcEmpr As Double
		Public AddDcCode1 As String
		Public AddDcEmpe1 As Double
		Public AddDcEmpr1 As Double
		Public AddDcCode2 As String
		Public AddDcEmpe2 As Double
		Public AddDcEmpr2 As Double
		Public AddDcCode3 As String
		Public AddDcEmpe3 As Double
		Public AddDcEmpr3 As Double
		Public SickPay As Double
		Public Ret1Ts As Double
		Public Ret2Ts As Double
		Public Ret3Ts As Double
		Public Section125 As Double
		Public OtherNtx As Double
		Public UncollOasdi As Double
		Public UncollMedi As Double
		Public CityCode1 As String
		Public CityCode2 As String
		Public CityGross1 As Double
		Public CityTax1 As Double
		Public CityGross2 As Double
		Public CityTax2 As Double
		Public FitAddbackGross As Double
		Public EmployerHsa As Double
		Public SitAddbackGross As Double
		Public Roth401k As Double
		Public Roth403b As Double
		Public EmployerMsa As Double
		Public Seber As Double
		Public AdoptionBen As Double
		Public HireExemWages As Double
		Public EmployerHealth As Double
		Public Roth457b As Double
		Public EmployerHealthAdj As Double
		Public StateNtxGross As Double
		Public StateOtherNtx As Double
		''' <summary>
		''' ArraySize(3) sits beside ReDim RfuAmt(3) in the constructor, which makes four elements
		''' with indices 0 through 3. A default-constructed record has RfuAmt as Nothing.
		''' </summary>
		<ArraySize(3)>
		Public RfuAmt() As Double
		Public SsnChgDiSsn As String
		Public ActualSsn As Integer
		Public FaUseFlag As String
		Public FaStateProvince As String
		Public FaPostalCode As String
		Public FaCountryCode As String
		Public FaCountryName As String
		Public Rfu As String
#End Region
		''' <summary>
		''' These are Shared, so every W2REC21 value uses the same two instances. GetSize passes
		''' them to Marshal.SizeOf, which measures their type, so the result does not depend on
		''' their field contents.
		''' </summary>
		Private Shared sHPInt As New HPStruct
		Private Shared sQDBIInt As New QDBIStruct

		''' <summary>
		''' The dummy argument is never read. Visual Basic structures cannot declare a parameterless
		''' Sub New, so this overload is the way to get Tag, ExtraData and RfuAmt initialized.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
			ReDim RfuAmt(3)

		End Sub
		''' <summary>
		''' Returns the unmanaged size of the matching layout structure, not of W2REC21 itself.
		''' "QDBI" selects QDBIStruct after trimming and upper-casing, so "qdbi" does too; any other
		''' value, including Nothing or an empty string, selects HPStruct.
		''' </summary>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			If (Trim(UCase(DataFormatString)) = "QDBI") Then
				Try
					Return Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
				Catch ex As System.Exception
					' The message box blocks until the user closes it, and then the same text is
					' thrown as an ApplicationException, so callers still get the failure. The
					' text names GetSizeQDBI for this branch.
					MsgBox("Error in GetSizeQDBI.  Class>" + "PERPAY" + " and structure>" + "W2REC21" + ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>" + "PERPAY" + " and structure>" + "W2REC21" + ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			Else
				Try
					Return Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
				Catch ex As System.Exception
					' This follows the same report-then-throw path as the QDBI branch, labelled
					' GetSizeMPE for the HPStruct case. The original exception is kept only as
					' message and stack text, not as an InnerException.
					MsgBox("Error in GetSizeMPE.  Class>" + "PERPAY" + " and structure>" + "W2REC21" + ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>" + "PERPAY" + " and structure>" + "W2REC21" + ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End If
		End Function
	End Structure

End Class
