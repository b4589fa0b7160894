' Packs and unpacks one D_MACRO_DEF record, an 84-character text image in which McMacro, McSeq,
' McMacroType and McMacroCmd start at offsets 0, 8, 10 and 12. Public AsString writes the public
' fields into the Shared HPStruct sHPInt, whose own AsString marshals it and maps every byte to a
' character. Public FromString marshals an incoming string into sHPInt and reads the arrays out
' into a new D_MACRO_DEF. McSeq is the one numeric field: it leaves through VarToHPUnsignedNum
' with arguments 2 and 0 and returns through HPUnsignedNumToVar with 0. Every instance and call
' shares sHPInt and sQDBIInt, and the format name "QDBI", after Trim and UCase, is refused with an
' ApplicationException.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class MENU
    ''' <summary>
    ''' A D_MACRO_DEF is a value type, so assignment copies all its fields, and StringToObject hands
    ''' it back boxed behind IMasterfileRetriever.
    ''' </summary>
    Public Structure D_MACRO_DEF : Implements TELTANORNetBase.IMasterfileRetriever
                                                                        'Definition of commands making up a macro

        Public Tag As Object
        ''' <summary>
        ''' Neither this dictionary nor IsDirty is written to the record. A value from FromString
        ''' gets a new empty dictionary and IsDirty False, whatever the calling instance held.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ' **Key Data Passed by caller**
        Public McMacro As String '             KEY PIC X(8)
        ''' <summary>
        ''' McSeq is an Integer in memory but occupies two characters of the record. Encoding and
        ''' decoding go through VarToHPUnsignedNum and HPUnsignedNumToVar, so its usable range is
        ''' whatever those helpers can place in two characters.
        ''' </summary>
        Public McSeq As Integer '              KEY PIC 9(4)
        Public McMacroType As String '         PIC X(2)
        Public McMacroCmd As String '          PIC X(72)

        ''' <summary>
        ''' The struct marshals sequentially with one ANSI byte per character and no padding.
        ''' Marshal.SizeOf is therefore 8 + 2 + 2 + 72 = 84, and each field's offset is the sum of
        ''' the widths declared before it.
        ''' </summary>
        Private Structure HPStruct
            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McMacro() As Char

            ''' <summary>
            ''' The sequence number gets two characters here. The width argument passed to
            ''' VarToHPUnsignedNum in public AsString has to stay in step with this SizeConst.
            ''' </summary>
            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend McSeq() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend McMacroType() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=72)>
            Friend McMacroCmd() As Char

            ''' <summary>
            ''' Returns exactly SizeOf characters. It marshals into a temporary unmanaged block,
            ''' copies the bytes out, frees the block in the Finally, and then turns each byte into
            ''' one character.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim i As IntPtr = Marshal.AllocHGlobal(iLen)
                    Try
                        ' The arrays are written in declaration order, so McSeq's two characters
                        ' occupy bytes 8 and 9 of the 84.
                        Marshal.StructureToPtr(Me, i, True)
                        Marshal.Copy(i, arr, 0, iLen)
                    Finally
                        Marshal.FreeHGlobal(i)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The user sees a blocking message box, and the caller then gets a new
                    ' ApplicationException carrying the same text but not the original exception
                    ' object.
                    MsgBox("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' Padding to 84 with spaces means a short record still yields complete fields. For
            ''' example, "SETUP" gives McMacro "SETUP   " and leaves McSeq, McMacroType and
            ''' McMacroCmd blank. Characters past the 84th reach the unmanaged block but are never
            ''' read into a field.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As D_MACRO_DEF.HPStruct
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim retVal As D_MACRO_DEF.HPStruct = CType(Marshal.PtrToStructure(i, Me.GetType), D_MACRO_DEF.HPStruct)
                    ' PtrToStructure has already copied the bytes into new managed arrays owned by
                    ' retVal, so releasing the block here leaves the returned struct intact.
                    Marshal.FreeHGlobal(i)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' Chr maps each byte to a single character, so 84 bytes give 84 characters; values of
            ''' 128 and above follow the current code page. A Nothing array instead gives 84 spaces,
            ''' the size of the shared HPStruct.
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
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New Global.System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure
        ''' <summary>
        ''' Carries no record fields. GetSize("QDBI") returns its marshaled size, which is set by
        ''' the single String field and not by any record width.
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
                    MsgBox("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            Friend Function FromString(ByVal str As String) As D_MACRO_DEF.QDBIStruct
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim retVal As D_MACRO_DEF.QDBIStruct = CType(Marshal.PtrToStructure(i, Me.GetType), D_MACRO_DEF.QDBIStruct)
                    Marshal.FreeHGlobal(i)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' The Nothing fallback here is sized from sQDBIInt, so it yields a QDBIStruct-sized
            ''' blank rather than an 84-character one.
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
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New Global.System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure
        ''' <summary>
        ''' Shared working buffer for the HPStruct layout, common to every D_MACRO_DEF. AsString
        ''' assigns all four arrays before marshaling, and FromString replaces the whole value, so a
        ''' previous record never carries into the next.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' Structures cannot have a parameterless Sub New, so the ignored argument lets this
        ''' initializer exist. FromString passes Nothing, and values created any other way start
        ''' with Tag and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)

        End Sub
        ''' <summary>
        ''' Match on "QDBI" after Trim and UCase, so "qdbi" or " QDBI" match too. Anything else
        ''' returns the 84-char HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Both branches measure a Shared instance with Marshal.SizeOf. The non-QDBI result
            ' matches the length of the string AsString returns, because each character marshals
            ' to one byte.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function
        ''' <summary>
        ''' The QDBI rejection is thrown before the Try and reaches the caller bare. Errors from the
        ''' conversion helpers are shown in a message box and rethrown as a new
        ''' ApplicationException.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
                Case Else
                    Try

                        ' Working through With on the Shared field itself means each assignment
                        ' below persists in sHPInt, which is what sHPInt.AsString then marshals.
                        With sHPInt
                            'PIC X(8).
                            If Me.McMacro IsNot Nothing Then
                                ' Example: "BACKUP" becomes "BACKUP  " and fills offsets 0 to 7;
                                ' Nothing becomes eight spaces.
                                .McMacro = VBStrToHPStr(Me.McMacro.PadRight(8), 8)
                            Else
                                .McMacro = VBStrToHPStr(Space(8), 8)
                            End If
                            'PIC 9(4).
                            .McSeq = VarToHPUnsignedNum(Me.McSeq, 2, 0)
                            'PIC X(2).
                            If Me.McMacroType IsNot Nothing Then
                                .McMacroType = VBStrToHPStr(Me.McMacroType.PadRight(2), 2)
                            Else
                                .McMacroType = VBStrToHPStr(Space(2), 2)
                            End If
                            'PIC X(72).
                            If Me.McMacroCmd IsNot Nothing Then
                                ' The command text gets offsets 12 to 83. PadRight never shortens,
                                ' so a command longer than 72 reaches VBStrToHPStr at full length
                                ' with the count 72.
                                .McMacroCmd = VBStrToHPStr(Me.McMacroCmd.PadRight(72), 72)
                            Else
                                .McMacroCmd = VBStrToHPStr(Space(72), 72)
                            End If
                            ' When sHPInt.AsString fails it shows its own message box first, so
                            ' the Catch below produces a second box whose text nests the inner
                            ' message.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New ApplicationException("Error in public AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Builds a fresh D_MACRO_DEF from record text without reading this instance's fields. The
        ''' QDBI Throw lies inside the Try, so it is caught, shown and rethrown as a new
        ''' ApplicationException whose text contains the original message.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As MENU.D_MACRO_DEF
            Try
                Dim retVal As New MENU.D_MACRO_DEF(Nothing)

                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")

                    Case Else
                        ' The shared buffer now holds the decoded record and keeps it until the
                        ' next AsString or FromString call overwrites it.
                        sHPInt = sHPInt.FromString(str)
                        retVal.McMacro = HPStrToVBStr(New String(sHPInt.McMacro))
                        ' The two McSeq characters become the Integer through HPUnsignedNumToVar
                        ' with argument 0, the counterpart of the VarToHPUnsignedNum call in
                        ' AsString.
                        retVal.McSeq = HPUnsignedNumToVar(New String(sHPInt.McSeq), 0)
                        retVal.McMacroType = HPStrToVBStr(New String(sHPInt.McMacroType))
                        retVal.McMacroCmd = HPStrToVBStr(New String(sHPInt.McMacroCmd))
                End Select
                Return retVal
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(D_MACRO_DEF).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Serializes this instance; the obj parameter is not read.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The D_MACRO_DEF built by FromString is boxed to satisfy the interface return type, so it
        ''' is independent of this instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

End Class
