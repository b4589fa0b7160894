' Converts a SCREEN_MASTER, whose only stored field is the 16-character Screen, to and from a
' 16-character record. Public AsString places Screen into the Shared HPStruct sHPInt, using spaces
' when it is Nothing, and sHPInt's own AsString marshals it to unmanaged memory and maps each byte
' to one character. Public FromString marshals record text into sHPInt and copies Screen into a
' new SCREEN_MASTER. sHPInt and sQDBIInt are Shared by every SCREEN_MASTER instance and call, and
' GetSize reports their marshaled size. The interface members forward to AsString and FromString,
' and a "QDBI" format name is refused with an ApplicationException.
Imports System.IO
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class MENU
    ''' <summary>
    ''' As a Structure, SCREEN_MASTER is copied on assignment and boxed when StringToObject returns
    ''' it through the interface.
    ''' </summary>
    Public Structure SCREEN_MASTER : Implements TELTANORNetBase.IMasterfileRetriever
                                                                        'Master file For screen catalog entries
        Public Tag As Object
        ''' <summary>
        ''' Tag, ExtraData and IsDirty are not written to the record. FromString's result starts
        ''' with a fresh Object, an empty dictionary and IsDirty False.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' Screen is the whole record: at most sixteen characters reach offsets 0 to 15.
        ''' </summary>
        Public Screen As String

        ''' <summary>
        ''' One 16-byte ByValArray, marshaled as ANSI text with no padding, so Marshal.SizeOf is 16.
        ''' </summary>
        Private Structure HPStruct
            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)>
            Friend Screen() As Char

            ''' <summary>
            ''' Produces the 16-character record by marshaling into a temporary block, copying the
            ''' bytes into an array, freeing the block and converting each byte to a character.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim i As IntPtr = Marshal.AllocHGlobal(iLen)
                    Try
                        ' The Screen array is written as sixteen ANSI bytes, one per character.
                        Marshal.StructureToPtr(Me, i, True)
                        Marshal.Copy(i, arr, 0, iLen)
                    Finally
                        ' Placing the free in the Finally releases the block even when
                        ' StructureToPtr or Copy fails.
                        Marshal.FreeHGlobal(i)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' A blocking message box is shown before a new ApplicationException with the
                    ' same text is thrown. Only the text of the original exception survives.
                    MsgBox("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' Only the type and size of Me are used. Space-padding to 16 turns "LOGIN" into
            ''' "LOGIN" plus 11 spaces, and a string longer than 16 contributes only its first 16
            ''' bytes.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As SCREEN_MASTER.HPStruct
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim retVal As SCREEN_MASTER.HPStruct = CType(Marshal.PtrToStructure(i, Me.GetType), SCREEN_MASTER.HPStruct)
                    ' PtrToStructure has already copied the bytes into a managed array, so freeing
                    ' the block does not affect retVal.
                    Marshal.FreeHGlobal(i)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' Each byte becomes one character through Chr, using the current code page for values
            ''' of 128 and above, so the string has as many characters as there were bytes. A
            ''' Nothing array yields 16 spaces, the shared HPStruct's size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim retVal As String
                    Dim iLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        retVal = New String(CChar(Space(1)), iLen)
                    Else
                        Dim d As New Global.System.Text.StringBuilder

                        For Each b As Byte In byteArray
                            d.Append(Chr(b))
                        Next
                        retVal = d.ToString

                    End If
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New Global.System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure
        ''' <summary>
        ''' Has no record fields. Its marshaled size, which comes from the single String field, is
        ''' what GetSize returns for "QDBI".
        ''' </summary>
        Private Structure QDBIStruct
            Private Dummy As String                                 'structures must have an element,  Marshal will not demarshal structures that have no elements

            Friend Function AsString() As String
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim i As IntPtr = Marshal.AllocHGlobal(iLen)
                    Try
                        Marshal.StructureToPtr(Me, i, True)
                        Marshal.Copy(i, arr, 0, iLen)
                    Finally
                        Marshal.FreeHGlobal(i)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            Friend Function FromString(ByVal str As String) As SCREEN_MASTER.QDBIStruct
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim retVal As SCREEN_MASTER.QDBIStruct = CType(Marshal.PtrToStructure(i, Me.GetType), SCREEN_MASTER.QDBIStruct)
                    Marshal.FreeHGlobal(i)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' The fallback length here comes from sQDBIInt rather than sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim retVal As String
                    Dim iLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        retVal = New String(CChar(Space(1)), iLen)
                    Else
                        Dim d As New Global.System.Text.StringBuilder

                        For Each b As Byte In byteArray
                            d.Append(Chr(b))
                        Next
                        retVal = d.ToString

                    End If
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New Global.System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure
        ''' <summary>
        ''' HPStruct buffer shared by every SCREEN_MASTER, and distinct from the equally shaped
        ''' Screen field in SCREEN_DATA's own sHPInt. AsString writes its only array before
        ''' marshaling, and FromString replaces the whole value.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' VB does not allow a parameterless Sub New on a Structure, so this initializer takes an
        ''' argument it never uses. FromString calls it with Nothing; other ways of creating the
        ''' value leave Tag and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)

        End Sub
        ''' <summary>
        ''' The name goes through Trim and UCase before the match on "QDBI", so "qdbi" also
        ''' matches. Anything else returns the 16-char HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The HPStruct result, 16, is also the length of every string public AsString returns,
            ' since each character marshals to one byte.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function
        ''' <summary>
        ''' Packs Screen into a 16-character record. The QDBI Throw is outside the Try, so it
        ''' reaches the caller without a message box or rewrapping.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
                Case Else
                    Try

                        ' With on the Shared field acts on sHPInt directly, so the assignment
                        ' below survives into sHPInt.AsString.
                        With sHPInt
                            'DECLARE SCREEN CHARACTER 16.
                            If Me.Screen IsNot Nothing Then
                                ' PadRight lengthens "LOGIN" to 16 characters but leaves a longer
                                ' value whole, so VBStrToHPStr receives it together with the count
                                ' 16.
                                .Screen = VBStrToHPStr(Me.Screen.PadRight(16), 16)
                            Else
                                .Screen = VBStrToHPStr(Space(16), 16)
                            End If
                            ' A failure in sHPInt.AsString shows its own message box, and the
                            ' Catch below adds a second one whose text nests the first message.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New ApplicationException("Error in public AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Builds a new SCREEN_MASTER from a record without reading this instance. The QDBI
        ''' rejection sits inside the Try, so it is shown in a message box and rethrown wrapped.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As MENU.SCREEN_MASTER
            Try
                Dim retVal As New MENU.SCREEN_MASTER(Nothing)

                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")

                    Case Else
                        ' The decoded record stays in the shared sHPInt until the next AsString or
                        ' FromString call replaces it.
                        sHPInt = sHPInt.FromString(str)
                        ' New String turns the 16 stored characters, trailing spaces included,
                        ' into text for HPStrToVBStr to convert.
                        retVal.Screen = HPStrToVBStr(New String(sHPInt.Screen))
                End Select
                Return retVal
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_MASTER).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Serializes this instance; obj is not consulted.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The decoded SCREEN_MASTER is boxed into the interface type and is separate from this
        ''' instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

End Class
