' Converts fixed-layout record structures to and from flat strings, one character per byte, and
' reports the byte size of the layout chosen by a data-format name. QDBIStruct round-trips itself
' through unmanaged memory. AsString copies its marshaled bytes into a string. FromString pads a
' string to the marshaled size and reads a structure back from its ANSI bytes. D_OP_PROFILE holds
' profile fields in managed form and keeps shared default layout instances only so their sizes can
' be measured. Every method that catches an error shows a message box and then throws an
' ApplicationException carrying the message and stack trace text.
Imports System
Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase
Imports System.Text

Partial Public Class SYSCTL
    Partial Public Structure D_MODULE
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf(Me) gives the unmanaged size of this layout and sets both the
                    ' byte array and the buffer length, so AsString returns exactly that many
                    ' characters.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' Copy moves all size bytes out of the unmanaged buffer into arr, and the
                        ' Finally frees the buffer even if copying fails.
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim structsize As Integer = Marshal.SizeOf(Me)
                    Dim tempHandle As IntPtr
                    ' PtrToStructure reads Marshal.SizeOf bytes from this buffer, so a shorter
                    ' string is first padded with spaces to that many characters.
                    tempHandle = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structsize)))
                    Dim obj_of_struct_type As Object
                    ' PtrToStructure reads structsize bytes from the ANSI form of the padded
                    ' string, so each character becomes one byte of the layout; for a 10-byte
                    ' layout, "AB" is read as "AB" followed by eight spaces.
                    obj_of_struct_type = Marshal.PtrToStructure(tempHandle, Me.GetType())
                    Dim lHold As QDBIStruct
                    ' A Nothing result becomes a default QDBIStruct instead of being unboxed.
                    lHold = If(obj_of_struct_type Is Nothing, New QDBIStruct, CType(obj_of_struct_type, QDBIStruct))
                    Marshal.FreeHGlobal(tempHandle)
                    Return lHold
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' iLen is the QDBI layout size, used only to build the all-space result when
                    ' byteArray is Nothing.
                    Dim iLen As Integer = Marshal.SizeOf(SYSCTL.D_MODULE.sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), iLen)
                    End If
                    Dim sb As New StringBuilder
                    ' Each byte maps to one character through Chr, so the string length equals the
                    ' byte count and FromString can read the characters back at the same
                    ' positions.
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New System.Text.UnicodeEncoding
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian output, two bytes per
                    ' character, so a 5-character string gives 10 bytes.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure D_OP_PROFILE : Implements TELTANORNetBase.IMasterfileRetriever
        Public Tag As Object
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)

        Public IsDirty As Boolean
        Public OppUserId As String
        Public OppProfileName As String
        Public OppAuditId As String
        Public OppAuditDate As DateTime
        Public OppAuditTime As Integer
        <ArraySize(19), VBFixedArray(19)> Public OppMiscFlag() As String '20 x 1 = 20


        ''' <summary>
        ''' dummy is never read; a constructor with a parameter lets callers get an instance with
        ''' Tag, ExtraData and the flag array allocated, which a default structure value leaves as
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)

            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
            ' ReDim with upper bound 19 makes 20 elements, indices 0 to 19, matching the ArraySize
            ' and VBFixedArray attributes and the 20 x 1 note.
            ReDim OppMiscFlag(19)

        End Sub


        ''' <summary>
        ''' These shared default instances exist so that GetSize can pass a value to Marshal.SizeOf,
        ''' and their field contents are never read here.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing

        Private Shared sQDBIInt As QDBIStruct = Nothing

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased before the comparison, so "qdbi" also matches;
            ' any other value, including Nothing, returns the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' Only the caught exception's message and stack trace text go into the new
                    ' exception, and the original is not attached as its inner exception.
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_OP_PROFILE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

    End Structure


End Class
