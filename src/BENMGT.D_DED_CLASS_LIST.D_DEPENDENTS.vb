' Converts fixed-length masterfile records between packed character buffers and .NET structures,
' with one nested layout for each data format (HP and QDBI). QDBIStruct marshals its fixed-size
' Char arrays to unmanaged memory and back. AsString writes the record to a buffer and turns each
' byte into one character. FromString pads a string to the record length, copies it out as ANSI
' bytes and reads the structure back. D_DEPENDENTS holds one dependent record as public fields
' plus caller slots, and GetSize picks the QDBI or HP record length from a format name. Each
' helper shows a failure in a modal message box before rethrowing it as an ApplicationException.
Option Strict On
Option Explicit On
Imports LorroZo.TELTANORNetBase

Partial Public Class BENMGT

    Partial Public Structure D_DED_CLASS_LIST
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure HPStruct
            'the Physical implementation for a masterfile structure (NO private variables are allowed in this structure; ONLY internal types (ie. all "Dim" must be "Dim" and not "Private Dim")
            '  (OK to add) Local functions for manipulating strings and conversions
            '  (OK to add) this is for internal use 
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                ' Each byte becomes one character through Chr, so the result is as long as the
                ' array, and Chr reads bytes above 127 through the current code page. Nothing
                ' instead yields a blank string as long as the marshaled size of sHPInt.
                Try
                    Dim iStrLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), iStrLen)
                    Dim sNewStr As New System.Text.StringBuilder()
                    For Each byteItem In byteArray
                        sNewStr.Append(Chr(byteItem))
                    Next
                    Return sNewStr.ToString()
                Catch ex As Exception
                    ' Only the message and stack trace text reach the new ApplicationException,
                    ' and the original exception is not attached as its InnerException.
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding is UTF-16 little-endian, which gives two bytes per
                    ' character, so "AB" becomes 4 bytes. ByteArrayToString reads one character
                    ' per byte, so the two helpers are not inverses. A Nothing argument makes
                    ' GetBytes throw, and that exception is reported and rethrown.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str) ' convert to byte array
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' The six Char arrays marshal in declaration order as fixed runs of 3+4+2+8+8+8 = 33
        ''' characters. With no layout attribute, the default ANSI marshaling stores one byte per
        ''' character, so Marshal.SizeOf gives 33 and AsString returns a 33-character string.
        ''' </summary>
        Private Structure QDBIStruct
            'the Physical implementation for a masterfile structure (NO private variables are allowed in this structure; ONLY internal types (ie. all "Dim" must be "Dim" and not "Private Dim")
            '  (OK to add) Local functions for manipulating strings and conversions
            '  (OK to add) this is for internal use
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
            Friend BclDist() As Char     ' PIC X(3)
            ''' <summary>
            ''' Changing any SizeConst or the field order shifts every later slice and changes the
            ''' record length that AsString and FromString depend on.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BclVdNo() As Char     ' PIC X(4)
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BclClass() As Char     ' PIC X(2)
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BclAuditDate() As Char     ' PIC X(8)
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BclAuditTime() As Char     ' PIC X(8)
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BclAuditId() As Char     ' PIC X(8)

            Friend Function AsString() As String
                Try
                    ' The size comes from the marshaled layout, not from the managed arrays, so
                    ' the buffer always holds exactly one record.
                    Dim strLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(strLen)
                    Try
                        ' The structure is written into unmanaged memory and then copied byte for
                        ' byte into arr, which sizes the string to the record length.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, strLen)
                    Finally
                        ' FreeHGlobal runs in the Finally block, so the unmanaged buffer is
                        ' released even when marshaling or copying throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Me supplies only the size and type, and it is never changed. Callers must use the
            ''' returned value. For example, FromString("ABC") pads the text to 33 characters, so
            ''' BclDist gets "ABC" and every other field gets spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As D_DED_CLASS_LIST.QDBIStruct
                Try
                    Dim strLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    If str IsNot Nothing AndAlso str.Length < strLen Then str = str.PadRight(strLen)
                    ' StringToHGlobalAnsi converts the text through the system ANSI code page into
                    ' a new unmanaged buffer, which is freed right after the structure is read.
                    Dim strPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str)
                    ' PtrToStructure reads SizeOf(Me) bytes from the ANSI copy, so a shorter str is
                    ' padded with spaces to the record length. Each Char array is filled from its own fixed
                    ' slice, in declaration order.
                    Dim ms As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(strPtr, Me.GetType), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(strPtr)
                    Return ms
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' This mirrors the HP helper but sizes the blank result for Nothing from
                    ' sQDBIInt, which is 33 spaces for the layout above.
                    Dim iStrLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), iStrLen)
                    Dim sNewStr As New System.Text.StringBuilder()
                    For Each byteItem In byteArray
                        sNewStr.Append(Chr(byteItem))
                    Next
                    Return sNewStr.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' This is the same UTF-16 conversion as in HPStruct, two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str) ' convert to byte array
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>D_DED_CLASS_LIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure


    Partial Public Structure D_DEPENDENTS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData stay Nothing unless the New(String) constructor runs, so callers must
        ''' check them before use on a default-initialized value.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public BdpDiSsn As String
        Public BdpSsn0 As String
        Public BdpSsn As String
        Public BdpDepSsn0 As String
        Public BdpDepSsn As String
        Public BdpName As String
        Public BdpSex As String
        ''' <summary>
        ''' DateTime fields default to DateTime.MinValue and string fields to Nothing until they are
        ''' assigned.
        ''' </summary>
        Public BdpBirthDate As DateTime
        Public BdpRelation As String
        Public BdpDateStart As DateTime
        Public BdpDateEnd As DateTime
        Public BdpCobra As String
        Public BdpMiscFlag2 As String
        Public BdpOtherCov As String
        Public BdpMiscFlag4 As String
        Public BdpMiscFlag5 As String
        Public BdpMiscFlag6 As String
        Public BdpRfuFlag4 As String
        Public BdpAuditDate As DateTime
        Public BdpAuditTime As Integer
        Public BdpAuditId As String
        Public BdpLastName As String
        Public BdpFirstName As String
        Public BdpMidInit As String
        Public BdpRfu As String

        ''' <summary>
        ''' The shared instances exist so that Marshal.SizeOf can measure each layout without
        ''' building a new record on each call.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless constructor, so the ignored
        ''' string argument is what makes this initializer callable. New D_DEPENDENTS() skips it and
        ''' leaves every field at its default.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The result is a byte count from Marshal.SizeOf on the shared layout instance. For
        ''' example, "qdbi " selects QDBI, while "HP", "MPE" or any unknown name selects HP.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The text is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects
            ' the QDBI layout. Any other value, including Nothing or an empty string,
            ' returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf fails only when the layout cannot be marshaled. That failure is shown
                    ' and then rethrown, so no size is returned.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>BENMGT and structure>D_DEPENDENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>BENMGT and structure>D_DEPENDENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Both branches run the same SizeOf measurement on different layouts. The
                    ' error texts name the branch, which helps tell the two failures apart.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>BENMGT and structure>D_DEPENDENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>BENMGT and structure>D_DEPENDENTS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure


End Class
