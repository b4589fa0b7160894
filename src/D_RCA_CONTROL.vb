' Holds D_RCA_CONTROL's non-record members and reports its record width. GetSize returns the
' marshalled size of the shared QDBI or HP layout instance chosen by the format name. Option
' Strict is on here, unlike in D_RCA_COMMENT.vb.
Option Strict On
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports System.IO
Imports System.Runtime.InteropServices


Partial Public Class RETSYS

    Partial Structure D_RCA_CONTROL
        Implements IMasterfileRetriever
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)    'to provide dynamic extensibility to the class.
        'this data is not written to or restored from file.
        Public IsDirty As Boolean

        ''' <summary>
        ''' One instance per layout is shared by all D_RCA_CONTROL values. Here they serve only as
        ''' the Marshal.SizeOf argument, whose result depends on the type's layout, not on field
        ''' contents.
        ''' </summary>
        Private Shared sHPInt As New HPStruct

        Private Shared sQDBIInt As New QDBIStruct

        '---------------------------------------------------------

        Public Sub New(ByVal dummy As String)

            ' Visual Basic structures cannot declare a parameterless Sub New, so this one takes a
            ' string it does not read. A default value such as New D_RCA_CONTROL() leaves Tag and
            ' ExtraData as Nothing.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)

        End Sub

        ''' <summary>
        ''' Any other name, including Nothing, returns the HP size; failures are shown and rethrown
        ''' tagged GetSizeQDBI or GetSizeMPE.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' Trimmed and upper-cased first, as in D_RCA_COMMENT.FromString, so a padded name
            ' such as "QDBI " gets the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else    'default to native hp
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        '-------------------------------------------------------

    End Structure

End Class
