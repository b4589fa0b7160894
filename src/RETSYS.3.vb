' Holds one personnel master record: identity, name, reporting period, fixed-size retiree and flag
' arrays, audit stamps, a dirty flag and an untyped extra-data bag. Records built through the
' string constructor have their arrays and bag ready for use. GetSize reports the byte size of one
' of two shared layout structures, chosen by a format string, without reading any record.
Option Strict Off

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class RETSYS

#Region "Data Definitions"

#Region "Structure Definitions"

    'Prefix "RMP"    [imsty9.ds.sc.hrs(public)]

    Partial Public Structure D_MASTER_PERS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        ' Extra Data is attached to each record but does not get written to the database
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public RmpSsn0 As String
        Public RmpSsn As String
        Public RmpDiNo As String
        Public RmpRepYear As String
        Public RmpRepMonth As String
        Public RmpLastName As String
        Public RmpFirstName As String
        Public RmpMid As String
        <ArraySize(3)> Public RmpRetireeFlag() As String
        <ArraySize(3)> Public RmpRetireeCovCode() As String
        <ArraySize(3)> Public RmpRetireeEffRp() As String
        <ArraySize(19)> Public RmpMiscFlag() As String
        Public RmpRfu As String
        Public RmpAuditId As String
        Public RmpAuditDate As DateTime
        Public RmpAuditTime As Integer
        ''' <summary>
        ''' Shared layout instances that exist so Marshal.SizeOf can measure the HP and QDBI
        ''' layouts; their field values do not affect the size.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' A structure cannot declare a parameterless constructor, so the unused string argument is
        ''' what lets this one run. A record made by default keeps Nothing in the four arrays and in
        ''' ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim takes the upper bound, so each retiree array gets four slots (indices 0 to 3)
            ' and RmpMiscFlag gets twenty (0 to 19).
            ReDim RmpRetireeFlag(3)
            ReDim RmpRetireeCovCode(3)
            ReDim RmpRetireeEffRp(3)
            ReDim RmpMiscFlag(19)
        End Sub

        ''' <summary>
        ''' The size comes from the shared layout structures, not this record's fields. Any string
        ''' that is not "QDBI" after trimming and upper-casing (Nothing included) selects the HP
        ''' layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    Dim SMsg = "Error in GetSizeQDBI.  Class>RETSYS and structure>D_MASTER_PERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString
                    ' The message box is modal, so the exception is thrown only after the user
                    ' dismisses it.
                    Dim Usmsg = MsgBox(SMsg)
                    Throw New ApplicationException(SMsg)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    Dim SMsg = "Error in GetSizeMPE.  Class>RETSYS and structure>D_MASTER_PERS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString
                    Dim Usmsg = MsgBox(SMsg)
                    Throw New ApplicationException(SMsg)
                End Try

            End If
            Return Nothing
        End Function

    End Structure

#End Region

#End Region

End Class
