' Converts one D_PC_RANGE_DEF record between a flat fixed-width string and its typed fields, in
' either a QDBI layout or an HP layout. FromString chooses the layout from DataFormatString. It
' overlays the raw text onto a char-array structure (QDBIStruct or HPStruct) through unmanaged
' memory, then converts each fixed-width field with a QSSHPNET helper. The IMasterfileRetriever
' members hand the work to AsString and FromString. The decoded raw record is left in sQDBIInt or
' sHPInt, so those fields change on every parse. Each Try block here shows a message box and then
' throws ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNet
Imports LorroZo.DatabaseCommon
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure D_PC_RANGE_DEF
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Returns a new D_PC_RANGE_DEF built from str. Only the raw intermediate field (sQDBIInt
        ''' or sHPInt) is written along the way. The two branches differ in field widths and in the
        ''' numeric helpers they use, so the same str gives different values under "QDBI" and under
        ''' any other format.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PC_RANGE_DEF
            Try
                ' Every assignment below goes into this fresh value. Fields that a branch does not
                ' set keep whatever the Nothing-argument constructor gave them; the QDBI branch,
                ' for example, never sets PraRfu.
                Dim struct As New D_PC_RANGE_DEF(Nothing)
                ' The match ignores case and outer spaces, so " qdbi " selects the QDBI layout.
                ' Any other text, including an empty or Nothing format, falls to the HP layout in
                ' Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Overlays str onto the QDBI fixed layout, whose widths sum to 190 chars.
                        ' Every field read below comes from this decoded copy.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The QDBI district field is 3 chars wide, against 2 in the HP layout. It
                        ' goes through DeflateString with 2, "0", True, and the identical call
                        ' feeds PraDiNoR and PraDist further down.
                        struct.PraDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.PraDiNo), 2, "0", True)
                        ' The 4-char QDBI year goes through QDBIYearToVBStr with "XX". The same
                        ' result is reused for PraYrNoR and PraYear.
                        struct.PraYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.PraYrNo), "XX")
                        struct.PraSsNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PraSsNo))
                        struct.PraModelNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PraModelNo))
                        ' The QDBI layout has no separate R, Dist or Year fields. PraDiNoR through
                        ' PraModelNoR, PraDist and PraYear are therefore rebuilt from the key
                        ' fields, which makes them equal to PraDiNo, PraYrNo, PraSsNo and
                        ' PraModelNo in this branch.
                        struct.PraDiNoR = QSSHPNET.DeflateString(New String(sQDBIInt.PraDiNo), 2, "0", True)
                        struct.PraYrNoR = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.PraYrNo), "XX")
                        struct.PraSsNoR = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PraSsNo))
                        struct.PraModelNoR = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PraModelNo))
                        struct.PraRange = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PraRange))
                        struct.PraDist = QSSHPNET.DeflateString(New String(sQDBIInt.PraDiNo), 2, "0", True)
                        struct.PraYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.PraYrNo), "XX")
                        ' Audit date and time are 8-char fields here, read with the HPUnsignedNum
                        ' helpers. The HP branch reads 4-char fields with the COMP helpers
                        ' instead.
                        struct.PraAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PraAuditDate))
                        struct.PraAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PraAuditTime), 0)
                        struct.PraAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PraAuditId))
                        ' The four numbered raw fields _1 to _4 land in array slots 0 to 3.
                        ' PraCellAuditDate, PraCellAuditTime and PraCellAuditId must already be
                        ' arrays of at least four elements, or these assignments throw and end up
                        ' in the Catch.
                        struct.PraCellAuditDate(0) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PraCellAuditDate_1))
                        struct.PraCellAuditDate(1) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PraCellAuditDate_2))
                        struct.PraCellAuditDate(2) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PraCellAuditDate_3))
                        struct.PraCellAuditDate(3) = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PraCellAuditDate_4))
                        struct.PraCellAuditTime(0) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PraCellAuditTime_1), 0)
                        struct.PraCellAuditTime(1) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PraCellAuditTime_2), 0)
                        struct.PraCellAuditTime(2) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PraCellAuditTime_3), 0)
                        struct.PraCellAuditTime(3) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PraCellAuditTime_4), 0)
                        struct.PraCellAuditId(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PraCellAuditId_1))
                        struct.PraCellAuditId(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PraCellAuditId_2))
                        struct.PraCellAuditId(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PraCellAuditId_3))
                        struct.PraCellAuditId(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PraCellAuditId_4))
                        struct.PraName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PraName))
                        struct.PraAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PraAbbr))
                        ' The rank order is a 7-char signed field read with 2 passed to
                        ' QDBISignedNumToVar, and the result is forced to Double. The HP branch
                        ' reads a 6-char field with HPUnsignedNumToVar instead.
                        struct.PraRankOrder = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PraRankOrder), 2))
                        struct.PraIncrementType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PraIncrementType))
                        struct.PraDeletedFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PraDeletedFlag))
                        ' The 8-char signed percent is read with 4 passed and converted to Double.
                        struct.PraIncrementPercent = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PraIncrementPercent), 4))

                    ' HP layout: each target field has its own raw field of the same name, so
                    ' nothing is duplicated as it is in the QDBI branch.
                    Case Else
                        ' Overlays str onto HPStruct. Its FromString pads a short str with spaces
                        ' to 184 chars, and a Nothing str gives a default HPStruct.
                        sHPInt = sHPInt.FromString(str)
                        struct.PraDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraDiNo))
                        struct.PraYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraYrNo))
                        struct.PraSsNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraSsNo))
                        struct.PraModelNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraModelNo))
                        struct.PraDiNoR = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraDiNoR))
                        struct.PraYrNoR = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraYrNoR))
                        struct.PraSsNoR = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraSsNoR))
                        struct.PraModelNoR = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraModelNoR))
                        struct.PraRange = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraRange))
                        struct.PraDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraDist))
                        struct.PraYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraYear))
                        ' The 4-char audit date and time go through COMPToVBDate and COMPToVar(…,
                        ' 0). The cell audit fields below use the same pair.
                        struct.PraAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PraAuditDate))
                        struct.PraAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.PraAuditTime), 0)
                        struct.PraAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraAuditId))
                        struct.PraCellAuditDate(0) = QSSHPNET.COMPToVBDate(New String(sHPInt.PraCellAuditDate_1))
                        struct.PraCellAuditDate(1) = QSSHPNET.COMPToVBDate(New String(sHPInt.PraCellAuditDate_2))
                        struct.PraCellAuditDate(2) = QSSHPNET.COMPToVBDate(New String(sHPInt.PraCellAuditDate_3))
                        struct.PraCellAuditDate(3) = QSSHPNET.COMPToVBDate(New String(sHPInt.PraCellAuditDate_4))
                        struct.PraCellAuditTime(0) = QSSHPNET.COMPToVar(New String(sHPInt.PraCellAuditTime_1), 0)
                        struct.PraCellAuditTime(1) = QSSHPNET.COMPToVar(New String(sHPInt.PraCellAuditTime_2), 0)
                        struct.PraCellAuditTime(2) = QSSHPNET.COMPToVar(New String(sHPInt.PraCellAuditTime_3), 0)
                        struct.PraCellAuditTime(3) = QSSHPNET.COMPToVar(New String(sHPInt.PraCellAuditTime_4), 0)
                        struct.PraCellAuditId(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraCellAuditId_1))
                        struct.PraCellAuditId(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraCellAuditId_2))
                        struct.PraCellAuditId(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraCellAuditId_3))
                        struct.PraCellAuditId(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraCellAuditId_4))
                        struct.PraName = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraName))
                        struct.PraAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraAbbr))
                        struct.PraRankOrder = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PraRankOrder), 2)
                        struct.PraIncrementType = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraIncrementType))
                        struct.PraDeletedFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraDeletedFlag))
                        ' The 4-char percent is read by COMP3ToVar with 3 and 4 as given.
                        struct.PraIncrementPercent = QSSHPNET.COMP3ToVar(New String(sHPInt.PraIncrementPercent), 3, 4)
                        ' PraRfu is filled only in this branch, from the 50-char trailing field.
                        struct.PraRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.PraRfu))
                End Select
                ' The value is returned only after every field of the chosen branch converted
                ' without error.
                Return struct
            Catch ex As Exception
                ' Any conversion or marshalling failure shows this box first, then surfaces as
                ' ApplicationException. The original exception is not attached as InnerException;
                ' only its message and stack trace text travel on in the new message.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PC_RANGE_DEF.  " &
                       "message>" & ex.Message.ToString &
                       "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PC_RANGE_DEF.  " &
                      "message>" & ex.Message.ToString &
                      "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes this instance through AsString, using the same DataFormatString to choose the
        ''' layout.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the value parsed by FromString, boxed as IMasterfileRetriever.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' The raw HP record, one Char array per fixed-width field in declaration order. SizeConst
        ''' fixes each width, so reordering or resizing a field shifts every later field in the
        ''' string.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PraDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PraYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PraSsNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PraModelNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PraDiNoR() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PraYrNoR() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PraSsNoR() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PraModelNoR() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraRange() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PraDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PraYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraAuditDate() As Char 'AUDIT-INFO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraCellAuditDate_1() As Char 'PRA-CELL-AUDIT-INFO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraCellAuditDate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraCellAuditDate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraCellAuditDate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraCellAuditTime_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraCellAuditTime_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraCellAuditTime_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraCellAuditTime_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraCellAuditId_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraCellAuditId_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraCellAuditId_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraCellAuditId_4() As Char
            ''' <summary>
            ''' Thirty chars of name text. HPStrToVBStr turns it into PraName.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend PraName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PraRankOrder() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PraIncrementType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PraDeletedFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraIncrementPercent() As Char
            ''' <summary>
            ''' The 50-char trailing block completes the 184-char record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PraRfu() As Char
            ''' <summary>
            ''' Marshals the fields into unmanaged memory, copies those bytes out, and turns each
            ''' byte into one char. The result is as long as SizeOf(Me).
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' Copies exactly size bytes, which fills arr completely.
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' In a Finally block, so the unmanaged buffer is released even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' One char per byte, so this text has the same layout that FromString reads
                    ' back.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PC_RANGE_DEF.  " &
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PC_RANGE_DEF.  " &
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' The inverse of AsString. It copies str to unmanaged memory as ANSI text and reads a
            ''' new HPStruct back from it; Me supplies only the size and the type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As D_PC_RANGE_DEF.HPStruct
                Try
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    Dim res As D_PC_RANGE_DEF.HPStruct
                    ' For a Nothing str, StringToHGlobalAnsi returns IntPtr.Zero.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads SizeOf(Me) bytes, 184 here, from the copied buffer,
                    ' so a shorter str was padded with spaces to that length.
                    Dim x As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    ' PtrToStructure gives Nothing when ptr is IntPtr.Zero. In that case the
                    ' result is a default HPStruct, whose arrays are Nothing.
                    res = If(x Is Nothing, New D_PC_RANGE_DEF.HPStruct, CType(x, D_PC_RANGE_DEF.HPStruct))
                    ' When ptr is IntPtr.Zero this call does nothing.
                    Marshal.FreeHGlobal(ptr)
                    Return res
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PC_RANGE_DEF.  " &
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PC_RANGE_DEF.  " &
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to Chr of its value, so a 184-byte array gives a 184-char string.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields a string of spaces as long as SizeOf(sHPInt).
                    If byteArray Is Nothing Then Return New [String](Space(1), size)
                    Dim sb As New StringBuilder()
                    For Each bte As Byte In byteArray
                        ' Bytes above 127 go through Chr, which uses the current ANSI code page.
                        sb.Append(Chr(bte))
                    Next
                    ByteArrayToString = sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_RANGE_DEF.  " &
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_RANGE_DEF.  " &
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per char, so a 184-char string gives 368
            ''' bytes. This output is not the one-byte-per-char form that ByteArrayToString takes. A
            ''' Nothing str throws and lands in the Catch.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_RANGE_DEF.  " &
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_RANGE_DEF.  " &
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The raw QDBI record. Its widths sum to 190 chars: the key fields are wider than in
            ''' HPStruct, audit fields are 8 chars instead of 4, and there are no R, Dist, Year or
            ''' Rfu fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PraDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PraSsNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PraModelNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PraRange() As Char
            ''' <summary>
            ''' These eight-char audit fields are read in FromString by the HPUnsignedNum helpers.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraAuditDate() As Char 'AUDIT-INFO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraCellAuditDate_1() As Char 'PRA-CELL-AUDIT-INFO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraCellAuditDate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraCellAuditDate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraCellAuditDate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraCellAuditTime_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraCellAuditTime_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraCellAuditTime_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraCellAuditTime_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraCellAuditId_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraCellAuditId_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraCellAuditId_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraCellAuditId_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend PraName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend PraRankOrder() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PraIncrementType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PraDeletedFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PraIncrementPercent() As Char
            ''' <summary>
            ''' The same marshal, copy and free sequence as HPStruct.AsString, producing one char
            ''' for each of this layout's bytes.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Int32 = Marshal.SizeOf(Me)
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
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PC_RANGE_DEF.  " &
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PC_RANGE_DEF.  " &
                           "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

End Class
