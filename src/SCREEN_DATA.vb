' Maps SCREEN_DATA between its public fields and a 140-character record. Screen, Line, Text,
' Action, Explain, Macro and Info occupy offsets 0, 16, 18, 68, 100, 116 and 124 of the record.
' Public AsString fills the Shared HPStruct sHPInt field by field; HPStruct.AsString marshals that
' struct to unmanaged memory and turns each byte into a character. Public FromString marshals
' record text back into sHPInt and unpacks its arrays into a new SCREEN_DATA. Line is the only
' numeric field and passes through VarToHPUnsignedNum and HPUnsignedNumToVar; everything else is
' text. Both Shared buffers serve every instance and call, GetSize reports the marshaled width,
' and a "QDBI" format name is refused.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class MENU
    ''' <summary>
    ''' SCREEN_DATA is a value type: assignment copies it, and StringToObject hands it back boxed as
    ''' IMasterfileRetriever.
    ''' </summary>
    Public Structure SCREEN_DATA : Implements TELTANORNetBase.IMasterfileRetriever
                                                                        'Detailed screen description
        Public Tag As Object
        ''' <summary>
        ''' Tag, ExtraData and IsDirty have no place in the record. A value produced by FromString
        ''' always starts with a new Object, an empty dictionary and IsDirty False.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ' **Key Data Passed by caller**
        Public Screen As String '              KEY PIC X(16)
        ' **Key Data Passed by caller**
        Public Line As Integer '               KEY PIC 9(4)
        ''' <summary>
        ''' Text fills offsets 18 to 67 and is written and read like the other text fields,
        ''' space-filled on the right.
        ''' </summary>
        Public Text As String '                       PIC X(50)
        'No longer implemented on any screen
        Public Action As String '                     PIC X(32)
        Public Explain As String '                    PIC X(16)
        Public Macro As String '                      PIC X(8)
        Public Info As String '                       PIC X(16)

        ''' <summary>
        ''' The struct marshals sequentially with one ANSI byte per character and no padding.
        ''' Marshal.SizeOf is therefore 16 + 2 + 50 + 32 + 16 + 8 + 16 = 140, and every offset is
        ''' the running sum of the widths above it.
        ''' </summary>
        Private Structure HPStruct
            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)>
            Friend Screen() As Char

            ''' <summary>
            ''' Line occupies two characters at offsets 16 and 17. The width argument given to
            ''' VarToHPUnsignedNum in public AsString is 2 to match this SizeConst.
            ''' </summary>
            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Line() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
            Friend Text() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=32)>
            Friend Action() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)>
            Friend Explain() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Macro() As Char

            ''' <summary>
            ''' Future use as a macro. Invokes a different program each
            ''' </summary>
            ''' <remarks>Changing the program invoked here does not change the program called.  To do that, you need to change the calling program</remarks>
            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)>
            Friend Info() As Char

            ''' <summary>
            ''' Returns exactly 140 characters. It marshals this HPStruct into a temporary unmanaged
            ''' block, copies the bytes into a managed array and converts each byte to one
            ''' character.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim i As IntPtr = Marshal.AllocHGlobal(iLen)
                    Try
                        ' The arrays go out in declaration order, so Info's sixteen characters end
                        ' the record at bytes 124 to 139.
                        Marshal.StructureToPtr(Me, i, True)
                        Marshal.Copy(i, arr, 0, iLen)
                    Finally
                        ' The Finally releases the unmanaged block even when the marshal or the
                        ' copy throws.
                        Marshal.FreeHGlobal(i)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The message box and the new ApplicationException carry the same text. The
                    ' original exception is available only through that text, not as
                    ' InnerException.
                    MsgBox("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' Me contributes only its type and size. Padding with spaces to 140 lets a short
            ''' record, such as a bare 16-character screen name, still fill every field; here Line's
            ''' two characters and all the text fields become spaces. Characters past the 140th are
            ''' never read into a field.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As SCREEN_DATA.HPStruct
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim retVal As SCREEN_DATA.HPStruct = CType(Marshal.PtrToStructure(i, Me.GetType), SCREEN_DATA.HPStruct)
                    Marshal.FreeHGlobal(i)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' One character per byte via Chr, so the 140 marshaled bytes produce a 140-character
            ''' string; bytes of 128 and above depend on the current code page. A Nothing array
            ''' gives 140 spaces, sized from the shared HPStruct.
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
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New Global.System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure
        ''' <summary>
        ''' No record fields live here. GetSize("QDBI") returns this struct's marshaled size, which
        ''' its single String field determines.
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
                    MsgBox("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            Friend Function FromString(ByVal str As String) As SCREEN_DATA.QDBIStruct
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim retVal As SCREEN_DATA.QDBIStruct = CType(Marshal.PtrToStructure(i, Me.GetType), SCREEN_DATA.QDBIStruct)
                    Marshal.FreeHGlobal(i)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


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
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New Global.System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure
        ''' <summary>
        ''' The one HPStruct used by every SCREEN_DATA instance and call. It is separate from the
        ''' sHPInt of the other MENU structures, since each declares its own. AsString rewrites all
        ''' seven arrays before marshaling, so no value from a previous record remains.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' Structures cannot declare a parameterless Sub New, so the ignored dummy argument lets
        ''' this initializer run. FromString uses it with Nothing; a SCREEN_DATA made any other way
        ''' has Tag and ExtraData still Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)

        End Sub
        ''' <summary>
        ''' Match on "QDBI" after Trim and UCase, so "qdbi" also matches. Anything else returns the
        ''' 140-char HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Both results come from Marshal.SizeOf on a Shared instance. For any format other
            ' than QDBI, the number equals the length of the string AsString returns.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function
        ''' <summary>
        ''' Packs this instance into one 140-character record. The QDBI Throw comes before the Try,
        ''' so callers get that exception directly, with no message box.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
                Case Else
                    Try

                        ' With on the Shared field operates on sHPInt itself. The seven
                        ' assignments below therefore persist into the sHPInt.AsString call that
                        ' ends the block.
                        With sHPInt
                            'DECLARE SCREEN CHARACTER 16.
                            If Me.Screen IsNot Nothing Then
                                ' Example: Screen "MAINMENU" pads to 16 characters and fills
                                ' offsets 0 to 15; a Nothing Screen is stored as 16 spaces.
                                .Screen = VBStrToHPStr(Me.Screen.PadRight(16), 16)
                            Else
                                .Screen = VBStrToHPStr(Space(16), 16)
                            End If
                            'DECLARE LINE SINT.
                            .Line = VarToHPUnsignedNum(Me.Line, 2, 0)
                            'DECLARE TEXT CHARACTER 50.
                            If Me.Text IsNot Nothing Then
                                ' PadRight(50) never cuts a longer Text, so the full value reaches
                                ' VBStrToHPStr along with the width 50.
                                .Text = VBStrToHPStr(Me.Text.PadRight(50), 50)
                            Else
                                .Text = VBStrToHPStr(Space(50), 50)
                            End If
                            'DECLARE ACTION CHARACTER 32.
                            If Me.Action IsNot Nothing Then
                                ' Action is still written on every call, at offsets 68 to 99, so
                                ' the record width and later offsets do not shift.
                                .Action = VBStrToHPStr(Me.Action.PadRight(32), 32)
                            Else
                                .Action = VBStrToHPStr(Space(32), 32)
                            End If
                            'DECLARE EXPLAIN CHARACTER 16.
                            If Me.Explain IsNot Nothing Then
                                .Explain = VBStrToHPStr(Me.Explain.PadRight(16), 16)
                            Else
                                .Explain = VBStrToHPStr(Space(16), 16)
                            End If
                            'DECLARE MACRO CHARACTER 08.
                            If Me.Macro IsNot Nothing Then
                                ' Macro takes offsets 116 to 123; Nothing becomes eight spaces.
                                .Macro = VBStrToHPStr(Me.Macro.PadRight(8), 8)
                            Else
                                .Macro = VBStrToHPStr(Space(8), 8)
                            End If
                            'DECLARE INFO CHARACTER 16.
                            If Me.Info IsNot Nothing Then
                                ' Info closes the record at offsets 124 to 139.
                                .Info = VBStrToHPStr(Me.Info.PadRight(16), 16)
                            Else
                                .Info = VBStrToHPStr(Space(16), 16)
                            End If
                            ' If sHPInt.AsString throws, the user sees its message box and then a
                            ' second one from the Catch below, whose text contains the first.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New ApplicationException("Error in public AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Decodes record text into a new SCREEN_DATA without consulting this instance's fields.
        ''' Because the QDBI Throw is inside the Try, it is caught, shown and rethrown as a new
        ''' ApplicationException.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As MENU.SCREEN_DATA
            Try
                Dim retVal As New MENU.SCREEN_DATA(Nothing)

                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")

                    Case Else
                        ' sHPInt keeps this decoded record until the next conversion call replaces
                        ' it.
                        sHPInt = sHPInt.FromString(str)
                        retVal.Screen = HPStrToVBStr(New String(sHPInt.Screen))
                        ' The two Line characters become an Integer through HPUnsignedNumToVar
                        ' with argument 0, the counterpart of VarToHPUnsignedNum in AsString.
                        retVal.Line = HPUnsignedNumToVar(New String(sHPInt.Line), 0)
                        retVal.Text = HPStrToVBStr(New String(sHPInt.Text))
                        retVal.Action = HPStrToVBStr(New String(sHPInt.Action))
                        retVal.Explain = HPStrToVBStr(New String(sHPInt.Explain))
                        retVal.Macro = HPStrToVBStr(New String(sHPInt.Macro))
                        retVal.Info = HPStrToVBStr(New String(sHPInt.Info))
                End Select
                Return retVal
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SCREEN_DATA).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Writes this instance; obj is not read.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The new SCREEN_DATA is boxed into the interface type, separate from this instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

End Class
