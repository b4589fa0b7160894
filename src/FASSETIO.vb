' Converts fixed-asset cross-reference records between ordinary .NET fields and fixed-width
' character records in two layouts: QDBI, chosen by that format name, and MPE, used for every
' other name. AsString converts each field with the QSSHPNET helpers into the character arrays of
' a shared layout record. That record marshals itself to unmanaged bytes and returns them as one
' character per byte. FromString reverses the path: string to ANSI buffer, to layout record, to
' field conversions into a new APY_X_REF. Any failure shows a message box and is then rethrown as
' an ApplicationException.
Imports LorroZo.TELTANORNetBase
Partial Public Class FASSET

#Region " Structures "

    Partial Public Structure APY_X_REF
        Implements IMasterfileRetriever

#Region " IMasterfile Interface Implementation "

        ''' <summary>
        ''' Builds the record for this value in the layout named by DataFormatString. The name is
        ''' trimmed and upper-cased first, so "qdbi " selects QDBI and anything else selects MPE. A
        ''' string field that is Nothing is written as spaces of its field width.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Dim DataFormatType As String

            DataFormatType = Trim(UCase(DataFormatString))
            ' The QDBI layout is 3+10+6+8+8+8+8 = 51 characters and is the only one that carries
            ' the three audit fields.
            If DataFormatType = "QDBI" Then
                Try

                    ' sQDBIInt is shared by every APY_X_REF, and this block assigns each of its
                    ' fields before serializing it. As a result, nothing from an earlier call
                    ' leaks into the result.
                    With sQDBIInt
                        If FaRefDi IsNot Nothing Then
                            ' FaRefDi has 3 characters in QDBI but 2 in MPE. It is inflated with
                            ' "0" here, and FromString deflates it back to 2 characters with the
                            ' same fill.
                            .FaRefDi = CType(QSSHPNET.InflateString(FaRefDi.PadRight(3), 3, "0", False), Char())
                        Else
                            .FaRefDi = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If

                        If FaIdNo IsNot Nothing Then
                            ' PadRight only lengthens, so a value longer than 10 characters
                            ' reaches VBStrToHPStr at full length; the width argument tells the
                            ' helper the field size.
                            .FaIdNo = CType(QSSHPNET.VBStrToHPStr(FaIdNo.PadRight(10), 10), Char())
                        Else
                            .FaIdNo = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
                        End If

                        If PoNo IsNot Nothing Then
                            .PoNo = CType(QSSHPNET.VBStrToHPStr(PoNo.PadRight(6), 6), Char())
                        Else
                            .PoNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If

                        ' DateEnt and AuditDate are written as unsigned numerics that fill the
                        ' 8-character slots of QDBIStruct.
                        .DateEnt = CType(QSSHPNET.VBDateToHPUnsignedNum(DateEnt), Char())

                        .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())

                        ' Written as 8 digits with 0 decimals, which is how FromString reads them
                        ' back before converting to Integer.
                        .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())

                        .AuditId = CType(QSSHPNET.VarToHPUnsignedNum(AuditId, 8, 0), Char())

                        ' Returns from inside the With block, giving a 51-character string, the
                        ' marshaled size of QDBIStruct.
                        Return sQDBIInt.AsString
                    End With

                Catch ex As Exception
                    ' MsgBox blocks until the user dismisses it. Only the text of the message and
                    ' stack trace is carried into the new exception, not the exception object as
                    ' an inner exception.
                    MsgBox("Error in public AsString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' The MPE layout is 2+10+6+4 = 22 characters. FaRefDi is converted without
                ' inflation, and AuditDate, AuditTime and AuditId are not written at all.
                Try

                    With sHPInt
                        If FaRefDi IsNot Nothing Then
                            .FaRefDi = CType(QSSHPNET.VBStrToHPStr(FaRefDi.PadRight(2), 2), Char())
                        Else
                            .FaRefDi = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If FaIdNo IsNot Nothing Then
                            .FaIdNo = CType(QSSHPNET.VBStrToHPStr(FaIdNo.PadRight(10), 10), Char())
                        Else
                            .FaIdNo = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
                        End If

                        If PoNo IsNot Nothing Then
                            .PoNo = CType(QSSHPNET.VBStrToHPStr(PoNo.PadRight(6), 6), Char())
                        Else
                            .PoNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If

                        ' DateEnt is written in COMP form into the 4-character slot, not as the
                        ' 8-digit unsigned numeric used by QDBI.
                        .DateEnt = CType(QSSHPNET.VBDateToCOMP(DateEnt), Char())

                        Return sHPInt.AsString
                    End With

                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses str in the named layout and returns a new APY_X_REF. The fields of the instance
        ''' it is called on are not changed, so callers must use the returned value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As APY_X_REF
            Dim DataFormatType As String

            Try
                ' In the MPE branch the audit fields are never assigned, so they keep whatever
                ' this constructor leaves in them.
                Dim tableStruct As New APY_X_REF(Nothing)

                DataFormatType = Trim(UCase(DataFormatString))
                If DataFormatType = "QDBI" Then
                    ' The parsed record replaces the shared sQDBIInt, so a later AsString call
                    ' overwrites it again.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With sQDBIInt
                        ' The 3-character QDBI value is deflated to 2 characters with "0" as the
                        ' fill, reversing the inflation in AsString.
                        tableStruct.FaRefDi = QSSHPNET.DeflateString(New String(.FaRefDi), 2, "0", True)
                        tableStruct.FaIdNo = QSSHPNET.HPStrToVBStr(New String(.FaIdNo))
                        tableStruct.PoNo = QSSHPNET.HPStrToVBStr(New String(.PoNo))
                        tableStruct.DateEnt = QSSHPNET.HPUnsignedNumToVBDate(New String(.DateEnt))
                        tableStruct.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.AuditDate))
                        ' Decimals are read as 0 to match AsString. CInt then turns the returned
                        ' value into an Integer and rounds any fraction to the nearest even
                        ' number.
                        tableStruct.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(.AuditTime), 0))
                        tableStruct.AuditId = CInt(QSSHPNET.HPUnsignedNumToVar(New String(.AuditId), 0))
                    End With
                Else
                    ' Only the four MPE fields are read; the returned value's audit fields are not
                    ' set from str.
                    sHPInt = sHPInt.FromString(str)
                    With sHPInt
                        tableStruct.FaRefDi = QSSHPNET.HPStrToVBStr(New String(.FaRefDi))
                        tableStruct.FaIdNo = QSSHPNET.HPStrToVBStr(New String(.FaIdNo))
                        tableStruct.PoNo = QSSHPNET.HPStrToVBStr(New String(.PoNo))
                        tableStruct.DateEnt = QSSHPNET.COMPToVBDate(New String(.DateEnt))
                    End With
                End If

                Return tableStruct
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes the current value through AsString; the obj argument is not read.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The returned APY_X_REF is boxed as IMasterfileRetriever, so callers that need the fields
        ''' must cast it back.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return CType(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

#End Region

#Region " MPE Implementation "

        ''' <summary>
        ''' The field order here is the order of the bytes in the record. Changing a SizeConst or
        ''' reordering fields moves every later field and changes the size that GetSize reports.
        ''' </summary>
        Private Structure HPStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend FaRefDi() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend FaIdNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PoNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DateEnt() As Char

            Friend Function AsString() As String
                Try

                    ' The default ANSI marshaling of ByValArray Char fields gives one byte per
                    ' character, so SizeOf returns 2+10+6+4 = 22.
                    Dim numOfChars As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    Dim byteAry(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    ' The unmanaged buffer is freed in the Finally block even when StructureToPtr
                    ' or Copy throws.
                    Dim pBuff As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(numOfChars)

                    Try
                        ' StructureToPtr writes each Char as one ANSI byte into the buffer, and
                        ' Copy then moves all numOfChars bytes into byteAry.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, pBuff, True)
                        Runtime.InteropServices.Marshal.Copy(pBuff, byteAry, 0, numOfChars)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(pBuff)
                    End Try

                    Return ByteArrayToString(byteAry)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reads one HPStruct from str. Because the buffer is padded to 22 characters and
            ''' PtrToStructure reads only that many, a 30-character string yields its first 22 and
            ''' the rest is ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try

                    Dim numOfChars As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PtrToStructure copies the full record size from this buffer, so a shorter str
                    ' is first padded with spaces to the size of the layout, 22 here.
                    Dim pBuff As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(numOfChars)))
                    ' Me.GetType gives the HPStruct type whose layout PtrToStructure uses to split
                    ' the 22 bytes into the four arrays.
                    Dim returnStruct As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pBuff, Me.GetType), HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuff)

                    Return returnStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Appends Chr(b) for each byte, one character per byte in the current ANSI code page,
            ''' so a 22-byte array gives a 22-character string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try

                    Dim numOfChars As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' A Nothing array gives a blank record of SizeOf(sHPInt) spaces, 22, so
                    ' callers still get a string of the full record length.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), numOfChars)
                    Dim myStrBuilder As New System.Text.StringBuilder

                    For Each b As Byte In byteArray
                        myStrBuilder.Append(Chr(b))
                    Next
                    Return myStrBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    ' UnicodeEncoding produces UTF-16 little-endian bytes, two per character,
                    ' which is twice the one-byte-per-character size of the marshaled record.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region

#Region " QDBI Implementation "

        ''' <summary>
        ''' Character offsets are FaRefDi 0-2, FaIdNo 3-12, PoNo 13-18, DateEnt 19-26, AuditDate
        ''' 27-34, AuditTime 35-42 and AuditId 43-50, for 51 in all.
        ''' </summary>
        Private Structure QDBIStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend FaRefDi() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend FaIdNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PoNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DateEnt() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char

            Friend Function AsString() As String
                Try

                    ' With one byte per Char this is 3+10+6+8+8+8+8 = 51, the length of every
                    ' string AsString returns for QDBI.
                    Dim numOfChars As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    Dim byteAry(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    Dim pBuff As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(numOfChars)

                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, pBuff, True)
                        Runtime.InteropServices.Marshal.Copy(pBuff, byteAry, 0, numOfChars)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(pBuff)
                    End Try

                    Return ByteArrayToString(byteAry)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim numOfChars As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PtrToStructure copies the full record size from this buffer, so a shorter str
                    ' is first padded with spaces to 51 characters for this layout.
                    Dim pBuff As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(numOfChars)))
                    ' PtrToStructure reads exactly 51 bytes from the padded ANSI buffer, and any
                    ' characters beyond that are ignored.
                    Dim returnStruct As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pBuff, Me.GetType), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuff)

                    Return returnStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try

                    Dim numOfChars As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    ' A Nothing array gives 51 spaces, the size of the shared QDBI record, so the
                    ' blank result still has full record length.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), numOfChars)
                    Dim myStrBuilder As New System.Text.StringBuilder

                    For Each b As Byte In byteArray
                        myStrBuilder.Append(Chr(b))
                    Next
                    Return myStrBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>APY_X_REF.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region

    End Structure

    Partial Public Structure ASSET_TYPE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' In a default ASSET_TYPE, Tag and ExtraData are Nothing; only the New(String) constructor
        ''' creates them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' The dummy parameter is not read. New ASSET_TYPE(Nothing) gives a new Tag and an empty
        ''' ExtraData, and IsDirty keeps its default of False.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Generic.Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The format name is trimmed and upper-cased, as in AsString and FromString, so
            ' "qdbi" or " QDBI" returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf gives the unmanaged byte size of the QDBI layout type held in
                    ' sQDBIInt. With one byte per character, that is also the character length of
                    ' a record in this layout.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>ASSET_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>FASSET and structure>ASSET_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Every name other than QDBI, including an empty one, gets the MPE layout
                    ' size, matching the layout choice in AsString and FromString.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>ASSET_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>FASSET and structure>ASSET_TYPE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' These shared layout records belong to the type, not to each ASSET_TYPE value; GetSize
        ''' uses them to measure the record layouts.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

    End Structure

#End Region

#Region " Methods "

#Region " APY - X REF "

#End Region

#Region " ASSET TYPE "

#End Region

#End Region

End Class
