' Converts a fixed-layout QDBI record between its marshaled byte image and a string with one
' character per byte, and defines a range-definition record with its fields and a size query.
' AsString copies the structure into unmanaged memory and turns the bytes into a string.
' FromString pads a string to the structure size, converts it to ANSI bytes and marshals them back
' into a structure. GetSize reports the marshaled size of the QDBI or HP layout, measured from
' shared instances. Each caught exception is shown in a message box and then rethrown as an
' ApplicationException whose text holds the original message and stack trace.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetBase.queriesV2
Imports System.Runtime.InteropServices

Imports System.Text

Partial Public Class PERPAY

#Region "Non-Retrieval Methods"

#Region "Data Structures"

	Partial Public Structure D_PC_POS_REQ

		' Structure used to supply a physical representation of the record for reads
		' and writes directly to data files. ie: QDBI

		Partial Private Structure QDBIStruct

			''' <summary>
			''' The buffer is sized by Marshal.SizeOf, so the string length equals the marshaled
			''' byte count: a 40-byte layout yields a 40-character string.
			''' </summary>
			Friend Function AsString() As String
				Dim ReturnVal As String
				Try
					Dim TotalBytes As Integer = Marshal.SizeOf(Me)
					Dim ReturnBytes(Marshal.SizeOf(Me) - 1) As Byte
					Dim IntPtr As IntPtr
					IntPtr = Marshal.AllocHGlobal(TotalBytes)
					' The unmanaged buffer is freed in Finally, so it is released even when the
					' copy throws.
					Try
						Marshal.StructureToPtr(Me, IntPtr, True)
						Marshal.Copy(IntPtr, ReturnBytes, 0, TotalBytes)
					Finally
						Marshal.FreeHGlobal(IntPtr)
					End Try
					ReturnVal = ByteArrayToString(ReturnBytes)

				Catch ex As System.Exception
					' The message box appears before the rethrow, so the user sees the error even
					' if a caller catches it. Only the original text travels on, not the exception
					' object itself.
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
				Return ReturnVal
			End Function

			Friend Function FromString(ByVal str As String) As QDBIStruct
				Dim oStruct As QDBIStruct
				Dim pReturnedStruct As IntPtr
				Dim ManagedStruct As Object
				Try
					Dim StructSize As Integer = Marshal.SizeOf(Me)
					' Padding with spaces to StructSize gives the ANSI buffer at least as many
					' bytes as the structure reads. For a size of 10, "ABC" becomes "ABC" followed
					' by seven spaces. Longer strings are passed whole, and Nothing is passed
					' unchanged.
					pReturnedStruct = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(StructSize)))
					ManagedStruct = Marshal.PtrToStructure(pReturnedStruct, Me.GetType)
					' When the marshaler returns Nothing, a default QDBIStruct is used instead of
					' failing the cast.
					oStruct = If(ManagedStruct Is Nothing, New QDBIStruct, CType(ManagedStruct, QDBIStruct))
					Marshal.FreeHGlobal(pReturnedStruct)
					FromString = oStruct
				Catch ex As System.Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					Dim i As Integer = Marshal.SizeOf(sQDBIInt)
					If byteArray Is Nothing Then
						' With no bytes, the result is a blank string whose length is the
						' marshaled size of sQDBIInt.
						ByteArrayToString = New String(CType(Space(1), Char), i)
						Exit Function
					End If
					Dim b As Byte
					Dim sb = New System.Text.StringBuilder
					For Each b In byteArray
						' Chr turns each byte into exactly one character, so character positions
						' line up with byte offsets in the layout.
						sb.Append(Chr(b))
					Next
					ByteArrayToString = sb.ToString()
				Catch ex As System.Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					' UnicodeEncoding produces UTF-16, two bytes per character, unlike the
					' one-byte-per-character form used by AsString and FromString.
					Return (New UnicodeEncoding).GetBytes(str)
				Catch ex As System.Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_POS_REQ.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End Function
		End Structure

	End Structure

#End Region 'Data Structures

#End Region 'Non-Retrieval Methods

#Region "Data Structures"

	Partial Public Structure D_PC_RANGE_DEF
        Implements IMasterfileRetriever	' Satisfies IMasterfileRetriever Interface   <VB.Net v10+>

        ' The following data is the Tag/ExtraData group, inserted just under the structure declaration.
        ' Code Tag/ExtraData access into evolving applicaiton using this group of data.
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        ' The following property is active and correct.  It must be set with "True" or "False" by 
        '  using applications, preferably immediately after a read or a write for data update status.
        '  It is not set "False" automatically.
        Public IsDirty As Boolean


		Public PraDiNo As String
		Public PraYrNo As String
		Public PraSsNo As String
		Public PraModelNo As String
		Public PraDiNoR As String
		Public PraYrNoR As String
		Public PraSsNoR As String
		Public PraModelNoR As String
		Public PraRange As String
		Public PraDist As String
		Public PraYear As String
		Public PraAuditDate As Date 
		Public PraAuditTime As Integer 
		Public PraAuditId As String
    	<ArraySize(3)>
		Public PraCellAuditDate() As Date
		<ArraySize(3)>
		Public PraCellAuditTime() As Integer
		<ArraySize(3)>
		Public PraCellAuditId() As String
		Public PraName As String
		Public PraAbbr As String
		Public PraRankOrder As Double 
		Public PraIncrementType As String
		Public PraDeletedFlag As String
		Public PraIncrementPercent As Double 
		Public PraRfu As String

		''' <summary>
		''' GetSize measures these shared instances, so no record instance is needed to learn a
		''' layout size.
		''' </summary>
		Private Shared sHPInt As New HPStruct
		Private Shared sQDBIInt As New QDBIStruct

		''' <summary>
		''' The String argument is ignored. A Structure can't declare a parameterless Sub New, so
		''' this overload is what creates Tag, ExtraData and the cell arrays. A structure made with
		''' New D_PC_RANGE_DEF() leaves them Nothing.
		''' </summary>
		Public Sub New(ByVal dummy As String)
			Tag = New Object
			ExtraData = New Dictionary(Of String, Object)
			' ReDim with 3 sets the upper bound, so each cell array gets four elements, indexes 0
			' through 3.
			ReDim PraCellAuditDate(3)
			ReDim PraCellAuditTime(3)
			ReDim PraCellAuditId(3)
		End Sub

		''' <summary>
		''' The value is trimmed and upper-cased first, so "qdbi" also selects the QDBI size. Any
		''' other value, including Nothing, returns the HP layout size.
		''' </summary>
		Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					GetSize = Marshal.SizeOf(sQDBIInt)
				Catch ex As System.Exception
					' The GetSizeQDBI and GetSizeMPE labels in the two messages tell which layout
					' branch failed.
					MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PC_RANGE_DEF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PC_RANGE_DEF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			Else
				Try
					GetSize = Marshal.SizeOf(sHPInt)
				Catch ex As System.Exception
					MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PC_RANGE_DEF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PC_RANGE_DEF.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				End Try
			End If
		End Function

    End Structure

#End Region 'Data Structures


End Class
