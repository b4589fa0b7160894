' Maps a fixed-width text record onto D_PAY_CONT_DIST in one of two layouts: QDBI, or the HP
' layout used for every other format name. FromString picks the layout by format name. The
' matching private layout structure unpacks the string into fixed-size Char arrays through
' unmanaged memory, and each array is then converted into a typed field of a new value. Going the
' other way, a layout's AsString packs its arrays back into a string of one character per byte.
' The parsed layout is held in a shared field that each FromString call overwrites. StringToObject
' and ObjectToString expose both directions through IMasterfileRetriever, and D_PAY_CONT_EVENT
' declares the fields of a second record plus a constructor that creates its reference fields.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure D_PAY_CONT_DIST
        Implements IMasterfileRetriever

        '-------------------------------------------------------------------------------------------------
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PAY_CONT_DIST
            ' Any exception, from the layout parse or from a single field conversion, ends in the
            ' Catch, so the caller never gets back a partly filled result.
            Try

                ' The result is built on a new value, so FromString leaves Me unchanged; fields
                ' the chosen branch does not assign keep whatever the New(Nothing) constructor
                ' gives them.
                Dim cTempVar As New D_PAY_CONT_DIST(Nothing)

                ' The format name is matched after trimming and upper-casing, so " qdbi " selects
                ' the QDBI layout; every other name, including an empty one, falls through to the
                ' HP layout.
                Select Case Trim(UCase(DataFormatString))
                    ' The QDBI record has fewer fields than the HP one, so several targets share a
                    ' source: DDiSsn and DDist come from DDiSsn; DSsn, DPoskeySsn and DSsn1 from
                    ' DSsn; DPoskeyYear and DYear from DPoskeyYear; DPoskeyPos and DPosition from
                    ' DPoskeyPos. DSsn0, DPoskeySsn0, DSsn10 and DRfu are not assigned in this
                    ' branch.
                    Case "QDBI"
                        ' FromString takes its size and target type from the structure's type, not
                        ' its contents, and the parsed record is stored back in the shared field,
                        ' replacing the one left by the previous call.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The 3-character QDBI key goes through DeflateString with the arguments
                        ' 2, "0" and True, while the HP branch copies its 2-character key through
                        ' HPStrToVBStr.
                        cTempVar.DDiSsn = DeflateString(New String(sQDBIInt.DDiSsn), 2, "0", True)
                        ' CInt narrows the numeric result to an Integer; a 9-digit value is at
                        ' most 999,999,999, which fits below Integer.MaxValue of 2,147,483,647.
                        cTempVar.DSsn = CInt(HPUnsignedNumToVar(New String(sQDBIInt.DSsn), 0))
                        ' Here the key is converted as an unsigned number, as in the HP layout.
                        ' Any conversion error is turned into an ApplicationException by the
                        ' Catch below.
                        cTempVar.DPoskeyDist = CInt(HPUnsignedNumToVar(New String(sQDBIInt.DDiSsn), 0))
                        cTempVar.DPoskeySsn = CInt(HPUnsignedNumToVar(New String(sQDBIInt.DSsn), 0))
                        ' The 4-character QDBI year is converted by QDBIYearToVBStr with "XX" as
                        ' its second argument, whereas the HP layout stores a 2-character year
                        ' that only passes through HPStrToVBStr.
                        cTempVar.DPoskeyYear = QDBIYearToVBStr(New String(sQDBIInt.DPoskeyYear), "XX")
                        cTempVar.DPoskeyPos = CInt(HPUnsignedNumToVar(New String(sQDBIInt.DPoskeyPos), 0))
                        cTempVar.DDist = DeflateString(New String(sQDBIInt.DDiSsn), 2, "0", True)
                        cTempVar.DSsn1 = CInt(HPUnsignedNumToVar(New String(sQDBIInt.DSsn), 0))
                        cTempVar.DYear = QDBIYearToVBStr(New String(sQDBIInt.DPoskeyYear), "XX")
                        cTempVar.DContractType = HPStrToVBStr(New String(sQDBIInt.DContractType))
                        cTempVar.DContractNo = HPStrToVBStr(New String(sQDBIInt.DContractNo))
                        cTempVar.DContractNoGen = HPStrToVBStr(New String(sQDBIInt.DContractNoGen))
                        cTempVar.DContractNoEvent = HPStrToVBStr(New String(sQDBIInt.DContractNoEvent))
                        cTempVar.DAuditId = HPStrToVBStr(New String(sQDBIInt.DAuditId))
                        ' QDBI carries the audit date and time as 8-character unsigned numbers,
                        ' where the HP layout uses 4-byte compressed fields read by COMPToVBDate
                        ' and COMPToVar.
                        cTempVar.DAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.DAuditDate))
                        cTempVar.DAuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.DAuditTime), 0))
                        cTempVar.DPosition = CInt(HPUnsignedNumToVar(New String(sQDBIInt.DPoskeyPos), 0))
                        ' Both layouts pass 6 as the second argument for the percentage, but QDBI
                        ' reads a 10-character signed field while HP reads a 4-byte compressed
                        ' one.
                        cTempVar.DPercent = QDBISignedNumToVar(New String(sQDBIInt.DPercent), 6)
                        cTempVar.DMiscFlags = HPStrToVBStr(New String(sQDBIInt.DMiscFlags))
                    Case Else
                        ' Each of the 23 HPStruct fields is copied to the same-named field on the
                        ' result, so a field added to the layout also needs a line in this branch.
                        sHPInt = sHPInt.FromString(str)

                        ' DDiSsn is kept as text here, while the key parts that follow, such as
                        ' DPoskeyDist and DPoskeySsn, are turned into integers.
                        cTempVar.DDiSsn = HPStrToVBStr(New String(sHPInt.DDiSsn))
                        cTempVar.DSsn0 = CInt(HPUnsignedNumToVar(New String(sHPInt.DSsn0), 0))
                        cTempVar.DSsn = CInt(HPUnsignedNumToVar(New String(sHPInt.DSsn), 0))
                        cTempVar.DPoskeyDist = CInt(HPUnsignedNumToVar(New String(sHPInt.DPoskeyDist), 0))
                        cTempVar.DPoskeySsn0 = CInt(HPUnsignedNumToVar(New String(sHPInt.DPoskeySsn0), 0))
                        cTempVar.DPoskeySsn = CInt(HPUnsignedNumToVar(New String(sHPInt.DPoskeySsn), 0))
                        cTempVar.DPoskeyYear = HPStrToVBStr(New String(sHPInt.DPoskeyYear))
                        cTempVar.DPoskeyPos = CInt(HPUnsignedNumToVar(New String(sHPInt.DPoskeyPos), 0))
                        cTempVar.DDist = HPStrToVBStr(New String(sHPInt.DDist))
                        cTempVar.DSsn10 = CInt(HPUnsignedNumToVar(New String(sHPInt.DSsn10), 0))
                        cTempVar.DSsn1 = CInt(HPUnsignedNumToVar(New String(sHPInt.DSsn1), 0))
                        cTempVar.DYear = HPStrToVBStr(New String(sHPInt.DYear))
                        cTempVar.DContractType = HPStrToVBStr(New String(sHPInt.DContractType))
                        cTempVar.DContractNo = HPStrToVBStr(New String(sHPInt.DContractNo))
                        cTempVar.DContractNoGen = HPStrToVBStr(New String(sHPInt.DContractNoGen))
                        cTempVar.DContractNoEvent = HPStrToVBStr(New String(sHPInt.DContractNoEvent))
                        cTempVar.DAuditId = HPStrToVBStr(New String(sHPInt.DAuditId))
                        ' The 4-byte compressed audit fields are decoded by COMPToVBDate and
                        ' COMPToVar rather than by HPUnsignedNumToVar.
                        cTempVar.DAuditDate = COMPToVBDate(New String(sHPInt.DAuditDate))
                        cTempVar.DAuditTime = CInt(COMPToVar(New String(sHPInt.DAuditTime), 0))
                        cTempVar.DPosition = CInt(HPUnsignedNumToVar(New String(sHPInt.DPosition), 0))
                        cTempVar.DPercent = COMPToVar(New String(sHPInt.DPercent), 6)
                        cTempVar.DMiscFlags = HPStrToVBStr(New String(sHPInt.DMiscFlags))
                        cTempVar.DRfu = HPStrToVBStr(New String(sHPInt.DRfu))
                End Select

                ' Because this is a structure, the caller receives a copy of the value.
                Return cTempVar

            Catch ex As Exception
                ' MsgBox shows a modal dialog, so the throw happens only after the user closes it.
                ' The new exception carries the original message and stack trace only as text
                ' inside its own message.
                MsgBox("Error in Public FromString.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        'return the current data as a fixed length string

        '-------------------------------------------------------------------------------------------------
        Public Overloads Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

            ' The obj argument is not read. The current instance is written out by the structure's
            ' AsString, and the same format name chooses the layout.
            Return Me.AsString(DataFormatString)

        End Function


        '-------------------------------------------------------------------------------------------------
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The new value is boxed through Object before it is returned as the interface, so the
            ' caller gets a boxed copy and Me keeps its old fields.
            Return CType(Me.FromString(str, DataFormatString), Object)

        End Function

#Region "Internal structures used by the object"
        ''' <summary>
        ''' Fields are laid out in declaration order with one byte per Char, 138 bytes in all. Each
        ''' field's offset is the sum of the SizeConst values before it, so DSsn starts at offset 3,
        ''' DPercent at 74 and DRfu at 88.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' SizeConst fixes each field's width. Changing any width, or the field order, moves
            ''' every later field and the 138-byte total that FromString and AsString rely on.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DDiSsn() As Char                   'Key to PERS$ master (vs @PERSSN)   [ Unsigned HP Number 2 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DSsn0() As Char                    'Original X(09) version of SSN   [ Alphanumeric 1 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend DSsn() As Char                     ''Numeric' version of SSN'   [ Unsigned HP Number 9 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DPoskeyDist() As Char              'XE/XI equivalent   [ Alphanumeric 2 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DPoskeySsn0() As Char          'XE/XI equivalent   [ Alphanumeric 1 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend DPoskeySsn() As Char           'XE/XI equiv. - This is DSsn   [ Unsigned HP Number 9 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DPoskeyYear() As Char          'XE/XI equivalent   [ Alphanumeric 2 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend DPoskeyPos() As Char           'XE/XI equivalent - This is DPosition   [ Unsigned HP Number 6 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DDist() As Char                    ''Distribution Service ID from DI record (and @PERSSN name variable) - 'File name' for srvdist'   [ Alphanumeric 2 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DSsn10() As Char                   'Original X(09) version of SSN   [ Alphanumeric 1 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend DSsn1() As Char                ''Numeric' version of SSN'   [ Unsigned HP Number 9 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DYear() As Char                    'Fiscal year (for program setup)   [ Alphanumeric 2 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DContractType() As Char            'Type of contract   [ Alphanumeric 2 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DContractNo() As Char              'Contract number   [ Alphanumeric 2 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DContractNoGen() As Char           'Contract number generation   [ Alphanumeric 2 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DContractNoEvent() As Char         'Contract number event   [ Alphanumeric 4 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DAuditId() As Char                 'Logging file code   [ Alphanumeric 4 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DAuditDate() As Char               'Logging file code   [ Special Date 4 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DAuditTime() As Char               'Logging file code   [ Compressed Number 4 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend DPosition() As Char                'Position number   [ Unsigned HP Number 6 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DPercent() As Char             'Percentage (as of JCL version 4.16)   [ Compressed Number 4 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DMiscFlags() As Char               'Update/Value only: Multi-purpose flags (yyyy/mm/dd/ and XXXX/XX/-/
            ''' <summary>
            ''' DRfu fills the last 50 bytes, offsets 88 through 137, and only the HP branch of the
            ''' outer FromString copies it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend DRfu() As Char                     'Temp rtn array

            ''' <summary>
            ''' AsString reverses FromString: the fields are marshalled into a block of SizeOf bytes
            ''' and each byte becomes one character, so a successful call returns 138 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim cbSize As Integer = Marshal.SizeOf(Me)
                    ' New Byte(n - 1) declares an upper bound, so with n = 138 the array holds
                    ' indexes 0 through 137, exactly one record.
                    Dim cbArray As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    ' Marshal data from managed object to unmanaged block
                    Dim pnt As IntPtr = Marshal.AllocHGlobal(cbSize)
                    Try
                        Marshal.StructureToPtr(Me, pnt, True)
                        Marshal.Copy(pnt, cbArray, 0, cbSize)
                    Finally
                        ' Finally releases the unmanaged block even when Copy throws, before the
                        ' error reaches the outer Catch.
                        Marshal.FreeHGlobal(pnt)
                    End Try
                    ' copy the struct to the byte array
                    AsString = ByteArrayToString(cbArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' The size comes from the layout, not from the input, so the returned structure has
            ''' the same fixed field widths whatever the length of str.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim CbSize As Integer = Marshal.SizeOf(Me)

                    ' Only the first SizeOf bytes are read, 138 here, so a shorter str is first
                    ' padded with spaces to a full record; anything longer is cut off.
                    ' StringToHGlobalAnsi converts through the system ANSI code page, so
                    ' characters outside it do not come through unchanged.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(CbSize)))
                    ' Copy data from unmanaged memory block to the managed object.
                    Dim tempStruct As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    ' The unmanaged ANSI copy is released once PtrToStructure has copied its bytes
                    ' into the managed Char arrays.
                    Marshal.FreeHGlobal(ptr)
                    Return tempStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Chr turns each byte into one character, so the string has exactly as many characters
            ''' as the array has bytes.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    ' cbSize, 138 for this layout, is used only to build the string of spaces
                    ' returned when the array is Nothing.
                    Dim cbSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), cbSize)
                    End If
                    Dim sTemp As New Text.StringBuilder
                    For Each b As Byte In byteArray
                        sTemp.Append(Chr(b))
                    Next
                    Return sTemp.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 with two bytes per character, so a 138-character
            ''' record gives 276 bytes, twice the width that AsString works with.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim UE As New Text.UnicodeEncoding

                    Return UE.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' The QDBI record takes 76 bytes: 3 for DDiSsn, 9 for DSsn, 4 for the year and 6 for the
        ''' position, then the contract, audit, percentage and flag fields. The same ordering and
        ''' width rules as in HPStruct apply.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DDiSsn() As Char                   'DI Record fields   [ Unsigned HP Number 3 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend DSsn() As Char                 'DI Record fields   [ Unsigned HP Number 9 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DPoskeyYear() As Char                  'DI Record fields   [ Alphanumeric 4 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend DPoskeyPos() As Char               'DI Record fields   [ Unsigned HP Number 6 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DContractType() As Char            'Type of contract   [ Alphanumeric 2 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DContractNo() As Char              'Contract number   [ Alphanumeric 2 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DContractNoGen() As Char           'Contract number generation   [ Alphanumeric 2 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DContractNoEvent() As Char         'Contract number event   [ Alphanumeric 4 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DAuditId() As Char                 'Logging file code   [ Alphanumeric 8 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DAuditDate() As Char               'Logging file code   [ Special Date 8 Bytes ]
            ''' <summary>
            ''' DAuditTime is eight characters here, and the outer FromString reads it as an
            ''' unsigned number.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DAuditTime() As Char               'Logging file code   [ Special Date 8 Bytes ]
            ''' <summary>
            ''' This is the only field, in either layout, that is read through QDBISignedNumToVar.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DPercent() As Char                 'Percentage (as of JCL version 4.16)   [ Packed NumericSigned 10 Bytes ]
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DMiscFlags() As Char               'Update/Value only: Multi-purpose flags (yyyy/mm/dd/ and XXXX/XX/-/

#Region "Support Routines"
            '-------------------------------------------------------------------------------------------------

            Friend Function AsString() As String
                Try


                    ' This is the same packing as the HP AsString, but over this layout's 76
                    ' bytes, so a successful call returns 76 characters.
                    Dim cbSize As Integer = Marshal.SizeOf(Me)
                    Dim cbArray As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    ' Marshal data from managed object to unmanaged block
                    Dim pnt As IntPtr = Marshal.AllocHGlobal(cbSize)
                    Try
                        Marshal.StructureToPtr(Me, pnt, True)
                        Marshal.Copy(pnt, cbArray, 0, cbSize)
                    Finally
                        Marshal.FreeHGlobal(pnt)
                    End Try
                    ' copy the struct to the byte array
                    AsString = ByteArrayToString(cbArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try


            End Function

            '-------------------------------------------------------------------------------------------------

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim CbSize As Integer = Marshal.SizeOf(Me)

                    ' A short input is padded to 76 characters. An 80-character input loses its
                    ' last 4 characters, because only the first 76 bytes are copied into the
                    ' fields.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(CbSize)))
                    ' Copy data from unmanaged memory block to the managed object.
                    Dim tempStruct As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    ' Releases the ANSI copy after its bytes have been copied into the managed
                    ' arrays.
                    Marshal.FreeHGlobal(ptr)
                    Return tempStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            '-------------------------------------------------------------------------------------------------
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    ' cbSize is 76 for this layout and only sets the length of the string of
                    ' spaces returned for a Nothing array.
                    Dim cbSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), cbSize)

                    End If
                    Dim sTemp As New Text.StringBuilder
                    For Each b As Byte In byteArray
                        sTemp.Append(Chr(b))
                    Next
                    Return sTemp.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
            '-------------------------------------------------------------------------------------------------
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim UE As New Text.UnicodeEncoding

                    ' This is the same UTF-16 conversion as in HPStruct, so 76 characters give 152
                    ' bytes.
                    Return UE.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "D_PAY_CONT_DIST" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
            '==================================================================================================================================================================
#End Region

        End Structure
#End Region

    End Structure
    '
    Partial Public Structure D_PAY_CONT_EVENT
        Implements IMasterfileRetriever

        ' Collection of data used for security reasons
        Public Tag As Object
        ''' <summary>
        ''' Tag, ExtraData and EPayment are references. A copy of the structure shares them with the
        ''' original, and a value created without New(dummy) has them as Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean
        Public EDiSsn As String
        Public ESsn0 As Integer
        Public ESsn As Integer
        Public EDist1 As String
        Public ESsn10 As Integer
        Public ESsn1 As Integer
        Public EYear As String
        Public EDist2 As String
        Public ESsn20 As Integer
        Public DSsn2 As Integer
        Public EYear2 As String
        Public EContractType As String
        Public EContractNo As String
        Public EContractNoRev As String
        Public EAuditId As String
        Public EAuditDate As Date
        Public EAuditTime As Integer
        Public ESeqNo As String
        Public EType As String
        Public EPosition As Integer
        Public ERate As Double
        Public EUnits As Double
        Public ERateType As String
        Public EUnitType As String
        Public EPayType As String
        Public EStaDedProfile As String
        Public EPaySchedule As String
        Public EPayrollBegN As String
        Public EPayrollEndN As String
        Public ERetBase As Double
        Public ERetCodes As String
        Public EWorkSched As String
        Public EDateBegin As Date
        Public EDateEnd As Date
        Public EContractPay As Double
        Public EFtdPaid As Double
        Public EPctDetail As Object
        Public EDateUploaded As Date
        Public EUploadSeq As String
        Public EStatus As String
        Public EAccts As String
        Public ESui As String
        Public EBen As String
        Public EFicaGroup As String
        Public EMf As String
        ''' <summary>
        ''' EPayment has no elements until New(dummy) runs its ReDim; the attribute and the ReDim
        ''' both use 51.
        ''' </summary>
        <ArraySize(51)>
        Public EPayment() As String
        Public ERfu As String
        Public EWrNo As Integer

        ''' <summary>
        ''' These parse buffers are Shared, so every D_PAY_CONT_EVENT value uses the same instance.
        ''' New HPStruct and New QDBIStruct leave their Char arrays as Nothing.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' A Visual Basic structure cannot declare its own parameterless constructor, so this one
        ''' takes a parameter it never reads in order to create the reference fields; a value
        ''' declared with Dim and no New skips it.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with an upper bound of 51 creates 52 elements, indexes 0 through 51, and each
            ' stays Nothing until assigned.
            ReDim EPayment(51)
        End Sub

    End Structure
End Class
