' Reports the byte size of a fixed asset record image in one of two layouts, chosen by a data
' format name. Shared, default-constructed instances of each layout structure are kept so that
' Marshal.SizeOf can measure them. Instances also carry a tag object, a dictionary of extra values
' and a dirty flag.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class FASSET
    Partial Public Structure FIXED_ASSET
        Implements IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Only the marshaled layout of these shared instances matters here, so the reported size
        ''' does not depend on any field values.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct
        ''' <summary>
        ''' The string argument is not read. The constructor only creates a new Tag object and an
        ''' empty ExtraData dictionary, which a default structure value would leave as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim retval As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects the QDBI
            ' layout. Any other value, including
            ' Nothing or an empty string, returns the MPE size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    retval = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>FIXED_ASSET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>FASSET and structure>FIXED_ASSET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else ' it's an MPE image
                Try
                    retval = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>FIXED_ASSET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>FASSET and structure>FIXED_ASSET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' "QDBI" returns the QDBI layout size, and "MPE" or any other text returns the HP
            ' layout size.
            Return retval
        End Function


    End Structure
End Class
