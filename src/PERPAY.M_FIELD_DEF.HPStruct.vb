' Defines two fixed-width layouts of a field-definition record for PERPAY.M_FIELD_DEF and converts
' them between structure and flat text by interop marshaling. HPStruct holds a 614-character
' record, and QDBIStruct holds a 627-character record with the same field order but a wider DiNo
' and wider audit fields. AsString copies a structure into unmanaged memory, reads the bytes back
' and turns them into a string. FromString takes text in that same format, copies it into
' unmanaged memory and reads it back as a new HPStruct. Declaration order is byte order, so
' changing any field's position or SizeConst moves every later field's offset and misreads text
' written with the old layout.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure M_FIELD_DEF
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Raw Master List"
        ''' <summary>
        ''' Fields are laid out one after another in declaration order, each ByValArray taking
        ''' exactly SizeConst characters. Under the default ANSI marshaling each Char takes one
        ''' byte, so the record is 2 + 30*8 + 30*12 + 3*4 = 614 bytes. Neither AsString nor
        ''' FromString carries any separators or lengths, so the offsets given on the fields below
        ''' are the whole contract for the text.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Occupies offsets 0-1. The same field in QDBIStruct is three characters wide, so
            ''' every later offset there is one higher than here.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            ''' <summary>
            ''' The thirty 8-character R fields form five groups of six and fill offsets 2-241. For
            ''' example, Fd2xNamesR_1 covers 2-9 and Fd2xNamesR_6 ends at 49.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd2xNamesR_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd2xNamesR_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd2xNamesR_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd2xNamesR_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd2xNamesR_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd2xNamesR_6() As Char
            ''' <summary>
            ''' The Fd4x R group starts at 2 + 6*8 = 50. Fd6x starts at 98, Fd8x at 146 and Fd10x at
            ''' 194, and the last one ends at 241.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd4xNamesR_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd4xNamesR_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd4xNamesR_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd4xNamesR_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd4xNamesR_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd4xNamesR_6() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd6xNamesR_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd6xNamesR_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd6xNamesR_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd6xNamesR_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd6xNamesR_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd6xNamesR_6() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd8xNamesR_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd8xNamesR_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd8xNamesR_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd8xNamesR_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd8xNamesR_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd8xNamesR_6() As Char
            ''' <summary>
            ''' Fd10xNamesR_6 (194 + 5*8 = 234 to 241) is the last 8-character field, and the
            ''' 12-character fields begin immediately after it.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd10xNamesR_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd10xNamesR_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd10xNamesR_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd10xNamesR_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd10xNamesR_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd10xNamesR_6() As Char
            ''' <summary>
            ''' The thirty 12-character S fields fill offsets 242-601, again in five groups of six.
            ''' Fd2x starts at 242, Fd4x at 314, Fd6x at 386, Fd8x at 458 and Fd10x at 530.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd2xNamesS_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd2xNamesS_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd2xNamesS_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd2xNamesS_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd2xNamesS_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd2xNamesS_6() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd4xNamesS_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd4xNamesS_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd4xNamesS_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd4xNamesS_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd4xNamesS_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd4xNamesS_6() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd6xNamesS_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd6xNamesS_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd6xNamesS_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd6xNamesS_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd6xNamesS_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd6xNamesS_6() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd8xNamesS_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd8xNamesS_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd8xNamesS_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd8xNamesS_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd8xNamesS_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd8xNamesS_6() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd10xNamesS_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd10xNamesS_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd10xNamesS_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd10xNamesS_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd10xNamesS_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd10xNamesS_6() As Char
            ''' <summary>
            ''' The three audit fields are 4 characters each and sit at 602, 606 and 610, so
            ''' AuditTime's last byte is 613 and the total is 614. QDBIStruct gives each of them 8
            ''' characters instead.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' Produces one character per marshaled byte, so the result is 614 characters long and
            ''' field contents appear at the offsets listed on the fields. The text is in the format
            ''' FromString expects.
            ''' </summary>
            Friend Function AsString() As String ' Convert structure into string so I can write out the fields
                Try
                    ' Me is boxed to measure its unmanaged size, which is 614 here. The same value
                    ' sizes both the managed buffer and the unmanaged block, so the copy below
                    ' fills the buffer exactly.
                    Dim myLen As Integer = Marshal.SizeOf(Me)
                    Dim myBuff(Marshal.SizeOf(Me) - 1) As Byte
                    Dim myPtr As IntPtr = Marshal.AllocHGlobal(myLen)

                    'Marshal structure to unmanaged memory. 
                    Try
                        ' Converts each Char array into its fixed slot of ANSI bytes in the
                        ' unmanaged block, in declaration order.
                        Marshal.StructureToPtr(Me, myPtr, True)
                        ' Pulls the marshaled bytes back into managed memory so the unmanaged
                        ' block can be released before the text is built.
                        Marshal.Copy(myPtr, myBuff, 0, myLen)
                    Finally
                        ' Inside Finally so the unmanaged block is released even when marshaling
                        ' throws. The buffer is not touched after this point.
                        Marshal.FreeHGlobal(myPtr)
                    End Try

                    ' The function result is assigned here rather than returned, so an exception
                    ' before this line leaves nothing assigned and goes to the Catch instead.
                    AsString = ByteArrayToString(myBuff)

                Catch ex As Exception
                    ' Shows a dialog and then rethrows as ApplicationException. The original
                    ' message and stack trace are carried only as text and not as an
                    ' InnerException, so callers see ApplicationException rather than the original
                    ' exception type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>" & "M_FIELD_DEF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>" & "M_FIELD_DEF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ' Takes a string and copies it into a structure
            Friend Function FromString(ByVal str As String) As HPStruct
                ' Builds and returns a new HPStruct. Me supplies only its size and type and is
                ' left unchanged. str is laid out as AsString produces it, and a shorter str is
                ' first padded with spaces to the record's unmanaged size, because PtrToStructure
                ' reads that many bytes from the copied string.
                Try
                    ' Measured the same way as in AsString. For HPStruct this is 614, and that is
                    ' the number of bytes PtrToStructure will read.
                    Dim myLen As Integer = Marshal.SizeOf(Me)
                    ' A Nothing argument is passed through unpadded. Otherwise "AB" becomes "AB"
                    ' followed by 612 spaces, giving DiNo = "AB" and every other field all spaces.
                    ' A string longer than 614 characters is copied whole, but only its first 614
                    ' bytes are read.
                    Dim myPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myLen)))
                    ' Builds a boxed HPStruct from the bytes using the field offsets, and CType
                    ' unboxes it. For example, characters 3-10 of str (offsets 2-9) land in
                    ' Fd2xNamesR_1.
                    Dim myResult As HPStruct = CType(Marshal.PtrToStructure(myPtr, Me.GetType), HPStruct)
                    ' The returned structure holds its own managed arrays built by PtrToStructure,
                    ' so the copied string can be freed before returning.
                    Marshal.FreeHGlobal(myPtr)

                    ' Me is never assigned, so callers must use this return value to get the
                    ' parsed record.
                    Return myResult

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>" & "M_FIELD_DEF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>" & "M_FIELD_DEF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, so the output length equals the input
            ''' length. With AsString's 614-byte buffer it yields 614 characters, and zero bytes
            ''' become Chr(0) characters rather than being dropped.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Taken from sHPInt's unmanaged size and used only in the Nothing branch.
                    Dim mySize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a run of spaces as long as sHPInt's size, instead
                        ' of an empty string.
                        ByteArrayToString = New String(Space(1), mySize)
                        Exit Function
                    Else
                        Dim sb As New StringBuilder()

                        For Each b As Byte In byteArray
                            ' Chr(65) gives "A", so ASCII content is returned unchanged.
                            sb.Append(Chr(b))
                        Next

                        ByteArrayToString = sb.ToString()
                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>" & "M_FIELD_DEF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>" & "M_FIELD_DEF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, so 614 characters give 1228 bytes. That
            ''' is a different byte format from the one-byte-per-character text that AsString and
            ''' FromString work with.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding
                    ' Passes str directly to GetBytes without any Nothing check, so the outcome
                    ' for Nothing depends on GetBytes.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>" & "M_FIELD_DEF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>" & "M_FIELD_DEF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

