' Converts a CONTROL record between its public string fields and a fixed 120-character text image
' laid out by the private HPStruct. Public AsString copies each field into the Shared sHPInt,
' using spaces when the field is Nothing. HPStruct.AsString then marshals that buffer to unmanaged
' memory and turns every byte back into one character. Public FromString runs the path backwards:
' it marshals a padded string into sHPInt and copies each char array into a new CONTROL. Every
' CONTROL value and every call works through the same Shared buffers, and each call rewrites the
' buffer completely before reading it; a format that trims and upper-cases to "QDBI" raises an
' ApplicationException both ways.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class MENU
    ''' <summary>
    ''' A CONTROL is a Structure, so it is copied on every assignment and boxed when StringToObject
    ''' returns it as IMasterfileRetriever; changing a field on one copy does not touch another. The
    ''' Public fields are the unpacked form and the nested HPStruct is the packed one.
    ''' </summary>
    Public Structure CONTROL : Implements TELTANORNetBase.IMasterfileRetriever
        ' **Key Data Passed by caller**

        Public Tag As Object
        ''' <summary>
        ''' Tag, ExtraData and IsDirty never enter the record. A value returned by FromString
        ''' therefore has a fresh Object, an empty dictionary and IsDirty False, whatever the
        ''' instance it was called on held.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' These five strings map one-to-one, in this order, onto the HPStruct arrays. Their widths
        ''' 2, 2, 2, 30 and 84 place them at offsets 0, 2, 4, 6 and 36 of the 120-character image.
        ''' </summary>
        Public Key As String '                 KEY PIC X(2)
        Public UseFlag As String '             PIC X(2)
        Public ProgType As String '            PIC X(2)
        Public ProgName As String '            PIC X(30)

        'future use contains three fields
        'ytd master account number PIC X(16)
        'print only actual WIPS code 'yes' or retail price 'no' PIC X(2)
        'COGS paid for in account payable or output as
        'an adjusting entry PIC X(2) additional space is open after this (16-2-2-2)
        Public Reserved As String '            PIC X(84)

        ''' <summary>
        ''' With no StructLayout attribute, a VB Structure marshals sequentially with ANSI
        ''' characters. Each ByValArray of Char therefore takes exactly SizeConst bytes with no
        ''' padding between fields, and Marshal.SizeOf comes to 2 + 2 + 2 + 30 + 84 = 120.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' SizeConst fixes how many characters the marshaler copies for this array. Changing it
            ''' moves the offset of every later field and changes GetSize, so the PadRight width and
            ''' the count passed to VBStrToHPStr in public AsString must change with it.
            ''' </summary>
            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Key() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend UseFlag() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend ProgType() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend ProgName() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=84)>
            Friend Reserved() As Char

            ''' <summary>
            ''' Builds the raw text image by marshaling this HPStruct into a temporary unmanaged
            ''' block, copying those bytes into a managed array and mapping each byte to one
            ''' character. The result is exactly Marshal.SizeOf characters long, 120 here. The
            ''' Finally frees the block even when StructureToPtr or Copy throws.
            ''' </summary>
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
                    ' Failures are reported twice: first a blocking message box, then a new
                    ' ApplicationException with the same text. The original exception is not
                    ' attached as InnerException, so a caller sees its message and stack trace
                    ' only as text.
                    MsgBox("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' Builds a new HPStruct from record text; Me only supplies the type and size. A
            ''' shorter str is space-padded to 120 first so PtrToStructure has a full record to
            ''' read. A longer one is passed whole, and only its first 120 bytes reach the fields.
            ''' Example: "AB" becomes "AB" plus 118 spaces, giving Key "AB" and every other field
            ''' blank.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As CONTROL.HPStruct
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim retVal As CONTROL.HPStruct = CType(Marshal.PtrToStructure(i, Me.GetType), CONTROL.HPStruct)
                    ' The block is freed only after PtrToStructure has copied its bytes into
                    ' managed arrays owned by retVal, so the returned value does not depend on it.
                    Marshal.FreeHGlobal(i)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' Chr turns each byte into one character: values below 128 map as ASCII and higher
            ''' ones follow the current code page. The string length therefore equals the byte
            ''' count. A Nothing array instead gives as many spaces as the shared HPStruct's
            ''' marshaled size, 120.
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
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New Global.System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure
        ''' <summary>
        ''' Holds no record fields. For "QDBI", GetSize returns this struct's marshaled size, which
        ''' comes from its single String field rather than from any record width.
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
                    MsgBox("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            Friend Function FromString(ByVal str As String) As CONTROL.QDBIStruct
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim retVal As CONTROL.QDBIStruct = CType(Marshal.PtrToStructure(i, Me.GetType), CONTROL.QDBIStruct)
                    Marshal.FreeHGlobal(i)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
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
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New Global.System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure
        ''' <summary>
        ''' One HPStruct is shared by every CONTROL instance and every call. Public AsString assigns
        ''' all five arrays before marshaling it, and public FromString replaces it wholesale, so no
        ''' field from one record survives into the next.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' A Structure cannot declare a parameterless Sub New, so the ignored dummy argument is
        ''' what lets this initializer run; FromString calls it with Nothing. A CONTROL made with
        ''' Dim or New CONTROL() keeps Tag and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)

        End Sub
        ''' <summary>
        ''' Matches "QDBI" after Trim and UCase, so "qdbi" also matches. Anything else returns the
        ''' 120-char HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Marshal.SizeOf on the shared instance gives the unmanaged byte count of its layout.
            ' Each ANSI character marshals to one byte, so this also equals the length of the
            ' string AsString returns for the same format.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function
        ''' <summary>
        ''' Serializes this instance's public fields into one 120-character record. The QDBI check
        ''' sits outside the Try, so that rejection reaches the caller as thrown, with no message
        ''' box and no rewrapping, unlike failures on the HPStruct path.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
                Case Else
                    Try

                        ' With on the Shared field refers to the field itself rather than a copy.
                        ' Each assignment below therefore lands in sHPInt, which the closing
                        ' sHPInt.AsString marshals.
                        With sHPInt
                            'PIC X(2).
                            If Me.Key IsNot Nothing Then
                                ' PadRight only lengthens: "A" becomes "A ", and a Nothing field
                                ' takes Space(2). Either way VBStrToHPStr receives at least as
                                ' many characters as the count passed with it, and a longer value
                                ' is handed over uncut.
                                .Key = VBStrToHPStr(Me.Key.PadRight(2), 2)
                            Else
                                .Key = VBStrToHPStr(Space(2), 2)
                            End If
                            'PIC X(2).
                            If Me.UseFlag IsNot Nothing Then
                                .UseFlag = VBStrToHPStr(Me.UseFlag.PadRight(2), 2)
                            Else
                                .UseFlag = VBStrToHPStr(Space(2), 2)
                            End If
                            'PIC X(2).
                            If Me.ProgType IsNot Nothing Then
                                .ProgType = VBStrToHPStr(Me.ProgType.PadRight(2), 2)
                            Else
                                .ProgType = VBStrToHPStr(Space(2), 2)
                            End If
                            'PIC X(30).
                            If Me.ProgName IsNot Nothing Then
                                ' Example: ProgName "PAYROLL" is padded to 30 characters and fills
                                ' offsets 6 to 35 of the record.
                                .ProgName = VBStrToHPStr(Me.ProgName.PadRight(30), 30)
                            Else
                                .ProgName = VBStrToHPStr(Space(30), 30)
                            End If
                            'PIC X(84).
                            If Me.Reserved IsNot Nothing Then
                                .Reserved = VBStrToHPStr(Me.Reserved.PadRight(84), 84)
                            Else
                                .Reserved = VBStrToHPStr(Space(84), 84)
                            End If
                            ' A failure inside sHPInt.AsString has already shown its own message
                            ' box. The Catch below then shows a second one, whose text embeds the
                            ' first message.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New ApplicationException("Error in public AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Decodes a record into a new CONTROL and reads none of this instance's fields, so it can
        ''' be called on any value, even New CONTROL(). Here the QDBI Throw sits inside the Try.
        ''' Unlike in AsString, it is shown in a message box and reaches the caller wrapped in a
        ''' second ApplicationException.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As MENU.CONTROL
            Try
                Dim retVal As New MENU.CONTROL(Nothing)

                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")

                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        ' New String rebuilds each field's fixed-width text from its char array,
                        ' trailing spaces included. Turning that text into the public value is
                        ' left to HPStrToVBStr.
                        retVal.Key = HPStrToVBStr(New String(sHPInt.Key))
                        retVal.UseFlag = HPStrToVBStr(New String(sHPInt.UseFlag))
                        retVal.ProgType = HPStrToVBStr(New String(sHPInt.ProgType))
                        retVal.ProgName = HPStrToVBStr(New String(sHPInt.ProgName))
                        retVal.Reserved = HPStrToVBStr(New String(sHPInt.Reserved))
                End Select
                Return retVal
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(CONTROL).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The obj argument is not consulted; the record returned is this instance's, in the
        ''' requested format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' FromString's CONTROL is boxed into the interface type here, so the caller receives a
        ''' copy separate from this instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

End Class
