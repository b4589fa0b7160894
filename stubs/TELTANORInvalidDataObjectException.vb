' Stand-in for the exception of the maker's base library, which can't be had: raised by
' TELTANORDataSet when a data object name does not name a record type.
Namespace LorroZo.TELTANORExceptions
    Public Class TELTANORInvalidDataObjectException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal innerException As Exception)
            MyBase.New(innerException.Message, innerException)
        End Sub
    End Class
End Namespace
