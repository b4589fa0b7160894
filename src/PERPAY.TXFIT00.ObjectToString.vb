' Fulfils the IMasterfileRetriever string-conversion contract for TXFIT00 by forwarding each
' direction to the structure's own AsString and FromString methods.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY

#Region "Structures"
    Partial Public Structure TXFIT00
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String _
            Implements IMasterfileRetriever.ObjectToString
            ' The obj argument is not read; the text comes from this structure instance and the
            ' given format string.
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever _
            Implements IMasterfileRetriever.StringToObject
            ' Both the input text and the format string are passed unchanged to FromString.
            Return FromString(str, DataFormatString)
        End Function
    End Structure
#End Region

End Class
