' Gives M_RCA_GLOB_GROUP a constructor that allocates its reference members, and a shared GetSize
' that returns the marshaled byte length of one of two record layouts, chosen by a format string.
Imports LorroZo.TELTANORNetShared
Imports System.Runtime.InteropServices


Partial Public Class RETSYS

    Partial Public Structure M_RCA_GLOB_GROUP
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " Members"
        ''' <summary>
        ''' Shared default instances that GetSize passes to Marshal.SizeOf, which depends only on
        ''' their layout and not on their field values.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

#End Region

#Region " Constructors"

        ''' <summary>
        ''' dummy is never read; a structure created without this constructor leaves Tag, ExtraData
        ''' and these arrays as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim sets the upper bound, so these arrays hold 6, 10 and 10 elements, indexed 0 to
            ' 5 and 0 to 9.
            ReDim MrggStrsSubAc(5)
            ReDim MrggCommentType(9)
            ReDim MrggCommentFlag(9)
        End Sub

#End Region

#Region " Internals"

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Trimmed and upper-cased, so " qdbi " selects QDBIStruct, while Nothing, an empty
            ' string or any other text uses HPStruct.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

#End Region

    End Structure

End Class
