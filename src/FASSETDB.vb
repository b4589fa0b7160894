' Declares part of a fixed-layout fields record, D_FA_HISTORY, nested in FASSET, and reports its
' byte size for one of two binary formats. The public fields hold one history row, plus Tag,
' ExtraData and IsDirty for callers' own use. GetSize picks the QDBIStruct or HPStruct layout from
' a format name and returns its marshaled size, so callers can size or step through raw records.
' The String constructor is the only code here that sets Tag and ExtraData.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class FASSET
    Partial Public Structure D_FA_HISTORY
        Implements QSSNETBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData stay Nothing on an instance made with Dim or New D_FA_HISTORY(),
        ''' because a default-initialized structure runs no Sub New; only the String constructor
        ''' fills them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        Public RefDi As String
        Public IdNo As String
        Public DiNo As String
        Public CaNo As String
        Public TyNo As String
        Public Desc As String
        Public Serial As String
        Public DataTag As String
        Public SiNo As String
        Public Department As String
        Public Bldg As String
        Public Floor As String
        Public Room As String
        Public LocDescriptor As String
        Public GlFund As String
        Public GlSubfund As String
        Public GlObject As String
        Public ProjectLoc As String
        Public ProjectSta As String
        Public ProjectFed As String
        Public UnitCost As Double
        Public Quantity As Double
        Public Salvage As Double
        Public Replace As Double
        Public Market As Double
        Public Model As String
        Public Color As String
        Public License As String
        Public RegExpireDate As Date
        Public InsExpireDate As Date
        Public VehicleNo As String
        Public Manufacturer As String
        Public ManuDate As Date
        Public ManuPartNo As String
        Public InsuranceCode As String
        Public AcqReason As String
        Public DateAcq As Date
        Public VendorNo As String
        Public VendorName As String
        Public WarrantNo As String
        Public WarrantDate As Date
        Public PoNo As String
        Public InvoiceNo As String
        Public Acctclass As String
        Public WarrantyDate As Date
        Public WarrantyYears As Integer
        Public WarrantyMonths As Integer
        Public WarrantyDays As Integer
        Public Condition As String
        Public DispReason As String
        Public DispDate As Date
        Public DateChgd As Date
        Public Status As String
        Public OprId As String
        Public BcLocn As String
        Public InvDi As String
        Public InvSet As String
        ''' <summary>
        ''' Several audit points keep a Date and a separate Integer time, such as InvAddDate with
        ''' InvAddTime, so both fields must be updated together.
        ''' </summary>
        Public InvAddDate As Date
        Public InvAddTime As Integer
        Public InvAddAudit As String
        Public InvAddMode As String
        Public InvUpdDate As Date
        Public InvUpdTime As Integer
        Public InvUpdAudit As String
        Public InvUpdMode As String
        Public LastInvDi As String
        Public LastInvSet As String
        Public LastInvDate As Date
        Public LastInvTime As Integer
        Public LastInvAudit As String
        Public RollbackDate As Date
        Public RollbackTime As Integer
        Public RollbackAudit As String
        Public CreateDate As Date
        Public CreateTime As Integer
        Public CreateAudit As String
        Public ManuModel As String
        Public Rfu50 As String

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless Sub New, so the String argument
        ''' only selects this constructor; its value is never read.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' These shared instances serve only as arguments to Marshal.SizeOf, which measures the
        ''' marshaled layout of the value's type, so their field contents never change the size
        ''' returned.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" also matches; an empty string
            ' or Nothing falls through to the HP layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' Marshal.SizeOf throws when the type has no marshalable layout, which
                        ' sends control to the handler below.
                        GetSize = Marshal.SizeOf(sQDBIInt)
                    Catch ex As Exception
                        ' The error is shown in a message box and then rethrown as an
                        ' ApplicationException, so callers still get a failure; the first
                        ' exception survives only as message and stack-trace text, not as an
                        ' InnerException.
                        MsgBox("Error in GetSizeQDBI.  Class>" & "FASSET" & " and structure>D_FA_HISTORY." & "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & "FASSET" & " and structure>D_FA_HISTORY." & "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Any name other than QDBI, including an unknown one, gets the HP size without an
                ' error, so a mistyped format name quietly returns the wrong size.
                Case Else
                    Try
                        GetSize = Marshal.SizeOf(sHPInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeMPE.  Class>" & "FASSET" & " and structure>D_FA_HISTORY." & "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeMPE.  Class>" & "FASSET" & " and structure>D_FA_HISTORY." & "  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

    End Structure
End Class
