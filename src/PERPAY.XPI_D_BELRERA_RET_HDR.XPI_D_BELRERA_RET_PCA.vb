' Holds parts of two nested record structures: one turns fixed-layout text into its QDBI
' structure, and the other carries a payroll record's key fields and detail amounts and reports
' the byte size of its QDBI or HP layout. Text reaches a structure by being copied as ANSI bytes
' into unmanaged memory and read back with the interop marshaller, so a record's length is the
' marshalled size of its layout structure. The shared layout instances are used here only to be
' measured by Marshal.SizeOf. Every routine that can fail shows a message box and then throws an
' ApplicationException carrying the message and stack trace.
Imports System.Runtime.InteropServices
Imports System.Text
Imports QSSNETBase.TELTANORStringMaker
Imports LorroZo.DataServices

Partial Public Class PERPAY

#Region "Paycheck Related Types"

    Partial Public Structure XPI_D_BELRERA_RET_HDR
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Layout Related Code"

      Partial Private Structure QDBIStruct

        ''' <summary>
        ''' Builds a new QDBIStruct from the text of a fixed-layout record and leaves the instance
        ''' it is called on unchanged. A string shorter than the marshalled size of the structure
        ''' is first padded with spaces, because the whole layout is read from its buffer.
        ''' </summary>
        Friend Function FromString(str As String) As QDBIStruct
          Try
            ' Marshal.SizeOf on the value gives the unmanaged byte length of the layout, which is
            ' also the number of characters the input is padded to.
            Dim MyDataSize As UInt32 = Marshal.SizeOf(Me)
            ' StringToHGlobalAnsi allocates an unmanaged ANSI copy; longer text is not cut, but
            ' PtrToStructure reads only the layout's size in bytes. With padding, a 3-character
            ' input to a 10-byte layout is read as those 3 characters followed by 7 spaces.
            Dim myDataHptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
            ' PtrToStructure builds a fresh boxed copy from the buffer, which is why Me stays
            ' untouched.
            Dim MyData As QDBIStruct = CType(Marshal.PtrToStructure(myDataHptr, Me.GetType()), QDBIStruct)
            ' The unmanaged buffer can be released here because PtrToStructure has already copied
            ' its contents into the managed structure.
            Marshal.FreeHGlobal(myDataHptr)
            Return MyData

          Catch ex As Exception
            ' The message box is modal, so the user must dismiss it before the exception leaves;
            ' the ApplicationException repeats the text but does not keep the original exception
            ' as its InnerException.
            MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          End Try
        End Function


        Private Shared Function ByteArrayToString(byteArray As Byte()) As String
          Try
            ' The size is only used when the input is Nothing, where the result is a run of spaces
            ' as long as the marshalled QDBI layout.
            Dim size As Integer = Marshal.SizeOf(sQDBIInt)

            ' CType of Space(1) to Char yields the single space character that fills the string.
            If byteArray Is Nothing Then Return New String(CType(Space(1), Char), size)

            Dim returnString As String = ""
            ' Each byte becomes one character through Chr, which maps values above 127 using the
            ' current ANSI code page; for example, bytes 65 and 66 give "AB", and an empty array
            ' gives an empty string.
            For Each b As Byte In byteArray
              returnString &= Chr(b).ToString
            Next
            Return returnString
          Catch ex As Exception
            MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          End Try
        End Function

        Private Shared Function StringToByteArray(str As String) As Byte()
          Try
            ' UnicodeEncoding writes UTF-16 little-endian, two bytes per character, so "AB"
            ' becomes 65, 0, 66, 0, unlike the one-byte-per-character form ByteArrayToString
            ' reads. A Nothing string makes GetBytes throw, which ends in the message box and
            ' ApplicationException below.
            Dim aUniEncoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
            Return aUniEncoding.GetBytes(str)
          Catch ex As Exception
            MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          End Try
        End Function

      End Structure

#End Region


    End Structure

    Partial Public Structure XPI_D_BELRERA_RET_PCA
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Set All Variables As Dirty Or Not"

        Public IsDirty As Boolean
#End Region

#Region "Needed key fields from master pointers"
        ''' <summary>
        ''' Key fields are strings, except the period start and end dates, which hold Date.MinValue
        ''' until assigned.
        ''' </summary>
        Public PicaDiNo As String
        Public PicaYrNo As String
        Public PicaIdNo As String
        Public PicaSsn0 As String
        Public PicaSsn As String
        Public PicaWrNo As String
        Public PicaDist As String
        Public PicaSsn20 As String
        Public PicaSsn2 As String
        Public PicaWarrant As String
        Public PicaDatePerStart As Date
        Public PicaDatePerEnd As Date
#End Region

#Region "Variables for detail portion of structure (used in output layout)"
        Public PicaLastName As String
        Public PicaFirstName As String
        Public PicaMidInit As String
        Public PicaSex As String
        Public PicaEthnic As String
        Public PicaEmpType As String
        ''' <summary>
        ''' Each array field stays Nothing until the argument-taking constructor ReDims it, so code
        ''' that indexes these arrays on a default instance fails with a null reference.
        ''' </summary>
        <ArraySize(5)> Public PicaMStat As String()
        <ArraySize(4)> Public PicaExem As Integer()
        <ArraySize(4)> Public PicaExemA As Integer()
        <ArraySize(4)> Public PicaTaxCc As String()
        <ArraySize(5)> Public PicaExempt As String()
        <ArraySize(5)> Public PicaSpecRule As String()
        <ArraySize(4)> Public PicaSpecAmt As Double()
        <ArraySize(4)> Public PicaAtaxAmt As Double()
        <ArraySize(4)> Public PicaAtaxDs As String()
        Public PicaCheckSort1 As String
        Public PicaCheckSort2 As String
        Public PicaPcNo As String
        Public PicaEicMethod As String
        Public PicaControlGroup As String
        Public PicaRetSystem As String
        Public PicaRsAc As String
        Public PicaRsGroup As String
        Public PicaRetRate As Object
        Public PicaRetMemberId As String
        <ArraySize(4)> Public PicaUserDefined As String()
        Public PicaGross As Double
        Public PicaCarGross As Double
        <ArraySize(4)> Public PicaImputedGross As Double()
        <ArraySize(4)> Public PicaTaiGross As Double()
        <ArraySize(4)> Public PicaTsa As Double()
        Public PicaDefComp As Double
        <ArraySize(4)> Public PicaNtxGross As Double()
        <ArraySize(4)> Public PicaTaiTax As Double()
        <ArraySize(4)> Public PicaAtax As Double()
        Public PicaFicaGross As Double
        Public PicaFica As Double
        Public PicaMedicareGross As Double
        Public PicaMedicare As Double
        Public PicaSurvBen As Double
        Public PicaSdiGross As Double
        Public PicaSdi As Double
        Public PicaSuiGross As Double
        Public PicaSui As Double
        <ArraySize(2)> Public PicaRetSPaid As Double()
        Public PicaDed As Double
        Public PicaEic As Double
        Public PicaNetPay As Double
        <ArraySize(2)> Public PicaRetSTs As Double()
        <ArraySize(2)> Public PicaRetSEmpr As Double()
        <ArraySize(2)> Public PicaRetSSubj As Double()
        Public PicaFicaEmpr As Double
        Public PicaMediEmpr As Double
        Public PicaPayLoc As String
        Public PicaStrsOption As String
        Public PicaPersOption As String
        Public PicaFicaOption As String
        Public PicaRegSup As String
        Public PicaDefMediFlag As String
        Public PicaVersion As String
        <ArraySize(1)> Public PicaAddRetSPaid As Double()
        <ArraySize(1)> Public PicaAddRetSTs As Double()
        Public PicaAddFica As Double
        Public PicaAddFicaGross As Double
        Public PicaAddMedicare As Double
        Public PicaAddMedicareGross As Double
        Public PicaAddSdi As Double
        Public PicaAddSdiGross As Double
        Public PicaAddSui As Double
        Public PicaAddSuiGross As Double
        Public PicaBirthDate As Date
        Public PicaTrs373b As String
        Public PicaRetOverride As String
        Public PicaBalOfContract As String
        Public PicaTaxCalcType As String
        Public PicaDpoFlag As String
        Public PicaTermDate As Date
        Public PicaHireDate As Date
        Public PicaAnnTaxFactor As String
        Public PicaAuditId As String
        Public PicaAuditDate As Date
        Public PicaAuditTime As Integer
#End Region

#Region "Extra And handling stuff"
        ''' <summary>
        ''' Tag and ExtraData let callers attach values outside the fixed layout; both are Nothing
        ''' on a default instance and are created by the constructor.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
