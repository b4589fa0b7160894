' Turns one fixed-width text record into a D_WRH_HISTORY value, picking between two byte layouts
' by a format name: a QDBI layout of 201 one-byte characters and an HP layout of 149. The outer
' FromString first has the matching nested layout structure (QDBIStruct or HPStruct) copy the raw
' string into its fixed-size char arrays through unmanaged memory. It then passes each array
' through a QSSHPNET helper to get strings, dates, doubles and one integer. The
' IMasterfileRetriever members send the interface's conversions to FromString and AsString. Every
' method shows a message box on failure and then throws an ApplicationException that carries the
' message and stack trace as text.
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class RETSYS

    Partial Structure D_WRH_HISTORY
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds a fresh record and fills every field from the layout picked by DataFormatString.
        ''' The parsed layout is stored in the sHPInt or sQDBIInt field, so each call overwrites
        ''' what the previous call left there.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_WRH_HISTORY
            Try
                Dim rec As New D_WRH_HISTORY(Nothing)
                ' Trimming and upper-casing let " qdbi " select the QDBI layout. Any other value,
                ' including an empty string, falls through to the HP layout.
                Dim fmt As String = Trim(UCase(DataFormatString))
                If fmt = "QDBI" Then
                    ' The existing sQDBIInt value is used only for its size and type, so its old
                    ' contents do not affect the parse.
                    sQDBIInt = sQDBIInt.FromString(str)
                    rec.DwhWrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwhWrNo))
                    ' The QDBI field is 3 characters wide and the HP one is 2. Only this branch
                    ' passes it through DeflateString with the arguments 2, "0" and True; the HP
                    ' branch copies its 2 characters as they are.
                    rec.DwhDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.DwhDiSsn), 2, "0", True)
                    rec.DwhSsn = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwhSsn))
                    ' Dates in this layout are 8-character fields read by HPUnsignedNumToVBDate.
                    ' The HP branch instead reads 4-byte fields with COMPToVBDate.
                    rec.DwhDatePaid = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DwhDatePaid))
                    rec.DwhCalcRetFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwhCalcRetFlag))
                    rec.DwhCreateRetFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwhCreateRetFlag))
                    rec.DwhDfltRepPeriod = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwhDfltRepPeriod))
                    rec.DwhDfltStrsServBegDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DwhDfltStrsServBegDate))
                    rec.DwhDfltStrsServEndDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DwhDfltStrsServEndDate))
                    rec.DwhDfltPersServDate = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwhDfltPersServDate))
                    rec.DwhAcctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwhAcctclass))
                    ' Pay rate, units and retirement base are 8- or 9-character signed fields
                    ' here, each read with a trailing argument of 2, then widened to Double.
                    rec.DwhPayRate = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DwhPayRate), 2))
                    rec.DwhRateType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwhRateType))
                    rec.DwhUnits = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DwhUnits), 2))
                    rec.DwhPayType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwhPayType))
                    rec.DwhStaDedProfle = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwhStaDedProfle))
                    rec.DwhPaySched = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwhPaySched))
                    rec.DwhSui = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwhSui))
                    rec.DwhTwin = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwhTwin))
                    rec.DwhRetBase = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DwhRetBase), 2))
                    rec.DwhRetCodes = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwhRetCodes))
                    rec.DwhPersWsc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwhPersWsc))
                    rec.DwhRepPeriod = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwhRepPeriod))
                    rec.DwhSvcBegDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DwhSvcBegDate))
                    rec.DwhSvcEndDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DwhSvcEndDate))
                    rec.DwhAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwhAuditId))
                    rec.DwhAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DwhAuditDate))
                    ' The 6-character time field is read with 0 as its trailing argument and
                    ' narrowed with CInt. A value outside the Integer range would throw here and
                    ' reach the Catch block.
                    rec.DwhAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DwhAuditTime), 0))
                Else
                    ' This is the 149-byte layout, used for every format name other than QDBI.
                    sHPInt = sHPInt.FromString(str)
                    rec.DwhWrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhWrNo))
                    rec.DwhDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhDiSsn))
                    ' DwhSsn0 exists only in the HP layout. After a QDBI parse it keeps whatever
                    ' value the constructor gave it.
                    rec.DwhSsn0 = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhSsn0))
                    rec.DwhSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhSsn))
                    ' Each HP date is a 4-byte field decoded by COMPToVBDate, in contrast to the
                    ' 8-character unsigned text of the QDBI layout.
                    rec.DwhDatePaid = QSSHPNET.COMPToVBDate(New String(sHPInt.DwhDatePaid))
                    rec.DwhCalcRetFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhCalcRetFlag))
                    rec.DwhCreateRetFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhCreateRetFlag))
                    rec.DwhDfltRepPeriod = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhDfltRepPeriod))
                    rec.DwhDfltStrsServBegDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DwhDfltStrsServBegDate))
                    rec.DwhDfltStrsServEndDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DwhDfltStrsServEndDate))
                    rec.DwhDfltPersServDate = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhDfltPersServDate))
                    rec.DwhAcctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhAcctclass))
                    ' Pay rate and units are 4-byte fields read by COMP3ToVar with the arguments 5
                    ' and 2.
                    rec.DwhPayRate = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.DwhPayRate), 5, 2))
                    rec.DwhRateType = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhRateType))
                    rec.DwhUnits = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.DwhUnits), 5, 2))
                    rec.DwhPayType = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhPayType))
                    rec.DwhStaDedProfle = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhStaDedProfle))
                    rec.DwhPaySched = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhPaySched))
                    rec.DwhSui = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhSui))
                    rec.DwhTwin = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhTwin))
                    ' The retirement base is 5 bytes wide, one more than pay rate and units, and
                    ' is read with 6 and 2 instead of 5 and 2.
                    rec.DwhRetBase = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.DwhRetBase), 6, 2))
                    rec.DwhRetCodes = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhRetCodes))
                    rec.DwhPersWsc = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhPersWsc))
                    rec.DwhRepPeriod = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhRepPeriod))
                    rec.DwhSvcBegDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DwhSvcBegDate))
                    rec.DwhSvcEndDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DwhSvcEndDate))
                    rec.DwhAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwhAuditId))
                    rec.DwhAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DwhAuditDate))
                    ' The audit time comes from a 4-byte field through COMPToVar with 0, then
                    ' narrowed to Integer.
                    rec.DwhAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.DwhAuditTime), 0))
                End If
                Return rec
            Catch ex As Exception
                ' The user sees the error before it propagates. The new exception holds the
                ' original message and stack trace only as text and does not set InnerException.
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes this record through AsString with the same format name the caller passed.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses a new record and returns it boxed as the interface, so the caller gets a copy,
        ''' not this structure.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' The fields are marshaled in declaration order, one byte per character, for a total of
        ''' 149 bytes. Reordering fields or changing a SizeConst shifts every later field and
        ''' changes that total.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DwhWrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DwhDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DwhSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend DwhSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DwhDatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DwhCalcRetFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DwhCreateRetFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DwhDfltRepPeriod() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DwhDfltStrsServBegDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DwhDfltStrsServEndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DwhDfltPersServDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)>
            Friend DwhAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DwhPayRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DwhRateType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DwhUnits() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DwhPayType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend DwhStaDedProfle() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend DwhPaySched() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend DwhSui() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend DwhTwin() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)>
            Friend DwhRetBase() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend DwhRetCodes() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DwhPersWsc() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DwhRepPeriod() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DwhSvcBegDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DwhSvcEndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DwhAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DwhAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DwhAuditTime() As Char
            ''' <summary>
            ''' Copies the structure into a freshly allocated unmanaged block, reads that block back
            ''' as raw bytes, and maps each byte to one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf gives the marshaled width, 149 here, not the size of the
                    ' managed arrays.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' Each ByValArray is written at its fixed offset. A field's SizeConst, not
                        ' its managed array length, sets how many bytes it takes in the block.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' Releasing the block in Finally frees it even when StructureToPtr or Copy
                        ' throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The result has one character per byte, so its length matches the layout
                    ' width read back by FromString.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Reads SizeOf(HPStruct) bytes from the start of the string's Ansi copy. Characters
            ''' past 149 are ignored. A shorter string is first padded with spaces to the full
            ''' record width.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As D_WRH_HISTORY.HPStruct
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    ' Padding fills a short input with spaces so the reader never runs past the
                    ' buffer. For example, a 100-character record gains 49 spaces, and those
                    ' trailing fields read as blanks.
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    ' The struct's shape tells PtrToStructure where each char array starts and how
                    ' many bytes it takes.
                    Dim s As HPStruct = DirectCast(Marshal.PtrToStructure(i, Me.GetType()), HPStruct)
                    ' Freed only after PtrToStructure has copied the bytes into managed arrays, so
                    ' the returned structure does not point into the block.
                    Marshal.FreeHGlobal(i)
                    Return s
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into one character with Chr, which uses the current ANSI code page
            ''' for values above 127.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' Since this method is Shared, sHPInt is read here only for its marshaled
                    ' size, 149.
                    Dim ByteArraySize As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing array gives 149 spaces, the width of a blank HP record.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), ByteArraySize)
                    Dim ReturnString As String = ""
                    For Each BB As Byte In byteArray
                        ' Builds the string by repeated concatenation, one character per byte, in
                        ' the same order as the bytes.
                        ReturnString &= Chr(BB).ToString
                    Next
                    Return ReturnString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, so "ABC" gives 6 bytes. This is not the
            ''' one-byte-per-character mapping that ByteArrayToString uses.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' This layout has the same fields in the same order as HPStruct minus DwhSsn0, but
            ''' with wider text fields: 201 bytes in total. For example, dates take 8 characters
            ''' instead of 4, and DwhAcctclass takes 50 instead of 40.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DwhWrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DwhDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend DwhSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DwhDatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DwhCalcRetFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DwhCreateRetFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DwhDfltRepPeriod() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DwhDfltStrsServBegDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DwhDfltStrsServEndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DwhDfltPersServDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend DwhAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DwhPayRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DwhRateType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DwhUnits() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DwhPayType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend DwhStaDedProfle() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend DwhPaySched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DwhSui() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DwhTwin() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend DwhRetBase() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend DwhRetCodes() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DwhPersWsc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DwhRepPeriod() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DwhSvcBegDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DwhSvcEndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DwhAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DwhAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend DwhAuditTime() As Char
            ''' <summary>
            ''' Works the same way as HPStruct.AsString, but over the 201-byte QDBI layout.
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
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Reads the first 201 bytes of the string's ANSI copy. A shorter string is first
            ''' padded with spaces to 201, and characters beyond that are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As D_WRH_HISTORY.QDBIStruct
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    ' Offsets come from QDBIStruct's own field widths, so the same string parsed
                    ' as HPStruct would split at different positions.
                    Dim s As QDBIStruct = DirectCast(Marshal.PtrToStructure(i, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(i)
                    Return s
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

End Class
