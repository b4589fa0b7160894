Option Strict Off
Imports LorroZo.TELTANORNetBase
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
#Region "PYH_D_LAB_HISTORY LAYOUT"

  Partial Public Structure PYH_D_LAB_HISTORY
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

    Public Tag As Object                ' This is a user defined property...not used by the DB classes
    Public ExtraData As Dictionary(Of String, Object)                 ' This property can be used in a 2-tier architecture to store data items in the struct for any purpose

        Public IsDirty As Boolean       ' this property can be used to track if any of the fields in the structure have been modified.  It is only set correctly using the 
                                        ' ByRef method of calling CL functions.  This is a 1 to 1 field correspondance.

        Public DlhRetAdj As Object


    ''' <summary>
    ''' Visual Basic structures cannot declare a parameterless constructor, so the ignored argument
    ''' only selects this overload. Assigning a new instance to Me first clears every field. Tag and
    ''' ExtraData are set only here, so a structure made with the plain New, or left at its default
    ''' value, has both as Nothing.
    ''' </summary>
    Public Sub New(ByVal dummy As String)
        Me.New()
        Me.Tag = New Object
        Me.ExtraData = New Dictionary(Of String, Object)
    End Sub

#Region "HP3000 and QDBI size handling: to insure proper sizing"
    
    Private Shared sHPInt As New HPStruct()                 ' a class level instance of both structures to allow the Marshal utils to determine the proper size
    Private Shared sQDBIInt As New QDBIStruct()
    ''' <summary>
    ''' Returns the fixed record length in bytes for the chosen storage format. After trimming
    ''' and upper-casing, only "QDBI" selects the QDBI layout; any other value, including
    ''' Nothing, returns the HP size.
    ''' </summary>
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
        If Trim(UCase(DataFormatString)) = "QDBI" Then           ' do this one for ToQDBI (called from QDBIDB) strings
            Try
                GetSize = Marshal.SizeOf(sQDBIInt)
            Catch ex As System.Exception
                MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        Else            ' otherwise use the MPE version
            Try
                GetSize = Marshal.SizeOf(sHPInt)
            Catch ex As System.Exception
                MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End If
    End Function

#End Region 'size handing

    End Structure
#End Region  ' PYH_D_LAB_HISTORY Layout
End Class
