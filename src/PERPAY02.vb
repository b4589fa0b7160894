' Maps a TXSUI05 record between typed fields and a fixed-width text record in one of two layouts,
' chosen by a format string: "QDBI" selects QDBIStruct and any other value selects HPStruct.
' AsString encodes each typed field into the matching char array of a shared layout structure,
' then turns that structure into text through the layout's own AsString. FromString turns the text
' into a layout structure and decodes each array into a new TXSUI05. The two layouts live in
' shared fields, so each call overwrites whatever the previous call on any instance left there.
' ObjectToString and StringToObject forward to AsString and FromString.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Public Structure TXSUI05
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are created only by the constructor below. A TXSUI05 made as a default
        ''' value, such as Dim x As TXSUI05, leaves both Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' The next nine fields each match the layout field of the same name in HPStruct and
        ''' QDBIStruct, and AsString and FromString convert them in this order.
        ''' </summary>
        Public Txsui05EffDate As DateTime
        Public Txsui05AuditDate As DateTime
        Public Txsui05AuditId As String
        Public Txsui05Comment As String
        Public Txsui05Rate1 As Object
        Public Txsui05Rate2 As Object
        Public Txsui05Rate3 As Object
        Public Txsui05CapFlag As String
        Public Txsui05MaxAmt As Double
        ''' <summary>
        ''' These are shared working buffers for the two layouts. They start as default structures
        ''' whose arrays are Nothing, are filled in place by AsString and are replaced by
        ''' FromString, so they hold the record last converted on any instance. GetSize can read
        ''' their size before any call because Marshal.SizeOf depends on the declared layout.
        ''' </summary>
        Private Shared sHPInt As HPStruct = CType(Nothing, HPStruct)
        Private Shared sQDBIInt As QDBIStruct = CType(Nothing, QDBIStruct)

        ''' <summary>
        ''' The argument is not used. A VB structure cannot declare a parameterless constructor, and
        ''' this one gives each instance its own Tag and ExtraData.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The text is trimmed and upper-cased first, as in AsString and FromString, so lower case
        ''' or padded "QDBI" also selects the QDBI size. Nothing gives the HP size. With one byte
        ''' per character the sizes are 85 for QDBI and 61 for HP.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' The result is as long as the chosen layout: 85 characters for QDBI and 61 for HP, by the
        ''' declared field widths.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim tmpString As String
            Dim trimmedDataFormatString As String = Trim(UCase(DataFormatString))
            If trimmedDataFormatString = "QDBI" Then
                Try
                    With sQDBIInt
                        ' QDBI dates go through VBDateToHPUnsignedNum into 8-character fields,
                        ' while the HP branch uses VBDateToCOMP into 4-character fields. Text made
                        ' with one format string therefore cannot be read back with the other.
                        .Txsui05EffDate = CType(VBDateToHPUnsignedNum(Txsui05EffDate), Char())
                        .Txsui05AuditDate = CType(VBDateToHPUnsignedNum(Txsui05AuditDate), Char())
                        ' Text fields are padded to the field width before conversion, and Nothing
                        ' becomes all spaces. An AuditId of "AB" is passed as "AB" plus six spaces
                        ' here, and plus two spaces in the HP branch.
                        If Not (Txsui05AuditId Is Nothing) Then
                            .Txsui05AuditId = CType(VBStrToHPStr(Txsui05AuditId.PadRight(8), 8), Char())
                        Else
                            .Txsui05AuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Not (Txsui05Comment Is Nothing) Then
                            .Txsui05Comment = CType(VBStrToHPStr(Txsui05Comment.PadRight(30), 30), Char())
                        Else
                            .Txsui05Comment = CType(VBStrToHPStr(Space(30), 30), Char())
                        End If
                        ' Each rate uses the same converter arguments, and FromString reads it
                        ' back with HPUnsignedNumToVar and 6. The QDBI rate field holds 6
                        ' characters, against 4 in HPStruct.
                        .Txsui05Rate1 = CType(VarToHPUnsignedNum(Txsui05Rate1, 0, 6), Char())
                        .Txsui05Rate2 = CType(VarToHPUnsignedNum(Txsui05Rate2, 0, 6), Char())
                        .Txsui05Rate3 = CType(VarToHPUnsignedNum(Txsui05Rate3, 0, 6), Char())
                        If Not (Txsui05CapFlag Is Nothing) Then
                            .Txsui05CapFlag = CType(VBStrToHPStr(Txsui05CapFlag.PadRight(1), 1), Char())
                        Else
                            .Txsui05CapFlag = CType(VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' The QDBI MaxAmt field is 12 characters wide, and FromString decodes it
                        ' with QDBISignedNumToVar and 2, so the two must keep agreeing on this
                        ' field's encoding.
                        .Txsui05MaxAmt = CType(VarToQDBISignedNum(Txsui05MaxAmt, 9, 2), Char())
                    End With
                    ' The With block wrote straight into the shared field, so the text reflects
                    ' the values just assigned, not a copy.
                    tmpString = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' The HP branch follows the QDBI branch field for field, but uses the COMP
                        ' converters and narrower widths, 61 characters in all.
                        .Txsui05EffDate = CType(VBDateToCOMP(Txsui05EffDate), Char())
                        .Txsui05AuditDate = CType(VBDateToCOMP(Txsui05AuditDate), Char())
                        If Not (Txsui05AuditId Is Nothing) Then
                            ' HP audit IDs are four characters wide. Padding only lengthens, so an
                            ' ID longer than four reaches VBStrToHPStr unchanged, along with the
                            ' width 4.
                            .Txsui05AuditId = CType(VBStrToHPStr(Txsui05AuditId.PadRight(4), 4), Char())
                        Else
                            .Txsui05AuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If Not (Txsui05Comment Is Nothing) Then
                            .Txsui05Comment = CType(VBStrToHPStr(Txsui05Comment.PadRight(30), 30), Char())
                        Else
                            .Txsui05Comment = CType(VBStrToHPStr(Space(30), 30), Char())
                        End If
                        .Txsui05Rate1 = CType(VarToCOMP(Txsui05Rate1, 0, 6), Char())
                        .Txsui05Rate2 = CType(VarToCOMP(Txsui05Rate2, 0, 6), Char())
                        .Txsui05Rate3 = CType(VarToCOMP(Txsui05Rate3, 0, 6), Char())
                        If Not (Txsui05CapFlag Is Nothing) Then
                            .Txsui05CapFlag = CType(VBStrToHPStr(Txsui05CapFlag.PadRight(1), 1), Char())
                        Else
                            .Txsui05CapFlag = CType(VBStrToHPStr(Space(1), 1), Char())
                        End If
                        ' MaxAmt is packed with VarToCOMP3 into a 6-character field, and
                        ' FromString reads it back with COMP3ToVar using the same 9 and 2.
                        .Txsui05MaxAmt = CType(VarToCOMP3(Txsui05MaxAmt, 9, 2), Char())
                    End With
                    tmpString = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' This is reached only after a branch succeeds. Any failure has already shown a
            ' message and thrown.
            Return tmpString
        End Function

        ''' <summary>
        ''' Reads only str and the format string, never the fields of Me, and returns a new TXSUI05
        ''' that the caller must keep. Me is left unchanged, and IsDirty is False in the result.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXSUI05
            Try
                ' Using the constructor rather than a default value gives the result its own Tag
                ' and ExtraData.
                Dim retArg As New TXSUI05(Nothing)
                Dim trimmedDataFormatString As String = Trim(UCase(DataFormatString))
                If trimmedDataFormatString = "QDBI" Then
                    ' The layout FromString returns a new structure instead of changing the one it
                    ' is called on. Its result has to be stored back into the shared field before
                    ' its arrays are read.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With retArg
                        ' New String turns each marshaled char array back into text for its
                        ' decoder. Each decoder pairs with the encoder used for the same field in
                        ' AsString.
                        .Txsui05EffDate = HPUnsignedNumToVBDate(New String(sQDBIInt.Txsui05EffDate))
                        .Txsui05AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.Txsui05AuditDate))
                        .Txsui05AuditId = HPStrToVBStr(New String(sQDBIInt.Txsui05AuditId))
                        .Txsui05Comment = HPStrToVBStr(New String(sQDBIInt.Txsui05Comment))
                        .Txsui05Rate1 = HPUnsignedNumToVar(New String(sQDBIInt.Txsui05Rate1), 6)
                        .Txsui05Rate2 = HPUnsignedNumToVar(New String(sQDBIInt.Txsui05Rate2), 6)
                        .Txsui05Rate3 = HPUnsignedNumToVar(New String(sQDBIInt.Txsui05Rate3), 6)
                        .Txsui05CapFlag = HPStrToVBStr(New String(sQDBIInt.Txsui05CapFlag))
                        .Txsui05MaxAmt = QDBISignedNumToVar(New String(sQDBIInt.Txsui05MaxAmt), 2)
                    End With
                Else
                    sHPInt = sHPInt.FromString(str)
                    With retArg
                        .Txsui05EffDate = COMPToVBDate(New String(sHPInt.Txsui05EffDate))
                        .Txsui05AuditDate = COMPToVBDate(New String(sHPInt.Txsui05AuditDate))
                        .Txsui05AuditId = HPStrToVBStr(New String(sHPInt.Txsui05AuditId))
                        .Txsui05Comment = HPStrToVBStr(New String(sHPInt.Txsui05Comment))
                        .Txsui05Rate1 = COMPToVar(New String(sHPInt.Txsui05Rate1), 6)
                        .Txsui05Rate2 = COMPToVar(New String(sHPInt.Txsui05Rate2), 6)
                        .Txsui05Rate3 = COMPToVar(New String(sHPInt.Txsui05Rate3), 6)
                        .Txsui05CapFlag = HPStrToVBStr(New String(sHPInt.Txsui05CapFlag))
                        ' Unlike QDBISignedNumToVar, COMP3ToVar takes both 9 and 2, the same pair
                        ' that AsString gives to VarToCOMP3.
                        .Txsui05MaxAmt = COMP3ToVar(New String(sHPInt.Txsui05MaxAmt), 9, 2)
                    End With
                End If
                Return retArg
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is ignored: the current value of Me is encoded, exactly as
        ''' AsString(DataFormatString) does.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String _
                                 Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new TXSUI05 boxed as IMasterfileRetriever, so the caller gets a separate
        ''' value and Me stays as it was.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever _
            Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' The widths 4, 4, 4, 30, 4, 4, 4, 1 and 6 add up to the 61-character HP record. VB lays
        ''' out structure fields in declaration order, so reordering or resizing a field moves every
        ''' later field in the text.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsui05EffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsui05AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsui05AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Txsui05Comment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsui05Rate1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsui05Rate2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txsui05Rate3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsui05CapFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Txsui05MaxAmt() As Char

            ''' <summary>
            ''' Writes the filled HPStruct into a 61-byte block, copies it out, frees the block in
            ''' the Finally and then gives one character per byte.
            ''' </summary>
            Friend Function AsString() As String
                Dim tmpString As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim tmpByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim tempPtr As IntPtr = Marshal.AllocHGlobal(structSize)
                    Try
                        Marshal.StructureToPtr(Me, tempPtr, True)
                        Marshal.Copy(tempPtr, tmpByteArray, 0, structSize)
                    Finally
                        Marshal.FreeHGlobal(tempPtr)
                    End Try
                    tmpString = ByteArrayToString(tmpByteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return tmpString
            End Function

            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi allocates length plus one bytes and PtrToStructure
                    ' reads 61, so a shorter str is first padded with spaces to the full
                    ' record.
                    Dim tempPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    ' PtrToStructure fills each char array with its SizeConst characters from
                    ' consecutive bytes, so characters beyond 61 are ignored. The result is a new
                    ' HPStruct, which FromString returns.
                    Dim strstruct As HPStruct = CType(Marshal.PtrToStructure(tempPtr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(tempPtr)
                    Return strstruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' The byte array comes from AsString, so a normal call yields 61 characters. A Nothing
            ''' array instead yields 61 spaces, from thissize.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim tmpString As String
                Try
                    Dim thissize As Integer = Marshal.SizeOf(sHPInt)
                    'handles 'uninstantiated' object (null) or class
                    If byteArray Is Nothing Then
                        tmpString = New String(Space(1), thissize)
                    Else
                        Dim sb As New StringBuilder
                        For Each byt As Byte In byteArray
                            sb.Append(Chr(byt))
                        Next
                        tmpString = sb.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return tmpString
            End Function

            ''' <summary>
            ''' UnicodeEncoding gives two bytes per character, so "AB" becomes four bytes, not the
            ''' one byte per character that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSUI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The widths 8, 8, 8, 30, 6, 6, 6, 1 and 12 give the 85-character QDBI record that
            ''' GetSize reports. The field order is the character order of the text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsui05EffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsui05AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txsui05AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Txsui05Comment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Txsui05Rate1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Txsui05Rate2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Txsui05Rate3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Txsui05CapFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Txsui05MaxAmt() As Char
        End Structure

    End Structure

End Class
