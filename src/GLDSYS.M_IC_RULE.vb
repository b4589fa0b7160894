' Converts an M_IC_RULE record between its in-memory fields and one of two fixed-width string
' layouts, chosen by a format name: "QDBI" selects the QDBI layout and any other name selects the
' HP layout. AsString pads and converts each field into the shared sQDBIInt or sHPInt struct. It
' then marshals that struct to unmanaged memory and turns each byte into one character. FromString
' runs the reverse path: it marshals the padded string back into the same shared struct and
' converts each field into a new record. Every M_IC_RULE value uses these two shared structs, so
' each call fills them before reading them. Any error is shown in a message box and then rethrown
' as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure M_IC_RULE : Implements IMasterfileRetriever
        '==================================================================================================================================
        ' Internal record
        '==================================================================================================================================
        Public IcrlDiNo As String
        ''' <summary>
        ''' Written as 2 plain characters in the HP layout, and as 4 characters through the year
        ''' conversion helper in the QDBI layout.
        ''' </summary>
        Public IcrlYrNo As String
        Public IcrlRuleId As String
        Public IcrlDesc As String
        ''' <summary>
        ''' Takes 50 characters in both layouts, padded with spaces when shorter or Nothing.
        ''' </summary>
        Public IcrlRfu As String
        ''' <summary>
        ''' A Date is a value type, so unlike the string fields it needs no Nothing check; it fills
        ''' 4 characters in the HP layout and 8 in the QDBI layout.
        ''' </summary>
        Public IcrlAuditDate As Date
        ''' <summary>
        ''' Converted with the arguments 8 and 0 in both layouts, into a 4-character HP field or an
        ''' 8-character QDBI field.
        ''' </summary>
        Public IcrlAuditTime As Integer
        ''' <summary>
        ''' Holds 8 characters in the QDBI layout but only 4 in the HP layout, so the two layouts do
        ''' not keep the same ID text.
        ''' </summary>
        Public IcrlAuditId As String
        '==================================================================================================================================
        ' ================================== COMMON ROUTINES ================================================================
        '==================================================================================================================================
#Region "Common Routines"
        ''' <summary>
        ''' Returns the record in the named layout, one character per packed byte: 3+4+8+30+50+8+8+8
        ''' = 119 characters for QDBI, and 2+2+8+30+50+4+4+4 = 104 for any other name.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            'Return HP/MPE representation of current Structure
            Dim FormattedString As String = Trim(UCase(DataFormatString))
            ' Trimming and upper-casing make "qdbi " choose this branch too, while an empty or
            ' Nothing name falls to the HP branch.
            If FormattedString = "QDBI" Then
                Try
                    ' Every field of the shared sQDBIInt is overwritten before it is serialized,
                    ' so no value left by an earlier call, from any record, reaches the output.
                    With sQDBIInt
                        ' PadRight only widens a short value to the field width, and a Nothing
                        ' field is written as spaces of that width. Example: "7" becomes "7  "
                        ' before InflateString gets width 3 and fill character "0".
                        If IcrlDiNo IsNot Nothing Then
                            .IcrlDiNo = QSSHPNET.InflateString(IcrlDiNo.PadRight(3), 3, "0", False)
                        Else
                            .IcrlDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If IcrlYrNo IsNot Nothing Then
                            ' The year goes through the year helper with the pattern "XXXX" rather
                            ' than plain text, filling the 4-character QDBI year field.
                            .IcrlYrNo = QSSHPNET.VBStrToQDBIYear(IcrlYrNo.PadRight(4), "XXXX")
                        Else
                            .IcrlYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If IcrlRuleId IsNot Nothing Then
                            .IcrlRuleId = QSSHPNET.VBStrToHPStr(IcrlRuleId.PadRight(8), 8)
                        Else
                            .IcrlRuleId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If IcrlDesc IsNot Nothing Then
                            .IcrlDesc = QSSHPNET.VBStrToHPStr(IcrlDesc.PadRight(30), 30)
                        Else
                            .IcrlDesc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If IcrlRfu IsNot Nothing Then
                            .IcrlRfu = QSSHPNET.VBStrToHPStr(IcrlRfu.PadRight(50), 50)
                        Else
                            .IcrlRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        ' Date and time use the unsigned-number helpers here and fill the
                        ' 8-character fields of sQDBIInt.
                        .IcrlAuditDate = QSSHPNET.VBDateToHPUnsignedNum(IcrlAuditDate)
                        .IcrlAuditTime = QSSHPNET.VarToHPUnsignedNum(IcrlAuditTime, 8, 0)
                        If IcrlAuditId IsNot Nothing Then
                            .IcrlAuditId = QSSHPNET.VBStrToHPStr(IcrlAuditId.PadRight(8), 8)
                        Else
                            .IcrlAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        '
                        Return sQDBIInt.AsString()
                    End With
                Catch ex As Exception
                    ' The message box blocks until the user closes it, and only then is the
                    ' wrapped exception thrown; its text carries the original message and stack
                    ' trace.
                    MsgBox("Error in public AsString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP branch uses narrower fields: DiNo and YrNo take 2 characters and
                    ' AuditId takes 4, where QDBI uses 3, 4 and 8.
                    With sHPInt
                        If IcrlDiNo IsNot Nothing Then
                            ' Unlike the QDBI branch, DiNo is written here as plain text with no
                            ' zero fill.
                            .IcrlDiNo = QSSHPNET.VBStrToHPStr(IcrlDiNo.PadRight(2), 2)
                        Else
                            .IcrlDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If IcrlYrNo IsNot Nothing Then
                            ' The year is copied as 2 plain characters here, with no year
                            ' conversion.
                            .IcrlYrNo = QSSHPNET.VBStrToHPStr(IcrlYrNo.PadRight(2), 2)
                        Else
                            .IcrlYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If IcrlRuleId IsNot Nothing Then
                            .IcrlRuleId = QSSHPNET.VBStrToHPStr(IcrlRuleId.PadRight(8), 8)
                        Else
                            .IcrlRuleId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If IcrlDesc IsNot Nothing Then
                            .IcrlDesc = QSSHPNET.VBStrToHPStr(IcrlDesc.PadRight(30), 30)
                        Else
                            .IcrlDesc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If IcrlRfu IsNot Nothing Then
                            .IcrlRfu = QSSHPNET.VBStrToHPStr(IcrlRfu.PadRight(50), 50)
                        Else
                            .IcrlRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        ' Date and time use the COMP helpers here and fill the 4-character fields
                        ' of sHPInt.
                        .IcrlAuditDate = QSSHPNET.VBDateToCOMP(IcrlAuditDate)
                        .IcrlAuditTime = QSSHPNET.VarToCOMP(IcrlAuditTime, 8, 0)
                        If IcrlAuditId IsNot Nothing Then
                            ' Padded to 4 for this layout, although the same field takes 8 in the
                            ' QDBI layout.
                            .IcrlAuditId = QSSHPNET.VBStrToHPStr(IcrlAuditId.PadRight(4), 4)
                        Else
                            .IcrlAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        '
                        Return sHPInt.AsString()
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Builds a new record from a string in the named layout; the fields of Me are neither read
        ''' nor changed, and only the shared struct is overwritten.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_IC_RULE
            'Return Structure from HP/MPE representation
            Try
                ' Every field is assigned below, so the result holds only what the parsed string
                ' supplies.
                Dim obj As New M_IC_RULE(Nothing)
                Dim FormattedString As String = Trim(UCase(DataFormatString))
                ' Uses the same selection rule as AsString, so a string must be read with the
                ' format name it was written with. Read as HP, a 119-character QDBI string yields
                ' only its first 104 characters.
                If FormattedString = "QDBI" Then
                    ' The parsed struct replaces the shared field, discarding whatever the last
                    ' AsString left there.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' DiNo shrinks from its 3 QDBI characters to 2 with DeflateString, and the
                    ' year from 4 to 2 with the pattern "XX". That gives the same widths the HP
                    ' branch reads.
                    obj.IcrlDiNo = QSSHPNET.DeflateString(sQDBIInt.IcrlDiNo, 2, "0", True)
                    obj.IcrlYrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.IcrlYrNo, "XX")
                    obj.IcrlRuleId = QSSHPNET.HPStrToVBStr(sQDBIInt.IcrlRuleId)
                    obj.IcrlDesc = QSSHPNET.HPStrToVBStr(sQDBIInt.IcrlDesc)
                    obj.IcrlRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.IcrlRfu)
                    obj.IcrlAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.IcrlAuditDate)
                    ' The time comes back as a Double through CDbl; Option Strict Off lets it be
                    ' assigned to the Integer field, which rounds any fraction.
                    obj.IcrlAuditTime = CDbl(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.IcrlAuditTime, 0))
                    obj.IcrlAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.IcrlAuditId)
                Else
                    ' In the HP layout DiNo and YrNo are plain text, so they are read back with no
                    ' width change.
                    sHPInt = sHPInt.FromString(str)
                    obj.IcrlDiNo = QSSHPNET.HPStrToVBStr(sHPInt.IcrlDiNo)
                    obj.IcrlYrNo = QSSHPNET.HPStrToVBStr(sHPInt.IcrlYrNo)
                    obj.IcrlRuleId = QSSHPNET.HPStrToVBStr(sHPInt.IcrlRuleId)
                    obj.IcrlDesc = QSSHPNET.HPStrToVBStr(sHPInt.IcrlDesc)
                    obj.IcrlRfu = QSSHPNET.HPStrToVBStr(sHPInt.IcrlRfu)
                    ' COMP fields are decoded with the helpers that mirror the COMP writers in
                    ' AsString.
                    obj.IcrlAuditDate = QSSHPNET.COMPToVBDate(sHPInt.IcrlAuditDate)
                    obj.IcrlAuditTime = CDbl(QSSHPNET.COMPToVar(sHPInt.IcrlAuditTime, 0))
                    obj.IcrlAuditId = QSSHPNET.HPStrToVBStr(sHPInt.IcrlAuditId)
                End If
                'Return
                Return obj
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used: the result always comes from Me, so callers must invoke
        ''' this on the record they want written.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            'Convert from Structure to String.  This is same as AsString()
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new record boxed as IMasterfileRetriever, and only the method itself comes
        ''' from Me; callers cast back to M_IC_RULE to reach the fields.
        ''' </summary>
        Public Function StringToObject(str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            'Convert from String to Structure.  This is same as FromString()
            Return Me.FromString(str, DataFormatString)
        End Function

        '==================================================================================================================================
        ' ================================== END COMMON ROUTINES ================================================================
        '==================================================================================================================================
#End Region

        ''' <summary>
        ''' Sequential layout with Pack 1 and Ansi characters lays the fields end to end in declared
        ''' order, one byte per character. Field order and each SizeConst therefore fix the 104-byte
        ''' HP record, and reordering fields changes the string layout.
        ''' </summary>
        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, charset:=System.Runtime.InteropServices.CharSet.Ansi)> _
                                    Private Structure HPStruct
            '==================================================================================================================================
            ' Internal HP/MPE record
            '==================================================================================================================================
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend IcrlDiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend IcrlYrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend IcrlRuleId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Friend IcrlDesc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)> Friend IcrlRfu() As Char
            ''' <summary>
            ''' AuditDate, AuditTime and AuditId take 4 characters each in this layout, the last 12
            ''' of its 104 bytes.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend IcrlAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend IcrlAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend IcrlAuditId() As Char

            ''' <summary>
            ''' Copies the struct through unmanaged memory to get its exact byte image; the memory
            ''' is freed in Finally, so it is released even when StructureToPtr or Copy throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' SizeOf gives the marshalled size of 104 bytes, not the managed size, and
                    ' both the byte array and the allocation use it.
                    Dim intval As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(intval)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        ' The bytes must be copied into arr before Finally frees the unmanaged
                        ' block.
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, intval)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the string length equals the marshalled
                    ' size.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' StringToHGlobalAnsi writes the text plus a terminating zero. PtrToStructure then
            ''' reads the full marshalled size of HPStruct from that buffer, so a shorter str is
            ''' first padded with spaces to that length.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim intval As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Padding only lengthens the text: a longer string keeps its extra characters,
                    ' but PtrToStructure never reads past the marshalled size.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intval)))
                    ' PtrToStructure builds a fresh HPStruct from the first 104 bytes, filling
                    ' each char array to its SizeConst length.
                    Dim obj As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return obj
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' For a Nothing array, returns spaces as long as the marshalled size of the shared
            ''' sHPInt (104). Otherwise the output has one character per input byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim bytecount As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), bytecount)
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr maps byte values above 127 through the current code page, so the
                        ' same bytes can give different characters on machines with different
                        ' settings.
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, unlike the one-character-per-byte
            ''' form that ByteArrayToString produces.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' One HPStruct is shared by every M_IC_RULE value; AsString fills it and FromString
        ''' overwrites it with each parse.
        ''' </summary>
        Private Shared sHPInt As HPStruct	'MainRecordVariable
        ''' <summary>
        ''' Uses the same packing rules as HPStruct with wider fields, 3+4+8+30+50+8+8+8 = 119
        ''' bytes, so this layout is 15 characters longer than the HP one.
        ''' </summary>
        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, charset:=System.Runtime.InteropServices.CharSet.Ansi)> _
                                    Private Structure QDBIStruct
            '==================================================================================================================================
            ' Internal QDBI record
            '==================================================================================================================================
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> Friend IcrlDiNo() As Char
            ''' <summary>
            ''' Four characters for the year, against two in the HP layout.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend IcrlYrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend IcrlRuleId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Friend IcrlDesc() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)> Friend IcrlRfu() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend IcrlAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend IcrlAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend IcrlAuditId() As Char

            ''' <summary>
            ''' Same marshalling steps as HPStruct.AsString, producing a 119-character string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim intval As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(intval)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, intval)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' As in HPStruct, the string is padded to the 119-byte marshalled size first, because
            ''' PtrToStructure always reads that many bytes.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim intval As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intval)))
                    Dim obj As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return obj
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' For a Nothing array, returns 119 spaces, the marshalled size of the shared sQDBIInt;
            ''' otherwise it returns one character per byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim bytecount As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), bytecount)
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Produces two bytes per character through UnicodeEncoding, as in HPStruct.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & "GLDSYS" & " and structure>" & "M_IC_RULE" & ".  message>" & ex.Message.ToString & "<" & "stacktrace" & ">" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Shared QDBI buffer, written and read by both conversion directions in the same way as
        ''' sHPInt.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct	'MainRecordVariable
    End Structure

End Class
