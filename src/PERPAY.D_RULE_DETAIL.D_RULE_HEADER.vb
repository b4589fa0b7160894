' Converts rule header and rule detail records between .NET fields and fixed-width text records
' built by marshaling layout structures. For a header, AsString picks a layout from the trimmed,
' upper-cased format name ("QDBI" or anything else) and copies each public field into a shared
' layout structure through QSSHPNET conversion helpers. That structure then renders itself as
' text. The detail's private layout turns its fixed-width character arrays into text and back
' through unmanaged memory. GetSize reports the marshaled size of whichever layout a format name
' selects, and failures in the conversion methods are shown in a message box and then rethrown.
Imports System.Text
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    ''' <summary>
    ''' The Structure of the rules.
    ''' </summary>
    Partial Public Structure D_RULE_DETAIL
        Implements IMasterfileRetriever


        ''' <summary>
        ''' Fixed-width record layout for a rule detail. A VB structure is laid out sequentially, so
        ''' the marshaled bytes follow the fields in declaration order, and reordering or resizing
        ''' any field shifts every later column of the text record.
        ''' </summary>
        Private Structure QDBIStruct

            ''' <summary>
            ''' Each SizeConst fixes how many characters the array takes in the marshaled record.
            ''' The widths here add up to 117 characters, from the 3-character RdtDiNo to the
            ''' 8-character RdtAuditTime.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
            Friend RdtDiNo() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RdtRuleType() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RdtRuleId() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RdtRuleField() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RdtQualifier() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RdtOperator() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RdtLoValue() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RdtHiValue() As Char

            ''' <summary>
            ''' The widest column in the layout, at 50 characters, twice the combined width of the
            ''' four fields before it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
            Friend RdtParmData50() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RdtAuditId() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RdtAuditDate() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RdtAuditTime() As Char

            ''' <summary>
            ''' Marshals the structure into unmanaged memory so that the bytes come out in the exact
            ''' fixed layout. It copies them back into a managed array and then turns them into text
            ''' one byte at a time.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    ' The managed buffer is sized from the same SizeOf result, so the copy below
                    ' fills it exactly, with no slack and no truncation.
                    Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ibuffer(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ipbuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iSize)
                    Try
                        ' The layout is written into the freshly allocated block, and that block
                        ' is the only place its marshaled bytes exist.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ipbuffer, True)
                        System.Runtime.InteropServices.Marshal.Copy(ipbuffer, ibuffer, 0, iSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ipbuffer)
                    End Try
                    ' Each byte becomes one character, so the returned string has as many
                    ' characters as the layout has bytes.
                    Return ByteArrayToString(ibuffer)
                Catch ex As Exception
                    ' The message box shows the details before the rethrow. The new
                    ' ApplicationException carries only the original message and stack trace as
                    ' text, not the original exception object.
                    MsgBox("Error in Internal AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_RULE_DETAIL).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_RULE_DETAIL).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Rebuilds the structure from text. The text is converted to ANSI bytes, and a full
            ''' layout's worth of bytes is read from that copy, so shorter text is first padded
            ''' with spaces to the length of the layout.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                ' Returns a new structure and leaves the instance it is called on unchanged, so
                ' callers must use the return value.
                Try

                    Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Padding never shortens the text. Longer text is copied whole, but only the
                    ' first iSize bytes are read back into the layout.
                    Dim ipbuffer As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' PtrToStructure reads the ANSI bytes column by column in declaration order.
                    ' For example, the first 3 characters of the text become RdtDiNo and the next
                    ' 4 become RdtRuleType.
                    Dim temp As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ipbuffer, [GetType]()), QDBIStruct)
                    ' The ANSI copy is freed only after PtrToStructure has finished copying out of
                    ' it, because the returned structure no longer depends on that memory.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ipbuffer)
                    Return temp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_RULE_DETAIL).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_RULE_DETAIL).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' Maps each byte straight to a character with Chr, which interprets bytes above 127
            ''' through the system ANSI code page. This is the one-byte-per-character step that
            ''' AsString relies on.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try

                    ' The size is taken before the null check but is used only to build the
                    ' all-blank result for a missing array.
                    Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A missing array yields a blank record as long as the layout rather than
                        ' an empty string, so callers still get a fixed-width result.
                        Return New String(Space(1), iSize)
                    Else
                        Dim builder As New StringBuilder
                        For Each _byte As Byte In byteArray
                            builder.Append(Chr(_byte))
                        Next _byte
                        Return builder.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_RULE_DETAIL).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_RULE_DETAIL).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Uses UTF-16, so every character becomes two bytes. For example, "AB" gives 4 bytes,
            ''' which is not the one-byte-per-character form that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Return System.Text.Encoding.Unicode.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_RULE_DETAIL).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_RULE_DETAIL).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure
    End Structure

    ''' <summary>
    ''' The Structure of the rules.
    ''' </summary>
    Partial Public Structure D_RULE_HEADER
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are filled only by the dummy-argument constructor. A structure created
        ''' with Nothing or the default value has both set to Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Nothing in the shown conversion code reads or sets IsDirty.
        ''' </summary>
        Public IsDirty As Boolean

        ''' <summary>
        ''' The public fields hold the record as .NET values. AsString converts them to fixed widths
        ''' only when it is called, so the fields themselves are not length-checked.
        ''' </summary>
        Public RhdDiNo As String
        Public RhdRuleType As String
        Public RhdRuleId As String
        Public RhdName As String
        Public RhdDefaultMsg As String
        Public RhdErrClass As String
        Public RhdErrType As String
        Public RhdUseFlag As String
        Public RfuFlags As String
        Public RhdParmData50 As String
        Public RhdAuditId As String
        ''' <summary>
        ''' The audit date and time are the only non-text fields. Each layout encodes them with its
        ''' own numeric conversion helper.
        ''' </summary>
        Public RhdAuditDate As Date
        Public RhdAuditTime As Int32

        ''' <summary>
        ''' Both layouts are single shared instances. Every header instance writes its values into
        ''' these same fields before serializing, so the output of one AsString call comes from the
        ''' values assigned during that call.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' The string argument is never read. It exists so that a caller can get an instance whose
        ''' Tag and ExtraData are already created, instead of being left as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The text is trimmed and upper-cased first, as in AsString, so "qdbi" also selects the
        ''' database layout. Any other value, including an empty one, gets the host layout size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' Only the exact word QDBI, after trimming and upper-casing, selects the database
            ' layout. For example, " qdbi " selects it, and "QDB" falls through to the host
            ' layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf is taken on the shared instance, so the result is the marshaled size
                    ' of that layout type and does not depend on any field values.
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_RULE_HEADER).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_RULE_HEADER).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try

            Else
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_RULE_HEADER).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_RULE_HEADER).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function


        ''' <summary>
        ''' Uses the same format test as GetSize, so a format name passed to both gets a record
        ''' whose length matches the reported size.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Trimming and upper-casing once means the branch test below accepts any spacing or
            ' letter case of QDBI.
            Dim format As String = Trim(UCase(DataFormatString))

            If format = "QDBI" Then
                Try
                    ' All assignments go into the shared layout, which is then serialized as a
                    ' whole by its own AsString.
                    With sQDBIInt
                        ' A missing value is replaced by blanks of the column width, so every
                        ' column is always supplied at its fixed length. Here the number column
                        ' goes through InflateString with a fill of "0" rather than through the
                        ' plain text conversion.
                        If RhdDiNo IsNot Nothing Then
                            .RhdDiNo = QSSHPNET.InflateString(RhdDiNo.PadRight(3), 3, "0", False)
                        Else
                            .RhdDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If RhdRuleType IsNot Nothing Then
                            ' PadRight only lengthens. For example, "AB" becomes "AB  " for this
                            ' 4-character column, while a value longer than 4 characters reaches
                            ' the helper at full length, with the width as the second argument.
                            .RhdRuleType = QSSHPNET.VBStrToHPStr(RhdRuleType.PadRight(4), 4)
                        Else
                            .RhdRuleType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If RhdRuleId IsNot Nothing Then
                            .RhdRuleId = QSSHPNET.VBStrToHPStr(RhdRuleId.PadRight(8), 8)
                        Else
                            .RhdRuleId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If RhdName IsNot Nothing Then
                            .RhdName = QSSHPNET.VBStrToHPStr(RhdName.PadRight(30), 30)
                        Else
                            .RhdName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If RhdDefaultMsg IsNot Nothing Then
                            .RhdDefaultMsg = QSSHPNET.VBStrToHPStr(RhdDefaultMsg.PadRight(60), 60)
                        Else
                            .RhdDefaultMsg = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If RhdErrClass IsNot Nothing Then
                            .RhdErrClass = QSSHPNET.VBStrToHPStr(RhdErrClass.PadRight(2), 2)
                        Else
                            .RhdErrClass = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If RhdErrType IsNot Nothing Then
                            .RhdErrType = QSSHPNET.VBStrToHPStr(RhdErrType.PadRight(1), 1)
                        Else
                            .RhdErrType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If RhdUseFlag IsNot Nothing Then
                            .RhdUseFlag = QSSHPNET.VBStrToHPStr(RhdUseFlag.PadRight(1), 1)
                        Else
                            .RhdUseFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If RfuFlags IsNot Nothing Then
                            .RfuFlags = QSSHPNET.VBStrToHPStr(RfuFlags.PadRight(8), 8)
                        Else
                            .RfuFlags = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If RhdParmData50 IsNot Nothing Then
                            .RhdParmData50 = QSSHPNET.VBStrToHPStr(RhdParmData50.PadRight(50), 50)
                        Else
                            .RhdParmData50 = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        ' In this layout the audit id takes 8 characters, compared with 4 in the
                        ' host layout.
                        If RhdAuditId IsNot Nothing Then
                            .RhdAuditId = QSSHPNET.VBStrToHPStr(RhdAuditId.PadRight(8), 8)
                        Else
                            .RhdAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' The database layout stores the audit date and time through the HP
                        ' unsigned-number helpers. The time is passed with 8 digits and 0
                        ' decimals.
                        .RhdAuditDate = QSSHPNET.VBDateToHPUnsignedNum(RhdAuditDate)
                        .RhdAuditTime = QSSHPNET.VarToHPUnsignedNum(RhdAuditTime, 8, 0)
                    End With
                    ' Returns the text rendered from the shared layout that was just filled. Any
                    ' failure there is caught by the handler below and rethrown with this
                    ' structure's name.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_RULE_HEADER).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_RULE_HEADER).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                ' The host layout fills the same columns in the same order as the database layout.
                ' It differs in a 2-character number column, a 4-character audit id and the COMP
                ' encodings for date and time.
                Try
                    With sHPInt
                        If RhdDiNo IsNot Nothing Then
                            ' Here the number column uses the plain text conversion at width 2
                            ' instead of zero-filled inflation at width 3.
                            .RhdDiNo = QSSHPNET.VBStrToHPStr(RhdDiNo.PadRight(2), 2)
                        Else
                            .RhdDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If RhdRuleType IsNot Nothing Then
                            .RhdRuleType = QSSHPNET.VBStrToHPStr(RhdRuleType.PadRight(4), 4)
                        Else
                            .RhdRuleType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If RhdRuleId IsNot Nothing Then
                            .RhdRuleId = QSSHPNET.VBStrToHPStr(RhdRuleId.PadRight(8), 8)
                        Else
                            .RhdRuleId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If RhdName IsNot Nothing Then
                            .RhdName = QSSHPNET.VBStrToHPStr(RhdName.PadRight(30), 30)
                        Else
                            .RhdName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If RhdDefaultMsg IsNot Nothing Then
                            .RhdDefaultMsg = QSSHPNET.VBStrToHPStr(RhdDefaultMsg.PadRight(60), 60)
                        Else
                            .RhdDefaultMsg = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If RhdErrClass IsNot Nothing Then
                            .RhdErrClass = QSSHPNET.VBStrToHPStr(RhdErrClass.PadRight(2), 2)
                        Else
                            .RhdErrClass = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If RhdErrType IsNot Nothing Then
                            .RhdErrType = QSSHPNET.VBStrToHPStr(RhdErrType.PadRight(1), 1)
                        Else
                            .RhdErrType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If RhdUseFlag IsNot Nothing Then
                            .RhdUseFlag = QSSHPNET.VBStrToHPStr(RhdUseFlag.PadRight(1), 1)
                        Else
                            .RhdUseFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If RfuFlags IsNot Nothing Then
                            .RfuFlags = QSSHPNET.VBStrToHPStr(RfuFlags.PadRight(8), 8)
                        Else
                            .RfuFlags = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If RhdParmData50 IsNot Nothing Then
                            .RhdParmData50 = QSSHPNET.VBStrToHPStr(RhdParmData50.PadRight(50), 50)
                        Else
                            .RhdParmData50 = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        If RhdAuditId IsNot Nothing Then
                            ' A 4-character audit id is padded only up to 4, so a longer value
                            ' such as an 8-character id reaches the helper at full length.
                            .RhdAuditId = QSSHPNET.VBStrToHPStr(RhdAuditId.PadRight(4), 4)
                        Else
                            .RhdAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' The COMP helpers encode the audit date, and the time with 8 digits and 0
                        ' decimals, for the host layout instead of using the unsigned-number form.
                        .RhdAuditDate = QSSHPNET.VBDateToCOMP(RhdAuditDate)
                        .RhdAuditTime = QSSHPNET.VarToCOMP(RhdAuditTime, 8, 0)
                    End With
                    ' As in the database branch, the result is the host layout's own text
                    ' rendering of the shared instance.
                    Return sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_RULE_HEADER).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(D_RULE_HEADER).Name & ".  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function

    End Structure
End Class
