' Converts an M_DEPENDENT_CODE record between its managed fields and a fixed-width character
' record. A format name chooses one of two layouts: QDBI, which is 67 characters, or HP, which is
' 104 characters and is used for any other name. AsString copies each field, space-padded to its
' width, into the working structure sQDBIInt or sHPInt, then marshals that structure to bytes, one
' character per byte. FromString runs the reverse path: it marshals the string into the working
' structure and converts each char array back into a field. Both working structures are shared
' members, since the shared nested helpers reach them, and every conversion overwrites them. Every
' failure shows a message box and is rethrown as an ApplicationException carrying the message and
' stack trace.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System.Runtime.InteropServices

Partial Public Class BENMGT
    Partial Public Structure M_DEPENDENT_CODE
        Implements IMasterfileRetriever

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trimming and upper-casing makes " qdbi " pick the QDBI layout; Nothing or any other
            ' name falls through to the HP branch.
            Dim dataFormat As String = Trim(UCase(DataFormatString))
            If dataFormat = "QDBI" Then
                Try
                    ' Each text field is padded with spaces to its QDBI width before conversion,
                    ' and a Nothing field is replaced by that many spaces, so every char array
                    ' gets a value of the declared width.
                    With sQDBIInt
                        If BdcDist IsNot Nothing Then
                            ' The QDBI distribution field is 3 characters against 2 in the HP
                            ' layout: the value is padded to 3 and passed with fill character "0",
                            ' and FromString turns it back into 2 characters with DeflateString.
                            .BdcDist = QSSHPNET.InflateString(BdcDist.PadRight(3), 3, "0", False)
                        Else
                            .BdcDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If BdcRelation IsNot Nothing Then
                            .BdcRelation = QSSHPNET.VBStrToHPStr(BdcRelation.PadRight(2), 2)
                        Else
                            .BdcRelation = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BdcName IsNot Nothing Then
                            .BdcName = QSSHPNET.VBStrToHPStr(BdcName.PadRight(30), 30)
                        Else
                            .BdcName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If BdcNameAbbr IsNot Nothing Then
                            .BdcNameAbbr = QSSHPNET.VBStrToHPStr(BdcNameAbbr.PadRight(8), 8)
                        Else
                            .BdcNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Audit date and time go through the HP unsigned-number routines into the
                        ' 8-character QDBI fields; the time is passed with 8 and 0 here, where the
                        ' HP branch passes 6 and 0.
                        .BdcAuditDate = QSSHPNET.VBDateToHPUnsignedNum(BdcAuditDate)
                        .BdcAuditTime = QSSHPNET.VarToHPUnsignedNum(BdcAuditTime, 8, 0)
                        ' The QDBI audit id is 8 characters wide against 4 in HP, and the QDBI
                        ' layout has no reserve field, so BdcRfu is not written in this branch.
                        If BdcAuditId IsNot Nothing Then
                            .BdcAuditId = QSSHPNET.VBStrToHPStr(BdcAuditId.PadRight(8), 8)
                        Else
                            .BdcAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                    End With
                    ' Serializes the shared working structure just filled above into the
                    ' 67-character QDBI record.
                    AsString = sQDBIInt.AsString()
                Catch Ex As System.Exception
                    ' The box is shown before rethrowing, so a failure inside the nested AsString,
                    ' which has already shown its own box and wrapped the error, produces a second
                    ' box and a second ApplicationException around the first message.
                    MsgBox("Error in public AsString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP branch uses the same padding rule but a 2-character distribution
                    ' field, a 4-character audit id and the 50-character BdcRfu field, giving the
                    ' 104-character record.
                    With sHPInt
                        If BdcDist IsNot Nothing Then
                            .BdcDist = QSSHPNET.VBStrToHPStr(BdcDist.PadRight(2), 2)
                        Else
                            .BdcDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BdcRelation IsNot Nothing Then
                            .BdcRelation = QSSHPNET.VBStrToHPStr(BdcRelation.PadRight(2), 2)
                        Else
                            .BdcRelation = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BdcName IsNot Nothing Then
                            .BdcName = QSSHPNET.VBStrToHPStr(BdcName.PadRight(30), 30)
                        Else
                            .BdcName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If BdcNameAbbr IsNot Nothing Then
                            .BdcNameAbbr = QSSHPNET.VBStrToHPStr(BdcNameAbbr.PadRight(8), 8)
                        Else
                            .BdcNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Audit date and time go through the COMP routines into 4-character fields
                        ' instead of the 8-character unsigned-number form used by QDBI.
                        .BdcAuditDate = QSSHPNET.VBDateToCOMP(BdcAuditDate)
                        .BdcAuditTime = QSSHPNET.VarToCOMP(BdcAuditTime, 6, 0)
                        If BdcAuditId IsNot Nothing Then
                            .BdcAuditId = QSSHPNET.VBStrToHPStr(BdcAuditId.PadRight(4), 4)
                        Else
                            .BdcAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If BdcRfu IsNot Nothing Then
                            .BdcRfu = QSSHPNET.VBStrToHPStr(BdcRfu.PadRight(50), 50)
                        Else
                            .BdcRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                    End With
                    AsString = sHPInt.AsString()
                Catch Ex As System.Exception
                    MsgBox("Error in public AsString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End If
        End Function ''AsString

        ''' <summary>
        ''' Builds a new M_DEPENDENT_CODE from a record string; the instance it is called on
        ''' supplies no field values, and the call overwrites the shared working structure of the
        ''' chosen layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_DEPENDENT_CODE
            Try
                Dim result As New M_DEPENDENT_CODE(Nothing)
                Dim dataFormat As String = Trim(UCase(DataFormatString))
                If dataFormat = "QDBI" Then
                    ' The QDBI record has no reserve field, so BdcRfu of the result is not
                    ' assigned on this path.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The 3-character QDBI distribution field is deflated to width 2, the width
                    ' the HP layout stores directly.
                    result.BdcDist = QSSHPNET.DeflateString(New String(sQDBIInt.BdcDist), 2, "0", True)
                    result.BdcRelation = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdcRelation))
                    result.BdcName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdcName))
                    result.BdcNameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdcNameAbbr))
                    result.BdcAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BdcAuditDate))
                    ' The audit time comes back as a number and is narrowed with CInt, which
                    ' throws for a value outside Integer range; that error is then reported by the
                    ' Catch below.
                    result.BdcAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BdcAuditTime), 0))
                    result.BdcAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdcAuditId))
                Else
                    ' On the HP path all eight fields, BdcRfu included, are read back.
                    sHPInt = sHPInt.FromString(str)
                    result.BdcDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.BdcDist))
                    result.BdcRelation = QSSHPNET.HPStrToVBStr(New String(sHPInt.BdcRelation))
                    result.BdcName = QSSHPNET.HPStrToVBStr(New String(sHPInt.BdcName))
                    result.BdcNameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.BdcNameAbbr))
                    result.BdcAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.BdcAuditDate))
                    result.BdcAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.BdcAuditTime), 0))
                    result.BdcAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.BdcAuditId))
                    result.BdcRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.BdcRfu))
                End If
                FromString = result
            Catch Ex As System.Exception
                MsgBox("Error in Public FromString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
            End Try
        End Function ''FromString

        ''' <summary>
        ''' obj is not read: the record produced is the one for the instance the call is made on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new structure boxed as IMasterfileRetriever; the fields of the instance it is
        ''' called on are not changed.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''Structures
        ''Code structures
        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Private Structure HPStruct
            ''' <summary>
            ''' With sequential layout, Pack 1 and the default ANSI character set, each Char
            ''' marshals to one byte with no padding, so the HP record is the sum of the array
            ''' sizes: 2+2+30+8+4+4+4+50 = 104 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BdcDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BdcRelation() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend BdcName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BdcNameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BdcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BdcAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BdcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend BdcRfu() As Char

            ''' <summary>
            ''' Marshals the structure into unmanaged memory, copies those bytes out and maps each
            ''' byte to one character, so the string is exactly Marshal.SizeOf long; the Finally
            ''' frees the unmanaged buffer even if the copy throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim buffer As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, buffer, True)
                        Marshal.Copy(buffer, byteArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(buffer)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch Ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function ''AsString

            ''' <summary>
            ''' Reads a record string into a new HPStruct; Me serves only for its marshaled size and
            ''' its type.
            ''' </summary>
            Friend Shadows Function FromString(ByVal str As String) As M_DEPENDENT_CODE.HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The input is converted to ANSI bytes and the struct is read from the start
                    ' of that buffer. A shorter str is first padded with spaces to the 104
                    ' record characters, and any characters past the record size are not read.
                    Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(buffer, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(buffer)
                    FromString = result
                Catch Ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function ''FromString

            ''' <summary>
            ''' Chr maps each byte to one character, bytes above 127 through the current ANSI code
            ''' page, so 104 bytes give a 104-character string; a Nothing array gives a string of
            ''' spaces as long as the HP record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), size)
                        Exit Try
                    End If
                    Dim stringBuilder As New Text.StringBuilder()
                    For Each item As Byte In byteArray
                        stringBuilder.Append(Chr(item))
                    Next item
                    ByteArrayToString = stringBuilder.ToString()
                Catch Ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function ''ByteArrayToString

            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, so a 104-character record gives 208
            ''' bytes, twice the marshaled size.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch Ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function ''StringToByteArray
        End Structure

        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Same packing as HPStruct; the QDBI record totals 3+2+30+8+8+8+8 = 67 bytes and has
            ''' no reserve field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend BdcDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BdcRelation() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend BdcName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BdcNameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BdcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BdcAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BdcAuditId() As Char

            ''' <summary>
            ''' Same marshal-and-copy path as HPStruct.AsString, here yielding a 67-character
            ''' string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim buffer As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, buffer, True)
                        Marshal.Copy(buffer, byteArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(buffer)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch Ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function ''AsString

            Friend Shadows Function FromString(ByVal str As String) As M_DEPENDENT_CODE.QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' As in HPStruct.FromString, a shorter string is space-padded to the 67-byte
                    ' record before the struct is read from the ANSI buffer.
                    Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(buffer, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(buffer)
                    FromString = result
                Catch Ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function ''FromString

            ''' <summary>
            ''' A Nothing array gives a string of spaces as long as the QDBI record, 67 characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), size)
                        Exit Try
                    End If
                    Dim stringBuilder As New Text.StringBuilder()
                    For Each item As Byte In byteArray
                        stringBuilder.Append(Chr(item))
                    Next item
                    ByteArrayToString = stringBuilder.ToString()
                Catch Ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function ''ByteArrayToString

            ''' <summary>
            ''' UTF-16 encoding again, so 67 characters become 134 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch Ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function ''StringToByteArray

        End Structure
    End Structure
End Class
