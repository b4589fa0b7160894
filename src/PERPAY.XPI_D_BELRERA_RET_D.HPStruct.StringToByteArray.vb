' Provides part of the nested marshaling structures for XPI_D_BELRERA_RET_D: a UTF-16 byte helper
' for HPStruct, and a QDBIStruct that can turn itself into text and parse itself back. QDBIStruct
' writes by marshaling itself to an unmanaged buffer, copying the bytes and mapping each byte to
' one character. It reads by taking a padded ANSI copy of the string and marshaling that into a
' new structure. Each helper shows a message box on failure and rethrows an ApplicationException
' carrying the message and stack trace.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices
Imports System.Text
Partial Public Class PERPAY
Partial Public Structure XPI_D_BELRERA_RET_D : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
    Partial Private Structure HPStruct
        ''' <summary>
        ''' Encodes str as UTF-16 little-endian with two bytes per character, so "AB" yields 4
        ''' bytes.
        ''' </summary>
        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
                Dim enc As Encoding = New System.Text.UnicodeEncoding()
                Return enc.GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
    End Structure

    'Quick DBI Structure
    Private Structure QDBIStruct
        ''' <summary>
        ''' QDBIStruct's only field, so its marshaled size comes from how a String field is
        ''' marshaled, not from the text it holds.
        ''' </summary>
        Private Dummy As String
        Friend Function AsString() As String
            Try

                Dim d As Integer

                ' One size drives the byte array, the unmanaged buffer and the copy, keeping all
                ' three the same length.
                d = Marshal.SizeOf(Me)
                Dim ar(Marshal.SizeOf(Me) - 1) As Byte

                Dim pnt As IntPtr = Marshal.AllocHGlobal(d)
                Try
                    ' Fills the freshly allocated buffer with this structure before its bytes are
                    ' read out.
                    Marshal.StructureToPtr(Me, pnt, True)
                    Marshal.Copy(pnt, ar, 0, d)
                Finally
                    ' Released in Finally so the buffer is freed even if marshaling or copying
                    ' fails.
                    Marshal.FreeHGlobal(pnt)
                End Try

                Return ByteArrayToString(ar)
            Catch ex As Exception
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
        Friend Function FromString(ByVal str As String) As QDBIStruct
            Try

                Dim d As Integer = Marshal.SizeOf(Me)
                ' A shorter str is padded with spaces to SizeOf(Me) characters, because PtrToStructure
                ' reads that many bytes from the ANSI copy made here.
                Dim pnt As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(d)))
                ' Builds a new QDBIStruct from the unmanaged copy; the instance the method is
                ' called on is not modified.
                Dim ret As QDBIStruct = CType(Marshal.PtrToStructure(pnt, Me.GetType()), QDBIStruct)
                Marshal.FreeHGlobal(pnt)

                FromString = ret
            Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
        Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
            Try
                Dim len As Integer

                ' The size comes from the shared QDBI instance and is used only to blank-fill the
                ' result when byteArray is Nothing.
                len = Marshal.SizeOf(sQDBIInt)
                If byteArray Is Nothing Then
                    Return New String(CChar(Space(1)), len)
                End If

                Dim str As String = ""
                ' Chr maps each byte to one character, so the string is as long as the array.
                For Each b As Byte In byteArray
                    str &= Chr(b).ToString()
                Next

                Return str
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
                ' Same UTF-16 encoding as the HPStruct helper, two bytes per input character.
                Dim enc As Encoding = New System.Text.UnicodeEncoding()
                Return enc.GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_D.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
    End Structure
End Structure
End Class
