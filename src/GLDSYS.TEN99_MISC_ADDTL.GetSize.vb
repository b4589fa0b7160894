Partial Public Class GLDSYS
    Partial Structure TEN99_MISC_ADDTL
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The name is trimmed and upper-cased first: "QDBI" in any case selects the QDBI layout,
        ''' and any other string, including empty or Nothing, returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            'If you add a new DataFormat in the GetStruture, you need to add a corresponding case in the GetSize.
            'Note that this function does not support GetSize(HP...) for a flat file.  Flat files can
            'use GetLREC if the record is the same size as the sStruct size.  If this is not the case and
            'you try GetLREC it will fail, so be sure your GetSize returns a size that will work with GetLREC.
            'Typically this is used for fixed length fields, so you are unlikely to see this complexity.  
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' MsgBox blocks until the user closes it, so the exception is raised only
                    ' afterward, carrying the original message and stack trace as text.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>TEN99_MISC_ADDTL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End If

        End Function


    End Structure
End Class
