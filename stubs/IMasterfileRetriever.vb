' Stand-in for the maker's base library, which can't be had: the record interface that the
' library's records implement, with only the members they implement.
Namespace LorroZo.TELTANORNetBase
    Public Interface IMasterfileRetriever
        Function AsString(ByVal DataFormatString As String) As String
        Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String
        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever
    End Interface
End Namespace
