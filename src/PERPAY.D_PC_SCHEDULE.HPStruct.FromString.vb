' Rebuilds the HPStruct record nested in D_PC_SCHEDULE from a fixed-width text image. It copies
' the string as ANSI bytes into unmanaged memory and lets the marshaller lay them onto the
' structure's fields. Two shared helpers convert between byte arrays and strings. Every method
' reports a failure in a message box and then rethrows it as an ApplicationException carrying the
' original message and stack trace.
Option Strict Off
Option Explicit On

Imports LorroZo.DB.DBAccess
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure D_PC_SCHEDULE
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Returns a new HPStruct and leaves Me unchanged; only as many bytes as the
            ''' structure's unmanaged size are read, so characters past that length are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                '*** convert data to a structure from a string
                Try

                    Dim iLength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The buffer holds one ANSI byte per character. PtrToStructure reads the
                    ' structure's byte size from it, so a shorter str is first padded with spaces
                    ' to that many characters.
                    Dim zPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLength)))
                    Dim tmp As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(zPtr, Me.GetType())
                    ' A Nothing result becomes the structure's default value, with every field
                    ' zero or empty.
                    Dim st As HPStruct = If(tmp IsNot Nothing, CType(tmp, HPStruct), Nothing)
                    ' PtrToStructure has already copied the fields out of the buffer, so it can be
                    ' released before returning.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(zPtr)
                    Return st
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim iLength As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' With no input, the result is a string of spaces as long as the marshalled
                    ' size of sHPInt.
                    If byteArray Is Nothing Then
                        Return New String(Space(1), iLength)
                    End If

                    Dim builder As New System.Text.StringBuilder

                    ' Each byte becomes one character through Chr, so {65, 66} gives "AB"; values
                    ' above 127 map through the current ANSI code page.
                    For Each singleByte As Byte In byteArray
                        builder.Append(Chr(singleByte))
                    Next

                    Return builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding is UTF-16 little-endian, two bytes per character, so "AB"
                    ' gives the bytes 65, 0, 66, 0.
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

End Class
