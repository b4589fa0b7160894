' Lays out a fixed-width text record as an ordered set of Char arrays and converts it to and from
' a flat string. D_AT_BATCH_TRAN meets IMasterfileRetriever by forwarding to AsString and
' FromString overloads that take a format string. The nested HPStruct does the byte-level work:
' AsString marshals the structure into unmanaged memory and turns each byte into a character, and
' FromString copies ANSI text into unmanaged memory and marshals it back into a new structure.
' Field order and each SizeConst fix every byte offset, so changing one field moves every field
' after it. Every failure shows a message box and is then rethrown as an ApplicationException.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Text

Partial Public Class PERPAY
    Partial Public Structure D_AT_BATCH_TRAN
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Serialises this record through the AsString overload that takes a format string. The obj
        ''' argument plays no part in building the result.
        ''' </summary>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses str with the FromString overload that takes a format string, then casts the
        ''' result to the interface so callers can hold any retriever the same way.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return CType(FromString(str, DataFormatString), LorroZo.TELTANORNetBase.IMasterfileRetriever)
        End Function

        ''' <summary>
        ''' Each Char in a ByValArray field is marshaled as one ANSI byte by default, so the record
        ''' is the sum of the SizeConst values. That sum is 318 bytes: 50 for the header fields, 50
        ''' for the DatArNo_ group, 100 each for DatHoursAbsent_ and DatDateAbsent_, and 18 for the
        ''' trailing fields.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Offsets run in declaration order with no gaps. DatDiSsn uses bytes 0–1, DatSsn0 byte
            ''' 2 and DatSsn bytes 3–11, and the second group repeats that pattern at bytes 12–23.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatDiSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DatSsn0() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DatSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatDiSsn2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DatSsn02() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DatSsn2() As Char
            ''' <summary>
            ''' DatRefYear starts at offset 24. It is followed by DatNo at 26–29, DatSite at 30–33,
            ''' DatDiSsn3 at 34–35 and DatRefYear3 at 36–37.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatRefYear() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatSite() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatDiSsn3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatRefYear3() As Char
            ''' <summary>
            ''' DatFormNo uses bytes 38–43, DatFormSeqNo 44–47 and DatPppSeqNo 48–49, so the
            ''' repeating groups begin at offset 50.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend DatFormNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatFormSeqNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatPppSeqNo() As Char
            ''' <summary>
            ''' Twenty-five two-byte slots begin at offset 50, so DatArNo_n starts at 50 + 2×(n−1).
            ''' For example, DatArNo_25 uses bytes 98–99.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_13() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_14() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_15() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_16() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_17() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_18() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_19() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_20() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_21() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_22() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_23() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_24() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DatArNo_25() As Char
            ''' <summary>
            ''' Twenty-five four-byte slots begin at offset 100, so DatHoursAbsent_n starts at 100 +
            ''' 4×(n−1). For example, DatHoursAbsent_25 uses bytes 196–199.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_13() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_14() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_15() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_16() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_17() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_18() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_19() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_20() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_21() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_22() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_23() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_24() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatHoursAbsent_25() As Char
            ''' <summary>
            ''' Twenty-five four-byte slots begin at offset 200, so DatDateAbsent_n starts at 200 +
            ''' 4×(n−1). For example, DatDateAbsent_25 uses bytes 296–299.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_13() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_14() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_15() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_16() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_17() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_18() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_19() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_20() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_21() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_22() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_23() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_24() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatDateAbsent_25() As Char
            ''' <summary>
            ''' DatNoAbsence is the single byte at offset 300.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DatNoAbsence() As Char
            ''' <summary>
            ''' Filler is the single byte at offset 301. It still takes part in marshaling, so
            ''' removing it would shift the four trailing fields down by one byte.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
            ''' <summary>
            ''' DatPostedDate uses bytes 302–305, DatAuditDate 306–309, DatAuditTime 310–313 and
            ''' DatAuditId 314–317, which ends the 318-byte record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatPostedDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DatAuditId() As Char
            ''' <summary>
            ''' Produces the record text with one character per marshaled byte, so a full record
            ''' comes back as a 318-character string laid out at the offsets above.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    ' The marshaled size, not the managed size, decides how much unmanaged memory
                    ' is needed and how many bytes are copied back.
                    Dim Structsize As Int32 = Marshal.SizeOf(Of HPStruct)(Me)

                    ' The bounds 0 to size−1 give exactly Structsize elements, which matches the
                    ' count copied out of the unmanaged block below.
                    Dim ByteArray(0 To Marshal.SizeOf(Of HPStruct)(Me) - 1) As Byte
                    ' The structure cannot be read as bytes directly, so it is first laid out in a
                    ' temporary unmanaged block of the marshaled size.
                    Dim pTemp As IntPtr = Marshal.AllocHGlobal(Structsize)
                    Try
                        ' Writes each Char array into the block at its offset, converting the
                        ' characters to ANSI bytes.
                        Marshal.StructureToPtr(Of HPStruct)(Me, pTemp, True)
                        ' Copies the whole unmanaged image into the managed array. From here on
                        ' the array, not the pointer, holds the record.
                        Marshal.Copy(pTemp, ByteArray, 0, Structsize)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when marshaling or
                        ' copying throws, before the outer Catch runs.
                        Marshal.FreeHGlobal(pTemp)
                    End Try

                    ' Every byte becomes one character, so the string length equals Structsize.
                    Return ByteArrayToString(ByteArray)

                Catch ex As Exception
                    ' Shows a modal dialog, which blocks until it is dismissed, so this path needs
                    ' an interactive session.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    ' The message and stack trace are folded into the new exception's text. The
                    ' original exception is not attached as InnerException, so callers see only an
                    ' ApplicationException.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try


            End Function
            ''' <summary>
            ''' Parses record text back into the buffer. A shorter str is first padded with spaces
            ''' to the full record length, because PtrToStructure reads Marshal.SizeOf of HPStruct
            ''' bytes from the start of the copied string.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct

                Try

                    ' Structsize is computed for the marshaled layout, which is the same 318-byte
                    ' figure the padding below relies on.
                    Dim Structsize As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(Me)

                    ' PadRight only lengthens the string. A longer string is copied whole, and the
                    ' characters beyond offset 318 are ignored by the read below. For example, a
                    ' 50-character input leaves DatArNo_1 onward filled with spaces.
                    ' StringToHGlobalAnsi turns the string into ANSI bytes in newly allocated
                    ' unmanaged memory.
                    Dim ip As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(System.Runtime.InteropServices.Marshal.SizeOf(Me))))

                    ' Builds a new HPStruct from the unmanaged bytes, giving each Char array field
                    ' its slice of the text. Me itself is left unchanged, and the caller must use
                    ' the returned value.
                    Dim retval As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ip, Me.GetType()), HPStruct)

                    ' The ANSI copy is only needed while PtrToStructure reads it, so it is
                    ' released once the new structure holds its own arrays.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ip)

                    ' The returned record is independent of the unmanaged buffer already freed
                    ' above.
                    Return retval

                Catch ex As Exception
                    ' Reports the failure in a modal dialog, then rethrows it as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try


            End Function
            ''' <summary>
            ''' Turns marshaled bytes into text one character per byte. It is Shared, so it reads no
            ''' instance data and takes the record length from sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String

                Try

                    ' len is used only by the Nothing branch, to build a blank record of full
                    ' width.
                    Dim len As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)

                    ' A missing array yields len spaces, which is 318 for this layout, rather than
                    ' an empty string, so the result still has the fixed record width. AsString
                    ' always passes a filled array, so this branch does not fire from there.
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), len)
                    Dim sb As New System.Text.StringBuilder()
                    ' Chr maps values 0–127 directly and converts 128–255 through the current ANSI
                    ' code page, so each byte yields one character. Zero bytes come through as
                    ' Chr(0) rather than ending the string.
                    For Each b In byteArray
                        sb.Append(Chr(b))
                    Next
                    ' The result is exactly as long as the input array.
                    Return sb.ToString()

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try


            End Function
            ''' <summary>
            ''' Encodes text as UTF-16 little-endian bytes, two per character. A 318-character
            ''' record therefore becomes 636 bytes, unlike the one-byte-per-character layout that
            ''' AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()


                Try


                    Dim ue As New System.Text.UnicodeEncoding()
                    ' GetBytes writes no byte-order mark. A Nothing str makes GetBytes throw, and
                    ' that error is reported and rethrown by the handler below.
                    Return ue.GetBytes(str)

                Catch ex As Exception
                    ' Follows the same pattern as the other handlers in this structure: a modal
                    ' message box, then an ApplicationException carrying the original message and
                    ' stack trace as text.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try


            End Function 'StringToByteArray

        End Structure 'HPStruct
    End Structure
End Class
