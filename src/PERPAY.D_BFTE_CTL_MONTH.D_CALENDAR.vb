' Packed record layouts are converted between a fixed-size binary image and a string holding one
' character per byte, and each layout can report its size. AsString marshals the QDBI structure
' into unmanaged memory, copies the bytes out and turns each byte into a character. FromString
' goes the other way: it widens the string to the layout size and rebuilds a structure from its
' ANSI bytes. D_CALENDAR holds one calendar record's fields and keeps shared layout instances only
' to read their marshalled sizes. Every helper shows a message box, then rethrows any failure as
' an ApplicationException carrying the message and stack trace.
Option Strict Off
Option Explicit On

Imports TELTANOR.QSSFW

Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.UnicodeEncoding

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure D_BFTE_CTL_MONTH :
        Implements IMasterfileRetriever
        ' database structures
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The result has exactly SizeOf(Me) characters, one per marshalled byte, which is the
            ''' length FromString pads to; a 40-byte layout, for example, yields a 40-character
            ''' string.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim iSize As Integer
                    iSize = SizeOf(Me)

                    Dim byteArray(0 To SizeOf(Me) - 1) As Byte
                    Dim buffer As IntPtr
                    buffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(iSize)
                    Try
                        ' StructureToPtr writes the fields in the same marshalled layout that
                        ' SizeOf measures, so exactly iSize bytes of the buffer are filled before
                        ' Copy reads them.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, buffer, True)
                        System.Runtime.InteropServices.Marshal.Copy(buffer, byteArray, 0, iSize)
                        ' The buffer is freed after Copy has taken the bytes out, or here
                        ' in the Finally when marshalling throws.
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
                    End Try

                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & ex.Message.ToString & "<stacktrace>" & _
                        ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new structure and leaves Me unchanged; Me supplies only the size and the
            ''' type to rebuild, and the characters become bytes through the system ANSI code page
            ''' before the structure is read.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim iSize As Integer
                    iSize = SizeOf(Me)
                    Dim bufferStr As IntPtr
                    ' A Nothing string is passed on without padding, and a longer string is not
                    ' cut; because PtrToStructure reads only the first iSize bytes, a 50-character
                    ' string for a 40-byte layout has its last 10 characters ignored.
                    bufferStr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' PtrToStructure reads SizeOf(Me) bytes from the buffer, so a shorter string is
                    ' first padded with spaces to that many characters, the length of AsString output.
                    Dim result As QDBIStruct = _
                        DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(bufferStr, Me.GetType), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(bufferStr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & ex.Message.ToString & "<stacktrace>" & _
                        ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Each byte becomes Chr of its value, so n bytes give an n-character string; a Nothing
            ''' array instead gives a run of spaces as long as the marshalled size of the shared
            ''' sQDBIInt instance.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    Dim iSize As Integer
                    iSize = SizeOf(sQDBIInt)

                    If (byteArray Is Nothing) Then
                        ' Space(1) is a one-character string, which Option Strict Off lets convert
                        ' to the space character that the String constructor repeats iSize times.
                        Return New String(Space(1), iSize)
                    Else
                        Dim strTemp As System.Text.StringBuilder = New System.Text.StringBuilder
                        For Each [byVal] As Byte In byteArray
                            strTemp.Append(Chr([byVal]))
                        Next
                        Return strTemp.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & ex.Message.ToString & "<stacktrace>" & _
                        ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian bytes, two per character, so "AB"
            ''' becomes four bytes, unlike the one byte per character that ByteArrayToString maps
            ''' back from.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_BFTE_CTL_MONTH.  message>" & ex.Message.ToString & "<stacktrace>" & _
                        ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
    Partial Public Structure D_CALENDAR :
        Implements IMasterfileRetriever
        ' member variables for standard "Retriever" properties
        Public Tag As Object
        ''' <summary>
        ''' Holds arbitrary named values alongside the fixed fields, and is Nothing unless the
        ''' parameterised constructor or other code sets it.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ' member variables specific to this master file
        Public DiNo As String
        Public YrNo As String
        Public Calendar As String
        Public Dist As String
        Public Year As String
        Public Name As String
        Public ContractFrom As Integer
        Public ContractTo As Integer
        Public WorkDays As Double
        Public HoursPerDay As Double
        Public MonthsPerYear As Double
        <ArraySize(365)>
        Public Day() As String
        Public StartDate As Date
        Public EndDate As Date
        Public Rfu As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
        ' database structures
        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' These shared instances are only passed to SizeOf here, so their field values have no
        ''' effect on the sizes reported.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' A structure cannot declare a parameterless constructor, so this one takes a parameter it
        ''' never reads; a value made with New D_CALENDAR() leaves Tag, ExtraData and Day as
        ''' Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim sets the upper bound, which gives indices 0 through 365, or 366 elements in
            ' all.
            ReDim Day(365)
        End Sub
        ''' <summary>
        ''' Returns the byte size of one record in the chosen layout, measured from that layout's
        ''' shared instance.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' The format is trimmed and upper-cased, so "qdbi" also picks the QDBI size; any other
            ' value reports the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_CALENDAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_CALENDAR.  message>" & ex.Message.ToString & "<stacktrace>" & _
                                                          ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_CALENDAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_CALENDAR.  message>" & ex.Message.ToString & "<stacktrace>" & _
                                                          ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
End Class
