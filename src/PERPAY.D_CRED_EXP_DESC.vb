' Converts a record of nine fields between its .NET values and a fixed-width character record in
' one of two layouts, chosen by a format string: "QDBI" picks the 100-character layout and any
' other value picks the 88-character HP layout. AsString fills the shared layout buffer sQDBIInt
' or sHPInt from the record's fields, then marshals that buffer to unmanaged memory and reads it
' back as one character per byte. FromString runs the other way: the string is marshaled into the
' shared buffer, and each field is converted back into a new record. The two interface methods
' delegate to these. Each Catch shows a message box and then throws an ApplicationException.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure D_CRED_EXP_DESC
        Implements IMasterfileRetriever

        ''' <summary>
        ''' "QDBI" selects the QDBI size of 100 characters, in any case and with surrounding
        ''' spaces. Any other value returns the HP size of 88.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf measures the marshaled layout of the shared buffer, one byte per
                    ' Char, so the QDBI widths 2+8+2+60+2+2+8+8+8 add up to the 100 given above.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message box blocks until it is dismissed. The failure is then thrown
                    ' again as an ApplicationException whose text carries the original message and
                    ' stack trace.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP widths 2+8+2+60+2+2+4+4+4 add up to 88.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trimming and upper-casing let " qdbi " match. A Nothing or empty format is never
            ' equal to "QDBI", so it takes the HP branch.
            Dim fmt As String = Trim(UCase(DataFormatString))
            If fmt = "QDBI" Then
                Try
                    ' This block assigns all nine fields of the shared buffer, so no value from an
                    ' earlier call can reach the output.
                    With sQDBIInt
                        ' Each string field is padded on the right to its width, and a Nothing
                        ' value becomes all spaces. For example, CdedType "A" is passed as "A "
                        ' with width 2. PadRight never shortens a string, so a longer value
                        ' reaches VBStrToHPStr at full length together with the width.
                        If CdedType IsNot Nothing Then
                            .CdedType = QSSHPNET.VBStrToHPStr(CdedType.PadRight(2), 2)
                        Else
                            .CdedType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If CdedCode IsNot Nothing Then
                            .CdedCode = QSSHPNET.VBStrToHPStr(CdedCode.PadRight(8), 8)
                        Else
                            .CdedCode = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If CdedSeqNo IsNot Nothing Then
                            .CdedSeqNo = QSSHPNET.VBStrToHPStr(CdedSeqNo.PadRight(2), 2)
                        Else
                            .CdedSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If CdedDesc IsNot Nothing Then
                            .CdedDesc = QSSHPNET.VBStrToHPStr(CdedDesc.PadRight(60), 60)
                        Else
                            .CdedDesc = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If CdedAutoLoadFlag IsNot Nothing Then
                            .CdedAutoLoadFlag = QSSHPNET.VBStrToHPStr(CdedAutoLoadFlag.PadRight(2), 2)
                        Else
                            .CdedAutoLoadFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If CdedRfuFlag IsNot Nothing Then
                            .CdedRfuFlag = QSSHPNET.VBStrToHPStr(CdedRfuFlag.PadRight(2), 2)
                        Else
                            .CdedRfuFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If CdedAuditId IsNot Nothing Then
                            .CdedAuditId = QSSHPNET.VBStrToHPStr(CdedAuditId.PadRight(8), 8)
                        Else
                            .CdedAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' The audit date and time have no Nothing check here. They go straight to
                        ' the unsigned-numeric conversions, whose results fill the 8-character
                        ' QDBI fields.
                        .CdedAuditDate = QSSHPNET.VBDateToHPUnsignedNum(CdedAuditDate)
                        .CdedAuditTime = QSSHPNET.VarToHPUnsignedNum(CdedAuditTime, 8, 0)
                    End With
                    ' This marshals the buffer that was just filled, and with the QDBI widths it
                    ' returns 100 characters.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP branch fills sHPInt the same way. It differs only in the audit ID
                    ' width and in the date and time conversions.
                    With sHPInt
                        If CdedType IsNot Nothing Then
                            .CdedType = QSSHPNET.VBStrToHPStr(CdedType.PadRight(2), 2)
                        Else
                            .CdedType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If CdedCode IsNot Nothing Then
                            .CdedCode = QSSHPNET.VBStrToHPStr(CdedCode.PadRight(8), 8)
                        Else
                            .CdedCode = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If CdedSeqNo IsNot Nothing Then
                            .CdedSeqNo = QSSHPNET.VBStrToHPStr(CdedSeqNo.PadRight(2), 2)
                        Else
                            .CdedSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If CdedDesc IsNot Nothing Then
                            .CdedDesc = QSSHPNET.VBStrToHPStr(CdedDesc.PadRight(60), 60)
                        Else
                            .CdedDesc = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If CdedAutoLoadFlag IsNot Nothing Then
                            .CdedAutoLoadFlag = QSSHPNET.VBStrToHPStr(CdedAutoLoadFlag.PadRight(2), 2)
                        Else
                            .CdedAutoLoadFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If CdedRfuFlag IsNot Nothing Then
                            .CdedRfuFlag = QSSHPNET.VBStrToHPStr(CdedRfuFlag.PadRight(2), 2)
                        Else
                            .CdedRfuFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If CdedAuditId IsNot Nothing Then
                            ' In the HP layout the audit ID is 4 characters wide, against 8 in
                            ' QDBI, so the padding width here is 4.
                            .CdedAuditId = QSSHPNET.VBStrToHPStr(CdedAuditId.PadRight(4), 4)
                        Else
                            .CdedAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' The HP layout stores the audit date and time with the COMP conversions
                        ' into 4-character fields. Together with the shorter audit ID, this
                        ' accounts for the 12-character difference between 100 and 88 (4 + 4 + 4).
                        .CdedAuditDate = QSSHPNET.VBDateToCOMP(CdedAuditDate)
                        .CdedAuditTime = QSSHPNET.VarToCOMP(CdedAuditTime, 8, 0)
                    End With
                    ' With the HP widths, this returns 88 characters.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses a record string in the chosen layout and returns a new D_CRED_EXP_DESC. The
        ''' fields of this instance are left unchanged. Only the shared layout buffer is overwritten
        ''' as an intermediate step.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_CRED_EXP_DESC
            Try
                Dim rec As New D_CRED_EXP_DESC(Nothing)
                Dim fmt As String = Trim(UCase(DataFormatString))
                If fmt = "QDBI" Then
                    ' The parsed layout is stored back into the shared buffer before its fields
                    ' are read. After the call, sQDBIInt therefore holds the last record parsed,
                    ' and the next AsString overwrites it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' New String turns each Char array into a string exactly as wide as its field,
                    ' for example 60 characters for CdedDesc, before HPStrToVBStr converts it.
                    rec.CdedType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CdedType))
                    rec.CdedCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CdedCode))
                    rec.CdedSeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CdedSeqNo))
                    rec.CdedDesc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CdedDesc))
                    rec.CdedAutoLoadFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CdedAutoLoadFlag))
                    rec.CdedRfuFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CdedRfuFlag))
                    rec.CdedAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CdedAuditId))
                    ' The audit date and time are read back with the unsigned-numeric conversions,
                    ' mirroring the ones AsString uses for QDBI.
                    rec.CdedAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.CdedAuditDate))
                    ' CInt narrows the converted time to an Integer. A value that cannot be
                    ' converted throws and is reported by the Catch below.
                    rec.CdedAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.CdedAuditTime), 0))
                Else
                    ' Same steps on the HP buffer, with the COMP conversions used for the
                    ' 4-character date and time.
                    sHPInt = sHPInt.FromString(str)
                    rec.CdedType = QSSHPNET.HPStrToVBStr(New String(sHPInt.CdedType))
                    rec.CdedCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.CdedCode))
                    rec.CdedSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.CdedSeqNo))
                    rec.CdedDesc = QSSHPNET.HPStrToVBStr(New String(sHPInt.CdedDesc))
                    rec.CdedAutoLoadFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.CdedAutoLoadFlag))
                    rec.CdedRfuFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.CdedRfuFlag))
                    rec.CdedAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.CdedAuditId))
                    rec.CdedAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.CdedAuditDate))
                    rec.CdedAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.CdedAuditTime), 0))
                End If
                Return rec
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read. The record serialized is always this instance.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The returned record is a value type, so it is boxed as the interface, and it is a new
        ''' record, not this instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' This is the 88-character HP layout. Each Char array is marshaled inline at its SizeConst
        ''' width, in declaration order, so the order of the fields here is the character order of
        ''' the record.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CdedType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CdedCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CdedSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend CdedDesc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CdedAutoLoadFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CdedRfuFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CdedAuditId() As Char
            ''' <summary>
            ''' The audit date and time each take 4 characters here, half their width in the QDBI
            ''' layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CdedAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CdedAuditTime() As Char

            ''' <summary>
            ''' Returns this layout as a string by marshaling the structure into unmanaged memory,
            ''' copying the bytes out and mapping each byte to a character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The array has exactly size bytes, indices 0 to 87 for this layout, so
                    ' Marshal.Copy fills it completely.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' The unmanaged buffer is freed in Finally, so it is released even if the
                        ' copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' One character per byte, so the 88 bytes give an 88-character string.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds an HPStruct from a record string by writing the string to unmanaged memory
            ''' and marshaling it back. Me is used only for its size and type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts str to ANSI bytes plus a terminating null.
                    ' PtrToStructure then reads the full structure size, so a shorter str is first
                    ' padded with spaces to the 88-character record.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads only the first 88 bytes, so any longer input is cut at
                    ' that point. Because it copies the bytes into new Char arrays, the buffer can
                    ' be freed on the next line.
                    Dim hps As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return hps
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, so byte 65 becomes "A". The string's
            ''' length therefore equals the array's length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The fallback width comes from the shared HP buffer, 88.
                    Dim strLength As Integer = Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        ' A Nothing array yields a blank record of the layout width. Space(1)
                        ' converts to the single character ' ', which is repeated 88 times.
                        Return New String(Space(1), strLength)
                    End If
                    Dim hpBuf As StringBuilder = New StringBuilder
                    For Each b As Byte In byteArray
                        hpBuf.Append(Chr(CInt(b)))
                    Next
                    Return hpBuf.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes the string as UTF-16 with UnicodeEncoding, two bytes per character, so "AB"
            ''' gives four bytes. This is not the one-byte-per-character form that ByteArrayToString
            ''' reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' This is the 100-character QDBI layout. The field order matches HPStruct, but the
            ''' audit ID, date and time each take 8 characters instead of 4.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CdedType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CdedCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CdedSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend CdedDesc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CdedAutoLoadFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CdedRfuFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CdedAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CdedAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CdedAuditTime() As Char

            ''' <summary>
            ''' Same marshaling steps as HPStruct.AsString, returning 100 characters for this
            ''' layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same rule as the HP layout: a shorter str is first padded with spaces to the
            ''' 100-character QDBI record, because the full structure size is read from the
            ''' buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' A longer string is not cut here. PtrToStructure on the next line reads only
                    ' the first 100 bytes.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' The read copies the bytes into new Char arrays, so the unmanaged buffer can
                    ' be freed right after.
                    Dim hps As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return hps
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same byte-to-character mapping as the HP copy. A Nothing array gives 100 spaces,
            ''' because the width is measured from sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim strLength As Integer = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        Return New String(Space(1), strLength)
                    End If
                    Dim hpBuf As StringBuilder = New StringBuilder
                    For Each b As Byte In byteArray
                        hpBuf.Append(Chr(CInt(b)))
                    Next
                    Return hpBuf.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

End Class
