' Converts schedule-matrix records between a flat fixed-width string and a marshaled structure of
' character fields. The two interface methods of D_SCHED_MATRIX pass their work to its
' two-argument AsString and FromString. The nested HPStruct defines the record as consecutive
' fixed-size character arrays. Its AsString copies the marshaled bytes out through an unmanaged
' buffer and turns each byte into one character, while its FromString turns a string into ANSI
' bytes and reads them back into a new HPStruct. Each conversion method shows a failure in a
' message box, then raises an ApplicationException whose text carries the original message and
' stack trace.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY


    Partial Public Structure D_SCHED_MATRIX
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Satisfies IMasterfileRetriever.ObjectToString by returning this instance's own text
        ''' form, built by AsString with the caller's format string.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Satisfies IMasterfileRetriever.StringToObject by parsing str through FromString with the
        ''' given format string and returning the result as the interface type.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' With sequential layout, declaration order is byte order: each field takes exactly its
        ''' SizeConst characters directly after the previous one, with no separators. Under the
        ''' default ANSI marshaling each Char takes one byte, so the record totals 470 bytes.
        ''' Resizing, inserting or reordering a field moves every later field and changes the size
        ''' that AsString produces and FromString expects.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' The fields from here through SsRange take offsets 0 to 11: four two-character
            ''' fields, then one four-character field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SsDiNoR() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SsYrNoR() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SsNoR() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SsModelNoR() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SsRange() As Char
            ''' <summary>
            ''' Offsets 12 to 23 hold six two-character fields. The one-character IncrementType
            ''' follows at 24, RangeIncType at 25, and the four-character IncrementPercent at 26 to
            ''' 29.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SsDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SsYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SsNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SsModelNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend IncrementType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RangeIncType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend IncrementPercent() As Char
            ''' <summary>
            ''' Thirty six-character amounts follow back to back, so Amount_n starts at offset 30 +
            ''' 6 × (n − 1); for example, Amount_30 occupies offsets 204 to 209.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Amount_30() As Char
            ''' <summary>
            ''' RangeNo sits at offsets 210 to 213 and RangeIncDollar at 214 to 217.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RangeNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RangeIncDollar() As Char
            ''' <summary>
            ''' Thirty four-character fields follow, with InserviceUnits_n at offset 218 + 4 × (n −
            ''' 1), so InserviceUnits_30 ends at offset 337.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend InserviceUnits_30() As Char
            ''' <summary>
            ''' CollegeUnits_n starts at 338 + 4 × (n − 1), so CollegeUnits_30 ends at offset 457.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_26() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_27() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_28() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_29() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CollegeUnits_30() As Char
            ''' <summary>
            ''' The three four-character fields at offsets 458 to 469 close the record, which is why
            ''' its total size is 470.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' Produces one character per marshaled byte, so the string length equals
            ''' Marshal.SizeOf of the structure, 470 characters. Fields are written in declaration
            ''' order, so the text reads as every field's characters laid end to end.
            ''' </summary>
            Friend Function AsString() As String
                Dim strReturnValue As String

                ' TypeSize and the byte array both come from Marshal.SizeOf(Me), so the copy below
                ' fills ByteArray exactly, with nothing left over or cut off.
                Try
                    ' determine the size of the structure 
                    Dim TypeSize As Integer = Marshal.SizeOf(Me)

                    ' create an array of bytes - to pass to GetBytes 
                    Dim ByteArray(Marshal.SizeOf(Me) - 1) As Byte

                    ' allocate space from the hGlobal Heap 
                    Dim unmanagedMemoryBlock As System.IntPtr = Marshal.AllocHGlobal(TypeSize)

                    ' copy structure to the unmanaged memory 
                    Try
                        ' Marshaling writes each Char array as its fixed run of bytes at that
                        ' field's offset inside the block.
                        Marshal.StructureToPtr(Me, unmanagedMemoryBlock, True)

                        ' transfer the contents from unmanaged memory to ByteArray 
                        Marshal.Copy(unmanagedMemoryBlock, ByteArray, 0, TypeSize)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when StructureToPtr
                        ' or Copy throws, so no buffer outlives the call.
                        Marshal.FreeHGlobal(unmanagedMemoryBlock)
                    End Try

                    ' Convert the array of bytes to a string representation.
                    strReturnValue = (ByteArrayToString(ByteArray))
                Catch ex As System.Exception
                    ' The user sees the failure first. The rethrow below keeps the error from
                    ' being swallowed, so strReturnValue is returned only after a successful
                    ' conversion.
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "D_SCHED_MATRIX" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new exception's message embeds the class, structure, original message
                    ' and stack trace as text, so callers catching ApplicationException can still
                    ' see where the failure arose.
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "D_SCHED_MATRIX" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return strReturnValue
            End Function


            ''' <summary>
            ''' Builds a new HPStruct from text and leaves this instance unchanged; Me supplies only
            ''' the type and size. Characters beyond the first 470 bytes are never read, because
            ''' PtrToStructure copies just one record's worth from the buffer. For example, str =
            ''' "0102" gives SsDiNoR "01" and SsYrNoR "02", and every later field is filled with
            ''' spaces from the padding.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim hpRet As HPStruct

                Try
                    Dim TypeSize As Integer = Marshal.SizeOf(Me)

                    ' The string is converted with the system ANSI code page into a new
                    ' unmanaged buffer. PtrToStructure then reads TypeSize bytes from it, so
                    ' a shorter str is first padded with spaces to one full record of
                    ' characters.
                    Dim strPtr As System.IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(TypeSize)))

                    ' copy data to hpRet structure and return
                    hpRet = CType(Marshal.PtrToStructure(strPtr, Me.GetType), HPStruct)
                    ' The buffer from StringToHGlobalAnsi is unmanaged, so it is released here
                    ' once the structure has been copied out of it.
                    Marshal.FreeHGlobal(strPtr)

                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "D_SCHED_MATRIX" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Because of this rethrow, hpRet is returned only when PtrToStructure
                    ' succeeded.
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "D_SCHED_MATRIX" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return hpRet
            End Function

            ''' <summary>
            ''' Maps each byte to the character Chr gives for that code, so bytes 0 to 127 become
            ''' the matching ASCII characters. The output has one character per input byte; 470
            ''' bytes give a 470-character result.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    Dim length As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields a string of spaces as long as the marshaled size of
                    ' sHPInt, not an empty string.
                    If (byteArray Is Nothing) Then Return New String(" ", length)

                    Dim str As String = ""

                    Dim b As Byte
                    For Each b In byteArray
                        ' Byte order is kept, so the character at index i comes from byte i; each
                        ' append builds a new string.
                        str += Chr(b).ToString
                    Next

                    Return str

                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "D_SCHED_MATRIX" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "D_SCHED_MATRIX" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding, which writes two little-endian bytes per character
            ''' with no byte-order mark, so "AB" becomes 41 00 42 00. That is twice the length of
            ''' the one-byte-per-character text handled by ByteArrayToString and FromString, so this
            ''' method and ByteArrayToString are not inverses.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' A Nothing str makes GetBytes throw ArgumentNullException, which reaches the
                    ' handler below and is reported and rethrown like any other failure.
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)

                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "D_SCHED_MATRIX" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "D_SCHED_MATRIX" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

End Class
