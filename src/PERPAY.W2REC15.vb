' Holds one W2 record as typed .NET values (Integer, String, DateTime, Double) under the same
' field names the QDBI text record uses, plus Tag, ExtraData and IsDirty for a caller's own
' bookkeeping. Only the dummy-argument constructor sets up Tag, ExtraData and the RfuAmt array, so
' a default-initialized value leaves all three Nothing. GetSize reports the marshaled byte size of
' either the QDBI layout or the HP layout, using the shared instances only for their types.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure W2REC15
        Implements TELTANORNetBase.IMasterfileRetriever
        '<Generated>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so an argument whose value is
        ''' ignored selects this constructor instead.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' An upper bound of 5 gives six elements, RfuAmt(0) through RfuAmt(5).
            ReDim RfuAmt(5)
        End Sub
        Public DiNo As Integer
        Public Filler As Integer
        ''' <summary>
        ''' Any nine-digit value fits in Integer, whose maximum is 2,147,483,647, but leading zeros
        ''' are not kept as they would be in text.
        ''' </summary>
        Public Ssn As Integer
        Public EmpType As String
        Public ExtrefNo As Integer

        Public TaxYear As String
        ''' <summary>
        ''' DateChanged holds DateTime.MinValue until something assigns it.
        ''' </summary>
        Public DateChanged As DateTime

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
        Public FlagRfu As String
        ''' <summary>
        ''' The amounts are binary Doubles, so decimal cents such as 0.10 are stored only
        ''' approximately.
        ''' </summary>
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
        ''' <summary>
        ''' RfuAmt stays Nothing unless New(dummy) has run and ReDimmed it.
        ''' </summary>
        <ArraySize(5)> Public RfuAmt() As Double
        Public Rfu As String
        '</Generated>
        Private Shared sHPInt As HPStruct
        ''' <summary>
        ''' Marshal.SizeOf depends only on a structure's type layout, so these shared instances are
        ''' never filled and their field values do not matter.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct


        ''' <summary>
        ''' The match is case-insensitive and ignores surrounding spaces, so " qdbi " selects the
        ''' QDBI size. Any other text, including an empty string or Nothing, returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Int32
            If Trim(UCase(DataFormatString)) = "QDBI" Then  'the program is asking for the size of the QDatabase structure.
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC15.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC15.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else    'the program is asking for the size of the MPE structure.
                ' This branch sizes sHPInt, even though its error text calls it GetSizeMPE.
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC15.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC15.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
