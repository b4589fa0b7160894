Imports System.IO
Imports System.Runtime.InteropServices
Imports TELTANOR.Interfaces
Imports LorroZo.TELTANORNetBase
Imports LorroZo.Security

Partial Public Class PERPAY

    Partial Public Structure RET_EDITS


        Implements IMasterfileRetriever

        Public Tag As Object '-not marshalled to file
        Public ExtraData As Dictionary(Of String, Object) '-not marshalled to file
        Public IsDirty As Boolean '-not marshalled to file

        ''' <summary>
        ''' These are shared instances, so GetSize can measure each layout without the caller
        ''' supplying one.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Structures cannot declare a parameterless Sub New, so the unused dummy parameter selects
        ''' this constructor. A structure left at its default has Tag, ExtraData and Sd set to
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' Upper bound 6 gives seven elements, indices 0 through 6.
            Sd = New String(6) {}
        End Sub

        ''' <summary>
        ''' The name is trimmed and upper-cased first, so "qdbi" also selects the QDBI layout. Any
        ''' other value, including Nothing or an empty string, returns the HP layout size.
        ''' </summary>
        Public Shared Shadows Function GetSize(ByVal DataFormatString As String) As Integer
            Dim i As Integer

            If Trim(UCase(DataFormatString)) = "QDBI" Then

                Try

                    i = Marshal.SizeOf(sQDBIInt)

                Catch ex As Exception

                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>RET_EDITS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>RET_EDITS." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            Else

                Try

                    i = Marshal.SizeOf(sHPInt)

                Catch ex As Exception

                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>RET_EDITS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>RET_EDITS." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End If

            Return i

        End Function

    End Structure

End Class
