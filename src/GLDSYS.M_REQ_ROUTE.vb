' Converts a route record between its in-memory fields and one of two fixed-width text layouts,
' chosen by a format name: "QDBI" selects one layout and any other name selects the HP layout. The
' public AsString copies each field, padded or blank-filled, into the matching nested layout held
' in sQDBIInt or sHPInt. That layout then marshals itself to unmanaged memory and reads the bytes
' back as a string with one character per byte. FromString runs the reverse path: the text is
' padded, copied to unmanaged memory as ANSI, marshaled into the nested layout, and each
' fixed-width field is converted into a new M_REQ_ROUTE. The IMasterfileRetriever members forward
' to these two methods, and each method shows a failure in a message box before rethrowing it as
' an ApplicationException.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class GLDSYS

#Region "M_REQ_ROUTE"

    Partial Public Structure M_REQ_ROUTE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width HP layout of ten character fields whose SizeConst widths add up to 128
        ''' characters. Structures in Visual Basic lay out their fields sequentially, so field order
        ''' here is the order of the characters in the serialized string; reordering or resizing a
        ''' field changes the record format.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' RqrtDiRoute is two characters wide in this layout and three in the QDBI layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RqrtDiRoute() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend RqrtRoute() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend RqrtName() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RqrtNameAbbr() As Char

            ''' <summary>
            ''' RqrtDiGroup exists only in this layout; QDBIStruct has no matching field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RqrtDiGroup() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend RqrtGroup() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend RqrtRfu() As Char

            ''' <summary>
            ''' The audit date, time and id take four characters each here, against eight each in
            ''' the QDBI layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RqrtAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RqrtAuditTime() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RqrtAuditId() As Char

            ''' <summary>
            ''' Marshals this structure into a newly allocated unmanaged block of Marshal.SizeOf
            ''' bytes, copies those bytes into a managed array, and turns each byte into one
            ''' character, so the string length equals the marshaled size.
            ''' </summary>
            Friend Function AsString() As String
                Dim bytSerialStr() As Byte
                Dim intStructSize As Integer
                Dim ptrMemBlock As System.IntPtr
                Dim strTemp As String
                Try
                    intStructSize = Marshal.SizeOf(Me)
                    ' The array is sized to exactly the marshaled size so that Copy fills it
                    ' completely.
                    ReDim bytSerialStr(Marshal.SizeOf(Me) - 1)
                    ' The block is freed in the Finally, so it is released even when
                    ' StructureToPtr or Copy throws.
                    ptrMemBlock = Marshal.AllocHGlobal(intStructSize)
                    Try
                        ' StructureToPtr writes each ByValArray char field inline at its fixed
                        ' offset, and Copy then takes the whole block in order.
                        Marshal.StructureToPtr(Me, ptrMemBlock, True)
                        Marshal.Copy(ptrMemBlock, bytSerialStr, 0, intStructSize)
                    Finally
                        Marshal.FreeHGlobal(ptrMemBlock)
                    End Try
                    ' Each byte becomes one character, so a byte of 65 becomes "A".
                    strTemp = ByteArrayToString(bytSerialStr)
                    Return (strTemp)
                Catch err As Exception
                    ' The failure is shown to the user and then rethrown; the new exception
                    ' carries the original message and stack trace only as text.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct parsed from str. Me supplies only the layout size and type,
            ''' so the value this is called on is not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim structSize As Integer
                Dim local As HPStruct
                Dim ptrMemBlock As System.IntPtr
                Dim objHPStruct As Object
                Try
                    structSize = Marshal.SizeOf(Me)
                    ' Padding with spaces to the marshaled size keeps PtrToStructure from reading
                    ' past the end of the text. For example, a 10-character input for a 128-byte
                    ' layout gets 118 spaces appended. Longer input is copied whole, but only the
                    ' first structSize bytes are read. StringToHGlobalAnsi stores one byte per
                    ' character in the system ANSI code page.
                    ptrMemBlock = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    objHPStruct = Marshal.PtrToStructure(ptrMemBlock, Me.GetType)
                    ' When PtrToStructure yields Nothing, the default-valued local structure is
                    ' returned instead.
                    Dim ret As HPStruct = If(objHPStruct Is Nothing, local, DirectCast(objHPStruct, HPStruct))
                    ' The unmanaged copy of the text is released once its bytes have been
                    ' marshaled into the managed structure.
                    Marshal.FreeHGlobal(ptrMemBlock)
                    Return (ret)
                Catch err As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds the result one character per byte. For a Nothing array it returns spaces as
            ''' wide as the marshaled HP layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim strTemp As StringBuilder
                Dim retSize As Integer
                Dim byt As Byte
                Try
                    retSize = Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        Return Space(retSize)
                    End If
                    strTemp = New StringBuilder
                    For Each byt In byteArray
                        ' Chr maps each byte through the current ANSI code page; bytes below 128
                        ' give the matching ASCII character.
                        strTemp.Append(Chr(byt))
                    Next
                    Return (strTemp.ToString())
                Catch err As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch err As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Fixed-width QDBI layout of nine character fields whose widths add up to 139 characters.
        ''' It has no RqrtDiGroup, a wider RqrtDiRoute and wider audit fields than the HP layout.
        ''' Field order again sets the order of characters in the serialized string.
        ''' </summary>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend RqrtDiRoute() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend RqrtRoute() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend RqrtName() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RqrtNameAbbr() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend RqrtGroup() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend RqrtRfu() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RqrtAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RqrtAuditTime() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RqrtAuditId() As Char

            ''' <summary>
            ''' Works the same way as HPStruct.AsString, but over the 139-character QDBI layout.
            ''' </summary>
            Friend Function AsString() As String
                Dim bytSerialStr() As Byte
                Dim intStructSize As Integer
                Dim ptrMemBlock As System.IntPtr
                Dim strTemp As String
                Try
                    intStructSize = Marshal.SizeOf(Me)
                    ReDim bytSerialStr(Marshal.SizeOf(Me) - 1)
                    ptrMemBlock = Marshal.AllocHGlobal(intStructSize)
                    Try
                        Marshal.StructureToPtr(Me, ptrMemBlock, True)
                        Marshal.Copy(ptrMemBlock, bytSerialStr, 0, intStructSize)
                    Finally
                        Marshal.FreeHGlobal(ptrMemBlock)
                    End Try
                    strTemp = ByteArrayToString(bytSerialStr)
                    Return (strTemp)
                Catch err As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same parsing steps as HPStruct.FromString; the input is padded to this layout's size
            ''' instead.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim structSize As Integer
                Dim local As QDBIStruct
                Dim ptrMemBlock As System.IntPtr
                Dim objQDBIStruct As Object
                Try
                    structSize = Marshal.SizeOf(Me)
                    ptrMemBlock = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    objQDBIStruct = Marshal.PtrToStructure(ptrMemBlock, Me.GetType)
                    Dim ret As QDBIStruct = If(objQDBIStruct Is Nothing, local, DirectCast(objQDBIStruct, QDBIStruct))
                    Marshal.FreeHGlobal(ptrMemBlock)
                    Return (ret)
                Catch err As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same byte-to-character conversion as in HPStruct.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim strTemp As StringBuilder
                Dim retSize As Integer
                Dim byt As Byte
                Try
                    ' The fallback width comes from sQDBIInt, so a Nothing array yields spaces as
                    ' wide as the QDBI layout.
                    retSize = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        Return Space(retSize)
                    End If
                    strTemp = New StringBuilder
                    For Each byt In byteArray
                        strTemp.Append(Chr(byt))
                    Next
                    Return (strTemp.ToString())
                Catch err As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch err As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Trims and upper-cases DataFormatString before choosing the layout, so " qdbi" and "QDBI"
        ''' both select QDBI, while any other value, including an empty one, selects the HP layout.
        ''' Fields are written into the shared sQDBIInt or sHPInt value before it is serialized, so
        ''' that value keeps the last record written.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' A Nothing text field becomes all spaces of the field's width.
                            ' Otherwise PadRight makes sure the value has at least that many
                            ' characters before VBStrToHPStr receives it. For example, a
                            ' RqrtDiRoute of "A" is passed as "A" followed by two spaces.
                            If RqrtDiRoute Is Nothing Then
                                .RqrtDiRoute = VBStrToHPStr(Space(3), 3)
                            Else
                                .RqrtDiRoute = VBStrToHPStr(RqrtDiRoute.PadRight(3), 3)
                            End If
                            If RqrtRoute Is Nothing Then
                                .RqrtRoute = VBStrToHPStr(Space(12), 12)
                            Else
                                .RqrtRoute = VBStrToHPStr(RqrtRoute.PadRight(12), 12)
                            End If
                            If RqrtName Is Nothing Then
                                .RqrtName = VBStrToHPStr(Space(30), 30)
                            Else
                                .RqrtName = VBStrToHPStr(RqrtName.PadRight(30), 30)
                            End If
                            If RqrtNameAbbr Is Nothing Then
                                .RqrtNameAbbr = VBStrToHPStr(Space(8), 8)
                            Else
                                .RqrtNameAbbr = VBStrToHPStr(RqrtNameAbbr.PadRight(8), 8)
                            End If
                            If RqrtGroup Is Nothing Then
                                .RqrtGroup = VBStrToHPStr(Space(12), 12)
                            Else
                                .RqrtGroup = VBStrToHPStr(RqrtGroup.PadRight(12), 12)
                            End If
                            If RqrtRfu Is Nothing Then
                                .RqrtRfu = VBStrToHPStr(Space(50), 50)
                            Else
                                .RqrtRfu = VBStrToHPStr(RqrtRfu.PadRight(50), 50)
                            End If
                            ' The date and time go through the unsigned-number helpers into
                            ' eight-character fields. The HP branch instead uses the COMP helpers
                            ' into four-character fields, so the same value serializes differently
                            ' in each layout.
                            .RqrtAuditDate = VBDateToHPUnsignedNum(RqrtAuditDate)
                            .RqrtAuditTime = VarToHPUnsignedNum(RqrtAuditTime, 8, 0)
                            ' RqrtAuditId gets eight characters in this layout and four in the HP
                            ' layout.
                            If RqrtAuditId Is Nothing Then
                                .RqrtAuditId = VBStrToHPStr(Space(8), 8)
                            Else
                                .RqrtAuditId = VBStrToHPStr(RqrtAuditId.PadRight(8), 8)
                            End If
                            ' Serializes the filled QDBI layout into a 139-character string.
                            Return (sQDBIInt.AsString)
                        End With
                    Catch err As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        With sHPInt
                            ' Same field-by-field fill as the QDBI branch, except that RqrtDiRoute
                            ' takes two characters, RqrtDiGroup is written, and RqrtAuditId takes
                            ' four.
                            If RqrtDiRoute Is Nothing Then
                                .RqrtDiRoute = VBStrToHPStr(Space(2), 2)
                            Else
                                .RqrtDiRoute = VBStrToHPStr(RqrtDiRoute.PadRight(2), 2)
                            End If
                            If RqrtRoute Is Nothing Then
                                .RqrtRoute = VBStrToHPStr(Space(12), 12)
                            Else
                                .RqrtRoute = VBStrToHPStr(RqrtRoute.PadRight(12), 12)
                            End If
                            If RqrtName Is Nothing Then
                                .RqrtName = VBStrToHPStr(Space(30), 30)
                            Else
                                .RqrtName = VBStrToHPStr(RqrtName.PadRight(30), 30)
                            End If
                            If RqrtNameAbbr Is Nothing Then
                                .RqrtNameAbbr = VBStrToHPStr(Space(8), 8)
                            Else
                                .RqrtNameAbbr = VBStrToHPStr(RqrtNameAbbr.PadRight(8), 8)
                            End If
                            If RqrtDiGroup Is Nothing Then
                                .RqrtDiGroup = VBStrToHPStr(Space(2), 2)
                            Else
                                .RqrtDiGroup = VBStrToHPStr(RqrtDiGroup.PadRight(2), 2)
                            End If
                            If RqrtGroup Is Nothing Then
                                .RqrtGroup = VBStrToHPStr(Space(12), 12)
                            Else
                                .RqrtGroup = VBStrToHPStr(RqrtGroup.PadRight(12), 12)
                            End If
                            If RqrtRfu Is Nothing Then
                                .RqrtRfu = VBStrToHPStr(Space(50), 50)
                            Else
                                .RqrtRfu = VBStrToHPStr(RqrtRfu.PadRight(50), 50)
                            End If
                            ' The COMP helpers fill the four-character date and time fields; the
                            ' time gets the same 8 and 0 arguments that the QDBI branch passes.
                            .RqrtAuditDate = VBDateToCOMP(RqrtAuditDate)
                            .RqrtAuditTime = VarToCOMP(RqrtAuditTime, 8, 0)
                            If RqrtAuditId Is Nothing Then
                                .RqrtAuditId = VBStrToHPStr(Space(4), 4)
                            Else
                                .RqrtAuditId = VBStrToHPStr(RqrtAuditId.PadRight(4), 4)
                            End If
                            ' Serializes the filled HP layout into a 128-character string.
                            Return (sHPInt.AsString)
                        End With
                    Catch err As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Parses str in the layout chosen by the same trim and upper-case rule as AsString and
        ''' returns a new M_REQ_ROUTE. On the current value, only sQDBIInt or sHPInt is replaced, by
        ''' the parsed layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_REQ_ROUTE
            Try
                Dim retStruct As New M_REQ_ROUTE(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The nested FromString returns a new layout value, which is stored in
                        ' sQDBIInt before its fields are read.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Each fixed-width char array becomes a String and passes through the
                        ' reverse of the helper AsString used for that field, so trailing padding
                        ' is handled by HPStrToVBStr.
                        retStruct.RqrtDiRoute = HPStrToVBStr(New String(sQDBIInt.RqrtDiRoute))
                        retStruct.RqrtRoute = HPStrToVBStr(New String(sQDBIInt.RqrtRoute))
                        retStruct.RqrtName = HPStrToVBStr(New String(sQDBIInt.RqrtName))
                        retStruct.RqrtNameAbbr = HPStrToVBStr(New String(sQDBIInt.RqrtNameAbbr))
                        retStruct.RqrtDiGroup = HPStrToVBStr(New String(sQDBIInt.RqrtDiRoute))
                        retStruct.RqrtGroup = HPStrToVBStr(New String(sQDBIInt.RqrtGroup))
                        retStruct.RqrtRfu = HPStrToVBStr(New String(sQDBIInt.RqrtRfu))
                        ' The date and time are decoded with the unsigned-number readers, matching
                        ' the encoders used in the QDBI branch of AsString.
                        retStruct.RqrtAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.RqrtAuditDate))
                        retStruct.RqrtAuditTime = HPUnsignedNumToVar(New String(sQDBIInt.RqrtAuditTime), 0)
                        retStruct.RqrtAuditId = HPStrToVBStr(New String(sQDBIInt.RqrtAuditId))
                    Case Else
                        ' The HP branch parses into sHPInt, reads RqrtDiGroup from its own field,
                        ' and decodes the date and time with the COMP readers that match its
                        ' encoders.
                        sHPInt = sHPInt.FromString(str)
                        retStruct.RqrtDiRoute = HPStrToVBStr(New String(sHPInt.RqrtDiRoute))
                        retStruct.RqrtRoute = HPStrToVBStr(New String(sHPInt.RqrtRoute))
                        retStruct.RqrtName = HPStrToVBStr(New String(sHPInt.RqrtName))
                        retStruct.RqrtNameAbbr = HPStrToVBStr(New String(sHPInt.RqrtNameAbbr))
                        retStruct.RqrtDiGroup = HPStrToVBStr(New String(sHPInt.RqrtDiGroup))
                        retStruct.RqrtGroup = HPStrToVBStr(New String(sHPInt.RqrtGroup))
                        retStruct.RqrtRfu = HPStrToVBStr(New String(sHPInt.RqrtRfu))
                        retStruct.RqrtAuditDate = COMPToVBDate(New String(sHPInt.RqrtAuditDate))
                        retStruct.RqrtAuditTime = COMPToVar(New String(sHPInt.RqrtAuditTime), 0)
                        retStruct.RqrtAuditId = HPStrToVBStr(New String(sHPInt.RqrtAuditId))
                End Select
                ' M_REQ_ROUTE is a structure, so the caller receives its own copy of the parsed
                ' record.
                Return (retStruct)
            Catch err As Exception
                ' Any failure in either branch, including one raised by the nested parser, is
                ' shown to the user and rethrown with its message and stack trace as text.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>M_REQ_ROUTE.  message>" & err.Message.ToString & "<stacktrace>" & err.StackTrace.ToString)
            End Try
        End Function


#Region "IMasterfileRetriever implementation"

        ''' <summary>
        ''' The obj argument is not read; the value this is called on is serialized through
        ''' AsString.
        ''' </summary>
        Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return (AsString(DataFormatString))
        End Function

        ''' <summary>
        ''' Parses str into a new M_REQ_ROUTE and returns it boxed as IMasterfileRetriever.
        ''' </summary>
        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return (FromString(str, DataFormatString))
        End Function

#End Region

    End Structure

#End Region

End Class
