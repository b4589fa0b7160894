' Reports how many bytes either sQDBIInt or sHPInt takes when marshaled to unmanaged memory,
' choosing by a data format name. Failures are shown in a message box and then raised to the
' caller.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class SYSCTL


Partial Public Structure M_MASTERFILES
	Implements TELTANORNetBase.IMasterfileRetriever

	''' <summary>
	''' The name is trimmed and upper-cased before the check, so " qdbi " matches; any other value,
	''' including Nothing or an empty string, takes the sHPInt branch.
	''' </summary>
	Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
		'patterned after GetSize of SYSCTL.Prim_Rptg.HOME_PROGRAM
		If Trim(UCase(DataFormatString)) = "QDBI" Then
			Dim size As Integer
			Try
				size = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
			Catch ex As Exception
                ' The message box waits for the user before the ApplicationException is thrown, so
                ' callers catch that type rather than the original exception.
                MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
			Return size
		Else
			Dim size As Integer
			Try
				size = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
			Catch ex As Exception
                MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
			End Try
			Return size
		End If

	End Function

End Structure

End Class
