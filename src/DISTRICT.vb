' Holds one record as string, integer and date fields inside the GLDSYS partial class, plus a Tag
' object, an ExtraData dictionary and an IsDirty flag. The members shown carry data only, and the
' structure is declared as implementing IMasterfileRetriever.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Partial Public Class GLDSYS

    Partial Public Structure DISTRICT
        Implements IMasterfileRetriever
        Public Tag As Object
        ''' <summary>
        ''' Declared without New, so it is Nothing in a default DISTRICT until a dictionary is
        ''' assigned.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean
        ''' <summary>
        ''' Dim fields in a Structure are Public, so these can be reached just like the fields
        ''' marked Public above.
        ''' </summary>
        Dim No As String
        Dim YrNo As String
        Dim Name As String
        Dim Status1 As String
        Dim Status2 As String
        Dim Status3 As String
        Dim CollapseLevel As String
        Dim NoCollapseOption As String
        Dim GlDiNo As String
        Dim ActbalFlag As String
        Dim OveridePwd As String
        ''' <summary>
        ''' Declared without bounds, so the array starts as Nothing. ArraySize(15) records 15 as
        ''' metadata and allocates nothing, and the same holds for every ArraySize array below.
        ''' </summary>
        <ArraySize(15)> _
        Dim MappingBeg() As String
        <ArraySize(15)> _
        Dim MappingLen() As String
        Dim AcctTitle As String
        Dim AcctPreset As String
        Dim AcctPresetReq As String
        Dim FundLoc As Integer
        Dim SubfundLoc As Integer
        Dim Resource As Integer
        Dim ProjectYear As Integer
        Dim Program As Integer
        Dim Subprogram As Integer
        Dim Function1 As Integer
        Dim ObjectLoc As Integer
        Dim SubobjectLoc As Integer
        Dim School As Integer
        Dim LocalLoc As Integer
        Dim UserLoc As Integer
        Dim FyNo As Integer
        Dim AcctclassLen As Integer
        Dim PseudocodeLen As Integer
        Dim AcNoFields As Integer
        <ArraySize(15)> _
        Dim AcFieldId() As String
        <ArraySize(15)> _
        Dim AcFieldDelim() As String
        <ArraySize(15)> _
        Dim AcFieldLink() As Integer
        <ArraySize(15)> _
        Dim AcFieldSig() As String
        <ArraySize(15)> _
        Dim AcFieldType() As String
        <ArraySize(15)> _
        Dim AcCountyControl() As String
        <ArraySize(15)> _
        Dim AcFyControl() As String
        <ArraySize(15)> _
        Dim AcFieldStart() As Integer
        <ArraySize(15)> _
        Dim AcFieldLen() As Integer
        <ArraySize(15)> _
        Dim AcFieldBalsheet() As String
        Dim AuditDate As Date
        Dim AuditTime As Integer
        Dim AuditId As String
    End Structure
End Class
