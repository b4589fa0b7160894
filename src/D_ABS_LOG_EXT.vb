Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Text
Partial Public Class PERPAY

    ' begin structure D_ABS_LOG_EXT
    Partial Public Structure D_ABS_LOG_EXT
        Implements IMasterfileRetriever

#Region "Structures used for both QDBI and MPE data files"

        Partial Private Structure QDBIStruct
            'QDBI1
            'D_ABS_LOG_EXT(D-ABSENCE-LOG-NEW)

            Friend Function AsString() As String
                Try
                    Dim size As Integer
                    Dim Arr() As Byte
                    Dim ptr As IntPtr

                    'get the len of THIS structure
                    size = Marshal.SizeOf(Me)
                    'allocate c array  to be same size
                    ReDim Arr(Marshal.SizeOf(Me) - 1)
                    'Allocate a global memory area to hold the structure.
                    'It is allocated on a 32 bit boundary.
                    ptr = Marshal.AllocHGlobal(size)
                    'copy THIS into an IntPtr region (ptr) 
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        'copy IntPtr data into managed byte array
                        Marshal.Copy(ptr, Arr, 0, size)
                        'free the allocation we alloc above
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    'no we can convert the byte array to a string.
                    AsString = ByteArrayToString(Arr)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim size As Integer
                    Dim ptr As IntPtr
                    Dim obj As QDBIStruct


                    'get the len of THIS structure
                    size = Marshal.SizeOf(Me)
                    'copy string into mpe string buffer
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    'now copy data into this instance
                    obj = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    'free the allocation
                    Marshal.FreeHGlobal(ptr)
                    'return this data
                    FromString = obj
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            'convert byte array to string
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Integer, c As Byte, str As String
                    size = Marshal.SizeOf(sQDBIInt)
                    'if byteArray is nothing, return empty string
                    If byteArray Is Nothing Then Return New String(Chr(32), size)
                    str = ""
                    For Each c In byteArray
                        str = str & Chr(c).ToString
                    Next
                    Return str

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            'convert string to byte array
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region

    End Structure
End Class
