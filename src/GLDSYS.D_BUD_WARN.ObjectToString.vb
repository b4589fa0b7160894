' Packs a record of fixed-width character fields into a string and unpacks such a string back into
' the record, using interop marshaling through unmanaged memory. The D_BUD_WARN interface methods
' hand off to AsString and FromString members that take a format string. The nested HPStruct
' carries the 540-byte layout along with its own parameterless AsString and one-argument
' FromString. AsString marshals the structure into a heap block, copies it into a byte array and
' turns each byte into one character. FromString goes the other way: it writes the string as ANSI
' into unmanaged memory and reads the structure back from it. Each conversion step catches its own
' exceptions, shows a message box and rethrows an ApplicationException, so a failure both stops
' the user and reaches the caller.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS
	
    ''' <summary>
    ''' Must be inside a try / catch
    ''' </summary>
    Partial Public Structure D_BUD_WARN
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Returns the text form of this record by passing the format string to AsString. The obj
        ''' argument is not read, so the result depends only on the instance this is called on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Builds a record from str by passing both arguments to FromString. The structure value is
        ''' returned through the IMasterfileRetriever interface, which boxes it.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fields are marshaled in declaration order, and each char array takes exactly its
        ''' SizeConst bytes, so every offset below is fixed. Changing the order or a size moves
        ''' every later field and changes the 540-byte total that stored strings were built against.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' DiNo takes bytes 0-1, EffThruDate bytes 2-9 and SeqNo bytes 10-11, so the repeated
            ''' groups start at offset 12.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EffThruDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeqNo() As Char

            ''' <summary>
            ''' BegObNo_n starts at offset 12 + 8*(n-1). For example, BegObNo_3 occupies bytes
            ''' 28-35, and BegObNo_24 ends at byte 203.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_14() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_19() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BegObNo_24() As Char

            ''' <summary>
            ''' EndObNo_n starts at 204 + 8*(n-1), so EndObNo_1 is bytes 204-211 and EndObNo_24 is
            ''' bytes 388-395.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_14() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_19() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndObNo_24() As Char

            ''' <summary>
            ''' The three groups of 24 two-byte fields follow back to back: WarnLvl1_n sits at 396 +
            ''' 2*(n-1), WarnLvl2_n at 444 + 2*(n-1) and WarnLvl3_n at 492 + 2*(n-1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_14() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_19() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl1_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_14() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_19() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_23() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl2_24() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_10() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_11() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_12() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_13() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_14() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_15() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_16() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_17() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_18() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_19() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_20() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_21() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_22() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_23() As Char

            ''' <summary>
            ''' WarnLvl3_24 occupies bytes 538-539, the last two of the record, which is why
            ''' Marshal.SizeOf reports 540 for this structure.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WarnLvl3_24() As Char

            ''' <summary>
            ''' Produces a string with one character per marshaled byte, 540 in all. It copies the
            ''' structure into unmanaged memory, then into a managed array, then converts that array
            ''' character by character, so field positions in the string match the byte offsets of
            ''' the layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Get length of structure and create a byte array.
                    Dim len As Integer = Marshal.SizeOf(Me)
                    ' arr spans indexes 0 to 539, the same length as len, so the Marshal.Copy
                    ' below fills it exactly with no leftover or overrun.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte

                    'Allocates a block of memory that is the length of the structure
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(len)
                    ' The inner Try/Finally releases the unmanaged block whether or not
                    ' StructureToPtr or Copy throws. The outer Catch then reports whatever failed.
                    Try

                    'Copies the C-style structure to the reference pointer location
                    Marshal.StructureToPtr(Me, ptr, True)

                    'The reference pointer location is then copied back to the 
                    'byte array (values are now transposed)
                    Marshal.Copy(ptr, arr, 0, len)

                    Finally
                    'Free global ptr
                    Marshal.FreeHGlobal(ptr)
                    End Try

                    'takes a pre-encoded byte array and returns the subset
                    'needed to copy it back to a structure.  This is a byte copy.
                    'This function is used because the structure is fixed length
                    'there is an embedded NULL in the string map which causes .Net
                    'to fail at the point of encounter.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The error is shown in a message box first and then rethrown as an
                    ' ApplicationException. That exception carries the message and stack-trace
                    ' text, not the original exception as InnerException, so callers see the same
                    ' text the user saw.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_BUD_WARN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_BUD_WARN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Me is read only for its size and type and is not changed; the caller gets a new
            ''' HPStruct. PtrToStructure reads 540 bytes from the buffer, so a str shorter than the
            ''' 540 one-byte characters that AsString makes is first padded with spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' Example: a str of "AB" becomes "AB" followed by 538 spaces, which puts A and B
                ' into DiNo and spaces into every other field. A str longer than 540 characters is
                ' kept whole, and only its first 540 bytes reach the fields. Padding also puts the
                ' NUL terminator that StringToHGlobalAnsi appends past byte 539, so no field
                ' receives it.
                Try
                    'Get the size of the structure
                    Dim iLen As Integer = Marshal.SizeOf(Me)

                    'Allocate the space for the converter on the unmanaged .NET side
                    Dim ip As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))

                    'Note this can only move a byte stream per Microsoft.  The unicode does not function here, it is ANSI only.
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(ip, Me.GetType()), HPStruct)

                    'Free the structure space on the unmanaged .NET side
                    Marshal.FreeHGlobal(ip)

                    ' result is a separate value of the structure, so later changes to it do not
                    ' touch Me.
                    Return result
                Catch ex As Exception
                    ' Same report-and-rethrow pattern as AsString. The text names FromString, so
                    ' the direction that failed can be told from the message alone.
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_BUD_WARN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_BUD_WARN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into the character with the same code through Chr, so NUL bytes stay
            ''' as ordinary characters instead of ending the text. It is Shared, so it runs without
            ''' an instance.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                ' For a Nothing array it returns structLength spaces. Space(1) is a one-character
                ' string that Option Strict Off lets pass as the Char argument of the String
                ' constructor, so an empty record comes back as blanks of the full record length
                ' taken from sHPInt's marshaled size.
                Try

                    'Get the size of the structure (use the static because Me has not been constructed yet)
                    Dim structLength As Integer = Marshal.SizeOf(sHPInt)

                    'No data
                    If byteArray Is Nothing Then
                        'No data
                        Return New String(Space(1), structLength)
                    Else
                        'build String--don't use Padright because there might be an embedded Null in the string, so .Net will truncate it
                        Dim sb As New System.Text.StringBuilder
                        For Each b In byteArray
                            ' A zero byte appends a NUL character that stays in the builder; for
                            ' example, bytes 65, 0, 66 give the three-character string A, NUL, B.
                            sb.Append(Chr(b))
                        Next
                        ' The length equals byteArray.Length, so for the array from AsString it is
                        ' 540 wherever NUL bytes appear.
                        Return sb.ToString

                    End If
                Catch ex As Exception
                    ' Reported and rethrown like the other conversions. The text names
                    ' ByteArrayToString, so the failing helper can be found from the message.
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_BUD_WARN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_BUD_WARN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes str as UTF-16 little-endian with two bytes per character and no byte order
            ''' mark. It is therefore not the inverse of ByteArrayToString: a 540-character string
            ''' becomes 1080 bytes here.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' A Nothing str makes GetBytes throw an ArgumentNullException, which the Catch
                    ' turns into an ApplicationException after the message box.
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    ' Reported and rethrown with the helper's name in the text, like the others.
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_BUD_WARN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_BUD_WARN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure


    End Structure

End Class
