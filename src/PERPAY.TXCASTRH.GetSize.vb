' Returns the unmanaged byte size of one TXCASTRH record for a requested data format, measured
' with Marshal.SizeOf on sQDBIInt or sHPInt; if measuring fails, it shows a message box and then
' throws.
Imports TELTANOR.Processing.PInvokes
Imports System.Runtime.InteropServices
Imports TELTANOR
Imports TELTANOR.IO
Imports TELTANOR.Utility
Imports TELTANOR.Utility.Strings
Imports TELTANOR.SQLInterface
Imports TELTANOR.Processing.Strings
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


#Region " PERPAY Class "

    'Structure Declaration
    Partial Public Structure TXCASTRH
        Implements IMasterfileRetriever

#Region " HP Fields Accessors "

        ''' <summary>
        ''' A measuring failure never yields a size; it reaches the caller as an
        ''' ApplicationException.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' Only a QDBI match, after Trim and UCase, selects the QDBI layout; any other value,
            ' Nothing included, gets the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf measures the unmanaged layout of the type of sQDBIInt, not
                    ' its managed size.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' MsgBox blocks until the user dismisses it, so the throw below runs only
                    ' after that.
                    MsgBox("Error in GetSizeQDBI.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(TXCASTRH).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The original message and stack trace are carried only as text, with no inner
                    ' exception.
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(TXCASTRH).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    ' Same message-then-throw sequence as the QDBI branch, labelled GetSizeMPE.
                    MsgBox("Error in GetSizeMPE.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(TXCASTRH).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(TXCASTRH).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

#End Region

#Region " PERPAY structure fields as properties "

#End Region

    End Structure

#End Region


End Class
