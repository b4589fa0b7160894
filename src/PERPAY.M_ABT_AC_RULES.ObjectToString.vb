' Lets the structure act as an IMasterfileRetriever by passing both interface string conversions
' on to its own AsString and FromString members.
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY


    Partial Public Structure M_ABT_AC_RULES
        Implements IMasterfileRetriever

        ''' <summary>
        ''' The obj argument is never read, so the text always comes from this instance.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure


End Class
