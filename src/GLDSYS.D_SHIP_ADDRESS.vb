' Converts a ship-address record between its in-memory form and fixed-width text in one of two
' storage layouts, chosen by a format name: "QDBI" or a default layout. To write a record, the
' public AsString pads each field to its width, passes it through QSSHPNET helpers, and copies it
' into one of two packed, one-byte-per-character layout structures. That structure then marshals
' itself to unmanaged memory and reads the bytes back as a string. Reading runs the other way: the
' nested FromString lays the text over the layout structure, and the public FromString decodes
' each field into a new D_SHIP_ADDRESS. The layout values sHPInt and sQDBIInt are working buffers
' that each call overwrites, and every failure shows a message box before being rethrown as an
' ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Text

Partial Public Class GLDSYS
    Partial Public Structure D_SHIP_ADDRESS
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Default (non-QDBI) record layout. It is sequential with pack 1 and ANSI characters, so
        ''' the marshaled record is the plain concatenation of its fields: RefDist at offsets 0-1,
        ''' No at 2-5, DiNo at 6-7, and six 30-character texts from offset 8 to 187.
        ''' </summary>
        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, pack:=1),
        Serializable()>
        Private Structure HPStruct
            ''' <summary>
            ''' Field widths in characters; each is also the byte count in the record because the
            ''' structure marshals as ANSI, and 2 + 4 + 2 + 6 × 30 gives the 188-character record.
            ''' </summary>
            Private Const RefDistLen As Integer = 2
            Private Const NoLen As Integer = 4
            Private Const DiNoLen As Integer = 2
            Private Const ShipTextLen As Integer = 30

            ''' <summary>
            ''' ByValArray embeds the array inline at exactly SizeConst elements; the public
            ''' AsString fills each field at that width, because StructureToPtr rejects an embedded
            ''' array shorter than its declared length.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=RefDistLen)>
            Friend DsdRefDist As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=NoLen)>
            Friend DsdNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=DiNoLen)>
            Friend DsdDiNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=ShipTextLen)>
            Friend DsdShipText_1 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=ShipTextLen)>
            Friend DsdShipText_2 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=ShipTextLen)>
            Friend DsdShipText_3 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=ShipTextLen)>
            Friend DsdShipText_4 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=ShipTextLen)>
            Friend DsdShipText_5 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=ShipTextLen)>
            Friend DsdShipText_6 As Char()

            ''' <summary>
            ''' Builds the record text by marshaling this value into a temporary unmanaged block of
            ''' SizeOf bytes, copying those bytes into a managed array and turning each byte into
            ''' one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim myStructLength As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The buffer is the same length as the unmanaged block, so the Copy below
                    ' moves the whole record.
                    Dim dataBuffer(0 To Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The block is freed in the Finally, so it is released even when marshaling or
                    ' the copy throws.
                    Dim oPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(myStructLength)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, oPtr, True)
                        Runtime.InteropServices.Marshal.Copy(oPtr, dataBuffer, 0, myStructLength)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(oPtr)
                    End Try
                    ' ByteArrayToString gives one character per byte, so for this structure the
                    ' result is 188 characters long.
                    AsString = ByteArrayToString(dataBuffer)
                Catch ex As Exception
                    ' Each failure is shown to the user and then rethrown; the new exception
                    ' carries the original message and stack trace only as text.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_SHIP_ADDRESS.  " &
                       "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,,)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_SHIP_ADDRESS." &
                                                      "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' The result depends only on str. The current contents of this instance are used only
            ''' for their type and size. A str shorter than the 188 characters of the record is
            ''' first padded with spaces, because PtrToStructure reads the full structure size from
            ''' the buffer.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim myStructLength As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A Nothing str is passed on as Nothing instead of being padded.
                    Dim iPtr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myStructLength)))
                    ' PtrToStructure reads only the record size from the block, so characters past
                    ' the record width are ignored; a 200-character string yields the same record
                    ' as its first 188 characters.
                    Dim RecordStruct As HPStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(iPtr, Me.GetType), HPStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(iPtr)
                    FromString = RecordStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_SHIP_ADDRESS." &
                       "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,,)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_SHIP_ADDRESS." &
                                                      "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to the character Chr returns for it, so the string has exactly as
            ''' many characters as the array has bytes.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' The blank-record length always comes from sHPInt (188 characters), whichever
                    ' nested structure calls this method.
                    Dim RecSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    ' A Nothing array yields a record of spaces instead of an empty string.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), RecSize)
                    End If
                    Dim buffer As StringBuilder = New StringBuilder
                    For Each b As Byte In byteArray
                        buffer.Append(Chr(b))
                    Next
                    ByteArrayToString = buffer.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_SHIP_ADDRESS." &
                       "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,,)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_SHIP_ADDRESS." &
                                                      "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes the text as UTF-16 with two bytes per character, so its output is twice the
            ''' string length and does not match the one-byte-per-character form that
            ''' ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_SHIP_ADDRESS." &
                       "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,,)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_SHIP_ADDRESS." &
                                                      "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, pack:=1),
        Serializable()>
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI record layout, also packed and ANSI: RefDist widened to 3 characters, No, six
            ''' 30-character texts and three 8-character audit fields, with no DiNo field. 3 + 4 + 6
            ''' × 30 + 3 × 8 gives a 211-character record, with the texts at offsets 7 to 186 and
            ''' the audit fields starting at 187, 195 and 203.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DsdRefDist As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DsdNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend DsdShipText_1 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend DsdShipText_2 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend DsdShipText_3 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend DsdShipText_4 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend DsdShipText_5 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend DsdShipText_6 As Char()
            ''' <summary>
            ''' Audit date, id and time exist only in this layout, so the default layout drops them
            ''' when writing and leaves them unset when reading.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DsdAuditDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DsdAuditId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DsdAuditTime As Char()

            ''' <summary>
            ''' Same marshaling round trip as HPStruct.AsString, giving one character for each of
            ''' the 211 record bytes.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim myStructLength As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim dataBuffer(0 To Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim oPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(myStructLength)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, oPtr, True)
                        Runtime.InteropServices.Marshal.Copy(oPtr, dataBuffer, 0, myStructLength)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(oPtr)
                    End Try
                    AsString = ByteArrayToString(dataBuffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_SHIP_ADDRESS.  " &
                       "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,,)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_SHIP_ADDRESS." &
                                                      "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Lays the text over a QDBIStruct the same way HPStruct.FromString does: non-null
            ''' input is space-padded to the 211-character width, and only that many characters are
            ''' read.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim myStructLength As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim iPtr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myStructLength)))
                    Dim RecordStruct As QDBIStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(iPtr, Me.GetType), QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(iPtr)
                    FromString = RecordStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_SHIP_ADDRESS." &
                       "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,,)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_SHIP_ADDRESS." &
                                                      "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        '''<Summary>
        ''' create db resident format from record/structure
        ''' </summary>
        ''' <param name="DataFormatString"></param>
        ''' <returns></returns>
        Public Function AsString(DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is matched after trimming and upper-casing, so " qdbi " selects the
            ' QDBI layout; any other value falls to Case Else and writes the default layout.
            Dim sUseFormat As String = Trim(UCase(DataFormatString))
            Select Case sUseFormat
                Case "QDBI"
                    Try
                        ' The fields are assigned on sQDBIInt through the With block and the
                        ' buffer is then serialized, so the result reflects only the values set
                        ' here.
                        With sQDBIInt
                            ' A missing string field is written as blanks of the field width
                            ' instead of being skipped. Every one of the eleven buffer fields is
                            ' therefore replaced on each call, and no value from an earlier record
                            ' is left behind.
                            If Me.DsdRefDist IsNot Nothing Then
                                ' RefDist is padded to 3 and passed through InflateString with "0"
                                ' because this layout stores it in 3 characters; FromString
                                ' reverses this with DeflateString back to 2 characters.
                                .DsdRefDist =
                            CType(QSSHPNET.InflateString(Me.DsdRefDist.PadRight(3), 3, "0", False), Char())
                            Else
                                .DsdRefDist =
                            CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            End If
                            ' DsdNo is 4 characters wide in both layouts and goes through the same
                            ' conversion in each branch.
                            If Me.DsdNo IsNot Nothing Then
                                .DsdNo =
                            CType(QSSHPNET.VBStrToHPStr(Me.DsdNo.PadRight(4), 4), Char())
                            Else
                                .DsdNo =
                            CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' The six address lines come from positions 0 to 5 of the DsdShipText
                            ' array and go to the numbered fields 1 to 6, each padded to 30
                            ' characters.
                            If Me.DsdShipText(0) IsNot Nothing Then
                                .DsdShipText_1 =
                            CType(QSSHPNET.VBStrToHPStr(Me.DsdShipText(0).PadRight(30), 30), Char())
                            Else
                                .DsdShipText_1 =
                            CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If Me.DsdShipText(1) IsNot Nothing Then
                                .DsdShipText_2 =
                            CType(QSSHPNET.VBStrToHPStr(Me.DsdShipText(1).PadRight(30), 30), Char())
                            Else
                                .DsdShipText_2 =
                            CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If Me.DsdShipText(2) IsNot Nothing Then
                                .DsdShipText_3 =
                            CType(QSSHPNET.VBStrToHPStr(Me.DsdShipText(2).PadRight(30), 30), Char())
                            Else
                                .DsdShipText_3 =
                            CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If Me.DsdShipText(3) IsNot Nothing Then
                                .DsdShipText_4 =
                            CType(QSSHPNET.VBStrToHPStr(Me.DsdShipText(3).PadRight(30), 30), Char())
                            Else
                                .DsdShipText_4 =
                            CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If Me.DsdShipText(4) IsNot Nothing Then
                                .DsdShipText_5 =
                            CType(QSSHPNET.VBStrToHPStr(Me.DsdShipText(4).PadRight(30), 30), Char())
                            Else
                                .DsdShipText_5 =
                            CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If Me.DsdShipText(5) IsNot Nothing Then
                                .DsdShipText_6 =
                            CType(QSSHPNET.VBStrToHPStr(Me.DsdShipText(5).PadRight(30), 30), Char())
                            Else
                                .DsdShipText_6 =
                            CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' The date and time have no Nothing branch; their conversion is left
                            ' entirely to the QSSHPNET helpers.
                            .DsdAuditDate =
                            CType(QSSHPNET.VBDateToHPUnsignedNum(Me.DsdAuditDate), Char())
                            ' The audit id is padded to the 8-character field width, or written as
                            ' 8 spaces when missing.
                            If Me.DsdAuditId IsNot Nothing Then
                                .DsdAuditId =
                            CType(QSSHPNET.VBStrToHPStr(Me.DsdAuditId.PadRight(8), 8), Char())
                            Else
                                .DsdAuditId =
                            CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' The time is written as an unsigned number 8 characters wide with 0
                            ' as the last argument; FromString reads it back with
                            ' HPUnsignedNumToVar and CInt.
                            .DsdAuditTime =
                            CType(QSSHPNET.VarToHPUnsignedNum(Me.DsdAuditTime, 8, 0), Char())
                        End With
                        ' A failure inside sQDBIInt.AsString has already shown its own message
                        ' box, so the catch below shows a second one before rethrowing.
                        Return sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_SHIP_ADDRESS." &
                   "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,,)
                        Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_SHIP_ADDRESS." &
                                                      "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Default layout: RefDist is written at 2 characters without InflateString, DiNo
                ' is included, and the three audit fields are not written.
                Case Else
                    Try
                        With sHPInt
                            ' Each string field is padded to its width before conversion, and a
                            ' missing one becomes that many spaces, so all nine fields of sHPInt
                            ' are replaced on each call.
                            If Me.DsdRefDist IsNot Nothing Then
                                .DsdRefDist =
                            CType(QSSHPNET.VBStrToHPStr(Me.DsdRefDist.PadRight(2), 2), Char())
                            Else
                                .DsdRefDist =
                            CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.DsdNo IsNot Nothing Then
                                .DsdNo =
                            CType(QSSHPNET.VBStrToHPStr(Me.DsdNo.PadRight(4), 4), Char())
                            Else
                                .DsdNo =
                            CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' DiNo exists only in this layout; the QDBI layout has no field for
                            ' it.
                            If Me.DsdDiNo IsNot Nothing Then
                                .DsdDiNo =
                            CType(QSSHPNET.VBStrToHPStr(Me.DsdDiNo.PadRight(2), 2), Char())
                            Else
                                .DsdDiNo =
                            CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Me.DsdShipText(0) IsNot Nothing Then
                                .DsdShipText_1 =
                            CType(QSSHPNET.VBStrToHPStr(Me.DsdShipText(0).PadRight(30), 30), Char())
                            Else
                                .DsdShipText_1 =
                            CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If Me.DsdShipText(1) IsNot Nothing Then
                                .DsdShipText_2 =
                            CType(QSSHPNET.VBStrToHPStr(Me.DsdShipText(1).PadRight(30), 30), Char())
                            Else
                                .DsdShipText_2 =
                            CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If Me.DsdShipText(2) IsNot Nothing Then
                                .DsdShipText_3 =
                            CType(QSSHPNET.VBStrToHPStr(Me.DsdShipText(2).PadRight(30), 30), Char())
                            Else
                                .DsdShipText_3 =
                            CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If Me.DsdShipText(3) IsNot Nothing Then
                                .DsdShipText_4 =
                            CType(QSSHPNET.VBStrToHPStr(Me.DsdShipText(3).PadRight(30), 30), Char())
                            Else
                                .DsdShipText_4 =
                            CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If Me.DsdShipText(4) IsNot Nothing Then
                                .DsdShipText_5 =
                            CType(QSSHPNET.VBStrToHPStr(Me.DsdShipText(4).PadRight(30), 30), Char())
                            Else
                                .DsdShipText_5 =
                            CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            If Me.DsdShipText(5) IsNot Nothing Then
                                .DsdShipText_6 =
                            CType(QSSHPNET.VBStrToHPStr(Me.DsdShipText(5).PadRight(30), 30), Char())
                            Else
                                .DsdShipText_6 =
                            CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                        End With
                        ' Serializes the buffer to the 188-character default record; errors from
                        ' inside it produce two message boxes, as in the QDBI branch.
                        Return sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_SHIP_ADDRESS." &
                   "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,,)
                        Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_SHIP_ADDRESS." &
                                                      "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

        End Function

        '''<Summary>
        ''' create structure of record with specified format
        ''' </summary>
        ''' <param name="str"></param>
        ''' <param name="DataFormatString"></param>
        ''' <returns></returns>
        Public Function FromString(str As String, DataFormatString As String) As D_SHIP_ADDRESS
            ' The result is built in a fresh D_SHIP_ADDRESS, and the record fields of the instance
            ' this is called on are not assigned; only the working buffer sQDBIInt or sHPInt is
            ' replaced.
            Try
                Dim newStruct As New D_SHIP_ADDRESS(Nothing)
                Dim sUseFormat As String = Trim(UCase(DataFormatString))
                ' Uses the same format test as AsString: a trimmed and upper-cased "QDBI" selects
                ' the QDBI layout, and anything else selects the default one.
                If sUseFormat = "QDBI" Then
                    ' The parsed layout is stored back into sQDBIInt, replacing whatever AsString
                    ' last wrote there.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' DeflateString with width 2 and "0" narrows the 3-character stored RefDist
                    ' back to the 2-character form held in memory.
                    newStruct.DsdRefDist =
            QSSHPNET.DeflateString(New String(sQDBIInt.DsdRefDist), 2, "0", True)
                    newStruct.DsdNo =
            QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DsdNo))
                    newStruct.DsdDiNo =
            QSSHPNET.DeflateString(New String(sQDBIInt.DsdRefDist), 2, "0", True)
                    ' Each fixed-width field is made into a String and decoded with HPStrToVBStr;
                    ' the numbered fields 1 to 6 fill DsdShipText positions 0 to 5.
                    newStruct.DsdShipText(0) =
            QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DsdShipText_1))
                    newStruct.DsdShipText(1) =
            QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DsdShipText_2))
                    newStruct.DsdShipText(2) =
            QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DsdShipText_3))
                    newStruct.DsdShipText(3) =
            QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DsdShipText_4))
                    newStruct.DsdShipText(4) =
            QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DsdShipText_5))
                    newStruct.DsdShipText(5) =
            QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DsdShipText_6))
                    ' The audit date is decoded from its 8-character unsigned-number text by
                    ' HPUnsignedNumToVBDate.
                    newStruct.DsdAuditDate =
            QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DsdAuditDate))
                    newStruct.DsdAuditId =
            QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DsdAuditId))
                    ' CInt converts the decoded time to Integer; an 8-digit unsigned value is at
                    ' most 99,999,999, well inside Integer's range.
                    newStruct.DsdAuditTime =
            CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DsdAuditTime), 0))
                Else
                    ' Default layout: only the 188-character fields are read, so the audit fields
                    ' of the result keep whatever the D_SHIP_ADDRESS(Nothing) constructor gave
                    ' them.
                    sHPInt = sHPInt.FromString(str)
                    ' RefDist is decoded directly from its 2 characters, with no DeflateString
                    ' step, because this layout stores it at its in-memory width.
                    newStruct.DsdRefDist =
            QSSHPNET.HPStrToVBStr(New String(sHPInt.DsdRefDist))
                    newStruct.DsdNo =
            QSSHPNET.HPStrToVBStr(New String(sHPInt.DsdNo))
                    newStruct.DsdDiNo =
            QSSHPNET.HPStrToVBStr(New String(sHPInt.DsdDiNo))
                    newStruct.DsdShipText(0) =
            QSSHPNET.HPStrToVBStr(New String(sHPInt.DsdShipText_1))
                    newStruct.DsdShipText(1) =
            QSSHPNET.HPStrToVBStr(New String(sHPInt.DsdShipText_2))
                    newStruct.DsdShipText(2) =
            QSSHPNET.HPStrToVBStr(New String(sHPInt.DsdShipText_3))
                    newStruct.DsdShipText(3) =
            QSSHPNET.HPStrToVBStr(New String(sHPInt.DsdShipText_4))
                    newStruct.DsdShipText(4) =
            QSSHPNET.HPStrToVBStr(New String(sHPInt.DsdShipText_5))
                    newStruct.DsdShipText(5) =
            QSSHPNET.HPStrToVBStr(New String(sHPInt.DsdShipText_6))
                End If
                FromString = newStruct
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_SHIP_ADDRESS." &
                   "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,,)
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_SHIP_ADDRESS." &
                                                  "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes this instance through AsString with the given format name; the text is taken
        ''' from this instance, not from obj.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return (AsString(DataFormatString))
        End Function

        ''' <summary>
        ''' Parses the text into a new D_SHIP_ADDRESS through FromString and returns it as the
        ''' interface type; returning the structure this way boxes it, so the caller holds a copy.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure
End Class
