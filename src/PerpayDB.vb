Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNoSQLDatabase
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY

#Region "Structures"

#Region "D_PAY_DED_EFT.MPE & DBI"

    Partial Public Structure D_PAY_DED_EFT_T
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct

            Friend Function AsString() As String
                Try
                    Dim length As Integer = Marshal.SizeOf(Me)
                    Dim byteArray As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(length)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, length)
                        ' The bytes are copied out before FreeHGlobal, so the returned string never
                        ' refers to unmanaged memory.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' This shows a blocking message box and then still throws. The original
                    ' exception survives only as text in the new message, not as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim length As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character plus a trailing zero.
                    ' PtrToStructure then reads SizeOf(Me) bytes from that buffer, so a
                    ' shorter str is first padded with spaces to one full record's length.
                    Dim src As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(length)))
                    Dim obj = Marshal.PtrToStructure(src, Me.GetType)
                    ' If PtrToStructure returns Nothing, a default QDBIStruct is returned instead.
                    Dim data = If(obj Is Nothing, New QDBIStruct(), DirectCast(obj, QDBIStruct))
                    ' The buffer is freed only after PtrToStructure has copied it into a managed
                    ' value.
                    Marshal.FreeHGlobal(src)
                    Return data
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim length As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A missing array yields a blank record: as many spaces as the QDBI record
                    ' size.
                    If byteArray Is Nothing Then Return New String(Space(1), length)

                    Dim assigned As String = ""
                    For Each b As Byte In byteArray
                        ' One character per byte, so the string length equals the record size. Chr
                        ' maps bytes above 127 through the current ANSI code page.
                        assigned &= Chr(b).ToString
                    Next

                    Return assigned
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character, so "ABC" gives 6 bytes. This
                    ' is not the one-byte-per-character form that ByteArrayToString builds.
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_DED_EFT_T.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

#End Region

