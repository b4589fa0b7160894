' Lets D_CALENDAR values act as IMasterfileRetriever entries by turning them to and from text.
' Each interface member passes its format string straight to the structure's own AsString or
' FromString conversion. Option Compare Binary makes any string comparison here case-sensitive.
Option Compare Binary

Option Explicit On
Option Strict On 

Imports System
Imports LorroZo.TELTANORNetBase
Imports LorroZo.Sql
Imports LorroZo.TELTANORComObjectNetWrapper
Imports LorroZo.TELTANORNetShared.SharedFunctions
Imports LorroZo.TELTANORNetShared.ActionType
Imports LorroZo.TELTANORNetShared
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports LorroZo.Databases.PERPAY
Imports LorroZo.Databases.PERPAY.D_EntityLevel
Imports LorroZo.Databases.PERPAY.D_GrievanceLevel

Partial Public Class PERPAY

    Partial Public Structure D_CALENDAR
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Result comes from this instance's AsString, with the caller's format string passed on
        ''' unchanged.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns whatever FromString builds from str and the format, typed as the interface.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
