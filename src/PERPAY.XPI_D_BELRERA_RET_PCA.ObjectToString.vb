' Gives the XPI_D_BELRERA_RET_PCA structure the retriever interface's two text conversions by
' passing each straight to the structure's own AsString and FromString members with the same
' format string.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Public Class PERPAY

#Region "            (PART 640        ) STRUCT FOR RETRIEVER XPI_D_BELRERA_RET_PCA                      "

    Partial Public Structure XPI_D_BELRERA_RET_PCA
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' The text comes from this structure instance's AsString, so it reflects the value the
        ''' call is made on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' FromString's result is returned as the interface type.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
#End Region

End Class