#Region "D_PAY_HISTORY.MPE && DBI"

    Partial Public Structure D_PAY_HISTORY
        Implements IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public PphDiSsn As String                    ' SSN
        Public PphSsn0 As Integer                    ' BASIC SSN (FROM MERGE)
        Public PphSsn As Integer                     ' PETITIONED SSN
        Public PphDiNo As String                     ' PAYROLL DISBURSING AGENCY NUMBER
        Public PphYrNo As String                     ' YEAR NUMBER
        Public PphDiNo2 As String                    ' PAYROLL DISBURSING AGENCY NUMBER (CHECK AGENCY)
        Public PphYrNo2 As String                    ' YEAR NUMBER (CHECK YEAR)
        Public PphQtNo As String                     ' QUARTER NUMBER
        Public PphWrNo As Integer                    ' PAYCHECK NUMBER (LAST 3 DIGITS OF PAYROLL SERIAL NUMBER)
        Public PphDatePaid As Date                   ' PAY DATE
        Public PphDatePerStart As Date               ' PAY PERIOD STARTING DATE
        Public PphDatePerEnd As Date                 ' PAY PERIOD ENDING DATE
        Public PphPcNo As String                     ' PAYROLL CATEGORY NUMBER
        Public PphRsNo As String                     ' REASON NUMBER FOR MANUAL CHECK
        Public PphBankTrType As String               ' BANK TRANSFER TYPE (A,V,O)
        <ArraySize(4)> Public PphTaiTaxCc() As String    ' TAX CODE (CITY,COUNTY)
        Public PphWrType As String                   ' PAYCHECK TYPE
        Public PphWrFlag As String                   ' PAYCHECK STATUS (CHECK, CASH, ...)
        Public PphAuditDate As Date                  ' DATE OF ENTRY
        ''' <summary>
        ''' Stored as a plain integer, so 14:30:05 is 143005. Times before 10:00 lose the leading
        ''' zero: 09:05:00 is 90500.
        ''' </summary>
        Public PphAuditTime As Integer               ' TIME OF ENTRY HHMMSS
        Public PphAuditId As String                  ' ID OF ENTRY
        Public PphAuditSource As String              ' SOURCE OF ENTRY
        Public PphAuditDateChg As Date               ' DATE OF LAST CHANGE
        Public PphAuditTimeChg As Integer            ' TIME OF LAST CHANGE HHMMSS
        Public PphAuditIdChg As String               ' ID OF LAST CHANGE
        Public PphAuditSourceChg As String           ' SOURCE OF LAST CHANGE
        Public PphPayLoc As String                   ' PAYROLL LOCATION
        Public PphTaxCalcType As String              ' TAX CALCULATION TYPE, QUOTA (Q) OR
        ''' <summary>
        ''' The comment on this line continues the PphTaxCalcType description from the line above.
        ''' </summary>
        Public PphAnnTaxFactor As String             ' ANNUALIZED (A) CITY/COUNTY TAX
        Public PphFiller As String
        Public PphRegGross As Double                 ' PAY - REGULAR GROSS
        Public PphFedGross As Double                 ' PAY - FEDERAL TOTAL GROSS
        Public PphCetaGross As Double                ' PAY - CETA GROSS AMOUNT
        Public PphExemGross As Double                ' PAY - EXEMPTION GROSS AMOUNT
        Public PphCarGross As Double                 ' PAY - CAR ALLOWANCE GROSS AMOUNT
        <ArraySize(4)> Public PphImputedGross() As Double  ' PAY - IMPUTED GROSS AMOUNT
        <ArraySize(4)> Public PphTaiGross() As Double      ' PAY - TAX CODE TOTAL GROSS
        <ArraySize(4)> Public PphTsa() As Double           ' PAY - TDA/TSA AMOUNT
        Public PphDefComp As Double                  ' PAY - DEFERRED COMPENSATION GROSS
        <ArraySize(4)> Public PphNtxGross() As Double      ' PAY - NTX GROSS AMOUNT
        <ArraySize(4)> Public PphTaiTax() As Double        ' TOTAL TAX FOR CITY OR COUNTY TAX CODES
        Public PphFicaGross As Double                ' TOTAL FICA GROSS TAXABLE AMOUNT
        Public PphFica As Double                     ' TOTAL FICA WITHHELD AMOUNT
        Public PphMedicareGross As Double            ' TOAL MEDICARE GROSS TAXABLE AMOUNT
        Public PphMedicare As Double                 ' TOTAL MEDICARE WITHHELD AMOUNT
        Public PphSurvBen As Double                  ' TOTAL SURVIVOR BENEFIT AMOUNT
        Public PphSdiGross As Double                 ' TOTAL SDI GROSS TAXABLE AMOUNT
        Public PphSdi As Double                      ' TOTAL SDI WITHHELD AMOUNT
        Public PphSuiGross As Double                 ' TOTAL SUI GROSS TAXABLE AMOUNT
        Public PphSui As Double                      ' TOTAL SUI WITHHELD AMOUNT
        <ArraySize(2)> Public PphRetSPaid() As Double      ' TOTAL AMOUNT FOR RETIREMENT SVCS INDICATORS
        Public PphDed As Double                      ' TOTAL DEDUCTIONS WITHHELD AMOUNT
        Public PphEic As Double                      ' TOTAL EARNED INCOME CREDIT AMOUNT
        Public PphNetPay As Double                   ' TOTAL NET PAY
        <ArraySize(2)> Public PphRetSTs() As Double        ' TOTAL AMOUNT FOR RETIREMENT SVCS INDICATORS
        <ArraySize(2)> Public PphRetSEmpr() As Double      ' Total amount for State employer's contribution
        Public PphFicaEmpr As Double
        Public PphMediEmpr As Double
        <ArraySize(2)> Public PphRfu() As Double
        <ArraySize(4)> Public PphCatAmt() As Double
        <ArraySize(1)> Public PphMiscRfu() As Double
        <ArraySize(1)> Public PphRfu2() As Double

        ''' <summary>
        ''' These shared default instances give Marshal.SizeOf a value to measure; they carry no
        ''' record data.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

    ''' <summary>
    ''' A structure cannot declare a parameterless constructor, so dummy exists only to allow one. A
    ''' value made with New D_PAY_HISTORY() has every array, Tag and ExtraData set to Nothing.
    ''' </summary>
    Public Sub New(ByVal dummy As String)
        Tag = New Object
        ExtraData = New Dictionary(Of String, Object)
        ' ReDim takes the upper bound, so ReDim x(4) gives indices 0 to 4: five elements, one more
        ' than the ArraySize value. New String elements start as Nothing.
        ReDim PphTaiTaxCc(4)
        ReDim PphImputedGross(4)
        ReDim PphTaiGross(4)
        ReDim PphTsa(4)
        ReDim PphNtxGross(4)
        ReDim PphTaiTax(4)
        ReDim PphRetSPaid(2)
        ReDim PphRetSTs(2)
        ReDim PphRetSEmpr(2)
        ReDim PphRfu(2)
        ReDim PphCatAmt(4)
        ReDim PphMiscRfu(1)
        ReDim PphRfu2(1)
    End Sub

        Shared Function GetSize(DataFormatString As String) As Integer
            ' Any value other than "QDBI", including Nothing, falls through to the HPStruct size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf throws if the layout cannot be marshaled. That error is shown in a
                    ' message box and then rethrown as an ApplicationException.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure

#End Region

#End Region

End Class
