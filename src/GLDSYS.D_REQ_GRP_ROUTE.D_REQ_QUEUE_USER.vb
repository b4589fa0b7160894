' Converts request records into fixed-width strings for two record layouts: a database layout
' selected by the name "QDBI" and a host layout used for any other name. For D_REQ_QUEUE_USER,
' AsString pads or blanks each public field to its width, runs it through a QSSHPNET helper into a
' shared staging structure (sQDBIInt or sHPInt), and returns that structure's own serialized
' string; GetSize reports the marshalled size of the same staging structure. D_REQ_GRP_ROUTE's
' nested QDBIStruct turns itself into a string by marshalling to unmanaged memory and back, and
' FromString reverses the trip. Because the staging structures are shared, their contents persist
' from one call to the next. Failures in the conversion and size methods are shown in a message
' box and then rethrown as ApplicationException carrying the original message and stack trace.
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

#Region "D_REQ_GRP_ROUTE"
	Partial Public Structure D_REQ_GRP_ROUTE
		Implements IMasterfileRetriever

		Partial Private Structure HPStruct

			''' <summary>
			''' UnicodeEncoding.GetBytes produces UTF-16 little-endian with two bytes per character,
			''' so "AB" yields 4 bytes. A Nothing string makes GetBytes throw, which lands in the
			''' Catch and is rethrown.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As New System.Text.UnicodeEncoding()
					Return encoding.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function


		End Structure

		''' <summary>
		''' With no StructLayout attribute, a VB structure is laid out sequentially with ANSI
		''' characters, so each Char array marshals to exactly SizeConst bytes in declaration order.
		''' The widths sum to 3+12+12+2+50+8+8+8 = 103, which is Marshal.SizeOf for this structure
		''' and the length of the string AsString returns.
		''' </summary>
		Private Structure QDBIStruct
			' Structure should match DBI struct DB-?.STR or record layout
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend RqgrDiGroup() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend RqgrGroup() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend RqgrRoute() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RqgrSeq() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend RqgrRfu() As Char
			''' <summary>
			''' The audit date, time and id are kept as plain eight-character text here; no date or
			''' number conversion happens in this structure.
			''' </summary>
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RqgrAuditDate() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RqgrAuditTime() As Char
			<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RqgrAuditId() As Char

			''' <summary>
			''' Copies the structure into a freshly allocated unmanaged block of SizeOf bytes and
			''' copies those bytes back into a managed array. Each byte then becomes one character,
			''' so the result is always as long as the marshalled structure.
			''' </summary>
			Friend Function AsString() As String
				'aka msg
				Try
					' Gets a string that serializes this structure.
					Dim i As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
					' An upper bound of SizeOf-1 gives exactly SizeOf elements, matching the i
					' bytes that Marshal.Copy writes.
					Dim stringdata(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(i)
					Try
						' StructureToPtr converts each Char field to one ANSI byte, laying the
						' fields end to end in the block.
						System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
						System.Runtime.InteropServices.Marshal.Copy(ptr, stringdata, 0, i)
					Finally
						' Freeing in Finally releases the unmanaged block even when StructureToPtr
						' or Copy throws.
						System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
					End Try
					Return ByteArrayToString(stringdata)
				Catch ex As Exception
					MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function


			''' <summary>
			''' A shorter input is first padded with spaces to the structure size in characters.
			''' PtrToStructure reads that many bytes from the ANSI copy.
			''' </summary>
			Friend Function FromString(ByVal str As String) As QDBIStruct
				' Extracts structure from string.
				Try
					' FromString returns a new structure and leaves the value it is called on
					' unchanged, so callers must use the return value.
					Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

					' Padding never truncates, so a longer input stays whole, but only the first
					' size bytes are read. For example, with a 103-byte layout the first 3
					' characters fill RqgrDiGroup and the next 12 fill RqgrGroup. A Nothing input
					' is passed straight through unpadded.
					Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
					' Me.GetType only names the target type; none of Me's field values feed the
					' result.
					Dim newStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
					' PtrToStructure has already copied the bytes into managed arrays, so the
					' returned value does not depend on the freed block.
					System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
					Return newStruct
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function


			''' <summary>
			''' Turns each byte into one character with Chr, so the string has as many characters as
			''' the array has bytes. The size of sQDBIInt matters only when the array is Nothing.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					' Converts the given array of bytes into a string [of size(QDBIStruct)].
					Dim SizeOfStruct As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
					If (byteArray Is Nothing) Then
						' Space(1) is a one-space String, converted here to its Char, so a Nothing
						' array yields a string of SizeOfStruct spaces rather than an empty one.
						Return New String(Space(1), SizeOfStruct)
					Else
						Dim MyName As New System.Text.StringBuilder
						For Each i As Byte In byteArray
							MyName.Append(Chr(i))
						Next i
						Return MyName.ToString
					End If

				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function


			''' <summary>
			''' Encodes as UTF-16 at two bytes per character, unlike the one-byte-per-character ANSI
			''' path that AsString and FromString take.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As New System.Text.UnicodeEncoding()
					Return encoding.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_GRP_ROUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

		End Structure

	End Structure

#End Region 'D_REQ_GRP_ROUTE
    Partial Public Structure D_REQ_QUEUE_USER : Implements IMasterfileRetriever
        Public Tag As Object
        ''' <summary>
        ''' Only the String constructor creates this dictionary; a value made with the default
        ''' structure initializer leaves it Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' One staging value shared by every D_REQ_QUEUE_USER. Each host-layout AsString call
        ''' overwrites it, and GetSize measures it.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' One staging value shared by every D_REQ_QUEUE_USER. Each QDBI-layout AsString call
        ''' overwrites it, and GetSize measures it for "QDBI".
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct
        Public IsDirty As Boolean
        Public RqquDiQueue As String
        Public RqquQueue As String
        Public RqquDiUser As String
        Public RqquUser As String
        Public RqquOwnerFlag As String      'y/n
        Public RqquNotifyFlag As String
        Public RqquApprovalFlag As String
        Public RqquReplaceRouteFlag As String
        Public RqquUseAppMaxFlag As String
        Public RqquFlagsRfu As String
        ''' <summary>
        ''' Both layouts pass this value to their converter with 9 and 2 as the width arguments.
        ''' </summary>
        Public RqquAppMax As Double
        Public RqquRfu As String
        Public RqquAuditDate As Date
        ''' <summary>
        ''' Held as an Integer and passed to the converters with 8 and 0 as the width arguments.
        ''' </summary>
        Public RqquAuditTime As Integer
        Public RqquAuditId As String
        ''' <summary>
        ''' The parameter is never read. Calling this constructor is what gives Tag and ExtraData
        ''' real instances; a default-initialized structure leaves both Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The name is trimmed and upper-cased first, as in AsString, so "qdbi" or " QDBI " also
        ''' selects the database layout. Any other value returns the host layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer   'returns the size of the structure as a number of bytes (for strings = # of chars in string
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' SizeOf on the shared staging instance gives its marshalled byte size,
                        ' not the length of any field value.
                        Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' A Nothing or unrecognised format name also lands here and reports the host
                ' layout size.
                Case Else
                    Try
                        Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function 'GetSize

        ''' <summary>
        ''' The format name is normalized exactly as GetSize does, so both methods agree on the
        ''' layout. Every string field is either padded to its width or replaced by that many spaces
        ''' before conversion, which keeps Nothing from reaching the helpers.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim msg As String
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' The values are written into the shared sQDBIInt, and that structure's
                        ' own AsString produces the result, so the output depends on that type's
                        ' marshalled layout.
                        With sQDBIInt
                            If RqquDiQueue IsNot Nothing Then
                                ' In this layout the queue's leading field is three wide and goes
                                ' through InflateString with "0" rather than VBStrToHPStr. For
                                ' example, "AB" is padded to "AB " before the call.
                                .RqquDiQueue = QSSHPNET.InflateString(RqquDiQueue.PadRight(3), 3, "0", False)
                            Else
                                .RqquDiQueue = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If RqquQueue IsNot Nothing Then
                                ' PadRight only lengthens, so "AP" becomes "AP" plus 10 spaces,
                                ' while a value longer than 12 reaches the helper at its full
                                ' length.
                                .RqquQueue = QSSHPNET.VBStrToHPStr(RqquQueue.PadRight(12), 12)
                            Else
                                .RqquQueue = QSSHPNET.VBStrToHPStr(Space(12), 12)
                            End If
                            If RqquUser IsNot Nothing Then
                                ' The user field is 16 wide in both layouts. This branch has no
                                ' step for RqquDiUser, so that public field does not feed the QDBI
                                ' output.
                                .RqquUser = QSSHPNET.VBStrToHPStr(RqquUser.PadRight(16), 16)
                            Else
                                .RqquUser = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            If RqquOwnerFlag IsNot Nothing Then
                                ' Each one-character flag is padded to 1, so an empty string
                                ' becomes a single space, and Nothing is replaced with one space
                                ' in the Else branch.
                                .RqquOwnerFlag = QSSHPNET.VBStrToHPStr(RqquOwnerFlag.PadRight(1), 1)
                            Else
                                .RqquOwnerFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqquNotifyFlag IsNot Nothing Then
                                .RqquNotifyFlag = QSSHPNET.VBStrToHPStr(RqquNotifyFlag.PadRight(1), 1)
                            Else
                                .RqquNotifyFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqquApprovalFlag IsNot Nothing Then
                                .RqquApprovalFlag = QSSHPNET.VBStrToHPStr(RqquApprovalFlag.PadRight(1), 1)
                            Else
                                .RqquApprovalFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqquReplaceRouteFlag IsNot Nothing Then
                                .RqquReplaceRouteFlag = QSSHPNET.VBStrToHPStr(RqquReplaceRouteFlag.PadRight(1), 1)
                            Else
                                .RqquReplaceRouteFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqquUseAppMaxFlag IsNot Nothing Then
                                .RqquUseAppMaxFlag = QSSHPNET.VBStrToHPStr(RqquUseAppMaxFlag.PadRight(1), 1)
                            Else
                                .RqquUseAppMaxFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqquFlagsRfu IsNot Nothing Then
                                .RqquFlagsRfu = QSSHPNET.VBStrToHPStr(RqquFlagsRfu.PadRight(5), 5)
                            Else
                                .RqquFlagsRfu = QSSHPNET.VBStrToHPStr(Space(5), 5)
                            End If
                            ' The QDBI layout converts the amount with VarToQDBISignedNum, whereas
                            ' the host branch uses VarToCOMP3 with the same 9 and 2.
                            .RqquAppMax = QSSHPNET.VarToQDBISignedNum(RqquAppMax, 9, 2)
                            If RqquRfu IsNot Nothing Then
                                ' The reserved block is 38 wide here and 44 in the host layout.
                                .RqquRfu = QSSHPNET.VBStrToHPStr(RqquRfu.PadRight(38), 38)
                            Else
                                .RqquRfu = QSSHPNET.VBStrToHPStr(Space(38), 38)
                            End If
                            ' The date and time use the HP unsigned-number helpers in this layout
                            ' and the COMP helpers in the host layout.
                            .RqquAuditDate = QSSHPNET.VBDateToHPUnsignedNum(RqquAuditDate)
                            .RqquAuditTime = QSSHPNET.VarToHPUnsignedNum(RqquAuditTime, 8, 0)
                            If RqquAuditId IsNot Nothing Then
                                ' The audit id is 8 wide here, but only 4 wide in the host layout.
                                .RqquAuditId = QSSHPNET.VBStrToHPStr(RqquAuditId.PadRight(8), 8)
                            Else
                                .RqquAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' Returns the shared structure's serialization, which reflects the
                            ' values just assigned above.
                            Return (sQDBIInt.AsString)
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                Case Else
                    Try
                        ' Host layout: same pattern as the QDBI branch, but the leading queue
                        ' field is 2 wide through VBStrToHPStr, and RqquDiUser is included.
                        With sHPInt
                            If RqquDiQueue IsNot Nothing Then
                                .RqquDiQueue = QSSHPNET.VBStrToHPStr(RqquDiQueue.PadRight(2), 2)
                            Else
                                .RqquDiQueue = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If RqquQueue IsNot Nothing Then
                                .RqquQueue = QSSHPNET.VBStrToHPStr(RqquQueue.PadRight(12), 12)
                            Else
                                .RqquQueue = QSSHPNET.VBStrToHPStr(Space(12), 12)
                            End If
                            If RqquDiUser IsNot Nothing Then
                                ' RqquDiUser is written only in this branch, padded to 2, or 2
                                ' spaces when Nothing.
                                .RqquDiUser = QSSHPNET.VBStrToHPStr(RqquDiUser.PadRight(2), 2)
                            Else
                                .RqquDiUser = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If RqquUser IsNot Nothing Then
                                .RqquUser = QSSHPNET.VBStrToHPStr(RqquUser.PadRight(16), 16)
                            Else
                                .RqquUser = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            If RqquOwnerFlag IsNot Nothing Then
                                .RqquOwnerFlag = QSSHPNET.VBStrToHPStr(RqquOwnerFlag.PadRight(1), 1)
                            Else
                                .RqquOwnerFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqquNotifyFlag IsNot Nothing Then
                                .RqquNotifyFlag = QSSHPNET.VBStrToHPStr(RqquNotifyFlag.PadRight(1), 1)
                            Else
                                .RqquNotifyFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqquApprovalFlag IsNot Nothing Then
                                .RqquApprovalFlag = QSSHPNET.VBStrToHPStr(RqquApprovalFlag.PadRight(1), 1)
                            Else
                                .RqquApprovalFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqquReplaceRouteFlag IsNot Nothing Then
                                .RqquReplaceRouteFlag = QSSHPNET.VBStrToHPStr(RqquReplaceRouteFlag.PadRight(1), 1)
                            Else
                                .RqquReplaceRouteFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqquUseAppMaxFlag IsNot Nothing Then
                                .RqquUseAppMaxFlag = QSSHPNET.VBStrToHPStr(RqquUseAppMaxFlag.PadRight(1), 1)
                            Else
                                .RqquUseAppMaxFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If RqquFlagsRfu IsNot Nothing Then
                                .RqquFlagsRfu = QSSHPNET.VBStrToHPStr(RqquFlagsRfu.PadRight(5), 5)
                            Else
                                .RqquFlagsRfu = QSSHPNET.VBStrToHPStr(Space(5), 5)
                            End If
                            ' VarToCOMP3 receives the same 9 and 2 as the QDBI converter, so both
                            ' layouts take the same arguments for the amount.
                            .RqquAppMax = QSSHPNET.VarToCOMP3(RqquAppMax, 9, 2)
                            If RqquRfu IsNot Nothing Then
                                ' The reserved block is 44 wide in this layout, against 38 in the
                                ' QDBI branch.
                                .RqquRfu = QSSHPNET.VBStrToHPStr(RqquRfu.PadRight(44), 44)
                            Else
                                .RqquRfu = QSSHPNET.VBStrToHPStr(Space(44), 44)
                            End If
                            .RqquAuditDate = QSSHPNET.VBDateToCOMP(RqquAuditDate)
                            ' VarToCOMP receives 8 and 0 for the time, matching the widths the
                            ' QDBI branch passes.
                            .RqquAuditTime = QSSHPNET.VarToCOMP(RqquAuditTime, 8, 0)
                            If RqquAuditId IsNot Nothing Then
                                ' Only 4 wide here, so "ABCD" fills the field exactly, while a
                                ' longer id reaches the helper untrimmed.
                                .RqquAuditId = QSSHPNET.VBStrToHPStr(RqquAuditId.PadRight(4), 4)
                            Else
                                .RqquAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Serializes the shared sHPInt, just filled above, which is also the
                            ' structure whose size GetSize reports for non-QDBI names.
                            Return (sHPInt.AsString)
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_REQ_QUEUE_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function 'AsString
    End Structure
End Class
