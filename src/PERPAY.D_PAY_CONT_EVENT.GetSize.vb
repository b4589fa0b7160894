Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    '++V6.1.13.0
    '''<Summary>
    ''' Part 169 of PERPAY partial class
    '''</Summary>
    Partial Public Structure D_PAY_CONT_EVENT
        Implements IMasterfileRetriever

#Region "Read Methods"

#Region "Generic File Layout - QDBI"

#Region "Variable length record support"

        '''<summary>
        ''' Return the size of the QDBI Structure
        ''' Used for Variable length records
        '''</summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The format is trimmed and upper-cased before comparing, so a lower-case "qdbi" also
            ' matches; any other value, including Nothing, selects the HP layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Returns the unmanaged marshalled size, which can differ from the managed
                    ' size. It throws if the structure cannot be marshalled.
                    Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    ' MsgBox blocks until dismissed, so the exception is raised only after the
                    ' user responds.
                    MsgBox("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_EVENT" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_EVENT" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_EVENT" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_EVENT" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

#End Region

#End Region

#End Region

    End Structure

End Class
