' Converts a deduction-history record between one fixed-width text string and a set of
' fixed-length character fields by copying a nested layout structure through unmanaged memory. The
' two interface methods pass the call and its format string to AsString and FromString overloads
' on D_DED_HISTORY. HPStruct declares the byte layout and has its own parameterless AsString and
' FromString. AsString writes the fields into an unmanaged buffer and turns each byte into one
' character. FromString pads the text to the layout size and reads the fields back from it. Every
' routine shows a message box on failure and then throws an ApplicationException.
Imports LorroZo.DBConnect
Imports LorroZo.TELTANORNetBase
Imports LorroZo.Shared
Imports System.Data.Odbc
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class PERPAY

    Partial Public Structure D_DED_HISTORY
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Meets the interface contract by returning the fixed-width text that this instance's
        ''' AsString overload builds for the given format string.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses str through the FromString overload that takes a format string and returns the
        ''' result as the interface type, so callers can rebuild a record without knowing its
        ''' concrete type.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Declares the record's byte layout: fields marshal in declaration order and each is a
        ''' fixed-length Char array, so every field sits at a fixed offset. Structures default to
        ''' ANSI marshalling, so each Char takes one byte and the sizes add up to 250 bytes.
        ''' Reordering, adding or resizing a field moves the offset of every field after it.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' The first four fields take 2, 1, 9 and 8 bytes, so the field after them starts at
            ''' offset 20.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PdhSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend PdhSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PdhWrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhDatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhDatePerStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhDatePerEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhDateChanged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhOperId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhDedSched_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhDedSched_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhDedSched_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhDedSched_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhDedSched_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhDedSched_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhDedCode_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhDedCode_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhDedCode_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhDedCode_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhDedCode_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhDedCode_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmpeAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmpeAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmpeAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmpeAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmpeAmt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmpeAmt_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmprAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmprAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmprAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmprAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmprAmt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmprAmt_6() As Char
            ''' <summary>
            ''' Each of the six rule slots takes a 2-byte rule, a 1-byte field and a 1-byte flag, so
            ''' the six groups together span 24 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhRule1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PdhDecBal1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PdhFlagRfu1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhRule2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PdhDecBal2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PdhFlagRfu2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhRule3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PdhDecBal3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PdhFlagRfu3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhRule4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PdhDecBal4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PdhFlagRfu4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhRule5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PdhDecBal5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PdhFlagRfu5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhRule6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PdhDecBal6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PdhFlagRfu6() As Char
            ''' <summary>
            ''' The numbered fields form six parallel slots: fields that share a suffix belong to
            ''' the same slot, and each group of six fields is contiguous in the layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhSubj_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhSubj_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhSubj_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhSubj_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhSubj_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhSubj_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhType_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhType_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhType_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhType_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhType_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PdhType_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhBalAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhBalAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhBalAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhBalAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhBalAmt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhBalAmt_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmpePct_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmpePct_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmpePct_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmpePct_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmpePct_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmpePct_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmprPct_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmprPct_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmprPct_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmprPct_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmprPct_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PdhEmprPct_6() As Char
            ''' <summary>
            ''' Serialises the structure by marshalling it into unmanaged memory and reading the raw
            ''' bytes back, so the string has one character per layout byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf gives the unmanaged size, which is the sum of the SizeConst
                    ' values, so the byte array and the buffer are both exactly one record wide.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        ' StructureToPtr copies each Char array into its fixed slot in the buffer.
                        ' Copying the buffer out before the Finally block runs is required,
                        ' because FreeHGlobal frees the memory.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' With the 250-byte layout this returns a 250-character string, and the first
                    ' two characters come from PdhDiSsn.
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    ' Shows the error to the user first and then rethrows it as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Rebuilds a structure from text by copying it into unmanaged memory as ANSI bytes and
            ''' marshalling those bytes back into the fields. The result is a new value, and the
            ''' current instance is left unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' Padding with spaces makes the ANSI buffer at least one record long, so a
                    ' short input such as 10 characters yields 240 trailing blank bytes.
                    ' Characters past the layout size are never read.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure cuts the buffer into the field arrays using the same offsets
                    ' that AsString writes, so text produced by AsString parses back into the same
                    ' fields.
                    Dim retStruct As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return retStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into one character with Chr, so the output length equals the input
            ''' length. A missing array instead yields a string of spaces whose length is the
            ''' marshalled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    ' The Nothing branch returns a blank record-sized string instead of failing,
                    ' so callers always get text of a usable length.
                    If (byteArray Is Nothing) Then
                        Return New String(CChar(Space(1)), size)
                    Else
                        Dim sb As New StringBuilder()
                        ' Chr maps each byte value to a character one at a time, which keeps each
                        ' character at the same position as its byte in the layout.
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next b
                        Return sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes text as UTF-16, which produces two bytes per character. A 250-character
            ''' record therefore becomes 500 bytes, not the one byte per field character that the
            ''' marshalled layout uses.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    ' Like the other routines, it shows the failure in a message box first and
                    ' then throws an ApplicationException with the same text, so callers receive
                    ' that type instead of the original exception.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_DED_HISTORY.  message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

End Class
