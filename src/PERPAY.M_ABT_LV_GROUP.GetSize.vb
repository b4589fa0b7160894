Imports System.Runtime.InteropServices

Partial Public Class PERPAY

#Region "Private types"

#Region "Payroll Master File"

#Region "M_ABT_LV_GROUP"
    Partial Public Structure M_ABT_LV_GROUP
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Class variable"

#End Region

#Region "Size"

        ''' <summary>
        ''' Returns the byte width of one record for the chosen layout. Callers that slice
        ''' fixed-width data need the same DataFormatString here as when they convert the record.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim size As Integer
            ' Any value other than "QDBI" after trimming and upper-casing, including Nothing or
            ' an empty string, measures the raw file layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf gives the unmanaged size that StructureToPtr and
                    ' PtrToStructure work with, not the managed size of the value.
                    size = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message box must be dismissed before the exception reaches the caller.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    ' The original exception is not attached as InnerException, so callers get
                    ' ApplicationException with only its message and stack trace as text.
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' Every format string other than QDBI is measured from sHPInt.
                    size = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
            ' size is always assigned when this line runs, because both failure paths throw.
            Return size
        End Function

#End Region

    End Structure
#End Region

#End Region

#End Region

End Class
