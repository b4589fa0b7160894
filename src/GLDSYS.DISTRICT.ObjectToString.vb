' Makes the DISTRICT structure usable through IMasterfileRetriever by passing both
' string-conversion calls on to its own AsString and FromString methods.
Imports LorroZo.TELTANORNetBase
Partial Public Class GLDSYS

    Partial Public Structure DISTRICT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The obj argument is ignored, so the text always comes from this instance.
        ''' </summary>
        Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements IMasterfileRetriever.StringToObject

            Return FromString(str, DataFormatString)

        End Function
    End Structure

End Class
