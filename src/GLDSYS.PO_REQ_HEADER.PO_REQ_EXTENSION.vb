' Extends the partial GLDSYS class with a PO_REQ_HEADER record and a helper inside
' PO_REQ_EXTENSION. PO_REQ_HEADER keeps its record values in public fields. Its string constructor
' prepares the Tag and ExtraData members. Shared GetSize reports the unmanaged byte size of one of
' two nested layouts, picked by a format name. Inside PO_REQ_EXTENSION, a nested helper turns text
' into UTF-16 bytes.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
    Partial Public Structure PO_REQ_HEADER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        ''' <summary>
        ''' Only the string constructor creates this dictionary. A structure built with the default
        ''' New leaves it Nothing, so adding entries would fail.
        ''' </summary>
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean

        Public RefDist As String
        Public PrRefYear As String
        Public PrNo As String
        Public Zero As String
        Public PoRefDist As String
        Public PoRefYear As String
        Public PoNo As String
        Public DiNo As String
        Public YrNo As String
        Public ConfMsg As String
        Public BoardDesc As String
        Public ShipAddress As Integer
        Public DatePrinted As DateTime
        Public DateAdded As DateTime
        Public DateChged As DateTime
        Public Site As Integer
        Public SoNo As String
        Public Status As String
        Public RemoteReqStatus As String
        Public Requestor As String
        Public FinApprovedFlag As String
        Public HoldBudFlag As String
        Public HoldBoardFlag As String
        Public ReleasedFlag As String
        Public RequiredDeliveryDate As DateTime
        Public BuyerCode As String
        Public RemoteAdminAppFlag As String
        Public Filler As String
        Public RemoteVeNo As String
        Public RemoteDate As DateTime
        Public TaxPct As Double
        Public Kind As String
        Public SignedOffToPurch As String
        Public WarehouseNo As String
        Public CreatedFromReqNo As String
        Public RemoteVeAddrNo As String
        Public PoType As String
        Public PrintCount As String
        Public OrigPrintDate As DateTime
        Public CommodityCode As String
        Public CoNo As String
        Public VeCoNo As String
        Public Rfu3 As String
        Public AuditId As String
        Public AuditTime As Integer
        Public DiscountPct As Double
        Public ControlNo As String
        Public Queue As String

        ''' <summary>
        ''' These shared instances exist only as arguments to Marshal.SizeOf. The size comes from
        ''' the type's layout, so their field values never matter.
        ''' </summary>
        Private Shared sHPInt As PO_REQ_HEADER.HPStruct
        Private Shared sQDBIInt As PO_REQ_HEADER.QDBIStruct

        ''' <summary>
        ''' The dummy argument is never read. It is there because a Visual Basic structure cannot
        ''' declare its own parameterless constructor.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
        End Sub


        ''' <summary>
        ''' The name is trimmed and upper-cased before comparing, so " qdbi " still selects the QDBI
        ''' layout. Any other value, including an empty string, falls through to the HP layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim TempSize As Integer
            'Used if a dataset format is passed in
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    TempSize = Marshal.SizeOf(Of PO_REQ_HEADER.QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    ' A failure shows a message box first and then throws an ApplicationException
                    ' carrying the original message and stack trace. The caller therefore still
                    ' receives an exception after the dialog closes.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                'If not a dataset then assume hostport format
                Try
                    TempSize = Marshal.SizeOf(Of PO_REQ_HEADER.HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            Return TempSize

        End Function


    End Structure


#Region "Inner Structures"
#Region "Structures for Working with MPE via PREsPI"
#Region "Data Format 'QDBI'"
    Partial Public Structure PO_REQ_EXTENSION

        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Private Partial Structure QDBIStruct
            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian with two bytes per character and no
            ''' byte-order mark, so "AB" becomes 4 bytes. A Nothing argument makes GetBytes throw,
            ''' which is reported and rethrown as an ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
#End Region
#End Region
#End Region

    End Class