#Region "Private Structures"

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBIStruct has the same field sequence as HPStruct with a 3-character DiNo and
            ''' 8-character audit fields: 3 + 240 + 360 + 24 = 627 bytes. Here DiNo is 0-2, the R
            ''' fields are 3-242 and the S fields start at 243.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd2xNamesR_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd2xNamesR_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd2xNamesR_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd2xNamesR_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd2xNamesR_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd2xNamesR_6() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd4xNamesR_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd4xNamesR_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd4xNamesR_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd4xNamesR_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd4xNamesR_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd4xNamesR_6() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd6xNamesR_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd6xNamesR_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd6xNamesR_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd6xNamesR_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd6xNamesR_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd6xNamesR_6() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd8xNamesR_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd8xNamesR_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd8xNamesR_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd8xNamesR_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd8xNamesR_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd8xNamesR_6() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd10xNamesR_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd10xNamesR_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd10xNamesR_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd10xNamesR_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd10xNamesR_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fd10xNamesR_6() As Char
            ''' <summary>
            ''' The 12-character S fields cover offsets 243-602, one position later than in HPStruct
            ''' because DiNo is wider.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd2xNamesS_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd2xNamesS_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd2xNamesS_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd2xNamesS_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd2xNamesS_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd2xNamesS_6() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd4xNamesS_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd4xNamesS_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd4xNamesS_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd4xNamesS_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd4xNamesS_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd4xNamesS_6() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd6xNamesS_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd6xNamesS_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd6xNamesS_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd6xNamesS_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd6xNamesS_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd6xNamesS_6() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd8xNamesS_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd8xNamesS_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd8xNamesS_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd8xNamesS_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd8xNamesS_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd8xNamesS_6() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd10xNamesS_1() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd10xNamesS_2() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd10xNamesS_3() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd10xNamesS_4() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd10xNamesS_5() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=12)> Friend Fd10xNamesS_6() As Char
            ''' <summary>
            ''' The audit fields here sit at 603, 611 and 619, so AuditTime ends at 626. This makes
            ''' the QDBIStruct text 13 characters longer than HPStruct's.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Follows the same steps as HPStruct.AsString, but the buffer and unmanaged block are
            ''' 627 bytes.
            ''' </summary>
            Friend Function AsString() As String ' Convert structure into string so I can write out the fields
                Try
                    Dim myLen As Integer = Marshal.SizeOf(Me)
                    Dim myBuff(Marshal.SizeOf(Me) - 1) As Byte

                    ' Allocated to the measured size so that StructureToPtr has room for every
                    ' field at its fixed offset.
                    Dim myPtr As IntPtr = Marshal.AllocHGlobal(myLen)
                    'Marshal structure to unmanaged memory. 

                    Try
                        ' Each Char array is written into its slot at the offsets listed on
                        ' QDBIStruct's fields.
                        Marshal.StructureToPtr(Me, myPtr, True)
                        Marshal.Copy(myPtr, myBuff, 0, myLen)
                    Finally
                        ' Released in Finally so the block is freed whether or not the copy
                        ' succeeds.
                        Marshal.FreeHGlobal(myPtr)
                    End Try

                    ' The 627 copied bytes are handed to ByteArrayToString, and its text becomes
                    ' the result.
                    AsString = ByteArrayToString(myBuff)
                Catch ex As Exception
                    ' Uses the same report-and-rethrow pattern as HPStruct. The message text names
                    ' M_FIELD_DEF and not QDBIStruct, so it does not say which of the two layouts
                    ' failed.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>" & "M_FIELD_DEF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>" & "M_FIELD_DEF" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region

    End Structure

End Class
