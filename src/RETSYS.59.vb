' Converts records between fixed-width text and marshalled structures for two partial structures
' in RETSYS. For M_RCA_LIMIT, the nested QDBIStruct turns a string into a new structure by copying
' it into unmanaged memory and reading the layout back, and also has helpers that turn strings
' into bytes and bytes into strings. For M_RCA_PSEUDOCODE, GetSize reports the marshalled size of
' the QDBI or HP layout, and the constructor sets up Tag, ExtraData and the two arrays. Every
' helper reports a failure in a message box and then throws an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class RETSYS

#Region " Record Definitions "

#Region " Codbank for:   MASTERFILE "

    Partial Public Structure M_RCA_LIMIT
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Builds a new structure from text and leaves the current instance unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try


                    ' The text is padded with spaces to the marshalled size, so the copied ANSI
                    ' buffer covers the whole layout; for a size of 10, "AB" becomes "AB" and
                    ' eight spaces. Longer text is not cut, and only the first strSize bytes are
                    ' read.
                    Dim strSize As Integer = Marshal.SizeOf(Me)
                    Dim strMemPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(strSize)))
                    Dim NewStruct As QDBIStruct = CType(Marshal.PtrToStructure(strMemPtr, Me.GetType), QDBIStruct)

                    Marshal.FreeHGlobal(strMemPtr)

                    Return NewStruct

                Catch ex As Exception
                    ' The new exception carries the original message and stack trace as text, not
                    ' as an inner exception.
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Maps each byte to one character through Chr, so the result has as many characters as
            ''' the array has bytes; {65, 66} gives "AB". A Nothing array gives spaces, as many as
            ''' the marshalled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    Dim strSize = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), strSize)
                    End If
                    Dim Str As String = ""
                    For Each byt As Byte In byteArray
                        Str &= Chr(byt).ToString
                    Next
                    Return Str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so "AB" gives four bytes {65, 0, 66,
            ''' 0}, not the two bytes that ByteArrayToString would read back as "AB".
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_LIMIT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure

#End Region

#Region " Codbank for:   MASTERFILE "

    Partial Public Structure M_RCA_PSEUDOCODE
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Only New(String) creates Tag and ExtraData; a structure made with its default value
        ''' leaves both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' The value is trimmed and upper-cased first, so "qdbi" also picks that layout. Any
            ' other value, including Nothing, returns the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Returns the marshalled byte size of the sQDBIInt layout.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' A Visual Basic structure cannot declare its own parameterless Sub New, so a parameter is
        ''' needed; dummy itself is never read.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim takes the upper bound, so MrpRs gets 5 elements (0 to 4) and MrpPayType gets
            ' 20 (0 to 19).
            ReDim MrpRs(4)
            ReDim MrpPayType(19)

        End Sub

    End Structure

#End Region

#End Region

End Class
