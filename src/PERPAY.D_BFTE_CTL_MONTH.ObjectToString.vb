' Lets the D_BFTE_CTL_MONTH structure satisfy IMasterfileRetriever by routing conversion to text
' and back through its own AsString and FromString members, each given the same format string.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.StringUtility
Partial Public Class PERPAY

    Partial Public Structure D_BFTE_CTL_MONTH
        Implements TELTANORNetBase.IMasterfileRetriever
#Region "IMasterfileRetriever Interface"

        ''' <summary>
        ''' Convert Object to String for File or Default (CSV) String
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The text comes from this structure's own AsString, not from the obj argument.
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' Parsing goes to FromString, and its result is returned as the interface type.
            Return FromString(str, DataFormatString)
        End Function
#End Region
    End Structure


End Class
