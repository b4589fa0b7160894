' Lets TXSIT45 act as an IMasterfileRetriever by handing the interface's string conversions to the
' structure's own AsString and FromString.
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure TXSIT45
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Formats the current instance; the obj argument does not affect the result.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' FromString's result is returned as the interface type, which boxes the structure.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure


End Class
