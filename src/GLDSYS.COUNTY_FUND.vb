' Converts between raw record bytes and strings for the QDBI layout of COUNTY_FUND through two
' private helpers. Both report any failure in a message box and then throw an ApplicationException
' that carries the original message and stack trace, so callers still see the error.
Option Strict Off
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Data.OleDb

Imports LorroZo.QSSNETBase
Imports LorroZo.QSSNETShared


Partial Public Class GLDSYS
    '
    Partial Structure COUNTY_FUND
        Implements IMasterfileRetriever
        Partial Private Structure QDBIStruct
            '
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    Dim iStructSize As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A Nothing array yields a string of spaces as long as the marshaled size of
                    ' sQDBIInt, so a missing record still has full record width; an empty array
                    ' yields an empty string instead.
                    If (byteArray Is Nothing) Then Return New String(CType(Space(1), Char), iStructSize)
                    Dim sb As StringBuilder = New StringBuilder
                    For Each b As Byte In byteArray
                        ' Each byte becomes exactly one character through Chr, which maps values
                        ' above 127 through the current code page, so the string length equals the
                        ' array length.
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    ' The message box comes first and the throw still follows, so failures are
                    ' never silently swallowed.
                    MsgBox("Error in ByteArrayToString." & "  Class>" &
                        "GLDSYS" & " and structure>" & "COUNTY_FUND" &
                        ".  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString." &
                        "  Class>" & "GLDSYS" & " and structure>" & "COUNTY_FUND" &
                        ".  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            '
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    ' UnicodeEncoding writes UTF-16 little-endian, two bytes per character, so
                    ' "AB" becomes 4 bytes, twice the width ByteArrayToString reads back per
                    ' character; a Nothing string makes GetBytes throw, which lands in the Catch.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray." & "  Class>" &
                        "GLDSYS" & " and structure>" & "COUNTY_FUND" &
                        ".  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray." &
                        "  Class>" & "GLDSYS" & " and structure>" & "COUNTY_FUND" &
                        ".  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        '
    End Structure
    '
End Class
