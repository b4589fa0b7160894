Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

#Region "Public Structures"

#Region "D_PAY_HISTORY"
    Partial Public Structure D_PAY_HISTORY
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Undocumented Internal Properites"

        ''' <summary>
        ''' One pay-history record in flat-file form. Each Char array is marshalled as SizeConst
        ''' one-byte characters, so Marshal.SizeOf of this structure is the record width, the sum of
        ''' all SizeConst values.
        ''' </summary>
        Private Structure QDBIStruct
            ' NOTE:  Internal structures are ALWAYS stored as bytes.

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PphDiSsn() As Char
            ''' <summary>
            ''' Declaration order is the record layout. Each field starts where the previous one
            ''' ends, so PphDiSsn is bytes 0-2, PphSsn 3-11, PphYrNo 12-15, PphQtNo 16-17 and
            ''' PphWrNo 18-25. Reordering, resizing or inserting a field shifts every later field
            ''' and misreads existing files.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PphSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PphYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PphQtNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PphWrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PphDatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PphDatePerStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PphDatePerEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PphPcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PphRsNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PphBankTrType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PphTaiTaxCc_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PphTaiTaxCc_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PphTaiTaxCc_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PphTaiTaxCc_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PphTaiTaxCc_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PphWrType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PphWrFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PphAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PphAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PphAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PphAuditSource() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PphAuditDateChg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PphAuditTimeChg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PphAuditIdChg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PphAuditSourceChg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PphPayLoc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PphTaxCalcType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PphAnnTaxFactor() As Char
            ''' <summary>
            ''' Three filler bytes hold the following amount fields at their positions. Removing
            ''' them would move every later field three bytes earlier.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PphFiller() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphRegGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphFedGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphCetaGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphExemGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphCarGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphImputedGross_1() As Char '...........indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphImputedGross_2() As Char '...........indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphImputedGross_3() As Char '...........indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphImputedGross_4() As Char '...........indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphImputedGross_5() As Char '...........indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphTaiGross_1() As Char '...............indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphTaiGross_2() As Char '...............indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphTaiGross_3() As Char '...............indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphTaiGross_4() As Char '...............indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphTaiGross_5() As Char '...............indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphTsa_1() As Char '....................indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphTsa_2() As Char '....................indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphTsa_3() As Char '....................indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphTsa_4() As Char '....................indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphTsa_5() As Char '....................indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphDefComp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphNtxGross_1() As Char '...............indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphNtxGross_2() As Char '...............indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphNtxGross_3() As Char '...............indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphNtxGross_4() As Char '...............indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphNtxGross_5() As Char '...............indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphTaiTax_1() As Char '.................indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphTaiTax_2() As Char '.................indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphTaiTax_3() As Char '.................indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphTaiTax_4() As Char '.................indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphTaiTax_5() As Char '.................indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphFicaGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphFica() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphMedicareGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphMedicare() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphSurvBen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphSdiGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphSdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphSuiGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphSui() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphRetSPaid_1() As Char '...............indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphRetSPaid_2() As Char '...............indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphRetSPaid_3() As Char '...............indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphDed() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphEic() As Char 'done in module 520 pay calculation
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphNetPay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphRetSTs_1() As Char '.................indexes assume Master_Index 1 is zero retirement systems employee
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphRetSTs_2() As Char '.................indexes assume Master_Index 1 is zero retirement systems employee
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphRetSTs_3() As Char '.................indexes assume Master_Index 1 is zero retirement systems employee
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphRetSEmpr_1() As Char '...............indexes assume Master_Index 1 is zero retirement systems employer
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphRetSEmpr_2() As Char '...............indexes assume Master_Index 1 is zero retirement systems employer
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphRetSEmpr_3() As Char '...............indexes assume Master_Index 1 is zero retirement systems employer
            ''' <summary>
            ''' Reserved slots still take 10 bytes each and must stay so later fields keep their
            ''' positions.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphFicaEmpr() As Char '.................future filler for employer fica portion
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphMediEmpr() As Char '.................future filler for employer medicare portion
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphRfu_1() As Char '....................indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphRfu_2() As Char '....................indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphRfu_3() As Char '....................indexes assume Master_Index 1 is zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphRfu2_1() As Char '...................indexes assume Master_Index 1 is zero aapers and msrp tax filler added
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphRfu2_2() As Char '...................indexes assume Master_Index 1 is zero aapers and msrp tax filler added
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphCatAmt_1() As Char '.................indexes assume Master_Index 1 is zero for catch up contributions
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphCatAmt_2() As Char '.................indexes assume Master_Index 1 is zero for catch up contributions
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphCatAmt_3() As Char '.................indexes assume Master_Index 1 is zero for catch up contributions
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphCatAmt_4() As Char '.................indexes assume Master_Index 1 is zero for catch up contributions
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphCatAmt_5() As Char '.................indexes assume Master_Index 1 is zero for catch up contributions
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphMiscRfu_1() As Char '................indexes assume Master_Index 1 is zero misc tax reserved for future
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PphMiscRfu_2() As Char '................indexes assume Master_Index 1 is zero misc tax reserved for future

            ''' <summary>
            ''' Flattens the record to text of exactly the record width, one character per byte, in
            ''' field declaration order.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim bytes((Marshal.SizeOf(Me) - 1)) As Byte
                    Dim strPtr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, strPtr, True)
                        ' Exactly iSize bytes are copied, matching the array length declared above.
                        Marshal.Copy(strPtr, bytes, 0, iSize)
                        ' The unmanaged buffer belongs to this method and is released before the text
                        ' is built.
                    Finally
                        Marshal.FreeHGlobal(strPtr)
                    End Try
                    Return ByteArrayToString(bytes)

                Catch ex As Exception
                    ' The user sees the failure first, and the caller still receives an
                    ' ApplicationException with the message and stack trace as text. Every
                    ' conversion in this file follows this pattern, so callers must handle the
                    ' exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses a flat record string into a new QDBIStruct laid out as declared above.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try

                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character for single-byte code
                    ' pages, plus a terminating zero. Shorter input is first padded with spaces to
                    ' a full record of Marshal.SizeOf(Me) characters.
                    Dim strPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' This returns a new value and leaves Me unchanged, so callers must use the
                    ' result. PtrToStructure reads exactly the record width from the start of the
                    ' buffer, and characters past that width are ignored.
                    Dim nsRet As QDBIStruct = CType(Marshal.PtrToStructure(strPtr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(strPtr)
                    Return nsRet

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' The null case sizes its output from sQDBIInt, not from the array.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try

                    Dim iLen As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' A missing array yields a space-filled string of the full record width
                        ' rather than an empty string, so fixed-width positions still line up.
                        Return New String(CChar(Space(1)), iLen)
                    End If

                    Dim temp As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr keeps one character per byte, so the string length equals the byte
                        ' count and the record width. Bytes above 127 map through the ANSI code
                        ' page in use.
                        temp.Append(Chr(b))
                    Next
                    Return temp.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try

                    ' UnicodeEncoding writes two bytes per character, little-endian, so a
                    ' 10-character string gives 20 bytes. This does not match the
                    ' one-byte-per-character layout that ByteArrayToString and FromString use.
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region

    End Structure
#End Region

#Region "D_PAY_PAYMENT"

    Partial Public Structure D_PAY_PAYMENT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


#Region "Public Properties"
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
#Disable Warning BC42307 ' Unused XML documentation comment
        ''' <summary>
        '''    «Description('Initializes a new instance of D_PAY_PAYMENT with default data
        ''' </summary>
        ''' <remarks>«Description». </remarks>
        Public Sub New(Optional dummy As String = "") 'added an empty string paramter to suppress warning  : BC42309: XML comment parameter
            ' These assignments run only when this constructor is called. A D_PAY_PAYMENT declared
            ' by Dim without New, or created as an array element, leaves Tag and ExtraData as
            ' Nothing.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        Public IsDirty As Boolean
#Enable Warning BC42307 ' Unused XML documentation comment
        Public PppDiSsn As String 'A(3)
        Public PppSsn0 As Integer
        Public PppSsn As Integer
        Public PppYrNo As String 'A(4)
        Public PppAuditDate As System.DateTime
        Public PppAuditTime As Integer
        Public PppAuditId As String 'A(8)
        Public PppPosition As Integer
        Public PppContractType As String 'A(1)
        Public PppContractNum As Integer
        Public PppContractEvent As Integer
        Public PppSeqNo As Integer
        Public PppRate As Double
        Public PppUnits As Double
        Public PppRateType As String 'A(2)
        Public PppUnitType As String 'A(2)
        Public PppPayType As String 'A(2)
        Public PppStaDedProfile As String 'A(2)
        Public PppPaySchedule As String 'A(4)
        Public PppPayrollBeg As String 'A(4)
        Public PppPayrollEnd As String 'A(4)
        Public PppRetBase As Double
        Public PppRetCodes As String 'A(2)
        Public PppDateBegin As System.DateTime
        Public PppDateEnd As System.DateTime
        Public PppContractPay As Double
        Public PppControlCtrl As Integer
        Public PppContractAdj As Double
        Public PppWorkSched As String 'A(4)
        Public PppUserField As String 'A(10)
        Public PppOvertimeRate1 As Double
        Public PppOvertimeRate2 As Double
        Public PppActive As String 'X(1)
        Public PppDisposition As String 'A(10)
        Public PppSui As String 'A(5)
        Public PppBen As String 'A(10)
        Public PppFicaGroup As String 'X(2)
        Public PppPosFlag As String 'X(1)
        Public PppOvertimeType As String 'X(1)
        Public PppPU As String 'A(4)
        Public PppSource As String 'A(4)
        Public PppCopied As String 'X(1)
        Public PppRetOverAdj As String 'X(1)
        Public PppPppcalcOverride As String 'X(1)
        Public PppMf As String 'A(1)
        Public PppStateMinSalary As Double
        Public PppFtdAccruedAmount As Double
        Public PppFtdEarnedAmount As Double

#End Region

#Region "Undocumented Internal Properites"
        ''' <summary>
        ''' These shared default instances serve only to measure layout size. Marshal.SizeOf depends
        ''' on the type, not on field contents.
        ''' </summary>
        Private Shared sHPInt As New HPStruct()
        Private Shared sQDBIInt As New QDBIStruct()

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' The name is trimmed and upper-cased first, so "qdbi" also selects the QDBI
            ' width. Any other value, including Nothing or an empty string, returns the
            ' sHPInt size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try

                    Return Marshal.SizeOf(sQDBIInt)

                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try

                    Return Marshal.SizeOf(sHPInt)

                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

#End Region

    End Structure

#End Region

#End Region

End Class
