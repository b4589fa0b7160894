Imports System.Runtime.InteropServices
Imports TELTANOR.TELTANOR
Imports LorroZo.TELTANORNetBase
Imports System.DateTime

''' <summary>
'''  System Control is the subsystem to TELTANOR in which basic information is stored about the system such as module definitions and
'''  accessor definitions, as well as numerous helper files for projects.  The System Control files are mainframe resident and indexed
'''  SPEEDW files.
''' </summary>
''' <remarks>
'''  The System Control files are mainframe resident and indexed SPEEDW files.
''' </remarks>
Partial Public Class SYSCTL

	Partial Public Structure D_MODULE
		Implements IMasterfileRetriever


#Region "Indexing and Sizing Functions"

		Public Shared Function GetSize(DataFormatString As String) As Integer
			Dim iSize As Integer
			' Any other value, including Nothing or an empty string, selects the HP layout.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					' This is the unmanaged marshaled size, which can differ from the managed
					' size.
					iSize = Marshal.SizeOf(sQDBIInt)
				Catch ex As Exception
					' The message box blocks until dismissed before the error is raised, and
					' the original exception survives only as text, not as InnerException.
					MsgBox("Error in GetSizeQDBI.  Class>" + _
					 "SYSCTL" + " and structure>" + _
					"D_MODULE" + ".  message>" + ex.Message.ToString + _
					"<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>" + _
					  "SYSCTL" + " and structure>" + _
					  "D_MODULE" + ".  message>" + ex.Message.ToString + _
					  "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			Else
				Try
					iSize = Marshal.SizeOf(sHPInt)
				Catch ex As Exception
					MsgBox("Error in GetSizeMPE.  Class>" + _
					  "SYSCTL" + " and structure>" + _
					  "D_MODULE" + ".  message>" + ex.Message.ToString + _
					  "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>" + _
					  "SYSCTL" + " and structure>" + _
					  "D_MODULE" + ".  message>" + ex.Message.ToString + _
					  "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End If

			Return iSize
		End Function

#End Region
	End Structure
End Class
