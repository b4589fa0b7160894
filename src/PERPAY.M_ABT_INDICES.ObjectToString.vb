' Converts one PERPAY M_ABT_INDICES record between a fixed-width text form and a marshalled layout
' of character fields. The outer structure meets IMasterfileRetriever by handing calls to its own
' AsString and FromString overloads that take a format string. The nested HPStruct holds the field
' layout and does the raw work. HPStruct.AsString marshals itself into an unmanaged block, copies
' the bytes out and turns each byte into one character. HPStruct.FromString copies a string into
' an unmanaged ANSI buffer and marshals it back into a new HPStruct, and each HPStruct helper
' reports a failure in a message box before rethrowing it as an ApplicationException.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure M_ABT_INDICES
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Interface entry for turning a record into text. It passes DataFormatString to the
        ''' one-argument AsString of M_ABT_INDICES, not to the parameterless HPStruct.AsString in
        ''' this file, and returns that result unchanged.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Interface entry for the reverse direction. It calls the two-argument FromString of
        ''' M_ABT_INDICES, which returns an IMasterfileRetriever, whereas HPStruct.FromString takes
        ''' only the string and returns an HPStruct.
        ''' </summary>
        Public Function StringToObject(str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Field order here is the record layout: each field takes its SizeConst characters in
        ''' declaration sequence. Moving, resizing or inserting a field shifts every later field in
        ''' the text form and changes Marshal.SizeOf. The Friend fields are reachable only within
        ''' M_ABT_INDICES, since the structure itself is Private.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' The record starts with this field at offset 0. There are 114 two-character fields
            ''' and three four-character ones, which gives the 240 characters that FromString pads
            ''' to when each character marshals to one byte.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiLeaveGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiArNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiIndices_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_30() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_31() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_32() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_33() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_34() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_35() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_36() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_37() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_38() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_39() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_40() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_41() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_42() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_43() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_44() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_45() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_46() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_47() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_48() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_49() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_50() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_51() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_52() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_53() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_54() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_55() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_56() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_57() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_58() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_59() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_60() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_61() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_62() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_63() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_64() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_65() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_66() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_67() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_68() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_69() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_70() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_71() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_72() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_73() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_74() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_75() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_76() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_77() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_78() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_79() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_80() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_81() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_82() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_83() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_84() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_85() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_86() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_87() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_88() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_89() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiAddlIndices_90() As Char
            ''' <summary>
            ''' The three audit fields are the only four-character fields. They follow
            ''' AddlIndices_90, which ends at offset 225, so they occupy offsets 226 to 237 of the
            ''' record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AbiAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AbiAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AbiAuditTime() As Char
            ''' <summary>
            ''' The last field occupies offsets 238 and 239, closing the 240-character record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbiDockRateSource() As Char
            ''' <summary>
            ''' Returns the record as a string with one character per marshalled byte, so its length
            ''' equals Marshal.SizeOf of this structure and FromString can read the result straight
            ''' back.
            ''' </summary>
            Friend Function AsString() As String
                Dim strLen As Integer
                Dim byteData() As Byte
                Dim ptrData As IntPtr
                Dim result As String

                Try
                    ' The size comes from the marshalling attributes, not from the managed arrays,
                    ' so it stays at 240 whatever the arrays currently hold.
                    strLen = Marshal.SizeOf(Me)
                    ReDim byteData(Marshal.SizeOf(Me) - 1)
                    ' Allocates an unmanaged block of exactly one record. It is freed in the inner
                    ' Finally, so a failure in StructureToPtr or Copy does not leave it allocated.
                    ptrData = Marshal.AllocHGlobal(strLen)
                    Try
                        ' Writes the fields into the block in declaration order, with each char
                        ' array taking its fixed number of bytes.
                        Marshal.StructureToPtr(Me, ptrData, True)

                        ' Copies exactly strLen bytes, so byteData holds the whole record and
                        ' nothing past it.
                        Marshal.Copy(ptrData, byteData, 0, strLen)

                    Finally
                        ' Runs whether or not the marshalling and copy succeeded, and releases the
                        ' block before any text is built.
                        Marshal.FreeHGlobal(ptrData)
                    End Try
                    ' The conversion from bytes to characters works only on the managed copy,
                    ' because the unmanaged block is already gone at this point.
                    result = ByteArrayToString(byteData)
                Catch ex As System.Exception
                    ' A failure is reported twice: first in a modal message box, then as an
                    ' ApplicationException whose text embeds the original message and stack trace.
                    ' The original exception is not attached as InnerException, so callers that
                    ' catch it see only this text.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                ' Reached only when the Try block completed, because every failure path throws.
                Return result
            End Function
            ''' <summary>
            ''' Rebuilds a record from its text form. The returned HPStruct is a new value and Me is
            ''' not changed; Me supplies only the size and type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.M_ABT_INDICES.HPStruct
                Dim result As HPStruct

                Try
                    ' This is the same 240-character size that AsString produces. A string from
                    ' AsString therefore already has full length and gains no padding.
                    Dim strLen As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure below reads Marshal.SizeOf(HPStruct) bytes from this buffer
                    ' whatever the string's length, so a shorter str is first padded with spaces
                    ' to a full record of 240 characters. Characters outside the system ANSI code
                    ' page are replaced in this conversion and do not come back unchanged.
                    Dim ptrData As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(strLen)))
                    ' Reads exactly strLen bytes from the start of the buffer, so characters past
                    ' the 240th in a longer string are ignored. Each run of bytes fills the next
                    ' field in order: characters 1 and 2 go to AbiDiNo, and characters 3 and 4 go
                    ' to AbiLeaveGroup.
                    result = CType(Marshal.PtrToStructure(ptrData, Me.GetType), HPStruct)
                    ' Releases the ANSI buffer once the structure has been built from it.
                    Marshal.FreeHGlobal(ptrData)

                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                ' Reached only after a successful read, because the Catch always rethrows.
                Return result
            End Function

            ''' <summary>
            ''' Turns marshalled bytes into text, one character per byte, using Chr. Bytes 0 to 127
            ''' map to the same ASCII characters, and higher bytes are decoded with the current ANSI
            ''' code page. This matches the ANSI conversion that FromString applies in the other
            ''' direction.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim result As String

                Try
                    ' This length is used only for the Nothing case below. AsString always passes
                    ' a filled array, so that case does not arise from it.
                    Dim strLen = Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields a blank record made of strLen spaces rather than an
                    ' empty string, so callers still get text of record length.
                    If byteArray Is Nothing Then
                        result = New String(CType(Space(1), Char), strLen)
                        Return result
                    End If

                    ' Appends once per byte, so the string length equals the byte count: the 240
                    ' bytes from AsString give 240 characters.
                    Dim s As New StringBuilder
                    For Each b As Byte In byteArray
                        ' The byte is widened to an integer for Chr, so every value from 0 to 255
                        ' produces exactly one character.
                        s.Append(Chr(b))
                    Next

                    result = s.ToString

                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_INDICES.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

                Return result

            End Function

            ''' <summary>
            ''' Encodes a string as UTF-16 little-endian, two bytes per character with no byte order
            ''' mark. This differs from the one-byte-per-character form used by AsString and
            ''' FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim encoding As UnicodeEncoding = New UnicodeEncoding
                    ' A Nothing string makes GetBytes throw. The Catch below reports that in the
                    ' same way as the other helpers.
                    Return encoding.GetBytes(str)

                Catch ex As System.Exception
                    ' Uses the same reporting pattern as the other helpers: a message box first,
                    ' then an ApplicationException carrying the original message and stack trace
                    ' as text.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_INDICES.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_INDICES.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function
        End Structure

    End Structure

End Class
