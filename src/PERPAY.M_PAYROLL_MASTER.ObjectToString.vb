Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.ErrorHandling
Imports System
Imports Microsoft.VisualBasic
Imports LorroZo.Databases.Generator

Partial Public Class PERPAY
    Partial Public Structure M_PAYROLL_MASTER


        ''' <summary>
        '''Converts a IMasterfile object to a String with a specified data format.
        ''' </summary>
        ''' <param name="obj">The IMasterfileObject to be converted to string.</param>
        ''' <param name="DataFormatString">String representing a group of conversion rules.</param>
        ''' <returns>The string representation of the input object.</returns>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a IMasterfileObject from a string.
        ''' </summary>
        ''' <param name="str">The string to be converted to a object.</param>
        ''' <param name="DataFormatString">String representing a group of conversion rules.</param>
        ''' <returns>The Masterfile object created from the input string.</returns>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure


End Class
