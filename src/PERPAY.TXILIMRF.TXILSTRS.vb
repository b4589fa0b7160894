' Converts payroll-style fixed-width text records to and from marshaled structures, for two record
' layouts. Each layout is a sequence of fixed-length ANSI char arrays, 210 characters for HPStruct
' and 311 for QDBIStruct. AsString marshals a structure into unmanaged memory and maps each byte
' to a character. FromString does the reverse: it marshals a padded string into unmanaged ANSI
' memory and reads a new structure back from it. Every helper shows failures in a message box and
' then rethrows them as ApplicationException. TXILSTRS carries a tag, an extra-data dictionary, a
' dirty flag and shared default instances of both layouts.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Xml.Serialization
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY

	Partial Public Structure TXILIMRF
		Implements IMasterfileRetriever
		''' <summary>
		''' Char arrays marshal as one byte each here, so SizeOf is the sum of the SizeConst values,
		''' 210. Field order fixes each column's offset in the text record. Changing a SizeConst or
		''' reordering fields shifts every later column and breaks existing records.
		''' </summary>
		<StructLayout(LayoutKind.Sequential)>
		Private Structure HPStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEffDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfAuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfAuditId() As Char
			''' <summary>
			''' Occupies offsets 12 to 41, after the three 4-character fields.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxilimrfComment() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEeRate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEeDeduct() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEeMin() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEeMinFactor() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfSurvBenRate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfErRate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxilimrfComment02() As Char
			''' <summary>
			''' The six PayCode columns start at offset 96, after Comment02 ends at 95.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxilimrfPayCode_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxilimrfPayCode_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxilimrfPayCode_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxilimrfPayCode_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxilimrfPayCode_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxilimrfPayCode_6() As Char
			''' <summary>
			''' The six one-character Ts columns occupy offsets 108 to 113.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxilimrfTs_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxilimrfTs_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxilimrfTs_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxilimrfTs_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxilimrfTs_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxilimrfTs_6() As Char
			''' <summary>
			''' The repeated groups follow at fixed 24-character strides: EmpeRate_1 at 114,
			''' EmpeFactor_1 at 138, EmprRate_1 at 162 and EmprFactor_1 at 186, ending at 210.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmpeRate_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmpeRate_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmpeRate_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmpeRate_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmpeRate_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmpeRate_6() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmpeFactor_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmpeFactor_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmpeFactor_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmpeFactor_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmpeFactor_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmpeFactor_6() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmprRate_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmprRate_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmprRate_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmprRate_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmprRate_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmprRate_6() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmprFactor_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmprFactor_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmprFactor_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmprFactor_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmprFactor_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxilimrfEmprFactor_6() As Char
			''' <summary>
			''' Returns one character per marshaled byte, so the result is always SizeOf(Me)
			''' characters long, 210 for this layout.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim myBuffer As Integer = SizeOf(Me)
					Dim myBytes(SizeOf(Me) - 1) As Byte
					Dim myIntPtr As IntPtr = AllocHGlobal(myBuffer)
					Try
						' Writes each char array into the buffer as ANSI bytes at its column
						' offset. Copy then brings the whole record into the managed byte array.
						StructureToPtr(Me, myIntPtr, True)
						Copy(myIntPtr, myBytes, 0, myBuffer)
					Finally
						' Freeing in Finally releases the unmanaged buffer even when marshaling or
						' copying throws.
						FreeHGlobal(myIntPtr)
					End Try
					' The conversion runs only after the buffer is freed, because it works on the
					' managed copy.
					Return ByteArrayToString(myBytes)
				Catch ex As Exception
					' The user sees the text before the rethrow. The original exception is not
					' attached as InnerException, so only its message and stack trace text
					' survive.
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function
			''' <summary>
			''' Returns a new structure and leaves Me unchanged; Me supplies only the size and the
			''' type.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					Dim mySize As Integer = SizeOf(Me)
					' The string is converted with the system ANSI code page into a
					' null-terminated unmanaged copy. A shorter str is first padded with spaces to
					' SizeOf(Me) characters, here 210, because PtrToStructure reads a full record
					' from that buffer.
					Dim myIntPtr As IntPtr = StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mySize)))
					' Only SizeOf(Me) bytes are read. Characters past 210 and the terminating null
					' are ignored, so "ABC" yields TxilimrfEffDate "ABC " and spaces in every
					' later column.
					Dim myOBJ As Object = PtrToStructure(myIntPtr, Me.GetType)
					' A Nothing result, as can happen for a Nothing str, becomes a default
					' structure whose arrays are Nothing.
					Dim myInt As HPStruct = If(myOBJ Is Nothing, Nothing, CType(myOBJ, HPStruct))
					FreeHGlobal(myIntPtr)
					Return myInt
				Catch ex As Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Maps each byte to a character with Chr. Bytes 0 to 127 give the same ASCII
			''' character, and higher values depend on the current code page.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				Try
					' SizeOf a default instance gives the blank-record length without setting any
					' field.
					Dim mySize As Integer = SizeOf(sHPInt)
					If byteArray Is Nothing Then
						' For a Nothing array, returns a blank record of 210 spaces rather than an
						' empty string.
						Return New String(Space(1), mySize)
					End If
					Dim sb As New System.Text.StringBuilder
					For Each by In byteArray
						sb.Append(Chr(by))
					Next
					Return sb.ToString
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Produces UTF-16 little-endian output, two bytes per character. "AB" becomes four
			''' bytes, so it is not the inverse of ByteArrayToString, which uses one byte per
			''' character.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As New System.Text.UnicodeEncoding
					Return encoding.GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function


		End Structure
		''' <summary>
		''' Has no explicit StructLayout, but Visual Basic structures default to sequential layout,
		''' so the same column rules apply. The widths differ: dates and factors are 8 characters,
		''' rates 6 and EeMin 7, totalling 311.
		''' </summary>
		Private Structure QDBIStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxilimrfEffDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxilimrfAuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxilimrfAuditId() As Char
			''' <summary>
			''' Occupies offsets 24 to 53, after the three 8-character fields.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxilimrfComment() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxilimrfEeRate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxilimrfEeDeduct() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend TxilimrfEeMin() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxilimrfEeMinFactor() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxilimrfSurvBenRate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxilimrfErRate() As Char
			''' <summary>
			''' Occupies offsets 95 to 124, so the PayCode columns begin at 125.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxilimrfComment02() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxilimrfPayCode_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxilimrfPayCode_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxilimrfPayCode_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxilimrfPayCode_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxilimrfPayCode_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxilimrfPayCode_6() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxilimrfTs_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxilimrfTs_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxilimrfTs_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxilimrfTs_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxilimrfTs_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxilimrfTs_6() As Char
			''' <summary>
			''' The groups start at EmpeRate_1 143, EmpeFactor_1 179, EmprRate_1 215 and
			''' EmprFactor_1 263, ending at 311.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxilimrfEmpeRate_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxilimrfEmpeRate_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxilimrfEmpeRate_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxilimrfEmpeRate_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxilimrfEmpeRate_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxilimrfEmpeRate_6() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxilimrfEmpeFactor_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxilimrfEmpeFactor_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxilimrfEmpeFactor_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxilimrfEmpeFactor_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxilimrfEmpeFactor_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxilimrfEmpeFactor_6() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxilimrfEmprRate_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxilimrfEmprRate_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxilimrfEmprRate_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxilimrfEmprRate_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxilimrfEmprRate_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxilimrfEmprRate_6() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxilimrfEmprFactor_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxilimrfEmprFactor_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxilimrfEmprFactor_3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxilimrfEmprFactor_4() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxilimrfEmprFactor_5() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxilimrfEmprFactor_6() As Char
            ''' <summary>
            ''' Works like the HPStruct version but yields 311 characters, one per marshaled byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim myBuffer As Integer = SizeOf(Me)
                    Dim myBytes(SizeOf(Me) - 1) As Byte
                    Dim myIntPtr As IntPtr = AllocHGlobal(myBuffer)
                    Try
                        ' Each char array becomes ANSI bytes at its column offset before being
                        ' copied out.
                        StructureToPtr(Me, myIntPtr, True)
                        Copy(myIntPtr, myBytes, 0, myBuffer)
                    Finally
                        ' Freeing in Finally keeps the buffer from leaking when marshaling fails.
                        FreeHGlobal(myIntPtr)
                    End Try
                    Return ByteArrayToString(myBytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds a fresh QDBIStruct from the first 311 converted bytes; Me only provides the
            ''' size and the type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim mySize As Integer = SizeOf(Me)
                    ' A shorter str is first padded with spaces to 311 characters for this layout,
                    ' so PtrToStructure never reads beyond the converted buffer.
                    Dim myIntPtr As IntPtr = StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mySize)))
                    ' Characters beyond the record length and the appended null are never read.
                    Dim myOBJ As Object = PtrToStructure(myIntPtr, Me.GetType)
                    ' A Nothing result maps to a default QDBIStruct with Nothing arrays.
                    Dim myInt As QDBIStruct = If(myOBJ Is Nothing, Nothing, CType(myOBJ, QDBIStruct))
                    FreeHGlobal(myIntPtr)
                    Return myInt
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses the same byte-to-character mapping as the HPStruct version, so round trips
            ''' through FromString depend on the ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim mySize As Integer = SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array gives 311 spaces, a blank record of this layout.
                        Return New String(Space(1), mySize)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    For Each by In byteArray
                        sb.Append(Chr(by))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns two bytes per character in UTF-16 little-endian, so a 311-character record
            ''' would give 622 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


        End Structure

    End Structure

    Partial Public Structure TXILSTRS
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Set to a new Object only by the String constructor; otherwise it stays Nothing.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Stays Nothing in a default TXILSTRS, so adding entries requires the String constructor
        ''' first.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Default instances shared by every TXILSTRS. Their arrays are Nothing, but SizeOf still
        ''' gives the record lengths, 210 and 311.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The dummy value is ignored. A structure created with New TXILSTRS() or as a default
        ''' value skips this body, leaving Tag and ExtraData Nothing.
        ''' </summary>
        Public Sub New(dummy As String) 'added empty string to make it different from the public sub new with no parameters
            Me.Tag = New System.Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

    End Structure

End Class
