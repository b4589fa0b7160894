' Reports the unmanaged byte size of the D_BFTE_CTL_MONTH record, choosing the QDBI or HP layout
' from a data format string. The size comes from Marshal.SizeOf on sQDBIInt or sHPInt, and any
' failure is shown in a message box and then rethrown as an ApplicationException.
Imports System
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY

#Region "Constructors and destructors"
#End Region

#Region "IMasterfileRetriever Implementation"
#End Region

#Region "non-override methods"
#End Region

#Region "Methods for Services"
#End Region

#Region "Codeblock A"
    Partial Public Structure D_BFTE_CTL_MONTH
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Methods"
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim iSize As Integer

            ' Only a value equal to "QDBI" once trimmed and upper-cased selects the QDBI layout;
            ' any other value, including an empty or Nothing string, measures the HP layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf gives the size the instance occupies once marshaled to
                    ' unmanaged memory, not its managed size.
                    iSize = System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch e As System.Exception
                    ' MsgBox is modal, so the exception below is raised only after the user
                    ' dismisses the box.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & e.Message().ToString() & "<stacktrace>" & e.StackTrace().ToString())
                    ' Only the original message and stack trace text are carried forward, because
                    ' the caught exception is not attached as the inner exception.
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & e.Message().ToString() & "<stacktrace>" & e.StackTrace().ToString())
                End Try
            Else
                Try
                    iSize = System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch e As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & e.Message().ToString() & "<stacktrace>" & e.StackTrace().ToString())
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & e.Message().ToString() & "<stacktrace>" & e.StackTrace().ToString())
                End Try
            End If

            ' This line is reached only after a successful SizeOf call, because both catch blocks
            ' rethrow.
            Return iSize
        End Function
#End Region

    End Structure
#End Region

End Class
