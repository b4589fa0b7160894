' Adds per-instance state and a size query to the M_LEVEL_CODE record structure. The one-argument
' constructor sets up the Tag and ExtraData holders, and GetSize reports the marshaled byte length
' of the shared QDBI or HP working structure for a format name.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System.Runtime.InteropServices

Partial Public Class BENMGT
    Partial Public Structure M_LEVEL_CODE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData stay Nothing unless the one-argument constructor ran; IsDirty starts
        ''' False either way.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' The argument is never read; Visual Basic structures cannot declare a parameterless Sub
        ''' New, so a parameter is needed for a constructor that initializes the reference fields.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Shared, so a record length can be had without an instance; both branches show a message
        ''' box and rethrow on failure.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Like the conversions, this trims and upper-cases the format name before comparing,
            ' so "qdbi" or " QDBI" also selects the QDBI size. Any other name returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch Ex As System.Exception
                    MsgBox("Error in GetSizeQDBI.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch Ex As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>BENMGT and structure>M_LEVEL_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End If
        End Function ''GetSize
    End Structure
End Class
