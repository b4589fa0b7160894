' Converts a fixed-width record between a structure of character-array fields and a flat string
' with one character per byte. ObjectToString and StringToObject expose that conversion through
' the masterfile retriever interface by handing off to AsString and FromString with the caller's
' DataFormatString. Inside the nested HPStruct, the parameterless AsString marshals the fields
' into unmanaged memory, copies the bytes out and turns them into text with ByteArrayToString.
' FromString goes the other way: it writes the string as ANSI bytes and reads the structure back
' from them. Field order and SizeConst values fix every byte offset, so both directions depend on
' the same layout. Each HPStruct method reports a failure in a message box and then throws an
' ApplicationException that carries the original message and stack trace as text.
Option Strict Off
Option Explicit On

Imports TELTANOR.NET.Shared.External.VB6Conversion
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
	Partial Public Structure M_PAY_NAME
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Implements the interface's ObjectToString, so a caller holding only the interface
        ''' reaches this structure's own formatting; the text is built from Me by the AsString
        ''' overload that takes DataFormatString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Implements the interface's StringToObject by parsing str through FromString with the
        ''' same DataFormatString, and returns the result typed as the interface, making it the
        ''' reverse of ObjectToString.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fixed-layout image of one record. Every field is a Char array marshaled inline as
        ''' ByValArray, and a VB structure defaults to sequential layout with the ANSI character
        ''' set, so each Char takes one byte and the marshaled size is the sum of the SizeConst
        ''' values. Copying an HPStruct copies only the array references, so two copies share the
        ''' same Char arrays.
        ''' </summary>
        Private Structure HPStruct
            '''''Declare Conditional Internal Functions###################################################
            Friend Function AsString() As String
                ' Produces the record's text form. It marshals this structure into an unmanaged
                ' block of exactly the marshaled size, copies that block into a managed byte array
                ' and passes the bytes to ByteArrayToString, so the result holds one character per
                ' byte in field order.
                Try
                    ' The marshaled size, not the managed size, is what both the unmanaged block
                    ' and the byte array must match; a smaller array would make Marshal.Copy
                    ' throw.
                    Dim iLength As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr() As Byte = New Byte(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim iptr As IntPtr = IntPtr.Zero
                    ' Allocated before the inner Try, so the Finally only ever frees a block that
                    ' exists; if AllocHGlobal itself throws, there is nothing to free and the
                    ' outer Catch handles it.
                    iptr = Runtime.InteropServices.Marshal.AllocHGlobal(iLength)
                    Try
                        ' Writes each Char array as single bytes at its field offset, with SeqNo
                        ' at offset 0 and AuditTime ending the image.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, iptr, True)
                        ' Copies all iLength bytes, so the array holds the complete image,
                        ' including any zero bytes.
                        Runtime.InteropServices.Marshal.Copy(iptr, arr, 0, iLength)
                    Finally
                        ' Runs whether or not marshaling or copying throws, so the unmanaged block
                        ' is released on both paths.
                        Runtime.InteropServices.Marshal.FreeHGlobal(iptr)
                    End Try
                    ' Conversion happens after the block is freed; arr is a managed copy, so it
                    ' stays valid.
                    Return ByteArrayToString(arr)
                Catch e As Exception
                    ' The message box is modal, so the exception below is thrown only after the
                    ' user dismisses it.
                    MsgBox("Error in Internal AsString" & ".  Class>PERPAY" & " and structure>" & "M_PAY_NAME" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    ' Callers see an ApplicationException; the original exception's message and
                    ' stack trace survive only as text inside its message.
                    Throw New System.ApplicationException("Error in Internal AsString" & ".  Class>PERPAY" & " and structure>" & "M_PAY_NAME" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new HPStruct from text. Me supplies only the marshaled size and the type,
            ''' never its field values, so any instance, even a default one, can make the call. With
            ''' a single-byte code page, character k of the padded string lands at byte offset k.
            ''' For example, characters 10 to 15 fill Ps_1, and characters 270 to 273 fill the four
            ''' one-character fields.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.M_PAY_NAME.HPStruct
                Try
                    ' This is the same marshaled size AsString uses, so the padding here matches
                    ' the length AsString produces.
                    Dim iLength As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' The string is converted to the system ANSI code page, one byte per character
                    ' for single-byte code pages, and a terminating zero is appended.
                    ' PtrToStructure below reads SizeOf bytes from this block, so a shorter str is
                    ' first padded with spaces to that many characters (318).
                    Dim iPtr2 As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLength)))
                    ' Reads exactly iLength bytes from the block into fresh Char arrays. PadRight
                    ' never shortens a string, so any characters beyond that length in a longer
                    ' str are not read. This read must come before the block is freed.
                    Dim retval As PERPAY.M_PAY_NAME.HPStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(iPtr2, Me.GetType), PERPAY.M_PAY_NAME.HPStruct)
                    ' Freed only after PtrToStructure has copied the data into managed arrays,
                    ' since retval keeps no pointer into the block.
                    Runtime.InteropServices.Marshal.FreeHGlobal(iPtr2)
                    Return retval
                Catch e As Exception
                    ' Failures in the ANSI conversion, the read or the free all end here, reported
                    ' with the FromString label before the rethrow.
                    MsgBox("Error in Internal FromString" & ".  Class>PERPAY" & " and structure>" & "M_PAY_NAME" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString" & ".  Class>PERPAY" & " and structure>" & "M_PAY_NAME" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns marshaled bytes into text, one Char per byte, so the result length equals the
            ''' array length: a full HPStruct image gives 318 characters. A Nothing array instead
            ''' yields a blank string sized from sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' X is used only in the Nothing case, and it is the marshaled size of sHPInt
                    ' rather than of the array.
                    Dim X As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' Checked first because For Each over Nothing would throw.
                    If byteArray Is Nothing Then
                        ' Space(1) is a one-character string; converting it to Char gives a space,
                        ' which is repeated X times.
                        Return New String(CType(Space(1), Char), X)
                    Else
                        ' A StringBuilder avoids creating a new string for every appended
                        ' character.
                        Dim strBuilder As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            ' Chr maps bytes 0 to 127 to the same ASCII characters and maps higher
                            ' bytes through the current ANSI code page. An ASCII-only record, such
                            ' as "AB" followed by spaces, therefore comes back byte for byte when
                            ' FromString re-encodes it. Zero bytes become Chr(0) characters rather
                            ' than being dropped.
                            strBuilder.Append(Chr(b))
                        Next

                        Return (strBuilder.ToString)
                    End If
                Catch e As Exception
                    ' Any failure in the loop or the sizing lands here with the ByteArrayToString
                    ' label.
                    MsgBox("Error in ByteArrayToString" & ".  Class>PERPAY" & " and structure>" & "M_PAY_NAME" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString" & ".  Class>PERPAY" & " and structure>" & "M_PAY_NAME" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes str as UTF-16 little-endian with two bytes per character and no byte-order
            ''' mark, so "AB" becomes 65, 0, 66, 0. This differs from the one-byte-per-character
            ''' ANSI form that AsString and FromString work with, so its output is not a record
            ''' image.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim byteEncode As UnicodeEncoding
                    byteEncode = New UnicodeEncoding
                    ' A Nothing str makes GetBytes throw ArgumentNullException, which the Catch
                    ' below turns into an ApplicationException.
                    Return (byteEncode.GetBytes(str))
                Catch e As Exception
                    MsgBox("Error in StringToByteArray" & ".  Class>PERPAY" & " and structure>" & "M_PAY_NAME" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray" & ".  Class>PERPAY" & " and structure>" & "M_PAY_NAME" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

#Region "Structure"
            ''' <summary>
            ''' Fields are laid out in declaration order with no padding, since every element is a
            ''' one-byte Char; reordering, inserting or resizing any field moves every later offset
            ''' and changes the record length. SeqNo occupies bytes 0 and 1.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend SeqNo() As Char
            ''' <summary>
            ''' Yr occupies bytes 2 and 3.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Yr() As Char
            ''' <summary>
            ''' Paynam occupies bytes 4 to 9.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Paynam() As Char
            ''' <summary>
            ''' Ps_1 to Ps_10 are ten six-character fields; Ps_n starts at 10 + 6 × (n − 1), so Ps_1
            ''' is bytes 10 to 15 and Ps_10 is bytes 64 to 69.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_9() As Char
            ''' <summary>
            ''' Ps_10 ends at byte 69; the two-character fields begin at byte 70.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_10() As Char
            ''' <summary>
            ''' Pc_1 to Pc_100 are a hundred two-character fields; Pc_n starts at 70 + 2 × (n − 1),
            ''' so Pc_1 is bytes 70 and 71, Pc_50 is bytes 168 and 169, and Pc_100 is bytes 268 and
            ''' 269.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_13() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_14() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_15() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_16() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_17() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_18() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_19() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_20() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_21() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_22() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_23() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_24() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_25() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_26() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_27() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_28() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_29() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_30() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_31() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_32() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_33() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_34() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_35() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_36() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_37() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_38() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_39() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_40() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_41() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_42() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_43() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_44() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_45() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_46() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_47() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_48() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_49() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_50() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_51() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_52() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_53() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_54() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_55() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_56() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_57() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_58() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_59() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_60() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_61() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_62() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_63() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_64() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_65() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_66() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_67() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_68() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_69() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_70() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_71() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_72() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_73() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_74() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_75() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_76() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_77() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_78() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_79() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_80() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_81() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_82() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_83() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_84() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_85() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_86() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_87() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_88() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_89() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_90() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_91() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_92() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_93() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_94() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_95() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_96() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_97() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_98() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_99() As Char
            ''' <summary>
            ''' Pc_100 ends at byte 269, so the fields after it start at byte 270.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Pc_100() As Char
            ''' <summary>
            ''' CancelApd, IgnoreSpecialTax, User1 and PrintLeave are one character each, at bytes
            ''' 270, 271, 272 and 273 in that order.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend CancelApd() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend IgnoreSpecialTax() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend User1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PrintLeave() As Char
            ''' <summary>
            ''' User3 is bytes 274 and 275, and User4 is bytes 276 and 277.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend User3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend User4() As Char
            ''' <summary>
            ''' PdcRuleSet is bytes 278 to 283.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PdcRuleSet() As Char
            ''' <summary>
            ''' Rfu is the largest single field, bytes 284 to 305.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=22)> Friend Rfu() As Char
            ''' <summary>
            ''' The three audit fields take the last twelve bytes: AuditId is 306 to 309, AuditDate
            ''' is 310 to 313 and AuditTime is 314 to 317, so the last byte is 317 and the record is
            ''' 318 bytes long.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            ''' <summary>
            ''' AuditTime is the final field; any field added after it would lengthen the record and
            ''' the padding length FromString applies.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
#End Region
        End Structure

	End Structure
End Class
