' Converts benefit records between managed structures and fixed-length strings that hold the
' record's marshalled bytes, and reports the byte size of each supported layout.
' QDBIStruct.AsString marshals the structure into unmanaged memory, copies the bytes out and turns
' each byte into one character through ByteArrayToString. FromString goes the other way: it pads a
' string to the layout size and marshals its ANSI bytes back into a new structure. BENEFIT_DEF
' holds the record as plain public fields and keeps two shared layout instances that GetSize
' measures. Every helper shows a message box and then rethrows as ApplicationException.
Option Strict On
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure BENEFIT_CTL
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The result has one character per marshalled byte, so its length equals
            ''' Marshal.SizeOf of the structure, and it can be passed back to FromString to rebuild
            ''' the record.
            ''' </summary>
            Friend Function AsString() As String
                Dim result As String
                Try
                    Dim size As Int32
                    size = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim p As IntPtr = Marshal.AllocHGlobal(size)

                    ' The inner Try releases the unmanaged block even when marshalling or copying
                    ' fails, before the outer handler reports the error.
                    Try
                        Marshal.StructureToPtr(Me, p, True)
                        Marshal.Copy(p, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(p)
                    End Try
                    result = ByteArrayToString(arr)
                Catch ex As Exception
                    ' The message box appears before the rethrow, so a failure stops for user
                    ' input first. The new exception carries the original message and stack trace
                    ' only as text, not as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return result
            End Function

            ''' <summary>
            ''' Me supplies only the layout size and type. The decoded record is returned as a new
            ''' value, and the current one is left unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim result As QDBIStruct
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)

                    ' Padding with spaces makes the unmanaged buffer at least as long as the
                    ' layout, so a short string leaves the remaining fields blank. For example, a
                    ' 150-character string against a 200-byte layout gains 50 spaces. Characters
                    ' beyond the layout size are not read into the structure. A Nothing string is
                    ' passed on unpadded.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))

                    result = DirectCast(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return result
            End Function

            ''' <summary>
            ''' Each byte is mapped through Chr, so the result has exactly as many characters as the
            ''' array has bytes. A Nothing array yields a run of spaces as long as the QDBI layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim result As String
                Try
                    Dim size As Integer
                    Dim sTemp As String

                    size = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        sTemp = New String(CChar(Space(1)), size)
                        Return sTemp
                    End If
                    Dim build As New Text.StringBuilder
                    For Each fragment As Byte In byteArray
                        build.Append(Chr(fragment))
                    Next
                    sTemp = build.ToString
                    result = sTemp
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return result
            End Function

            ''' <summary>
            ''' The output has two bytes per character, so its length is twice the string length and
            ''' differs from the one-byte-per-character form used by ByteArrayToString and
            ''' FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim result() As Byte
                Try
                    Dim encoding As New Text.UnicodeEncoding()
                    ' Caution!
                    ' Default Unicode has 2-bytes per character.
                    result = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>BENEFIT_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return result
            End Function


        End Structure

    End Structure

    Partial Public Structure BENEFIT_DEF
        Implements IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DiNo As String
        Public RecType As String
        Public No As String
        ''' <summary>
        ''' The Dr and Cr groups each hold twelve numbered Ob/So pairs. They are plain strings, and
        ''' this structure enforces no length on any of them.
        ''' </summary>
        Public DrOb1 As String
        Public DrSo1 As String
        Public DrOb2 As String
        Public DrSo2 As String
        Public DrOb3 As String
        Public DrSo3 As String
        Public DrOb4 As String
        Public DrSo4 As String
        Public DrOb5 As String
        Public DrSo5 As String
        Public DrOb6 As String
        Public DrSo6 As String
        Public DrOb7 As String
        Public DrSo7 As String
        Public DrOb8 As String
        Public DrSo8 As String
        Public DrOb9 As String
        Public DrSo9 As String
        Public DrOb10 As String
        Public DrSo10 As String
        Public DrOb11 As String
        Public DrSo11 As String
        Public DrOb12 As String
        Public DrSo12 As String
        Public CrOb1 As String
        Public CrSo1 As String
        Public CrOb2 As String
        Public CrSo2 As String
        Public CrOb3 As String
        Public CrSo3 As String
        Public CrOb4 As String
        Public CrSo4 As String
        Public CrOb5 As String
        Public CrSo5 As String
        Public CrOb6 As String
        Public CrSo6 As String
        Public CrOb7 As String
        Public CrSo7 As String
        Public CrOb8 As String
        Public CrSo8 As String
        Public CrOb9 As String
        Public CrSo9 As String
        Public CrOb10 As String
        Public CrSo10 As String
        Public CrOb11 As String
        Public CrSo11 As String
        Public CrOb12 As String
        Public CrSo12 As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Int32

        ''' <summary>
        ''' In this code both shared instances are used only as arguments to Marshal.SizeOf, so only
        ''' their layouts matter, never their field values.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless instance constructor, so this
        ''' overload takes an argument it ignores and allocates Tag and ExtraData. A default
        ''' BENEFIT_DEF leaves both as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' For example, " qdbi " becomes "QDBI" and returns the QDBI size, while "HP" or "MPE"
        ''' returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim result As Integer
            ' The name is trimmed and upper-cased before the comparison. Any other value,
            ' including Nothing, returns the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    result = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message labels this branch GetSizeQDBI and the other branch GetSizeMPE,
                    ' so the text tells which layout failed to measure.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    result = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>BENEFIT_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return result
        End Function
    End Structure
End Class
