' Lets TXCASTRH act as an IMasterfileRetriever by passing both interface conversions, with their
' format string, to its own AsString and FromString methods.
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure TXCASTRH
        Implements IMasterfileRetriever

        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The obj argument is never read, so the text always comes from this structure's own
            ' value.
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
End Class
