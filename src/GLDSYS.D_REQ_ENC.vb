' Converts a D_REQ_ENC record between its own fields and one of two fixed-width text layouts,
' picked by a format string: "QDBI" in any case and with surrounding spaces selects the QDBIStruct
' layout, and any other value, Nothing included, selects the HPStruct layout. On write, AsString
' converts each field through QSSHPNET into the matching fixed-size Char slot of sQDBIInt or
' sHPInt and then serialises that record. On read, FromString parses text into the same record and
' converts each slot back into a new D_REQ_ENC. ObjectToString and StringToObject only forward to
' these two, and Option Strict Off allows the implicit conversions several lines rely on.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class GLDSYS

    Partial Public Structure D_REQ_ENC
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Fills every slot of the chosen layout record, so nothing from an earlier call survives
        ''' in sQDBIInt or sHPInt, and returns that record serialised as one fixed-width string.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String _
            Implements IMasterfileRetriever.AsString
            Dim tmpStr As String
            ' Trimming and upper-casing make " qdbi " match as well; Trim turns Nothing into an
            ' empty string, so a missing format falls through to the HP branch.
            tmpStr = Trim(UCase(DataFormatString))

            If tmpStr = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each text field follows the same pattern: Nothing becomes a run of
                        ' spaces of the slot width, otherwise the value is right-padded to that
                        ' width. For example, RqeNo "12" becomes "12" followed by four spaces
                        ' before conversion. PadRight never shortens a longer value.
                        If RqeDist IsNot Nothing Then
                            ' The QDBI district slot is 3 wide and is inflated with "0", while the
                            ' HP slot is 2 wide; FromString deflates it back to width 2, so these
                            ' widths must change together.
                            .RqeDist = CType(QSSHPNET.InflateString(RqeDist.PadRight(3), 3, "0", False), Char())
                        Else
                            .RqeDist = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If

                        If RqeYear IsNot Nothing Then
                            ' The year is written with the 4-character "XXXX" pattern but read
                            ' back with "XX", so QDBI text carries a longer year than the field
                            ' holds after reading.
                            .RqeYear = CType(QSSHPNET.VBStrToQDBIYear(RqeYear.PadRight(4), "XXXX"), Char())
                        Else
                            .RqeYear = CType(QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                        End If

                        If RqeNo IsNot Nothing Then
                            .RqeNo = CType(QSSHPNET.VBStrToHPStr(RqeNo.PadRight(6), 6), Char())
                        Else
                            .RqeNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If

                        ' Dates have no Nothing branch and go straight to the converter, landing
                        ' in an 8-character slot in this layout.
                        .RqeDate = CType(QSSHPNET.VBDateToHPUnsignedNum(RqeDate), Char())

                        If RqeAcctclass IsNot Nothing Then
                            .RqeAcctclass = CType(QSSHPNET.VBStrToHPStr(RqeAcctclass.PadRight(50), 50), Char())
                        Else
                            .RqeAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If

                        If RqeDesc IsNot Nothing Then
                            .RqeDesc = CType(QSSHPNET.VBStrToHPStr(RqeDesc.PadRight(30), 30), Char())
                        Else
                            .RqeDesc = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If

                        ' The amount is written as a signed number with the arguments 13 and 2
                        ' into a 16-character slot; FromString reads it with 2 decimals, so that
                        ' scale must stay in step on both sides.
                        .RqeAmount = CType(QSSHPNET.VarToQDBISignedNum(RqeAmount, 13, 2), Char())

                        If RqeRqFlag IsNot Nothing Then
                            .RqeRqFlag = CType(QSSHPNET.VBStrToHPStr(RqeRqFlag.PadRight(2), 2), Char())
                        Else
                            .RqeRqFlag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        .RqeAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(RqeAuditDate), Char())

                        If RqeAuditId IsNot Nothing Then
                            .RqeAuditId = CType(QSSHPNET.VBStrToHPStr(RqeAuditId.PadRight(8), 8), Char())
                        Else
                            .RqeAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If

                        ' Audit time is written with 8 digits and 0 decimals into an 8-character
                        ' slot.
                        .RqeAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(RqeAuditTime, 8, 0), Char())

                        ' The sequence number exists only in the QDBI layout; the HP branch never
                        ' writes it, so it is lost in HP text.
                        .RqeSeqNo = CType(QSSHPNET.VarToHPUnsignedNum(RqeSeqNo, 4, 0), Char())


                        ' The QDBI record has 12 slots totalling 147 characters, and every one was
                        ' assigned above.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' The message box blocks until dismissed, and the rethrown
                    ' ApplicationException carries the original message and stack trace only as
                    ' text, not as an inner exception.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If RqeDist IsNot Nothing Then
                            ' HP widths differ from QDBI for several fields: district and year are
                            ' 2 wide here, account class 40 instead of 50, and audit id 4 instead
                            ' of 8.
                            .RqeDist = CType(QSSHPNET.VBStrToHPStr(RqeDist.PadRight(2), 2), Char())
                        Else
                            .RqeDist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If RqeYear IsNot Nothing Then
                            .RqeYear = CType(QSSHPNET.VBStrToHPStr(RqeYear.PadRight(2), 2), Char())
                        Else
                            .RqeYear = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If RqeNo IsNot Nothing Then
                            .RqeNo = CType(QSSHPNET.VBStrToHPStr(RqeNo.PadRight(6), 6), Char())
                        Else
                            .RqeNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If

                        ' RqeDiNo and RqeYrNo have slots of their own only in the HP layout.
                        If RqeDiNo IsNot Nothing Then
                            .RqeDiNo = CType(QSSHPNET.VBStrToHPStr(RqeDiNo.PadRight(2), 2), Char())
                        Else
                            .RqeDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        If RqeYrNo IsNot Nothing Then
                            .RqeYrNo = CType(QSSHPNET.VBStrToHPStr(RqeYrNo.PadRight(2), 2), Char())
                        Else
                            .RqeYrNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        ' HP dates use the COMP form and fit in 4 characters, half the QDBI date
                        ' width.
                        .RqeDate = CType(QSSHPNET.VBDateToCOMP(RqeDate), Char())

                        If RqeAcctclass IsNot Nothing Then
                            .RqeAcctclass = CType(QSSHPNET.VBStrToHPStr(RqeAcctclass.PadRight(40), 40), Char())
                        Else
                            .RqeAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                        End If

                        If RqeDesc IsNot Nothing Then
                            .RqeDesc = CType(QSSHPNET.VBStrToHPStr(RqeDesc.PadRight(30), 30), Char())
                        Else
                            .RqeDesc = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If

                        ' The amount is packed with COMP3 using the same 13 and 2 as the QDBI
                        ' branch, but into an 8-character slot.
                        .RqeAmount = CType(QSSHPNET.VarToCOMP3(RqeAmount, 13, 2), Char())

                        If RqeRqFlag IsNot Nothing Then
                            .RqeRqFlag = CType(QSSHPNET.VBStrToHPStr(RqeRqFlag.PadRight(2), 2), Char())
                        Else
                            .RqeRqFlag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If

                        .RqeAuditDate = CType(QSSHPNET.VBDateToCOMP(RqeAuditDate), Char())

                        If RqeAuditId IsNot Nothing Then
                            .RqeAuditId = CType(QSSHPNET.VBStrToHPStr(RqeAuditId.PadRight(4), 4), Char())
                        Else
                            .RqeAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If

                        ' Audit time keeps 8 digits and 0 decimals but is stored as COMP in 4
                        ' characters.
                        .RqeAuditTime = CType(QSSHPNET.VarToCOMP(RqeAuditTime, 8, 0), Char())

                        ' RqeRfu exists only in the HP layout and fills its last 50 characters,
                        ' bringing the record to 160.
                        If RqeRfu IsNot Nothing Then
                            .RqeRfu = CType(QSSHPNET.VBStrToHPStr(RqeRfu.PadRight(50), 50), Char())
                        Else
                            .RqeRfu = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If

                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function


        ''' <summary>
        ''' Builds and returns a new D_REQ_ENC rather than filling Me. As a side effect, the parsed
        ''' layout record stays in sQDBIInt or sHPInt. The format string is read the same way as in
        ''' AsString, so text must be read with the same format it was written with.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_REQ_ENC
            Try
                ' Any field a branch does not assign keeps what this constructor gives it: RqeRfu
                ' on the QDBI path and RqeSeqNo on the HP path.
                Dim tmpStruct As New D_REQ_ENC(Nothing)
                Dim tmpStr As String
                tmpStr = Trim(UCase(DataFormatString))
                If tmpStr = "QDBI" Then
                    ' The QDBI text is parsed into the layout record first; every line below reads
                    ' from that record.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Deflating to width 2 reverses the 3-wide inflation done in AsString.
                    tmpStruct.RqeDist = QSSHPNET.DeflateString(New String(sQDBIInt.RqeDist), 2, "0", True).ToString
                    tmpStruct.RqeYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RqeYear), "XX").ToString
                    tmpStruct.RqeNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqeNo)).ToString
                    ' QDBI text has no district-number or year-number columns, so RqeDiNo and
                    ' RqeYrNo are decoded from the same RqeDist and RqeYear slots as the two lines
                    ' above and always match them.
                    tmpStruct.RqeDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RqeDist), 2, "0", True).ToString
                    tmpStruct.RqeYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RqeYear), "XX").ToString
                    tmpStruct.RqeDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.RqeDate))
                    tmpStruct.RqeAcctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqeAcctclass)).ToString
                    tmpStruct.RqeDesc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqeDesc)).ToString
                    ' The signed-number result is turned explicitly into a Double; the HP branch
                    ' assigns its COMP3 result through the implicit conversion that Option Strict
                    ' Off permits.
                    tmpStruct.RqeAmount = System.Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.RqeAmount), 2))
                    tmpStruct.RqeRqFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqeRqFlag)).ToString
                    tmpStruct.RqeAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.RqeAuditDate))
                    tmpStruct.RqeAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqeAuditId)).ToString
                    ' The 0 matches the zero decimals used when audit time was written.
                    tmpStruct.RqeAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.RqeAuditTime), 0)
                    tmpStruct.RqeSeqNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.RqeSeqNo), 0)
                Else
                    ' HP text is parsed into sHPInt by HPStruct.FromString, which reads exactly
                    ' 160 characters' worth of bytes.
                    sHPInt = sHPInt.FromString(str)
                    tmpStruct.RqeDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqeDist)).ToString
                    tmpStruct.RqeYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqeYear)).ToString
                    tmpStruct.RqeNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqeNo)).ToString
                    tmpStruct.RqeDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqeDiNo)).ToString
                    tmpStruct.RqeYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqeYrNo)).ToString
                    tmpStruct.RqeDate = QSSHPNET.COMPToVBDate(New String(sHPInt.RqeDate))
                    tmpStruct.RqeAcctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqeAcctclass)).ToString
                    tmpStruct.RqeDesc = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqeDesc)).ToString
                    ' COMP3ToVar takes the same 13 and 2 that VarToCOMP3 used on write.
                    tmpStruct.RqeAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.RqeAmount), 13, 2)
                    tmpStruct.RqeRqFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqeRqFlag)).ToString
                    tmpStruct.RqeAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.RqeAuditDate))
                    tmpStruct.RqeAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqeAuditId)).ToString
                    tmpStruct.RqeAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.RqeAuditTime), 0)
                    tmpStruct.RqeRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.RqeRfu)).ToString
                End If
                Return tmpStruct
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' returns the object as a string
        ''' </summary>
        ''' <param name="DataFormatString">Use "QDBI" to specify QDBI data formats.  Anything else assumes HP mainframe data formats.</param>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The obj argument is never read; the result is always the serialisation of Me in the
            ' requested format.
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Creates a new instance of this class and intializes it using the data in the string passed in. 
        ''' This function takes the input string created by the ObjectToString() function and uses it to initialize the data in the object 
        ''' returned to the caller;  an object of this class.
        ''' </summary>
        ''' <param name="str">The string containing the data to use to initialize the object to be returned.</param>
        ''' <param name="DataFormatString">Use "QDBI" to specify QDBI data formats.  Anything else assumes HP mainframe data formats.</param>
        ''' <returns>A new instance of this class, a structure.</returns>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The returned D_REQ_ENC is a new, boxed copy built by FromString, not Me.
            Return FromString(str, DataFormatString)
        End Function


        ''' <summary>
        ''' HP layout: 14 fixed-size Char slots marshalled as one byte per character, in declaration
        ''' order, totalling 160 bytes. Any change in order or size shifts every later field in the
        ''' text and must be matched by the widths passed in AsString.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RqeDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RqeYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RqeNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RqeDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RqeYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqeDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend RqeAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend RqeDesc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqeAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RqeRqFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqeAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqeAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqeAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend RqeRfu() As Char
            Friend Function AsString() As String
                Try
                    Dim tSize As Int32

                    ' The size is the marshalled size, 160 bytes, and the byte array below is
                    ' given exactly that length.
                    tSize = Marshal.SizeOf(Me)
                    Dim tByteArray(Marshal.SizeOf(Me) - 1) As Byte


                    ' The unmanaged buffer is freed in Finally, so it is released even when
                    ' marshalling or copying fails.
                    Dim tmpAddr As IntPtr = Marshal.AllocHGlobal(tSize)
                    Try
                        ' StructureToPtr writes each Char array as ANSI bytes into its fixed slot;
                        ' the bytes are then copied into the managed array.
                        Marshal.StructureToPtr(Me, tmpAddr, True)
                        Marshal.Copy(tmpAddr, tByteArray, 0, tSize)
                    Finally
                        Marshal.FreeHGlobal(tmpAddr)
                    End Try

                    ' Returns one character per byte, so a 160-byte record becomes a 160-character
                    ' string that FromString can read back.
                    Return (ByteArrayToString(tByteArray))

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim tSize As Int32
                    ' The same marshalled size that AsString produces, which is the number of
                    ' bytes PtrToStructure will read.
                    tSize = Marshal.SizeOf(Me)
                    ' The string is converted to ANSI, one byte per character, and PtrToStructure
                    ' reads Marshal.SizeOf(Me) bytes from it. For the HP fields declared here, a
                    ' shorter str is therefore first padded with spaces to 160 characters.
                    Dim p As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(tSize)))
                    ' PtrToStructure copies the bytes into a new HPStruct with fresh Char arrays,
                    ' so the result does not depend on the unmanaged buffer freed next. Characters
                    ' beyond the first 160 are never read.
                    Dim tmpPoHPRec As HPStruct = Marshal.PtrToStructure(p, Me.GetType())
                    Marshal.FreeHGlobal(p)
                    Return tmpPoHPRec
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Turns marshalled bytes back into text for HPStruct.AsString.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim tSize As Int32
                Try
                    ' The size is only needed for the Nothing case, where it yields a blank record
                    ' of full length.
                    tSize = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Under Option Strict Off, Space(1) becomes the Char ' ', so the result is
                        ' 160 spaces.
                        Return New String(Space(1), tSize)
                    Else
                        Dim tStrBlder As New StringBuilder
                        For Each ch As Byte In byteArray
                            ' Each byte becomes exactly one character through Chr, keeping string
                            ' length equal to byte count.
                            tStrBlder.Append(Chr(ch))
                        Next
                        Return tStrBlder.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding gives two bytes per character, unlike the one-byte-per-character
            ''' ANSI form used by AsString and FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim enc As New System.Text.UnicodeEncoding
                Try
                    Return enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


        End Structure


        Private Partial Structure QDBIStruct
            ''' <summary>
            ''' QDBI layout: 12 fixed-size Char slots totalling 147 characters, in the order
            ''' AsString fills them. Wider numeric and date slots replace the COMP forms of the HP
            ''' layout, and RqeSeqNo takes the place of RqeDiNo, RqeYrNo and RqeRfu.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RqeDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqeYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RqeNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqeDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend RqeAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend RqeDesc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend RqeAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RqeRqFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqeAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqeAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RqeAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RqeSeqNo() As Char

        End Structure

    End Structure

End Class
