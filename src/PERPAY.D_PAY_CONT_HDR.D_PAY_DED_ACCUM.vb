' Defines two fixed-width character record layouts for D_PAY_CONT_HDR, one totaling 160 characters
' and one totaling 154, and converts between each layout and a string by marshaling through
' unmanaged memory. AsString copies a filled structure out as one character per byte, and
' FromString pads a string and parses it back into a new structure. D_PAY_DED_ACCUM holds typed
' field values and reports a record length for a format name through GetSize, which measures
' shared empty layout instances. Every conversion failure shows a message box before rethrowing,
' so an error blocks on a dialog until it is dismissed.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
    Partial Public Structure D_PAY_CONT_HDR
        Implements IMasterfileRetriever

		''' <summary>
		''' Sequential layout in which each Char array marshals as one ANSI byte per character, so
		''' the SizeConst values add up to 160. Field order fixes every byte offset. For example,
		''' HSsn starts at offset 3, after HDiSsn (2) and HSsn0 (1). Inserting, removing or resizing
		''' a field moves every later field and changes the record length.
		''' </summary>
		Private Structure HPStruct

			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend HDiSsn() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
			Friend HSsn0() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
			Friend HSsn() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend HDist1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
			Friend HSsn10() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
			Friend HSsn1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend HYear() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend HDist2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend HYear2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend HAuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend HAuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend HAuditTime() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend HContractType() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend HContractNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend HContractNoRev() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
			Friend HContractPay() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
			Friend HFtdPaid() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
			Friend HAdjPaid() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend HFirstUploadDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend HLastUploadDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend HLastCheckDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend HLastCheckAmount() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend HLastCheckNum() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
			Friend HStatus() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=19)> _
			Friend HMf() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
			Friend HAdjContract() As Char
			''' <summary>
			''' HRfu fills the last 44 characters and completes the 160 total. Changing its
			''' SizeConst changes Marshal.SizeOf for this layout, and with it the length AsString
			''' returns and the length FromString pads to.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=44)> _
			Friend HRfu() As Char

			''' <summary>
			''' Writes the structure into a temporary unmanaged buffer of exactly SizeOf bytes,
			''' copies those bytes into a managed array, then turns each byte into one character.
			''' The result always has the record length, 160 here.
			''' </summary>
			Friend Function AsString() As String
				Dim BuffSize As Integer
				Dim ByteArray() As Byte
				Dim tmp As IntPtr

				Try
					BuffSize = Marshal.SizeOf(Me)
					ReDim ByteArray((Marshal.SizeOf(Me) - 1))
					tmp = Marshal.AllocHGlobal(BuffSize)

					Try
						' StructureToPtr lays each Char array down as ANSI bytes at its fixed
						' offset. That makes the buffer the flat record image that Marshal.Copy
						' then reads.
						Marshal.StructureToPtr(Me, tmp, True)
						Marshal.Copy(tmp, ByteArray, 0, BuffSize)
					Finally
						' The Finally frees the unmanaged buffer even when StructureToPtr or Copy
						' throws, so a failed conversion does not leak the allocation.
						Marshal.FreeHGlobal(tmp)
					End Try

					Return (ByteArrayToString(ByteArray))
				Catch Ex As Exception
					' The rethrown ApplicationException carries only the original message and
					' stack trace as text. The original exception is not attached as
					' InnerException, so callers cannot catch it by its specific type.
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' Returns a new structure and leaves this instance unchanged. A shorter str is first
			''' padded with spaces to the record length, because PtrToStructure reads SizeOf bytes
			''' from the ANSI copy.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct
				Dim tmp As IntPtr
				Dim BuffSize As Integer

				Try
					BuffSize = Marshal.SizeOf(Me)
					' A longer string is not cut. PtrToStructure reads only the first BuffSize
					' bytes, so a 170-character string fills the fields from its first 160
					' characters and ignores the remaining 10.
					tmp = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(BuffSize)))
					' Me supplies only the type and size, so the parsed record comes back as a
					' separate value and the caller must assign it.
					Dim tmpStruct As HPStruct = CType(Marshal.PtrToStructure(tmp, Me.GetType), HPStruct)
					Marshal.FreeHGlobal(tmp)
					Return tmpStruct
				Catch Ex As Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' Maps each byte to one character with Chr, so 160 bytes give a 160-character string.
			''' For a Nothing array, it returns spaces of the same length as sHPInt's marshaled
			''' size.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					Dim StrLength As Integer
					StrLength = Marshal.SizeOf(sHPInt)

					If byteArray Is Nothing Then
						Return (New String(Space(1), StrLength))
					End If

					Dim tmpStr As String = ""

					For Each char1 As Byte In byteArray
						' Each pass builds a new string by concatenation, so the work grows with
						' the square of the record length.
						tmpStr = tmpStr & Chr(char1).ToString
					Next
					Return (tmpStr)

				Catch Ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
				End Try


			End Function
			''' <summary>
			''' UnicodeEncoding produces UTF-16, two bytes per character, so a 160-character record
			''' gives 320 bytes. This is not the byte-for-byte inverse of ByteArrayToString, which
			''' uses one byte per character.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Dim enc As System.Text.UnicodeEncoding
				Try
					enc = New System.Text.UnicodeEncoding
					Return enc.GetBytes(str)

				Catch Ex As Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
				End Try
			End Function
		End Structure

		''' <summary>
		''' Alternate layout totaling 154 characters. Compared with HPStruct, it doubles the audit
		''' and date fields from 4 to 8 and the amount fields from 6 to 12, widens HDiSsn to 3 and
		''' HYear to 4, and drops HSsn0, HDist1, HSsn10, HSsn1, HDist2, HYear2 and HRfu.
		''' </summary>
		Private Structure QDBIStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
			Friend HDiSsn() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
			Friend HSsn() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
			Friend HYear() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend HAuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend HAuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend HAuditTime() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend HContractType() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend HContractNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
			Friend HContractNoRev() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			Friend HContractPay() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			Friend HFtdPaid() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			Friend HAdjPaid() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend HFirstUploadDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend HLastUploadDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend HLastCheckDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend HLastCheckAmount() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
			Friend HLastCheckNum() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
			Friend HStatus() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=19)> _
			Friend HMf() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
			Friend HAdjContract() As Char

			''' <summary>
			''' Follows the same marshal-copy-convert steps as HPStruct.AsString, so the result is
			''' always 154 characters, one per marshaled byte.
			''' </summary>
			Friend Function AsString() As String
				Dim BuffSize As Integer
				Dim ByteArray() As Byte
				Dim tmp As IntPtr

				Try
					BuffSize = Marshal.SizeOf(Me)
					ReDim ByteArray((Marshal.SizeOf(Me) - 1))
					tmp = Marshal.AllocHGlobal(BuffSize)

					Try
						Marshal.StructureToPtr(Me, tmp, True)
						Marshal.Copy(tmp, ByteArray, 0, BuffSize)
					Finally
						Marshal.FreeHGlobal(tmp)
					End Try

					Return (ByteArrayToString(ByteArray))
				Catch Ex As Exception
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' A shorter str is first padded with spaces to the QDBI record length, because
			''' PtrToStructure reads that many bytes.
			''' </summary>
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Dim tmp As IntPtr
				Dim BuffSize As Integer

				Try
					BuffSize = Marshal.SizeOf(Me)
					tmp = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(BuffSize)))
					' As in HPStruct.FromString, a string longer than 154 characters has its extra
					' characters ignored, and the record comes back as a new value.
					Dim tmpStruct As QDBIStruct = CType(Marshal.PtrToStructure(tmp, Me.GetType), QDBIStruct)
					Marshal.FreeHGlobal(tmp)
					Return tmpStruct
				Catch Ex As Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' A Nothing array yields spaces of the same length as sQDBIInt's marshaled size.
			''' Otherwise, each byte becomes exactly one character.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					Dim StrLength As Integer
					StrLength = Marshal.SizeOf(sQDBIInt)

					If byteArray Is Nothing Then
						Return (New String(Space(1), StrLength))
					End If

					Dim tmpStr As String = ""

					For Each char1 As Byte In byteArray
						tmpStr = tmpStr & Chr(char1).ToString
					Next
					Return (tmpStr)

				Catch Ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
				End Try


			End Function
			''' <summary>
			''' Returns two UTF-16 bytes per character, so a 154-character record becomes 308 bytes
			''' rather than the marshaled size.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Dim enc As System.Text.UnicodeEncoding
				Try
					enc = New System.Text.UnicodeEncoding
					Return enc.GetBytes(str)

				Catch Ex As Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_CONT_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
				End Try
			End Function
		End Structure

	End Structure

	Partial Public Structure D_PAY_DED_ACCUM
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Only the String constructor sets Tag and ExtraData. A value created with New
        ''' D_PAY_DED_ACCUM() or as a default structure leaves both Nothing, so callers must check
        ''' for Nothing before using them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        Public PdaDiSsnVd As String
        Public PdaSsn0 As Integer
        Public PdaSsn As Integer
        Public PdaVdNo As String
        Public PdaDiSsn As String
        Public PdaSsn20 As Integer
        Public PdaSsn2 As Integer
        Public PdaDiVd As String
        Public PdaVdNo2 As String
        Public PdaDiNo As String
        Public PdaAccumAmount As Double
        Public PdaRfu As String
        Public PdaAuditId As String
        Public PdaAuditDate As Date
        Public PdaAuditTime As Integer

        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless constructor, so this one takes
        ''' an ignored argument in order to run the initialization of Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub


        ''' <summary>
        ''' These shared instances are never filled. They exist so that GetSize can pass an instance
        ''' of each layout to Marshal.SizeOf, which depends only on the type's marshaling
        ''' attributes.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' The value is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects the
        ''' 154-size layout. Any other value, including Nothing or an empty string, returns
        ''' the 160-size HP layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The comparison is exact after trimming and upper-casing, so a value such as "QDBI2"
            ' or "Q DBI" falls to the Else branch and gets the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch Ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch Ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
