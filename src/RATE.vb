' Holds one RATE record as plain public fields: four leading fields, four parallel groups of
' eleven fields told apart by the suffixes 1 to 4, and three audit fields. The structure declares
' the IMasterfileRetriever contract and keeps one shared HPStruct and one shared QDBIStruct
' instance, which all RATE values use in common. A RATE built with New and its string argument
' gets Tag and ExtraData created, while a default-initialized RATE leaves both Nothing.
Partial Public Class PERPAY
    Partial Public Structure RATE

        'MasterFileRetriever
        Implements TELTANORNetBase.IMasterfileRetriever

        'Tag, ExtraData and IsDirty
        Public Shadows Tag As Object
        Public Shadows ExtraData As Dictionary(Of String, Object)
        Public Shadows IsDirty As Boolean

        Public DiNo As String
        Public FyNo As String
        Public RecType As String
        Public SeqNo As Integer
        ''' <summary>
        ''' Name1 through Rfu1 form one group of eleven fields, and the same eleven repeat with the
        ''' suffixes 2, 3 and 4.
        ''' </summary>
        Public Name1 As String
        Public BenType1 As String
        Public PrjType1 As String
        Public BaseAmt1 As Double
        Public LimitAmt1 As Double
        Public ProjAmt1 As Double
        Public BenNo1 As Integer
        Public VdNo1 As Integer
        Public BigLimitOk1 As String
        Public LimitBig1 As Double
        Public Rfu1 As String
        Public Name2 As String
        Public BenType2 As String
        Public PrjType2 As String
        Public BaseAmt2 As Double
        Public LimitAmt2 As Double
        Public ProjAmt2 As Double
        Public BenNo2 As Integer
        Public VdNo2 As Integer
        Public BigLimitOk2 As String
        Public LimitBig2 As Double
        Public Rfu2 As String
        Public Name3 As String
        Public BenType3 As String
        Public PrjType3 As String
        Public BaseAmt3 As Double
        Public LimitAmt3 As Double
        Public ProjAmt3 As Double
        Public BenNo3 As Integer
        Public VdNo3 As Integer
        Public BigLimitOk3 As String
        Public LimitBig3 As Double
        Public Rfu3 As String
        Public Name4 As String
        Public BenType4 As String
        Public PrjType4 As String
        Public BaseAmt4 As Double
        Public LimitAmt4 As Double
        Public ProjAmt4 As Double
        Public BenNo4 As Integer
        Public VdNo4 As Integer
        Public BigLimitOk4 As String
        Public LimitBig4 As Double
        Public Rfu4 As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer

        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The dummy argument is never read; it exists only because a VB structure cannot declare a
        ''' parameterless Sub New. IsDirty stays False.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
        End Sub

    End Structure

End Class
