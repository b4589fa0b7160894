' Converts D_TC_BATCH_TRAN records between fixed-width record strings and the structure's typed
' members, in one of two layouts: an HP layout of 142 characters and a QDBI layout of 178
' characters. Each layout is a private nested structure whose Char array fields marshal at fixed
' widths. A record string is copied byte for byte into unmanaged memory and read back as that
' structure, and AsString does the reverse. The public FromString picks a layout by format name,
' parses the string into the sHPInt or sQDBIInt member, and then converts each raw field into a
' member of a new D_TC_BATCH_TRAN. The IMasterfileRetriever methods route through FromString and
' AsString, so callers pass only a string and a format name.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    Partial Public Structure D_TC_BATCH_TRAN
        Implements IMasterfileRetriever
        ' *******************************************************
        ' Any changes made to this structure must also be made in
        ' the code that writes records.
        ' *******************************************************
        ''' <summary>
        ''' Fields marshal in declaration order, so this order is the byte order of the HP
        ''' record, and reordering a field moves its bytes. The widths add up as 2+1+9 + 2+1+9 +
        ''' 2+4+4 + 2+2+6+4+2+2 + 40+4+6 + 4 + 5×4 + 4×4 = 142 characters.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' SizeConst fixes the width of each field in the record, and it is these widths, not
            ''' the array lengths in memory, that decide where the next field starts.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DtcDiSsn() As Char

            ''' <summary>
            ''' The Case Else branch reads this one-character field with HPUnsignedNumToVar, as it
            ''' does DtcSsn, so both are decoded as unsigned numbers rather than kept as text.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DtcSsn0() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DtcSsn() As Char

            ''' <summary>
            ''' The DiSsn, Ssn0 and Ssn group repeats at offsets 12 to 23 with the same widths of 2,
            ''' 1 and 9. The HP branch maps each copy to its own member, while the QDBI branch fills
            ''' both copies from its single fields.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DtcDiSsn2() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DtcSsn02() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DtcSsn2() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DtcRefYear() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcNo() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcSite() As Char

            ''' <summary>
            ''' A third DiSsn and a second RefYear sit at offsets 34 and 36, and the HP branch reads
            ''' both as text.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DtcDiSsn3() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DtcRefYear3() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend DtcFormNo() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcFormSeqNo() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DtcPppSeqNo() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DtcPpaSeqNo() As Char

            ''' <summary>
            ''' The widest field takes 40 characters at offsets 52 to 91. The QDBI layout gives the
            ''' same member 50 characters, so HPStrToVBStr receives a different length depending on
            ''' the format.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Friend DtcAcctclass() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcPayType() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend DtcStaDedProfile() As Char

            ''' <summary>
            ''' From here on, each numeric field is 4 bytes, decoded by COMP3ToVar or COMPToVar
            ''' rather than read as text, so its bytes need not be printable. In the QDBI layout the
            ''' same values take 8 characters.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcPppRate() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcHoursWkd_1() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcHoursWkd_2() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcHoursWkd_3() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcHoursWkd_4() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcHoursWkd_5() As Char

            ''' <summary>
            ''' The last four fields start at offset 126. The two dates go through COMPToVBDate and
            ''' AuditTime through COMPToVar, while AuditId is read as text.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcPostedDate() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcAuditDate() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcAuditTime() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcAuditId() As Char


            ''' <summary>
            ''' Marshal.SizeOf gives the layout width of 142, and StructureToPtr writes the fields
            ''' into a block of that size in declaration order. The bytes are then copied out and
            ''' become one character each, so the returned image is 142 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim sType As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' The array is sized to the same width as the buffer, so Copy fills indexes 0
                    ' to 141 exactly.
                    Dim byteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    Dim buffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(sType)

                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, buffer, True)
                        Runtime.InteropServices.Marshal.Copy(buffer, byteArray, 0, sType)
                    Finally
                        ' This runs even when StructureToPtr or Copy throws, so the block is
                        ' released before the outer Catch reports the error.
                        Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
                    End Try

                    Return ByteArrayToString(byteArray)

                Catch ex As Exception
                    ' Every Catch in this file shows a modal message box and then throws a new
                    ' ApplicationException carrying the message and stack trace. When an inner
                    ' method fails, its caller's Catch wraps the error again, so one failure in
                    ' HPStruct.FromString produces two boxes: the inner one and the one from the
                    ' public FromString.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_TC_BATCH_TRAN.  message>" & ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_TC_BATCH_TRAN.  message>" & ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Copies the string into unmanaged memory as ANSI bytes and reads it back with
            ''' PtrToStructure using this layout, returning the parsed value without changing Me.
            ''' For a Nothing str, StringToHGlobalAnsi yields a zero pointer and PtrToStructure
            ''' returns Nothing, so the result is a default HPStruct whose arrays are all Nothing.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Dim pRec As HPStruct
                Try
                    Dim sType As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' PadRight only lengthens a string. A 100-character str gains 42 spaces, while
                    ' a 150-character str is passed whole and its last 8 characters are never
                    ' read.
                    Dim buffer As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sType)))

                    Dim iStruct As Object
                    ' PtrToStructure reads the full marshaled width of HPStruct from the
                    ' buffer, which is 142 characters. StringToHGlobalAnsi allocates only the
                    ' string's length plus a terminator, so a shorter str was padded with
                    ' spaces to one whole record. Each character passes through the system
                    ' ANSI code page and becomes one byte before the layout is applied.
                    iStruct = Runtime.InteropServices.Marshal.PtrToStructure(buffer, Me.GetType)
                    If iStruct Is Nothing Then
                        pRec = New HPStruct()
                    Else
                        pRec = CType(iStruct, HPStruct)
                    End If
                    ' This releases the block from StringToHGlobalAnsi, and freeing the zero
                    ' pointer that comes from a Nothing str does nothing.
                    Runtime.InteropServices.Marshal.FreeHGlobal(buffer)

                    Return pRec

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_TC_BATCH_TRAN.  message>" & ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_TC_BATCH_TRAN.  message>" & ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Appends one character per byte with Chr, so a 142-byte array yields 142 characters
            ''' and byte positions equal character positions. Chr maps bytes above 127 through the
            ''' current ANSI code page, which is the counterpart of the ANSI conversion in
            ''' FromString.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' Because a Shared method reads sHPInt, it must be a Shared member. Its
                    ' marshaled size is the HP width of 142, whichever layout calls this method.
                    Dim recSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        ' A Nothing array returns a blank record of 142 spaces rather than an
                        ' empty string.
                        Return New [String](Space(1), recSize)
                    End If

                    Dim stringBuilder As New System.Text.StringBuilder()

                    For Each bItem As Byte In byteArray
                        stringBuilder.Append(Chr(bItem))
                    Next

                    Return stringBuilder.ToString()

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_TC_BATCH_TRAN.  message>" & ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_TC_BATCH_TRAN.  message>" & ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian with two bytes per character and no byte-order mark,
            ''' so "AB" gives 41 00 42 00 and a 142-character record gives 284 bytes. This differs
            ''' from the one-byte-per-character image that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding
                    enc = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_TC_BATCH_TRAN.  message>" & ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_TC_BATCH_TRAN.  message>" & ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function


        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' This layout runs 178 characters in declaration order. DtcDiSsn is 3 characters here
            ''' where HP has 2, and there is no Ssn0 and no repeated group, so the public QDBI
            ''' branch derives the duplicated members from these single fields.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DtcDiSsn() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DtcSsn() As Char

            ''' <summary>
            ''' This 4-character year is read with QDBIYearToVBStr and the "XX" argument instead of
            ''' as plain text.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcRefYear() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcNo() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcSite() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend DtcFormNo() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcFormSeqNo() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DtcPppSeqNo() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DtcPpaSeqNo() As Char

            ''' <summary>
            ''' This field is 50 characters, against 40 in the HP layout.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend DtcAcctclass() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DtcPayType() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend DtcStaDedProfile() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DtcPppRate() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DtcHoursWkd_1() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DtcHoursWkd_2() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DtcHoursWkd_3() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DtcHoursWkd_4() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DtcHoursWkd_5() As Char

            ''' <summary>
            ''' The dates here use HPUnsignedNumToVBDate rather than the COMPToVBDate of the HP
            ''' branch, and AuditTime uses HPUnsignedNumToVar.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DtcPostedDate() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DtcAuditDate() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DtcAuditTime() As Char

            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DtcAuditId() As Char


            ''' <summary>
            ''' This follows the same steps as HPStruct.AsString, but SizeOf(Me) is the QDBI width,
            ''' so the image is 178 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim sType As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)

                    Dim byteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    Dim buffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(sType)

                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, buffer, True)
                        Runtime.InteropServices.Marshal.Copy(buffer, byteArray, 0, sType)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
                    End Try

                    Return ByteArrayToString(byteArray)

                Catch ex As Exception
                    ' The messages in QDBIStruct use the same text as HPStruct's, so a box alone
                    ' does not show which layout failed.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_TC_BATCH_TRAN.  message>" & ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_TC_BATCH_TRAN.  message>" & ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' This matches HPStruct.FromString at a width of 178. A 60-character str gains 118
            ''' spaces, and a Nothing str yields a default QDBIStruct.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Dim pRec As QDBIStruct
                Try
                    Dim sType As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)

                    Dim buffer As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sType)))

                    Dim iStruct As Object
                    ' PtrToStructure reads the full QDBIStruct width, which is 178 characters,
                    ' so a shorter str was padded with spaces to that length. The ANSI
                    ' one-byte-per-character conversion applies here as well.
                    iStruct = Runtime.InteropServices.Marshal.PtrToStructure(buffer, Me.GetType)
                    If iStruct Is Nothing Then
                        pRec = New QDBIStruct()
                    Else
                        pRec = CType(iStruct, QDBIStruct)
                    End If
                    Runtime.InteropServices.Marshal.FreeHGlobal(buffer)

                    Return pRec

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_TC_BATCH_TRAN.  message>" & ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_TC_BATCH_TRAN.  message>" & ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

        End Structure


        ''' <summary>
        ''' Decodes one record into a new D_TC_BATCH_TRAN and does not read Me's typed members; only
        ''' the raw layout member for the chosen format is overwritten. The format name is compared
        ''' after UCase and Trim, so " qdbi " selects QDBI, and any other value, including an empty
        ''' one, falls to the HP layout.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_TC_BATCH_TRAN
            Try

                ' Each call starts from a fresh value, so members that the chosen branch does not
                ' set keep whatever this constructor gives them.
                Dim retStruct As New D_TC_BATCH_TRAN(Nothing)
                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"

                        ' The parsed raw record is stored in sQDBIInt, so after the call that
                        ' member holds the last QDBI record decoded.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' With only one DiSsn, Ssn and RefYear field in this layout, members 2 and
                        ' 3 below are filled from the same sources as the first ones, and DtcSsn0
                        ' and DtcSsn02 are not assigned in this branch.
                        retStruct.DtcDiSsn = QSSHPNET.DeflateString(sQDBIInt.DtcDiSsn, 2, "0", True)
                        retStruct.DtcSsn = HPUnsignedNumToVar(sQDBIInt.DtcSsn, 0)
                        retStruct.DtcDiSsn2 = QSSHPNET.DeflateString(sQDBIInt.DtcDiSsn, 2, "0", True)
                        retStruct.DtcSsn2 = HPUnsignedNumToVar(sQDBIInt.DtcSsn, 0)
                        retStruct.DtcRefYear = QDBIYearToVBStr(sQDBIInt.DtcRefYear, "XX")
                        retStruct.DtcNo = HPStrToVBStr(sQDBIInt.DtcNo)
                        retStruct.DtcSite = HPStrToVBStr(sQDBIInt.DtcSite)
                        retStruct.DtcDiSsn3 = QSSHPNET.DeflateString(sQDBIInt.DtcDiSsn, 2, "0", True)
                        retStruct.DtcRefYear3 = QDBIYearToVBStr(sQDBIInt.DtcRefYear, "XX")
                        retStruct.DtcFormNo = HPUnsignedNumToVar(sQDBIInt.DtcFormNo, 0)
                        retStruct.DtcFormSeqNo = HPStrToVBStr(sQDBIInt.DtcFormSeqNo)
                        retStruct.DtcPppSeqNo = HPStrToVBStr(sQDBIInt.DtcPppSeqNo)
                        retStruct.DtcPpaSeqNo = HPStrToVBStr(sQDBIInt.DtcPpaSeqNo)
                        retStruct.DtcAcctclass = HPStrToVBStr(sQDBIInt.DtcAcctclass)
                        retStruct.DtcPayType = HPStrToVBStr(sQDBIInt.DtcPayType)
                        retStruct.DtcStaDedProfile = HPStrToVBStr(sQDBIInt.DtcStaDedProfile)
                        retStruct.DtcPppRate = Convert.ToDouble(QDBISignedNumToVar(sQDBIInt.DtcPppRate, 2))
                        ' The five numbered fields fill indexes 0 to 4, so DtcHoursWkd_1 lands in
                        ' DtcHoursWkd(0), and the array must already hold at least five elements.
                        retStruct.DtcHoursWkd(0) = Convert.ToDouble(QDBISignedNumToVar(sQDBIInt.DtcHoursWkd_1, 2))
                        retStruct.DtcHoursWkd(1) = Convert.ToDouble(QDBISignedNumToVar(sQDBIInt.DtcHoursWkd_2, 2))
                        retStruct.DtcHoursWkd(2) = Convert.ToDouble(QDBISignedNumToVar(sQDBIInt.DtcHoursWkd_3, 2))
                        retStruct.DtcHoursWkd(3) = Convert.ToDouble(QDBISignedNumToVar(sQDBIInt.DtcHoursWkd_4, 2))
                        retStruct.DtcHoursWkd(4) = Convert.ToDouble(QDBISignedNumToVar(sQDBIInt.DtcHoursWkd_5, 2))
                        retStruct.DtcPostedDate = HPUnsignedNumToVBDate(sQDBIInt.DtcPostedDate)
                        retStruct.DtcAuditDate = HPUnsignedNumToVBDate(sQDBIInt.DtcAuditDate)
                        retStruct.DtcAuditTime = HPUnsignedNumToVar(sQDBIInt.DtcAuditTime, 0)
                        retStruct.DtcAuditId = HPStrToVBStr(sQDBIInt.DtcAuditId)

                    Case Else
                        ' sHPInt is the Shared member that ByteArrayToString also takes its size
                        ' from, so each HP parse overwrites the single copy seen by every
                        ' instance.
                        sHPInt = sHPInt.FromString(str)
                        retStruct.DtcDiSsn = HPStrToVBStr(sHPInt.DtcDiSsn)
                        retStruct.DtcSsn0 = HPUnsignedNumToVar(sHPInt.DtcSsn0, 0)
                        retStruct.DtcSsn = HPUnsignedNumToVar(sHPInt.DtcSsn, 0)
                        retStruct.DtcDiSsn2 = HPStrToVBStr(sHPInt.DtcDiSsn2)
                        retStruct.DtcSsn02 = HPUnsignedNumToVar(sHPInt.DtcSsn02, 0)
                        retStruct.DtcSsn2 = HPUnsignedNumToVar(sHPInt.DtcSsn2, 0)
                        retStruct.DtcRefYear = HPStrToVBStr(sHPInt.DtcRefYear)
                        retStruct.DtcNo = HPStrToVBStr(sHPInt.DtcNo)
                        retStruct.DtcSite = HPStrToVBStr(sHPInt.DtcSite)
                        retStruct.DtcDiSsn3 = HPStrToVBStr(sHPInt.DtcDiSsn3)
                        retStruct.DtcRefYear3 = HPStrToVBStr(sHPInt.DtcRefYear3)
                        retStruct.DtcFormNo = HPUnsignedNumToVar(sHPInt.DtcFormNo, 0)
                        retStruct.DtcFormSeqNo = HPStrToVBStr(sHPInt.DtcFormSeqNo)
                        retStruct.DtcPppSeqNo = HPStrToVBStr(sHPInt.DtcPppSeqNo)
                        retStruct.DtcPpaSeqNo = HPStrToVBStr(sHPInt.DtcPpaSeqNo)
                        retStruct.DtcAcctclass = HPStrToVBStr(sHPInt.DtcAcctclass)
                        retStruct.DtcPayType = HPStrToVBStr(sHPInt.DtcPayType)
                        retStruct.DtcStaDedProfile = HPStrToVBStr(sHPInt.DtcStaDedProfile)
                        retStruct.DtcPppRate = COMP3ToVar(sHPInt.DtcPppRate, 5, 2)
                        retStruct.DtcHoursWkd(0) = COMP3ToVar(sHPInt.DtcHoursWkd_1, 5, 2)
                        retStruct.DtcHoursWkd(1) = COMP3ToVar(sHPInt.DtcHoursWkd_2, 5, 2)
                        retStruct.DtcHoursWkd(2) = COMP3ToVar(sHPInt.DtcHoursWkd_3, 5, 2)
                        retStruct.DtcHoursWkd(3) = COMP3ToVar(sHPInt.DtcHoursWkd_4, 5, 2)
                        retStruct.DtcHoursWkd(4) = COMP3ToVar(sHPInt.DtcHoursWkd_5, 5, 2)
                        ' Both dates are read from 4-byte fields with COMPToVBDate, where the QDBI
                        ' branch uses HPUnsignedNumToVBDate on 8 characters.
                        retStruct.DtcPostedDate = COMPToVBDate(sHPInt.DtcPostedDate)
                        retStruct.DtcAuditDate = COMPToVBDate(sHPInt.DtcAuditDate)
                        retStruct.DtcAuditTime = COMPToVar(sHPInt.DtcAuditTime, 0)
                        retStruct.DtcAuditId = HPStrToVBStr(sHPInt.DtcAuditId)
                End Select
                Return retStruct
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_TC_BATCH_TRAN.  message>" & ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_TC_BATCH_TRAN.  message>" & ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
            End Try

        End Function

        ''' <summary>
        ''' Serializes this value through AsString with the given format name. The obj argument is
        ''' not read, so the instance the method is called on is the one written out.
        ''' </summary>
        Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the decoded record boxed as IMasterfileRetriever. Since D_TC_BATCH_TRAN is a
        ''' structure, the result is a separate copy, and the instance the call is made on changes
        ''' only in the layout member that FromString overwrites.
        ''' </summary>
        Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

End Class
