Imports System.Runtime.InteropServices
Imports TELTANOR.Utilities.StringManipulator
Imports TELTANOR.Utilities
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


#Region "PHST_D_COMMENTS Structure and BlankStructure"
    Partial Public Structure PHST_D_COMMENTS
        Implements IMasterfileRetriever


        ''' <summary>
        ''' On a default instance Tag and ExtraData are Nothing. Only the String constructor creates
        ''' them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean



#Region "PHST_D_COMMENTS BlankStructure - MUST BE USED IN THE Each Class"

        ' MPE and QDBI Structures in Structures  MUST Overload the methods AsString maps to QDBI and other QSO DBI's and FromString 
        ' AsString used to convert the structure to a string that will be written to disk by TELTANOR DBI
        ' FromString used to convert a string read by TELTANOR DBI to a DBI structure
        ' =============================================================================================

        ' MPE and QDBI Structures in Structures MUST Overload the methods GetSize maps to QDBI and other QSO DBI's
        ' Blank Constructors for each sub structure must be written
        ' These Blank Constructors do nothing and are only used to create a blank structure with the arguments specified.
        ' CRITICAL! - The Blank Constructor must be called from within the Partial File of all other subs of the Structures in the Partial Classes

        'Warning !!! 
        'GetSizeMPE, GetSizeQDBI and GetSizeQDBI Structure will be used as a global variable to set the size of the structure read from Disk
        'Should never be used inside the Structure!!!
        'Only the Structures Should define the size of the structure read from disk
        '============================================================================================================


        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' These shared instances exist so GetSize can measure the marshalled layouts. SizeOf
        ''' depends only on the type, so their field values never matter.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct


        ' Blank Constructor is required by the compiler,
        Public Sub New(ByVal dummy As String)
            ' Visual Basic structures cannot declare a parameterless constructor, hence the unused
            ' dummy argument. Calling Me.New() first resets every field to its default before Tag and
            ' ExtraData are created.
            Me.New()
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)

        End Sub

        ''' <summary>
        ''' Only a name that reads "QDBI" once trimmed and upper-cased, "qdbi" included, selects
        ''' the QDBI size. Any other value, including Nothing or "", returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The result is the same on every call, so callers may cache it as the record
                    ' length read from disk.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            Else

                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PHST_D_COMMENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End If


        End Function

#End Region

    End Structure

#End Region

End Class
