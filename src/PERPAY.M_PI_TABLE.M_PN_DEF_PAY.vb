' Converts fixed-width text records into the M_PI_TABLE value type for the IMasterfileRetriever
' interface, in one of two layouts chosen by a format string: "QDBI", or HP for any other value. A
' record string is padded and copied into unmanaged memory. A private marshaled structure is laid
' over it there, and its fixed-length character arrays split the record into fields. QSSHPNET
' helpers then convert each field into the public typed fields. Two shared scratch structures
' carry the overlaid record from the marshaling step to the field conversion, and M_PN_DEF_PAY
' adds an array-allocating constructor and GetSize, which reports a layout's record length.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    Partial Public Structure M_PI_TABLE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' These public fields hold the decoded values. The two private layouts below give each one
        ''' a fixed width: MpiName, for example, is 30 characters in both, while MpiDiNo is 2 in HP
        ''' and 3 in QDBI.
        ''' </summary>
        Public MpiDiNo As String
        Public MpiKeyType As String
        Public MpiKeyValue As String
        Public MpiName As String
        Public MpiData As String
        Public MpiAuditId As String
        ''' <summary>
        ''' AuditDate and AuditTime are the only non-text fields. Public FromString fills them
        ''' through date and numeric converters instead of HPStrToVBStr.
        ''' </summary>
        Public MpiAuditDate As Date
        Public MpiAuditTime As Integer

        ''' <summary>
        ''' HP record layout: eight fixed-width character arrays, marshaled in declaration order at
        ''' one byte per character, 104 bytes in all (DiNo 0-1, KeyType 2-3, KeyValue 4-11, Name
        ''' 12-41, Data 42-91, AuditId 92-95, AuditDate 96-99, AuditTime 100-103). Reordering or
        ''' resizing a field shifts every later offset.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MpiDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MpiKeyType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MpiKeyValue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend MpiName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend MpiData() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpiAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpiAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpiAuditTime() As Char

            ''' <summary>
            ''' Serializes by marshaling the structure into an unmanaged block of exactly
            ''' Marshal.SizeOf(Me) bytes and copying those bytes into an array of the same size.
            ''' ByteArrayToString then turns each byte into one character, so an HP record comes
            ''' back as 104 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer

                    iSize = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pnt As IntPtr

                    ' The block is freed in the Finally, so a failure in StructureToPtr or Copy
                    ' does not leave it allocated.
                    pnt = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, pnt, True)
                        Marshal.Copy(pnt, byteArray, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(pnt)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' The error is shown in a message box, which blocks until the user dismisses
                    ' it. It is then rethrown as a new ApplicationException that carries the
                    ' original message and stack trace only as text. Every Catch in this file
                    ' follows the same pattern.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct parsed from str, and Me supplies only the type. A shorter str
            ''' is first padded with spaces to a full record, because PtrToStructure reads
            ''' Marshal.SizeOf bytes and ignores anything past them.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim pnt As IntPtr

                    Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character, matching the
                    ' one-byte-per-character layout. A 20-character str padded to 104 therefore
                    ' yields exactly one HP record, with the unused fields filled with spaces.
                    pnt = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    Dim temp As HPStruct = CType(Marshal.PtrToStructure(pnt, Me.GetType()), HPStruct)
                    ' PtrToStructure has already copied the characters into managed arrays, so
                    ' freeing the block here does not affect temp.
                    Marshal.FreeHGlobal(pnt)
                    Return temp

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A Nothing input gives a blank record of HP length (104 spaces), not an empty string.
            ''' Otherwise each byte becomes one character through Chr, so bytes above 127 map
            ''' according to the current code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim returnLen As Integer

                    returnLen = Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        Return New String(CChar(Space(1)), returnLen)
                    Else
                        Dim sb As New StringBuilder

                        For Each B As Byte In byteArray
                            sb.Append(Chr(B))
                        Next
                        Return sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16, which gives two bytes per character. That differs from the
            ''' one-byte-per-character layout that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding

                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI record layout, 117 bytes: DiNo is one character wider than in HP, and the three
        ''' audit fields are 8 characters each instead of 4. The offsets are DiNo 0-2, KeyType 3-4,
        ''' KeyValue 5-12, Name 13-42, Data 43-92, AuditId 93-100, AuditDate 101-108 and AuditTime
        ''' 109-116.
        ''' </summary>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend MpiDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MpiKeyType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MpiKeyValue() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend MpiName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend MpiData() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MpiAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MpiAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MpiAuditTime() As Char

            ''' <summary>
            ''' Same marshal-and-copy steps as HPStruct.AsString, but sized to this layout, so the
            ''' result is 117 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer

                    iSize = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pnt As IntPtr

                    pnt = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, pnt, True)
                        Marshal.Copy(pnt, byteArray, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(pnt)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same contract as HPStruct.FromString: a shorter str is padded with spaces to a
            ''' full QDBI record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim pnt As IntPtr

                    Marshal.SizeOf(Me)
                    pnt = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    Dim temp As QDBIStruct = CType(Marshal.PtrToStructure(pnt, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(pnt)
                    Return temp

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' For a Nothing input the blank length comes from sQDBIInt, giving 117 spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim returnLen As Integer

                    returnLen = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        Return New String(CChar(Space(1)), returnLen)
                    Else
                        Dim sb As New StringBuilder

                        For Each B As Byte In byteArray
                            sb.Append(Chr(B))
                        Next
                        Return sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding

                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Shared scratch instances. Public FromString overwrites one of them on each parse and
        ''' reads its fields straight back. ByteArrayToString uses them only to measure layout size.
        ''' Because they are Shared, every M_PI_TABLE value and every caller works through these
        ''' same two instances.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' Parses one record string in the selected layout into a new M_PI_TABLE. Me's own fields
        ''' are neither read nor changed; only the shared scratch structures are touched.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_PI_TABLE
            Try
                Dim retObj As M_PI_TABLE

                retObj = New M_PI_TABLE(Nothing)
                ' Trimming and upper-casing first means " qdbi " also picks the QDBI layout. Any
                ' other value, including an empty string, falls to Case Else and the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' QDBI's 3-character DiNo goes through DeflateString with 2 and "0", while
                        ' the other text fields use HPStrToVBStr. The HP branch reads its
                        ' 2-character DiNo with HPStrToVBStr.
                        retObj.MpiDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.MpiDiNo), 2, "0", True)
                        retObj.MpiKeyType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpiKeyType))
                        retObj.MpiKeyValue = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpiKeyValue))
                        retObj.MpiName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpiName))
                        retObj.MpiData = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpiData))
                        retObj.MpiAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MpiAuditId))
                        ' The QDBI audit date and time are 8-character fields decoded with the
                        ' HPUnsignedNum converters. The HP branch decodes 4-character fields with
                        ' the COMP converters instead, so a record must be parsed with the layout
                        ' it was written in.
                        retObj.MpiAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.MpiAuditDate))
                        ' CInt throws OverflowException if the converted time falls outside the
                        ' Integer range. The Catch below reports that failure like any other.
                        retObj.MpiAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MpiAuditTime), 0))
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        retObj.MpiDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpiDiNo))
                        retObj.MpiKeyType = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpiKeyType))
                        retObj.MpiKeyValue = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpiKeyValue))
                        retObj.MpiName = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpiName))
                        retObj.MpiData = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpiData))
                        retObj.MpiAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.MpiAuditId))
                        retObj.MpiAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.MpiAuditDate))
                        retObj.MpiAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.MpiAuditTime), 0))
                End Select
                FromString = retObj
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_PI_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Returns a string representation of the current object.
        ''' </summary>
        ''' <param name="obj">Unused; the current instance is converted.</param>
        ''' <param name="DataFormatString">String representing the desired format.</param>
        ''' <returns>String - representation of the object.</returns>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Sets this object's properties based on the passed string, which should be in the format specified by the passed parameter.
        ''' </summary>
        ''' <param name="str">String in specifiedf ormat to be parsed to populate this object's properties.</param>
        ''' <param name="DataFormatString">String representing the desired format.  "QDBI" selects the QDBI layout; any other value selects the HP layout.</param>
        ''' <returns>Instance of the object.</returns>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' Me.FromString returns a separate value, and Me's fields are not assigned. The result
            ' is boxed when it is cast to the interface.
            Return CType(Me.FromString(str, DataFormatString), IMasterfileRetriever)
        End Function
    End Structure

    Partial Public Structure M_PN_DEF_PAY
        Implements IMasterfileRetriever

        Public Tag As Object

        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)

        Public IsDirty As Boolean

        Public SeqNo As String
        Public Yr As String
        Public Paynam As String
        ''' <summary>
        ''' ArraySize(9) matches the upper bound passed to ReDim in the constructor, giving Ps 10
        ''' elements, indices 0 through 9.
        ''' </summary>
        <ArraySize(9)> _
        Public Ps As String()
        <ArraySize(99)> _
        Public PcNo As String()
        <ArraySize(9)> _
        Public YrNo As String()

        Public Rfu As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer

        ''' <summary>
        ''' A VB Structure cannot declare a parameterless Sub New, so dummy exists only to make this
        ''' initializing constructor callable, and its value is ignored. A value created without it,
        ''' such as Dim x As M_PN_DEF_PAY, has Nothing for Tag, ExtraData and all three arrays.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New System.Object
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
            ' ReDim takes upper bounds, so Ps and YrNo get 10 elements each and PcNo gets 100,
            ' with every element starting as Nothing.
            ReDim Ps(9)
            ReDim PcNo(99)
            ReDim YrNo(9)
        End Sub

        ''' <summary>
        ''' These are used only as arguments to Marshal.SizeOf in GetSize, which depends on their
        ''' type and not on their contents.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' Returns the marshaled record length in bytes for the chosen layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Like M_PI_TABLE.FromString, this trims and upper-cases first, so a lower-case or
            ' padded "QDBI" also gets the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PN_DEF_PAY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PN_DEF_PAY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' Every format other than QDBI, including an empty string, gets the HP size,
                ' matching the Case Else choice in M_PI_TABLE.FromString.
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_PN_DEF_PAY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_PN_DEF_PAY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
End Class
