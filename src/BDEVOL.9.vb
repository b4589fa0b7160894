' Defines a fixed-width record of character fields holding two-character key fields, twenty old
' and twenty new flag and dollar slots, and three audit fields, and converts it to and from one
' string. AsString marshals the structure into an unmanaged buffer, copies the bytes out and turns
' each byte into one character through ByteArrayToString. FromString goes the other way: it places
' the string in an ANSI buffer and reads a fresh structure back with PtrToStructure. The two rely
' on the same field order and sizes, so a stored string only lines up with this exact layout. Each
' method reports a failure in a message box and then throws an ApplicationException.
Option Explicit On
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class BDEVOL


    '-----------------------------------------------------------------------
    '--- Class BDEVOL                  BD Employee Earning Vol History
    '-----------------------------------------------------------------------

    Partial Public Structure D_BEN_ROW_AMT
        Implements IMasterfileRetriever

        '-----------------------------------------------------------------------
        '--- Structure D-BEN-ROW-AMT       Benefit Amount by Deduction Rec Pos
        '-----------------------------------------------------------------------

        Private Structure HPStruct
            ''' <summary>
            ''' Fields are marshalled in declaration order and their SizeConst values add up to 222
            ''' characters, so inserting, removing or resizing any field moves every later field
            ''' inside strings already built by AsString. The five two-character fields starting
            ''' here take offsets 0 through 9.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Row() As Char
            ''' <summary>
            ''' The twenty one-character OldFlag fields follow at offsets 10 through 29, so
            ''' OldFlag_n sits at offset 9 + n.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OldFlag_20() As Char
            ''' <summary>
            ''' The twenty four-character OldDollar fields take offsets 30 through 109; OldDollar_n
            ''' starts at 30 + 4 × (n − 1), so OldDollar_3 covers offsets 38 to 41.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OldDollar_20() As Char
            ''' <summary>
            ''' The twenty NewFlag fields repeat the OldFlag pattern at offsets 110 through 129.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NewFlag_20() As Char
            ''' <summary>
            ''' The twenty NewDollar fields take offsets 130 through 209; NewDollar_n starts at 130
            ''' + 4 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NewDollar_20() As Char
            ''' <summary>
            ''' The three four-character audit fields close the record at offsets 210 through 221.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' Builds the string form of this record by marshalling it to unmanaged memory and
            ''' turning each byte into one character, so the result is as long as the marshalled
            ''' size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The buffer and the byte array are both sized with Marshal.SizeOf, so the
                    ' copy below fills the array exactly.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' Writes every field into the buffer in layout order; this must finish
                        ' before the copy so the bytes reflect the current field values.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        ' Freeing in Finally releases the unmanaged buffer even when marshalling
                        ' or copying throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The byte array is never Nothing at this point, so the conversion takes its
                    ' byte-by-byte path.
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    ' The message box shows the error to the user first; the thrown
                    ' ApplicationException carries only the message and stack trace text, not the
                    ' original exception object.
                    MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Returns a new record built from the string and leaves this instance unchanged. A
            ''' shorter string is first padded with spaces to the full record length, because
            ''' PtrToStructure always reads the whole marshalled size from the buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' A Nothing string is passed through without padding, and a string longer than
                    ' the record is not cut; PtrToStructure reads only the marshalled size, so
                    ' extra characters are ignored. For example "AB" becomes "AB" followed by 220
                    ' spaces.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Fills the new structure's arrays from the buffer in declaration order, so
                    ' the first two characters become DiNo, the next two YrNo, and so on.
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    ' The result already holds its own managed arrays, so the buffer can be
                    ' released before returning.
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    ' Same reporting pattern as AsString: a message box, then an
                    ' ApplicationException built from the message and stack trace text.
                    MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to exactly one character, so the string keeps the byte positions of
            ''' the marshalled layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The size from sHPInt is used only in the Nothing case below.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a string of spaces of that size instead of
                        ' throwing.
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    ' Chr gives the ASCII character for values 0 through 127, so byte 65 becomes
                    ' "A" and byte 32 becomes a space; the string length always equals the array
                    ' length.
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    ' Errors here are shown and rethrown as an ApplicationException, so a failure
                    ' inside AsString reaches the caller as an ApplicationException wrapping this
                    ' text.
                    MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Turns a string into bytes with UTF-16 encoding rather than the
            ''' one-byte-per-character mapping of ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two little-endian bytes per character with no byte
                    ' order mark, so "AB" becomes the four bytes 65, 0, 66, 0.
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    ' Failures are shown in a message box and rethrown as an ApplicationException
                    ' with the message and stack trace text.
                    MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString(), MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure

    End Structure

End Class
