' Reports how many unmanaged bytes one M_PAY_NAME record takes in a given data format by measuring
' one of two shared layout structures with Marshal.SizeOf, showing any failure to the user before
' rethrowing it.
Option Strict Off
Option Explicit On

#If TARGET_DB <> "INFORMIX" Then
Imports System.Data.SqlClient
#End If

Partial Public Class PERPAY

	Partial Public Structure M_PAY_NAME 
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Only the types of these shared values matter here: GetSize passes them to Marshal.SizeOf
        ''' and never reads their fields.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Matching ignores case and surrounding spaces, so " qdbi " picks QDBIStruct, while
            ' every other string, including an empty one, falls to HPStruct.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message box blocks until it is dismissed, so callers get the exception
                    ' only afterwards.
                    MsgBox("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "M_PAY_NAME" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "M_PAY_NAME" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "M_PAY_NAME" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "M_PAY_NAME" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure


End Class
