Partial Public Class GLDSYS
#Region " Odometer_Mileage "
#Region " Odometer_Mileage.Odometer_Mileage "
	Partial Public Structure BIG_ODOMETER : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
		''' <summary>
		''' Options to Carry an Extra Feilds in object.
		''' </summary>
		''' <remarks></remarks>
		Public Tag As Object
		''' <summary>
		''' Dictiionary list for storing extra named properties.
		''' </summary>
		''' <remarks></remarks>
		Public ExtraData As Dictionary(Of String, Object)
		''' <summary>
		''' Options to determine that the object has been modified anytime after the initial InitialOdometerLoad.
		''' </summary>
		''' <remarks></remarks>
		Public IsDirty As Boolean

		''' <summary>
		''' Shared by every BIG_ODOMETER and used here only for its marshaled size.
		''' </summary>
		Private Shared sHPInt As HPStruct = New HPStruct()
		Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()
		''' <summary>
		''' Structures cannot declare a parameterless constructor, so the argument is unused and
		''' only selects this overload. It allocates Tag and ExtraData; a default-initialized
		''' BIG_ODOMETER leaves both as Nothing.
		''' </summary>
		Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
		End Sub
		'New object required for mastefile dictionary in TELTANORDatabaseserver.
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			' The format is trimmed and upper-cased first, so "qdbi" also matches; any other value,
			' including Nothing, returns the HP size.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
				Catch Excp As Exception
					Microsoft.VisualBasic.MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
				End Try
			Else
				Try
					Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
				Catch Excp As Exception
					Microsoft.VisualBasic.MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
					Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & Excp.Message.ToString & "<stacktrace>" & Excp.StackTrace.ToString)
				End Try
			End If
		End Function
	End Structure
#End Region
#End Region
End Class
