' Converts fixed-width record strings into M_STA_DED_PROFLE values, using one of two byte layouts
' chosen by a format string. FromString first marshals the string into a layout struct: sQDBIInt
' for the QDBI format, and sHPInt for anything else. It stores that struct in the member, then
' converts each character field through QSSHPNET helpers into the result's single members and its
' ten-slot arrays. HPStruct is the layout for the non-QDBI path; the order and widths of its Char
' arrays fix every byte offset. Its AsString and FromString move a record between a string and the
' struct through unmanaged memory, one byte per character. Each Try block reports a failure in a
' message box and rethrows it as an ApplicationException.
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetShared


Partial Public Class PERPAY
    Partial Public Structure M_STA_DED_PROFLE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds and returns a new value rather than filling this instance. As a side effect, it
        ''' leaves sQDBIInt or sHPInt holding the last record parsed. sHPInt is also read by the
        ''' shared ByteArrayToString, so it is not tied to one instance. Every array slot from 0 to
        ''' 9 is written, so the arrays of the value built from Nothing must already have at least
        ''' ten elements.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As M_STA_DED_PROFLE
            Try
                Dim result As New M_STA_DED_PROFLE(Nothing)
                ' Trimming and upper-casing make " qdbi" select the QDBI branch. Any other text,
                ' including an empty string, falls through to the HP layout.
                Dim dataFormat As String = Trim(UCase(DataFormatString))
                If dataFormat = "QDBI" Then
                    ' Parses str with the QDBI layout and keeps the parsed struct in the member,
                    ' so that its Char arrays can be read field by field below.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' MspDiNo is the only text field that the QDBI branch converts with
                    ' DeflateString (2, "0", True) instead of HPStrToVBStr. The HP branch on the
                    ' matching line uses the plain text converter.
                    result.MspDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.MspDiNo), 2, "0", True)
                    result.MspProfile = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspProfile))
                    result.MspSeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspSeqNo))
                    result.MspName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspName))
                    result.MspProfileUse = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspProfileUse))
                    ' Suffixes _1 to _10 map to array indexes 0 to 9. The same mapping is used for
                    ' MspOption, MspCycle and MspRate in both branches.
                    result.MspStaDedCode(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspStaDedCode_1))
                    result.MspStaDedCode(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspStaDedCode_2))
                    result.MspStaDedCode(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspStaDedCode_3))
                    result.MspStaDedCode(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspStaDedCode_4))
                    result.MspStaDedCode(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspStaDedCode_5))
                    result.MspStaDedCode(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspStaDedCode_6))
                    result.MspStaDedCode(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspStaDedCode_7))
                    result.MspStaDedCode(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspStaDedCode_8))
                    result.MspStaDedCode(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspStaDedCode_9))
                    result.MspStaDedCode(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspStaDedCode_10))
                    result.MspOption(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspOption_1))
                    result.MspOption(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspOption_2))
                    result.MspOption(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspOption_3))
                    result.MspOption(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspOption_4))
                    result.MspOption(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspOption_5))
                    result.MspOption(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspOption_6))
                    result.MspOption(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspOption_7))
                    result.MspOption(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspOption_8))
                    result.MspOption(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspOption_9))
                    result.MspOption(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspOption_10))
                    result.MspCycle(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspCycle_1))
                    result.MspCycle(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspCycle_2))
                    result.MspCycle(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspCycle_3))
                    result.MspCycle(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspCycle_4))
                    result.MspCycle(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspCycle_5))
                    result.MspCycle(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspCycle_6))
                    result.MspCycle(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspCycle_7))
                    result.MspCycle(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspCycle_8))
                    result.MspCycle(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspCycle_9))
                    result.MspCycle(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspCycle_10))
                    ' QDBI rates go through QDBISignedNumToVar with 4, and the HP branch uses
                    ' COMP3ToVar with 3 and 4. The result is then forced to Double, so a value
                    ' that cannot convert raises an exception and reaches the Catch.
                    result.MspRate(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MspRate_1), 4))
                    result.MspRate(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MspRate_2), 4))
                    result.MspRate(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MspRate_3), 4))
                    result.MspRate(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MspRate_4), 4))
                    result.MspRate(4) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MspRate_5), 4))
                    result.MspRate(5) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MspRate_6), 4))
                    result.MspRate(6) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MspRate_7), 4))
                    result.MspRate(7) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MspRate_8), 4))
                    result.MspRate(8) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MspRate_9), 4))
                    result.MspRate(9) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MspRate_10), 4))
                    result.MspAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MspAuditId))
                    ' The audit date and time use different decoders per branch (HPUnsignedNum
                    ' here, COMP in the HP branch). The caller must pass the format that matches
                    ' how the record was written.
                    result.MspAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.MspAuditDate))
                    ' CInt rounds the converted value to an Integer. A value outside the Integer
                    ' range throws and is reported by the Catch.
                    result.MspAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MspAuditTime), 0))
                Else
                    ' HP layout path: the string is padded to the 174-byte HPStruct before
                    ' marshaling. Characters past that length are never read.
                    sHPInt = sHPInt.FromString(str)
                    result.MspDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspDiNo))
                    result.MspProfile = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspProfile))
                    result.MspSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspSeqNo))
                    result.MspName = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspName))
                    result.MspProfileUse = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspProfileUse))
                    result.MspStaDedCode(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspStaDedCode_1))
                    result.MspStaDedCode(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspStaDedCode_2))
                    result.MspStaDedCode(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspStaDedCode_3))
                    result.MspStaDedCode(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspStaDedCode_4))
                    result.MspStaDedCode(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspStaDedCode_5))
                    result.MspStaDedCode(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspStaDedCode_6))
                    result.MspStaDedCode(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspStaDedCode_7))
                    result.MspStaDedCode(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspStaDedCode_8))
                    result.MspStaDedCode(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspStaDedCode_9))
                    result.MspStaDedCode(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspStaDedCode_10))
                    result.MspOption(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspOption_1))
                    result.MspOption(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspOption_2))
                    result.MspOption(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspOption_3))
                    result.MspOption(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspOption_4))
                    result.MspOption(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspOption_5))
                    result.MspOption(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspOption_6))
                    result.MspOption(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspOption_7))
                    result.MspOption(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspOption_8))
                    result.MspOption(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspOption_9))
                    result.MspOption(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspOption_10))
                    result.MspCycle(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspCycle_1))
                    result.MspCycle(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspCycle_2))
                    result.MspCycle(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspCycle_3))
                    result.MspCycle(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspCycle_4))
                    result.MspCycle(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspCycle_5))
                    result.MspCycle(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspCycle_6))
                    result.MspCycle(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspCycle_7))
                    result.MspCycle(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspCycle_8))
                    result.MspCycle(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspCycle_9))
                    result.MspCycle(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspCycle_10))
                    ' Each rate occupies four bytes in HPStruct (offsets 122, 126 … 158).
                    ' COMP3ToVar receives those four characters with 3 and 4 as its extra
                    ' arguments.
                    result.MspRate(0) = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.MspRate_1), 3, 4))
                    result.MspRate(1) = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.MspRate_2), 3, 4))
                    result.MspRate(2) = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.MspRate_3), 3, 4))
                    result.MspRate(3) = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.MspRate_4), 3, 4))
                    result.MspRate(4) = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.MspRate_5), 3, 4))
                    result.MspRate(5) = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.MspRate_6), 3, 4))
                    result.MspRate(6) = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.MspRate_7), 3, 4))
                    result.MspRate(7) = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.MspRate_8), 3, 4))
                    result.MspRate(8) = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.MspRate_9), 3, 4))
                    result.MspRate(9) = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.MspRate_10), 3, 4))
                    result.MspAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.MspAuditId))
                    ' MspAuditDate sits at bytes 166 to 169 and MspAuditTime at bytes 170 to 173
                    ' of the HP record.
                    result.MspAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.MspAuditDate))
                    result.MspAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.MspAuditTime), 0))
                End If
                ' Returns a value that is only reached when every field converted; a single
                ' failing field aborts the whole record.
                Return result
            Catch e As Exception
                ' A failure inside HPStruct.FromString has already shown its own box and thrown.
                ' It lands here, so the user sees two boxes, and the outer message wraps the inner
                ' one.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Interface entry point for serialization. It forwards the format string to AsString on
        ''' this instance.
        ''' </summary>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Interface entry point for parsing. It returns the new structure from FromString, boxed
        ''' as IMasterfileRetriever, and leaves this instance's fields unchanged apart from the
        ''' layout member.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Sequential Char arrays marshaled by value. Each SizeConst is the field's width in
            ''' bytes, and the declaration order is the byte order. MspDiNo fills bytes 0 to 1,
            ''' MspProfile 2 to 7, MspSeqNo 8 to 9, MspName 10 to 39 and MspProfileUse 40 to 41.
            ''' Reordering or resizing a field shifts every later offset.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend MspProfile As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspSeqNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend MspName As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspProfileUse As Char()
            ''' <summary>
            ''' Ten 4-byte codes fill bytes 42 to 81. They are followed by ten 2-byte options (82 to
            ''' 101) and ten 2-byte cycles (102 to 121).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspStaDedCode_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspStaDedCode_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspStaDedCode_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspStaDedCode_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspStaDedCode_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspStaDedCode_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspStaDedCode_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspStaDedCode_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspStaDedCode_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspStaDedCode_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspOption_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspOption_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspOption_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspOption_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspOption_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspOption_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspOption_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspOption_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspOption_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspOption_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspCycle_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspCycle_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspCycle_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspCycle_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspCycle_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspCycle_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspCycle_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspCycle_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspCycle_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend MspCycle_10 As Char()
            ''' <summary>
            ''' Ten 4-byte rates fill bytes 122 to 161. Their contents are decoded by COMP3ToVar,
            ''' not read as text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspRate_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspRate_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspRate_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspRate_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspRate_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspRate_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspRate_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspRate_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspRate_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspRate_10 As Char()
            ''' <summary>
            ''' The three audit fields fill the last twelve bytes, 162 to 173. That brings the
            ''' record to 2+6+2+30+2+40+20+20+40+12 = 174.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend MspAuditTime As Char()

            ''' <summary>
            ''' Serializes the struct into a string with one character per marshaled byte, so the
            ''' result length equals Marshal.SizeOf of the struct.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim psize As Integer
                    ' The buffer declared next has an upper bound of psize - 1, which gives
                    ' exactly psize bytes.
                    psize = Marshal.SizeOf(Me)
                    Dim wBuffer(Marshal.SizeOf(Me) - 1) As Byte

                    ' The unmanaged block is freed in the Finally, so it is released even when
                    ' StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(psize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, wBuffer, 0, psize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Goes through ByteArrayToString so that every byte, including binary rate and
                    ' audit bytes, becomes exactly one Char via Chr.
                    Return ByteArrayToString(wBuffer)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses str into a new HPStruct. Me supplies only the type and size, and its own
            ''' fields are not changed, so callers must assign the returned value, as FromString
            ''' does with sHPInt.
            ''' </summary>
            Friend Function FromString(str As String) As M_STA_DED_PROFLE.HPStruct
                Try
                    Dim psize As Integer
                    psize = Marshal.SizeOf(Me)

                    ' A shorter str is first padded with spaces to the full record (174
                    ' characters for HPStruct), because PtrToStructure reads SizeOf(Me) bytes
                    ' from this buffer whatever the string length is.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(psize)))
                    ' PtrToStructure reads psize bytes from the ANSI copy of the string and builds
                    ' a new boxed HPStruct, filling each Char array from its fixed offset.
                    Dim ret As Object = Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    ' Unboxes to HPStruct. The Nothing branch yields a default struct whose arrays
                    ' are unset.
                    Dim returnValue As M_STA_DED_PROFLE.HPStruct = If(ret Is Nothing, Nothing, DirectCast(ret, M_STA_DED_PROFLE.HPStruct))
                    ' Frees the block from StringToHGlobalAnsi once the struct has been copied
                    ' out, because PtrToStructure does not keep a reference to it.
                    Marshal.FreeHGlobal(ptr)
                    Return returnValue
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns bytes into a string, one Chr per byte. A null array produces psize spaces (the
            ''' size of sHPInt), so callers always get a string of record length.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim psize As Integer
                    psize = Marshal.SizeOf(sHPInt)
                    ' Example: with a Nothing array, the HPStruct size of 174 yields a string of
                    ' 174 spaces.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), psize)
                    Dim builder As StringBuilder = New StringBuilder
                    ' The loop appends in byte order, so character index i of the result
                    ' corresponds to record offset i in HPStruct.
                    For Each b As Byte In byteArray
                        builder.Append(Chr(b))
                    Next
                    Return builder.ToString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure
    End Structure
End Class
