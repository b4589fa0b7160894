' Converts building records between their in-memory fields and fixed-width strings with one byte
' per character, in two layouts. Format text "QDBI" selects a 73-character layout; any other text
' selects a 48-character layout that has no audit columns. AsString pads and converts the public
' fields with QSSHPNET helpers into a shared layout structure, then marshals that structure
' through unmanaged memory to read its bytes back as a string. FromString runs the reverse path,
' through StringToHGlobalAnsi and PtrToStructure, into a fresh M_BUILDING, and the
' IMasterfileRetriever methods route to these two. The room structure declares its fields, a
' constructor and a size query for its own layouts.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class FASSET
    Partial Public Structure M_BUILDING
        Implements IMasterfileRetriever

        ''' <summary>
        ''' The format text is trimmed and upper-cased, so " qdbi " also picks the 73-character
        ''' layout, and any other value, including an empty one, picks the 48-character layout. Each
        ''' string is first right-padded with spaces to its column width, so a short value still
        ''' fills the column: a BuName of "Annex" becomes "Annex" plus 25 spaces.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The fields are written into the shared QDBI buffer, and that same buffer is
                    ' marshaled afterwards, so every assignment must happen before its AsString
                    ' call below.
                    With sQDBIInt
                        If BuDiNo IsNot Nothing Then
                            ' The district number takes three columns here against two in the
                            ' other layout; InflateString widens it with "0" as its fill
                            ' character, and FromString narrows it back to two with DeflateString.
                            .BuDiNo = QSSHPNET.InflateString(BuDiNo.PadRight(3), 3, "0", False)
                        Else
                            ' A Nothing value still fills its columns with blanks, so every later
                            ' field keeps its offset; the other Else branches do the same.
                            .BuDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If BuBldg IsNot Nothing Then
                            .BuBldg = QSSHPNET.VBStrToHPStr(BuBldg.PadRight(8), 8)
                        Else
                            .BuBldg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If BuName IsNot Nothing Then
                            .BuName = QSSHPNET.VBStrToHPStr(BuName.PadRight(30), 30)
                        Else
                            .BuName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If BuNameAbbr IsNot Nothing Then
                            .BuNameAbbr = QSSHPNET.VBStrToHPStr(BuNameAbbr.PadRight(8), 8)
                        Else
                            .BuNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Audit date and time are stored as unsigned numeric text; the 8 passed
                        ' for the time matches its 8-character column.
                        .BuAuditDate = QSSHPNET.VBDateToHPUnsignedNum(BuAuditDate)
                        .BuAuditTime = QSSHPNET.VarToHPUnsignedNum(BuAuditTime, 8, 0)
                        If BuAuditId IsNot Nothing Then
                            .BuAuditId = QSSHPNET.VBStrToHPStr(BuAuditId.PadRight(8), 8)
                        Else
                            .BuAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                    End With
                    ' The result is 73 characters: BuDiNo at offsets 0-2, BuBldg at 3-10, BuName
                    ' at 11-40 and BuNameAbbr at 41-48, then audit date, time and id in
                    ' 8-character columns starting at 49, 57 and 65.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    ' The message box blocks until it is dismissed. The failure is then rethrown
                    ' as an ApplicationException that carries the original message and stack trace
                    ' as text, not as an inner exception; every Catch below follows this pattern.
                    MsgBox("Error in public AsString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' This layout has no audit columns, so BuAuditDate, BuAuditTime and BuAuditId
                    ' are not written and do not survive a round trip in this format.
                    With sHPInt
                        If BuDiNo IsNot Nothing Then
                            ' Only two columns here, and the value is space-padded rather than
                            ' passed through InflateString, so a one-character number keeps a
                            ' trailing space.
                            .BuDiNo = QSSHPNET.VBStrToHPStr(BuDiNo.PadRight(2), 2)
                        Else
                            .BuDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BuBldg IsNot Nothing Then
                            .BuBldg = QSSHPNET.VBStrToHPStr(BuBldg.PadRight(8), 8)
                        Else
                            .BuBldg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If BuName IsNot Nothing Then
                            .BuName = QSSHPNET.VBStrToHPStr(BuName.PadRight(30), 30)
                        Else
                            .BuName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If BuNameAbbr IsNot Nothing Then
                            .BuNameAbbr = QSSHPNET.VBStrToHPStr(BuNameAbbr.PadRight(8), 8)
                        Else
                            .BuNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                    End With
                    ' The result is 48 characters: BuDiNo at 0-1, BuBldg at 2-9, BuName at 10-39
                    ' and BuNameAbbr at 40-47.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses str into a new M_BUILDING, choosing the layout by the same trimmed, upper-cased
        ''' format test as AsString; apart from the shared layout buffer for that format, nothing on
        ''' the receiving value is changed.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_BUILDING
            Try
                ' A new value is filled instead of Me, so the caller's own copy keeps its fields.
                Dim aBuilding As New M_BUILDING(Nothing)
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    ' The parsed layout replaces the shared buffer, and the field reads below come
                    ' from it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The three-column district number is narrowed back to two characters with the
                    ' "0" fill, undoing the widening that AsString applies.
                    aBuilding.BuDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.BuDiNo), 2, "0", True)
                    aBuilding.BuBldg = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BuBldg))
                    aBuilding.BuName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BuName))
                    aBuilding.BuNameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BuNameAbbr))
                    ' Each raw column is wrapped in a String because the layout holds Char arrays;
                    ' the date and time columns are read as unsigned numeric text, and the time
                    ' goes through CInt because BuAuditTime is an Integer.
                    aBuilding.BuAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BuAuditDate))
                    aBuilding.BuAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BuAuditTime), 0))
                    aBuilding.BuAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BuAuditId))
                Else
                    ' This layout carries no audit columns, so the audit fields of the result are
                    ' not set here.
                    sHPInt = sHPInt.FromString(str)
                    aBuilding.BuDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BuDiNo))
                    aBuilding.BuBldg = QSSHPNET.HPStrToVBStr(New String(sHPInt.BuBldg))
                    aBuilding.BuName = QSSHPNET.HPStrToVBStr(New String(sHPInt.BuName))
                    aBuilding.BuNameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.BuNameAbbr))
                End If
                Return aBuilding
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read; the string always describes the value this method is
        ''' called on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the newly built value boxed as the interface; the value this is called on is not
        ''' changed.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Marshaled layout for the non-QDBI format: four Char arrays of 2, 8, 30 and 8 that
        ''' marshal as one byte per character, giving 48 bytes with no separators.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' SizeConst fixes each array's width in the marshaled layout and therefore every
            ''' field's offset; changing one size shifts every field after it and the total length.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BuDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BuBldg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend BuName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BuNameAbbr() As Char

            Friend Function AsString() As String
                Try
                    ' SizeOf is taken from the declared layout, so it is 48 whatever the arrays
                    ' currently hold.
                    Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim str() As Byte
                    str = New Byte(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}

                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iSize)
                    Try
                        ' Writes the arrays into the unmanaged block at their fixed offsets,
                        ' converting each Char to a single ANSI byte.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, str, 0, iSize)
                    Finally
                        ' Freed in Finally, so the block is released even when marshaling or
                        ' copying throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try

                    ' Turns the 48 bytes into a 48-character string, one character per byte.
                    Return ByteArrayToString(str)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' PtrToStructure reads SizeOf(Me) bytes from the ANSI copy of str, so a
                    ' shorter str is first padded with spaces to the layout width (48 for HP, 73
                    ' for QDBI). Characters past that width are ignored.
                    Dim u As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' Get a pointer to an object in the unmanaged heap.
                    Dim hglobal As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(u)))

                    ' Marshall that unmanaged object to a managed object.
                    Dim objNewData As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(hglobal, Me.GetType())
                    ' StringToHGlobalAnsi gives a zero pointer for a Nothing str, and
                    ' PtrToStructure then returns Nothing. That case yields a default HPStruct
                    ' whose arrays are Nothing, and New String over such an array gives an empty
                    ' string in the caller.
                    Dim tmpData As HPStruct = If(objNewData Is Nothing, New HPStruct, CType(objNewData, HPStruct))

                    ' free that pointer.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(hglobal)

                    Return tmpData
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' iSize is used only when the array is Nothing, and then the result is that
                    ' many spaces; the one-character Space(1) is converted to its single Char.
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(Space(1), iSize)
                    Dim str As String = ""
                    For Each b As Byte In byteArray
                        ' Chr maps each byte through the current ANSI code page, the reverse of
                        ' the ANSI conversion in FromString, and each byte yields one character.
                        str = str & Chr(b).ToString
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Marshaled layout for the QDBI format: the same first four fields but with a
        ''' three-character district number, followed by 8-character audit date, time and id, for 73
        ''' bytes in all.
        ''' </summary>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend BuDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BuBldg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend BuName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BuNameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BuAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BuAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BuAuditId() As Char

            Friend Function AsString() As String
                Try
                    ' Same marshaling path as the HP layout, producing 73 bytes.
                    Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim str() As Byte
                    str = New Byte(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}

                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, str, 0, iSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(str)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim u As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' Get a pointer to an object in the unmanaged heap.
                    Dim hglobal As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(u)))

                    ' Marshall that unmanaged object to a managed object.
                    Dim objNewData As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(hglobal, Me.GetType())
                    ' A Nothing str yields a default QDBIStruct with Nothing arrays, as in the HP
                    ' layout.
                    Dim tmpData As QDBIStruct = If(objNewData Is Nothing, New QDBIStruct, CType(objNewData, QDBIStruct))

                    ' free that pointer.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(hglobal)

                    Return tmpData
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Measures the QDBI layout, so a Nothing array gives 73 spaces.
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(Space(1), iSize)
                    Dim str As String = ""
                    For Each b As Byte In byteArray
                        str = str & Chr(b).ToString
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
    End Structure
    Partial Public Structure M_ROOM
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are set only by the constructor below; a default M_ROOM value leaves
        ''' both Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' The room fields mirror the building fields, with RmRoom in the place of BuBldg.
        ''' </summary>
        Public RmDiNo As String
        Public RmRoom As String
        Public RmName As String
        Public RmNameAbbr As String
        Public RmAuditDate As Date
        Public RmAuditTime As Integer
        Public RmAuditId As String
        ''' <summary>
        ''' Shared by every M_ROOM value, so each layout buffer exists once per type; GetSize
        ''' measures these two.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' The argument is ignored; a Visual Basic structure cannot declare a parameterless Sub
        ''' New, so this constructor is the way to get a value whose Tag and ExtraData are not
        ''' Nothing.
        ''' </summary>
        Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The text is trimmed and upper-cased before it is compared with "QDBI", so "qdbi" also
        ''' returns the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf measures the declared marshaled layout of the buffer's type, not what
                    ' it currently holds, so the result is fixed for each format.
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>M_ROOM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>FASSET and structure>M_ROOM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any text other than QDBI, including Nothing or an empty string, returns this
                    ' non-QDBI size.
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>M_ROOM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>FASSET and structure>M_ROOM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure

End Class
