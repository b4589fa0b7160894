Imports TELTANOR.Data.MPEData
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

  'Define D_EMP_CRED table
  Partial Public Structure D_EMP_CRED
    Implements IMasterfileRetriever
    Public Tag As Object
    Public ExtraData As Dictionary(Of String, Object)

    Public IsDirty As Boolean

    ''' <summary>
    ''' Structures cannot declare a parameterless Sub New, so the unused argument is what lets this
    ''' initializer run; a default instance leaves both arrays Nothing.
    ''' </summary>
    Public Sub New(dummy As String)
      Tag = New Object
      ExtraData = New Dictionary(Of String, Object)
      ' A ReDim bound of 11 gives indices 0 through 11, twelve elements.
      ReDim EcrdAuthCode(11)
      ReDim EcrdRenewCode(11)
    End Sub

    ''' <summary>
    ''' Only "QDBI", trimmed and upper-cased first, selects the QDBI layout; any other value,
    ''' including Nothing, gets the HP size. The size comes from the shared layout struct, not
    ''' from this record's fields.
    ''' </summary>
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
      If Trim(UCase(DataFormatString)) = "QDBI" Then
        Try
          Return Marshal.SizeOf(sQDBIInt)
        Catch ex As Exception
          ' The message box blocks until dismissed; the error is still thrown to the caller.
          MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_CRED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_CRED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
      Else
        Try
          Return Marshal.SizeOf(sHPInt)
        Catch ex As Exception
          MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_CRED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_CRED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
      End If
    End Function

  End Structure  'D_EMP_CRED

End Class
