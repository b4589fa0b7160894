' Defines the fixed-width QDBI record layout, which has three key fields, twenty one-character
' flags and twenty eight-character amounts in an "Old" set and again in a "New" set, and three
' audit fields. It converts that record to and from a string by marshalling it through unmanaged
' memory. AsString writes the structure out as bytes and maps each byte to one character through
' ByteArrayToString. FromString pads the text and reads it back into a new QDBIStruct.
' D_BEN_ROW_OBJ holds row data as ordinary typed members, and its GetSize reports the record
' length for a named data format using shared layout instances.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class BDEVOL

    Partial Public Structure D_BEN_ROW_AMT
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Sequential layout makes the byte order of the record exactly the declaration order
        ''' below, so moving, adding or resizing any field shifts every later offset. With one byte
        ''' per character, the widths add up to the 393-byte record that FromString and GetSize rely
        ''' on.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure QDBIStruct
            ''' <summary>
            ''' Key fields take record offsets 0–2 (DiNo), 3–6 (YrNo) and 7–8 (Row), 9 bytes in all.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Row() As Char
            ''' <summary>
            ''' The twenty one-character OldFlag fields take offsets 9–28, so OldFlag_n is at offset
            ''' 8 + n.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OldFlag_20() As Char
            ''' <summary>
            ''' The twenty eight-character OldDollar fields take offsets 29–188, so OldDollar_n
            ''' starts at 29 + 8 × (n − 1); for example, OldDollar_3 covers 45–52.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OldDollar_20() As Char
            ''' <summary>
            ''' The NewFlag block repeats the OldFlag shape at offsets 189–208.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend NewFlag_20() As Char
            ''' <summary>
            ''' The NewDollar block repeats the OldDollar shape at offsets 209–368, so NewDollar_20
            ''' ends at 368.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NewDollar_20() As Char
            ''' <summary>
            ''' The audit fields close the record: AuditId at 369–376, AuditDate at 377–384 and
            ''' AuditTime at 385–392, giving the total of 393.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditTime() As Char

            ''' <summary>
            ''' Produces the record as text with one character per marshalled byte. The result is
            ''' the same length as the layout size, and the fields appear at the offsets noted
            ''' above.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The layout size is both the buffer length and the byte count copied back, so
                    ' the array and the unmanaged block always match.
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As System.IntPtr = Marshal.AllocHGlobal(Size)
                    Try
                        ' Marshalling writes each ByValArray field at its fixed width within the
                        ' block.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, Size)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when StructureToPtr
                        ' or Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The byte-to-character step is kept in ByteArrayToString, so the character
                    ' mapping is defined in one place.
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    ' Every failure here is shown to the user and then rethrown as an
                    ' ApplicationException that carries the original message and stack trace.
                    ' Callers therefore see a single exception type for any marshalling error. The
                    ' methods below follow the same pattern.
                    MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A str shorter than the 393-character record is first padded with spaces to that
            ''' length. PtrToStructure reads exactly that many bytes from the converted buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    ' Padding to the layout size keeps short input from leaving the tail of the
                    ' record unread. For example, a 390-character string gets three trailing
                    ' spaces, so the last three characters of AuditTime become spaces. A string
                    ' longer than the record is passed through without truncation.
                    ' StringToHGlobalAnsi turns each character into an ANSI byte.
                    Dim ptr As System.IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    ' Me is used only for its type, so the method returns a new structure and
                    ' never changes the instance it is called on.
                    Dim myQDBIStruct As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    ' The unmanaged copy is already freed at this point; the returned structure
                    ' holds its own managed arrays.
                    FromString = myQDBIStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into one character with Chr, so a 393-byte record gives a
            ''' 393-character string whose positions match the byte offsets.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A Nothing array yields a string of spaces as long as the QDBI layout. This
                    ' gives callers a blank record of the correct width rather than an empty
                    ' string.
                    If (byteArray Is Nothing) Then Return New String(CChar(Space(1)), size)
                    Dim builder As New StringBuilder()
                    For Each ch As Byte In byteArray
                        builder.Append(Chr(ch))
                    Next
                    Return builder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding (UTF-16 little-endian), which gives two bytes per
            ''' character. A 393-character record string therefore becomes 786 bytes, unlike the
            ''' one-byte-per-character mapping used by ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim Encoding As New UnicodeEncoding
                    Return Encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure D_BEN_ROW_OBJ
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are set only by the constructor below. An instance created with the
        ''' default structure initializer leaves both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' IsDirty is a plain flag: nothing in the members shown here sets or clears it.
        ''' </summary>
        Public IsDirty As Boolean
        Public DiNo As String
        Public YrNo As String
        Public DiNo2 As String
        Public YrNo2 As String
        Public Row As String
        Public Name As String
        Public [Object] As String
        Public AuditId As String
        ''' <summary>
        ''' AuditDate and AuditTime are typed as DateTime and Integer here, while the QDBI layout
        ''' stores each as eight characters. Any conversion between the two forms has to parse or
        ''' format those fields.
        ''' </summary>
        Public AuditDate As DateTime
        Public AuditTime As Integer
        Public Mask As String

        ''' <summary>
        ''' Shared default instances exist only so Marshal.SizeOf can measure each layout without a
        ''' caller having to build a record.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' A Visual Basic structure cannot declare its own parameterless constructor, so this one
        ''' takes a parameter that it ignores. It creates only Tag and ExtraData and leaves every
        ''' other member at its default value.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the byte length of one record. The name is trimmed and upper-cased first, so
        ''' "QDBI" in any case selects the 393-byte layout; any other value, including Nothing,
        ''' selects the HPStruct layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' A match sends control to the QDBI branch, which returns 393. Each branch has its own
            ' error text so a failure shows which layout could not be measured.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Every format name other than QDBI falls through to the HPStruct layout, so a
                    ' misspelled name returns the HP size without raising an error.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    ' The message tag here reads GetSizeMPE even though the size measured is that
                    ' of HPStruct.
                    MsgBox("Error in GetSizeMPE.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>BDEVOL and structure>D_BEN_ROW_OBJ.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure
End Class
