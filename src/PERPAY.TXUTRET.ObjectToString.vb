' Converts one fixed-width record between a single string and a marshaled structure. TXUTRET meets
' the IMasterfileRetriever string contract by passing the caller's format string on to AsString
' and FromString calls. The nested HPStruct holds the record as fixed-length char arrays, and
' their declaration order and SizeConst values fix each field's byte offset. To serialize,
' AsString marshals HPStruct into unmanaged memory, copies the bytes out, and ByteArrayToString
' turns each byte into one character. To parse, FromString copies the padded text to unmanaged
' memory as ANSI bytes and marshals it back into a new HPStruct, so both directions share one
' layout.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

#Region "Structures"

    Partial Public Structure TXUTRET
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Interface entry point for turning the record into text. It returns whatever AsString
        ''' produces for the given format string, so any change to the record's text form is made
        ''' there, not here.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Interface entry point for building a record from text. It hands the string and format to
        ''' FromString and returns that result as an IMasterfileRetriever.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Declaration order is the record layout. Sequential marshaling places the fields one
        ''' after another with one byte per Char, giving a 424-byte record. Inserting, removing or
        ''' resizing a field shifts every later offset and breaks existing strings. For example,
        ''' EffDate takes bytes 0-3, Comment 12-41, RateTableValid 62-63, XRs_1 starts at 64, and
        ''' XEeTs_10 is the last byte, 423.
        ''' </summary>
        Private Structure HPStruct
            ' ReSharper disable InconsistentNaming
            ' ReSharper disable UnassignedField.Compiler

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretEffDate() As Char

            ''' <summary>
            ''' Like every field here, the width comes only from SizeConst. The marshaler writes and
            ''' reads exactly that many bytes for the array, whatever the managed array holds.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretAuditId() As Char

            ''' <summary>
            ''' At 30 bytes, this is the widest field in the record and runs from offset 12 to 41.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TxutretComment() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretCeRate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretCrRate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretNeRate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretNrRate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretNr401kRate() As Char

            ''' <summary>
            ''' Closes the fixed header, which is 64 bytes in all. The repeated _1 to _10 groups
            ''' start right after it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TxutretRateTableValid() As Char

            ''' <summary>
            ''' Ten 2-byte slots, _1 to _10, sit back to back from offset 64 to 83. Each later group
            ''' of ten uses the same numbering, so index n in one group lines up with index n in the
            ''' others.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TxutretXRs_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TxutretXRs_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TxutretXRs_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TxutretXRs_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TxutretXRs_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TxutretXRs_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TxutretXRs_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TxutretXRs_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TxutretXRs_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TxutretXRs_10() As Char

            ''' <summary>
            ''' Ten 4-byte slots from offset 84 to 123. Every following 4-byte group of ten, through
            ''' XFund, adds another 40 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXSded_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXSded_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXSded_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXSded_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXSded_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXSded_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXSded_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXSded_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXSded_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXSded_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXEeRate_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXEeRate_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXEeRate_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXEeRate_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXEeRate_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXEeRate_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXEeRate_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXEeRate_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXEeRate_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXEeRate_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXBoRate_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXBoRate_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXBoRate_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXBoRate_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXBoRate_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXBoRate_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXBoRate_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXBoRate_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXBoRate_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXBoRate_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXErRate_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXErRate_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXErRate_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXErRate_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXErRate_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXErRate_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXErRate_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXErRate_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXErRate_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXErRate_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX401kRate_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX401kRate_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX401kRate_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX401kRate_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX401kRate_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX401kRate_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX401kRate_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX401kRate_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX401kRate_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX401kRate_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX457Rate_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX457Rate_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX457Rate_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX457Rate_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX457Rate_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX457Rate_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX457Rate_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX457Rate_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX457Rate_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretX457Rate_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXOthRate_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXOthRate_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXOthRate_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXOthRate_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXOthRate_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXOthRate_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXOthRate_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXOthRate_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXOthRate_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXOthRate_10() As Char

            ''' <summary>
            ''' The last 4-byte group ends at offset 403. Only the two 1-byte groups follow it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXFund_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXFund_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXFund_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXFund_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXFund_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXFund_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXFund_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXFund_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXFund_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxutretXFund_10() As Char

            ''' <summary>
            ''' One-byte slots, with ten of them filling offsets 404 to 413.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXUsrsType_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXUsrsType_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXUsrsType_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXUsrsType_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXUsrsType_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXUsrsType_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXUsrsType_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXUsrsType_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXUsrsType_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXUsrsType_10() As Char

            ''' <summary>
            ''' The final ten 1-byte slots fill offsets 414 to 423 and end the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXEeTs_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXEeTs_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXEeTs_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXEeTs_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXEeTs_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXEeTs_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXEeTs_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXEeTs_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXEeTs_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend TxutretXEeTs_10() As Char

            ''' <summary>
            ''' Serializes this record into a string with one character per marshaled byte, so the
            ''' result is as long as Marshal.SizeOf(Me).
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Both the buffer and the byte array are sized from the same layout, so the
                    ' copy fills them exactly.
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim bytArr(Marshal.SizeOf(Me) - 1) As Byte
                    ' Unmanaged memory is needed because StructureToPtr can only write the
                    ' flattened layout to a raw pointer.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        ' Writes each char array into its fixed slot at its offset in the
                        ' unmanaged block.
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' Pulls the flattened bytes back into managed memory so the pointer can be
                        ' released before the string is built.
                        Marshal.Copy(ptr, bytArr, 0, iSize)
                    Finally
                        ' In the Finally block, so the unmanaged block is released even when
                        ' marshaling or copying throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' The string conversion happens after the buffer is freed, using only the
                    ' managed copy.
                    Return ByteArrayToString(bytArr)
                Catch ex As Exception
                    ' Every catch in this structure follows the same pattern. It shows a message
                    ' box, which waits for the user to close it, and then throws an
                    ' ApplicationException carrying the message and stack trace, so callers still
                    ' see the failure.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXUTRET.  message>" & (ex.Message.ToString + ("<stacktrace>" & ex.StackTrace.ToString)))
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXUTRET.  message>" & (ex.Message.ToString + ("<stacktrace>" & ex.StackTrace.ToString)))
                End Try
            End Function

            ''' <summary>
            ''' Me is used only for its type, and the result is a new HPStruct. A shorter str is first
            ''' padded with spaces to SizeOf(Me) characters, because PtrToStructure reads that many
            ''' bytes from the buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim tempStructure As Object
                    ' The padding width comes from the record layout (424 characters), not from
                    ' the input string.
                    Dim iSize As Integer = Marshal.SizeOf(Me)

                    ' Converts the text to ANSI bytes plus a terminating zero. If a padded string
                    ' is longer than iSize, PtrToStructure only reads the first iSize bytes and
                    ' ignores the rest.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))

                    ' Copies each slot of the buffer back into a freshly allocated char array,
                    ' sized by that field's SizeConst.
                    tempStructure = Marshal.PtrToStructure(ptr, Me.GetType())
                    ' PtrToStructure returns a boxed Object, and this unboxes it into a typed
                    ' copy.
                    Dim hpReturn As HPStruct = CType(tempStructure, HPStruct)

                    ' Release the ANSI buffer from StringToHGlobalAnsi only after the structure
                    ' has been read out of it.
                    Marshal.FreeHGlobal(ptr)

                    Return hpReturn
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXUTRET.  message>" & (ex.Message.ToString + ("<stacktrace>" & ex.StackTrace.ToString)))
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXUTRET.  message>" & (ex.Message.ToString + ("<stacktrace>" & ex.StackTrace.ToString)))
                End Try
            End Function

            ''' <summary>
            ''' Maps bytes to characters one to one, so the output length always equals the input
            ''' length. For example, a 424-byte record becomes a 424-character string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' This width is used only for the Nothing case below.
                    Dim ArraySize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' With no bytes to convert, it returns a string of spaces whose length
                        ' comes from the SizeOf call above.
                        Return New String(CType(Space(1), Char), ArraySize)
                    End If

                    ' Chr maps each byte value to one character through the current ANSI code
                    ' page. Bytes 0 to 127 come out as the matching ASCII characters.
                    Dim strChr As String = ""
                    For Each bytChr As Byte In byteArray
                        ' Concatenation builds a new string on every byte, so the cost grows with
                        ' the square of the record length.
                        strChr = strChr & Chr(bytChr).ToString
                    Next

                    Return strChr
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXUTRET.  message>" & ex.Message.ToString + "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXUTRET.  message>" & ex.Message.ToString + "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes text as UTF-16 little-endian, two bytes per character with no byte-order
            ''' mark. For example, "AB" becomes 4 bytes, unlike the one-byte-per-character form that
            ''' ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal [str] As String) As Byte()
                Try
                    Dim unicodeEncoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    ' GetBytes encodes every character of the input, so the array is always twice
                    ' the string's length.
                    Return unicodeEncoding.GetBytes([str])
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXUTRET.  message>" & ex.Message.ToString + "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXUTRET.  message>" & ex.Message.ToString + "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ' ReSharper restore UnassignedField.Compiler
            ' ReSharper restore InconsistentNaming
        End Structure

    End Structure

#End Region

End Class
