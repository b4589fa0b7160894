Option Explicit On
Option Strict On
Option Infer Off

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared


Partial Public Class SYSCTL

#Region "Public Properties"
#End Region 'Public Properties

#Region "Public Structures"
    Partial Public Structure D_CTL_OPTION
        Implements IMasterfileRetriever

#Region "Public Fields"

#End Region 'Public Fields

#Region "Constructors"

        ''' <summary>
        ''' VB structures cannot declare a parameterless Sub New, so a parameter is taken and
        ''' ignored; without this call, all fields stay Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' New String(19) {} gives 20 elements, indexes 0 to 19, each Nothing.
            MiscFlags20 = New String(19) {}
        End Sub

#End Region 'Constructors

#Region "Shared"

        'An internal instance of each structure for fetching the corresponding values of .NumFields and .NumStrings
        '***This is done each time one of the GetSize functions is called.  The convention is "sInt" + the structure name
        Private Shared sHPInt As HPStruct

        Private Shared sQDBIInt As QDBIStruct

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim intReturn As Integer
            ' Only "QDBI", after trimming and upper-casing, takes this branch; any other value,
            ' including Nothing, is sized as HP.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The shared instance is never assigned, so the size comes from the structure
                    ' type's layout.
                    intReturn = Marshal.SizeOf(sQDBIInt)
                Catch er As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                    ' The message box blocks until dismissed; callers then get this exception with
                    ' the original message and stack trace as text.
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                End Try
            Else
                Try
                    intReturn = Marshal.SizeOf(sHPInt)
                Catch er As Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                End Try
            End If
            Return intReturn
        End Function

        '***End of each class's declared GetSize function
#End Region 'Shared

    End Structure
#End Region 'Public Structures

End Class
