' Holds a change-log record's caller-side state (Tag, ExtraData, IsDirty) and reports the
' marshalled record size for either the QDBI or the HP layout. The shared sHPInt and sQDBIInt
' instances serve as size probes for GetSize.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS
    ''' CHANGE LOG RECORD
    Partial Public Structure LOG_CHANGE
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' KEY SECTION.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Tag and ExtraData are created only by the string constructor. A LOG_CHANGE left at its
        ''' default value has both as Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' One shared default instance per layout is enough, because Marshal.SizeOf depends only on
        ''' the layout, not on the field values.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' dummy is never read; calling this overload is what initializes Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' calculate struct size and
        ''' return as integer. This uses
        ''' local Copy of record.
        ''' </summary>
        ''' <param name="DataFormatString">QDBI for the QDBI layout, otherwise the HP layout</param>
        ''' <remarks></remarks>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim tRet As Integer
            ' Trimming and upper-casing make the choice ignore case and spaces: " qdbi " selects
            ' the QDBI size, while any other value, such as "MPE", falls through to the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    tRet = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    tRet = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>LOG_CHANGE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' Each branch has either set tRet from a marshalled size or thrown, so only a layout
            ' size is returned.
            GetSize = tRet
        End Function

    End Structure
End Class
