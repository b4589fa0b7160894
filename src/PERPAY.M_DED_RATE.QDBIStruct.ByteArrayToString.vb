' Converts between strings, byte arrays and the marshaled QDBI record layout for deduction-rate
' records. FromString copies a string into unmanaged memory and reads it back as a QDBIStruct, so
' the characters of the string map onto the structure's fields by its marshaling layout. The two
' shared helpers turn bytes into characters and characters into bytes. Each method shows a message
' box on failure and then rethrows as ApplicationException, so callers get both a dialog and an
' exception.
Imports TELTANOR.TELTANORNetBase
Imports System.Data.SqlClient
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY


    Partial Public Structure M_DED_RATE
        Implements IMasterfileRetriever


        ' private hpstruct and qdbistruct  (no need to duplicate hpstruct if it is exactly as qdbistruct)
        Partial Private Structure QDBIStruct
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The size is used only to build the blank result when the array is Nothing.
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return (New String(CChar(Space(1)), iSize))
                    End If

                    Dim s As String = ""
                    For Each b As Byte In byteArray
                        ' Chr maps each byte to one character, so an n-byte array gives an
                        ' n-character string.
                        s &= Chr(b).ToString
                    Next

                    Return s
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    ' UnicodeEncoding writes UTF-16 little-endian with two bytes per character, so
                    ' "AB" yields 4 bytes.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim biSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Padding to the structure size makes the unmanaged buffer cover every field.
                    ' For example, with a size of 10, "AB" becomes "AB" followed by 8 spaces.
                    ' PadRight never shortens, so longer strings pass through whole, and the text
                    ' is stored as ANSI.
                    Dim pstr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(biSize)))
                    Dim retVal As QDBIStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(pstr, Me.GetType), QDBIStruct)

                    ' The buffer is freed only after PtrToStructure has copied its contents into
                    ' the managed retVal.
                    Runtime.InteropServices.Marshal.FreeHGlobal(pstr)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure


End Class
