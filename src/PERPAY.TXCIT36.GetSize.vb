' Returns the unmanaged byte size of a TXCIT36 record, measuring either the QDBI layout or the
' master file (MPE) layout depending on a format string.
Partial Public Class PERPAY
	Partial Structure TXCIT36
		Implements TELTANORNetBase.IMasterfileRetriever

#Region " Shared "

		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			' Anything that is not "QDBI" once trimmed and upper-cased, including Nothing,
			' gets the master file size.
			If (Trim(UCase(DataFormatString)) = "QDBI") Then
				' Marshal.SizeOf gives the marshaled size of the sQDBIInt value, as set by its
				' structure layout attributes, rather than its managed size.
				Try
					'Size QDBI
					Return Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
				Catch ex As Exception
					' The message box blocks until dismissed, then the same text is rethrown so
					' callers still see the failure.
					MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			Else
				' Measures sHPInt the same way, with its own error label.
				Try
					'Size Master Files (MPE)
					Return Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
					Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXCIT36.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
				End Try
			End If
		End Function


#End Region

	End Structure
End Class
