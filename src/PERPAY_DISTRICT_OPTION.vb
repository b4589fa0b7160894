#Region "Option Settings"

Option Strict On
Option Explicit On

#End Region

#Region "Imports Statements"

Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

#End Region

#Region "Namespace"

#End Region

Partial Public Class PERPAY

#Region "Classes/Structures/Enums"

	Partial Public Structure DISTRICT_OPTION
		Implements IMasterfileRetriever

#Region "DB Business Object"

#Region "Class Variables"

		''' <summary>
		''' GetSize uses these shared instances only for their marshalled width.
		''' </summary>
		Private Shared sHPInt As New HPStruct
		Private Shared sQDBIInt As New QDBIStruct

		Public Tag As Object
		Public ExtraData As Dictionary(Of String, Object)
		Public IsDirty As Boolean

#End Region

#Region "Constructors"

		''' <summary>
		''' Visual Basic structures cannot declare a parameterless Sub New, so the unused dummy
		''' argument is what lets this constructor set up Tag and ExtraData. The default New
		''' leaves both Nothing.
		''' </summary>
		Public Sub New(ByVal dummy As String)

			' Initialize the standard business properties
			Me.Tag = New Object

			' Initialize all other business variables here
			Me.ExtraData = New Dictionary(Of String, Object)

		End Sub

#End Region

#Region "Methods"

		''' <summary>
		''' Return the size in bytes of a database structure.
		''' </summary>
		''' <param name="DataFormatString">Name of structure we want size of</param>
		''' <returns>Returns the number of bytes in the selected data object.</returns>
		''' <remarks>Get the size of any of the following: "MPE" or "QDBI"
		''' If the selected is not a data object or the name is not passed in,
		''' we get the size of the HP structure (bytes) if "MPE" is selected;
		''' or the QDBI Structure if "QDBI" is selected.
		''' </remarks>
		Public Overloads Shared Function GetSize(
														ByVal DataFormatString As String
												   ) As Integer

#Region "Process"

			Dim iStructLength As Integer

			' The name is trimmed and upper-cased first, so "qdbi" also selects QDBI, while
			' "MPE", an unknown name and Nothing all return the HP size.
			Select Case Trim(UCase(DataFormatString))

				Case "QDBI"

					Try
						iStructLength = Marshal.SizeOf(sQDBIInt)
					Catch ex As Exception

						MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" _
												  &
												  ex.Message.ToString &
												  "<stacktrace>" &
												  ex.StackTrace.ToString)

						Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" _
																								   &
																								   ex.Message.ToString &
																						 "<stacktrace>" &
																														 ex.StackTrace.ToString)
					End Try

				Case Else

					Try
						iStructLength = Marshal.SizeOf(sHPInt)
					Catch ex As Exception

						MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" _
												  &
												  ex.Message.ToString &
												  "<stacktrace>" &
												  ex.StackTrace.ToString)

						Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" _
																								   &
																								   ex.Message.ToString &
																						 "<stacktrace>" &
																							ex.StackTrace.ToString)
					End Try

			End Select

			' Each branch either sets iStructLength or throws, so the unassigned zero is never
			' returned.
			Return iStructLength

#End Region

		End Function

#End Region

#End Region

	End Structure

#End Region

End Class

#Region "OnSubClassDefinitions"

#End Region

#Region "closing statements"
#End Region
