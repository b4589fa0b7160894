Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    ''' <summary>
    ''' Structure to hold record from PCAREC
    ''' </summary>
    Partial Public Structure PCAREC
        Implements IMasterfileRetriever
        ''' <summary>
        ''' convert object to string using provided DataFormatString string
        ''' </summary>
        ''' <param name="obj"></param>
        ''' <param name="DataFormatString"></param>
        ''' <returns></returns>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' convert string to object using provided DataFormatString string
        ''' </summary>
        ''' <param name="str"></param>
        ''' <param name="DataFormatString"></param>
        ''' <returns></returns>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
        '''<summary>
        ''' Class to manage the interaction of data between this .NET structure/class containing data elements, and native .NET type class
        ''' </summary>
        Private Structure HPStruct
            '''<summary>
            ''' utility function for making marshalling calls to convert elements to byte array, used by AsString method
            ''' </summary>
            Friend Function AsString() As String
                Dim bArray() As Byte
                Dim strRet As String
                Dim constSize As Integer
                Dim aMem As IntPtr
                Try
                    constSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim bArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    aMem = System.Runtime.InteropServices.Marshal.AllocHGlobal(constSize)
                    ' This lays the fields out in their native form. For example, the two
                    ' Chars of PcaDiNo become two ANSI bytes.
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, aMem, True)
                        ' The bytes are copied into managed memory before the native buffer is
                        ' freed on the next line.
                        System.Runtime.InteropServices.Marshal.Copy(aMem, bArray, 0, constSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(aMem)
                    End Try
                    strRet = ByteArrayToString(bArray)

                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PCAREC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    ' Callers get an ApplicationException whose text carries the message and
                    ' stack trace, rather than the original exception type.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PCAREC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try

                Return strRet
            End Function
            Friend Function FromString(str As String) As HPStruct
                Dim sh As HPStruct
                Dim strResult As HPStruct
                Dim constSize As Integer
                Dim ptr As IntPtr
                Try
                    constSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is written as ANSI bytes, one per character, so character
                    ' positions in str match field offsets in the record.
                    ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(constSize)))
                    ' PtrToStructure reads the record's byte size from the ANSI copy of str
                    ' into a new value, so a shorter str is first padded with spaces to that many
                    ' characters. After this the native buffer is no longer needed and can be freed.
                    sh = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    strResult = sh

                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PCAREC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PCAREC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
                Return strResult
            End Function
            '''<summary>
            ''' Utility function to convert Byte Array to string
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim strSubj As String
                Dim lSize As Integer

                Try

                    lSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' With no bytes, a string of lSize spaces is returned instead, so callers
                    ' still get a fixed-length record.
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), lSize)
                        Exit Function
                    End If
                    strSubj = ""
                    ' Each byte becomes one character, so the result is as long as the
                    ' record's byte size. For example, a 2-byte record gives a 2-character
                    ' string.
                    For Each c As Byte In byteArray
                        strSubj = strSubj & Chr(c).ToString
                    Next c

                    ByteArrayToString = strSubj
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PCAREC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PCAREC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try

            End Function
            '''<summary>
            ''' Utility function to convert string to Byte Array
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding gives two bytes per character, unlike the single-byte
                    ' ANSI form used by AsString and FromString.
                    Dim encoding As System.Text.Encoding = New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)

                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PCAREC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PCAREC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            '''<summary>Structure to hold character array value of 2 bytes</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaDiNo() As Char

        End Structure
    End Structure


End Class