#End Region

#Region "Layout Related Code"

        ''' <summary>
        ''' These default instances are held so Marshal.SizeOf can measure each layout without
        ''' building a new structure on every call.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

#End Region

#Region "Constructor"
        ''' <summary>
        ''' A VB structure cannot declare a parameterless constructor, so the unused dummy argument
        ''' is what lets this one exist; an instance made without arguments keeps every array, Tag
        ''' and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim takes an upper bound, so each array gets N + 1 slots: PicaMStat(5) gives
            ' indexes 0 to 5, PicaRetSPaid(2) gives three and PicaAddRetSPaid(1) gives two.
            ' Numeric arrays start at zero, Date-free string arrays at Nothing.
            ReDim PicaMStat(5)
            ReDim PicaExem(4)
            ReDim PicaExemA(4)
            ReDim PicaTaxCc(4)
            ReDim PicaExempt(5)
            ReDim PicaSpecRule(5)
            ReDim PicaSpecAmt(4)
            ReDim PicaAtaxAmt(4)
            ReDim PicaAtaxDs(4)
            ReDim PicaUserDefined(4)
            ReDim PicaImputedGross(4)
            ReDim PicaTaiGross(4)
            ReDim PicaTsa(4)
            ReDim PicaNtxGross(4)
            ReDim PicaTaiTax(4)
            ReDim PicaAtax(4)
            ReDim PicaRetSPaid(2)
            ReDim PicaRetSTs(2)
            ReDim PicaRetSEmpr(2)
            ReDim PicaRetSSubj(2)
            ReDim PicaAddRetSPaid(1)
            ReDim PicaAddRetSTs(1)
        End Sub
#End Region

#Region "GetSize Function"
        ''' <summary>
        ''' Returns the marshalled byte count of the chosen layout, so an input such as " qdbi "
        ''' still selects QDBI, while "QDB" or an empty string falls through to HP.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' After trimming and upper-casing, only "QDBI" selects the QDBI layout. Any other
            ' value, including Nothing, returns the size of the HP layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    ' Messages from the HP branch are labelled GetSizeMPE, so that is the text to
                    ' look for when tracing a failure in this branch.
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function


#End Region

    End Structure


#End Region


End Class
