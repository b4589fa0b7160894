' Reports the unmanaged byte size of a RATE record for a given data format, using the QDBI layout
' or, for any other format, the HP layout. Failures are shown to the user in a modal message box
' and then rethrown as ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports LorroZo.QSSNETShared

Partial Public Class PERPAY

    Partial Public Structure RATE
        Implements IMasterfileRetriever

        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' Match after Trim and UCase, so "qdbi" also matches; any other value, including
            ' Nothing, uses the HP layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf measures the marshaled layout, so it follows the type's
                    ' marshaling attributes rather than its managed size.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>RATE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    ' The original exception is not attached as InnerException; only its message
                    ' and stack trace text are carried into the new one.
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>RATE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>RATE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>RATE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
