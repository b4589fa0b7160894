' Turns a district master-file record held as fixed-width text into a DISTRICT value, picking one
' of two record layouts by a format name. The text is first laid over a marshalled record,
' sQDBIInt for the QDBI format and sHPInt otherwise, and each fixed char-array field is then
' turned into a .NET string or number by QSSHPNET helpers. HPStruct can also go the other way,
' from its char arrays to one string of one character per marshalled byte. Each parse overwrites
' sHPInt or sQDBIInt before reading from it. Each Try block here shows a message box and then
' rethrows as ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class FASSET


#Region "Structure DISTRICT"


    Partial Public Structure DISTRICT
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds the result in a separate DISTRICT, tDistrict, so the No, Name and Udf fields of
        ''' the value it is called on are not changed; only the scratch record sHPInt or sQDBIInt is
        ''' overwritten by the parse.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As DISTRICT

            Try
                ' Every later step writes into this fresh value, and the Udf arrays are indexed 0
                ' to 14 below, so whatever New DISTRICT(Nothing) sets up must hold at least
                ' fifteen slots in each array.
                Dim tDistrict As New DISTRICT(Nothing)

                ' The format name is upper-cased and trimmed before matching, so " qdbi " also
                ' takes the QDBI branch. Any other value, including an empty string, falls through
                ' to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The raw text is parsed into the shared scratch record first, and every
                        ' field read below comes from that record, not from str directly.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Here No goes through DeflateString with the arguments 2, "0" and True.
                        ' In the Case Else branch No goes through HPStrToVBStr like every other
                        ' text field, so the two branches can give different No values for the
                        ' same characters.
                        tDistrict.No = QSSHPNET.DeflateString(New String(sQDBIInt.No), 2, "0", True)
                        tDistrict.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                        ' The numbered source fields _1 to _15 map to array slots 0 to 14. For
                        ' example, UdfFieldType_15 is stored in UdfFieldType(14), and the report
                        ' and screen name blocks below follow the same offset.
                        tDistrict.UdfFieldType(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfFieldType_1))
                        tDistrict.UdfFieldType(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfFieldType_2))
                        tDistrict.UdfFieldType(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfFieldType_3))
                        tDistrict.UdfFieldType(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfFieldType_4))
                        tDistrict.UdfFieldType(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfFieldType_5))
                        tDistrict.UdfFieldType(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfFieldType_6))
                        tDistrict.UdfFieldType(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfFieldType_7))
                        tDistrict.UdfFieldType(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfFieldType_8))
                        tDistrict.UdfFieldType(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfFieldType_9))
                        tDistrict.UdfFieldType(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfFieldType_10))
                        tDistrict.UdfFieldType(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfFieldType_11))
                        tDistrict.UdfFieldType(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfFieldType_12))
                        tDistrict.UdfFieldType(12) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfFieldType_13))
                        tDistrict.UdfFieldType(13) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfFieldType_14))
                        tDistrict.UdfFieldType(14) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfFieldType_15))
                        tDistrict.UdfReportName(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfReportName_1))
                        tDistrict.UdfReportName(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfReportName_2))
                        tDistrict.UdfReportName(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfReportName_3))
                        tDistrict.UdfReportName(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfReportName_4))
                        tDistrict.UdfReportName(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfReportName_5))
                        tDistrict.UdfReportName(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfReportName_6))
                        tDistrict.UdfReportName(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfReportName_7))
                        tDistrict.UdfReportName(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfReportName_8))
                        tDistrict.UdfReportName(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfReportName_9))
                        tDistrict.UdfReportName(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfReportName_10))
                        tDistrict.UdfReportName(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfReportName_11))
                        tDistrict.UdfReportName(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfReportName_12))
                        tDistrict.UdfReportName(12) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfReportName_13))
                        tDistrict.UdfReportName(13) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfReportName_14))
                        tDistrict.UdfReportName(14) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfReportName_15))
                        tDistrict.UdfScreenName(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfScreenName_1))
                        tDistrict.UdfScreenName(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfScreenName_2))
                        tDistrict.UdfScreenName(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfScreenName_3))
                        tDistrict.UdfScreenName(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfScreenName_4))
                        tDistrict.UdfScreenName(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfScreenName_5))
                        tDistrict.UdfScreenName(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfScreenName_6))
                        tDistrict.UdfScreenName(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfScreenName_7))
                        tDistrict.UdfScreenName(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfScreenName_8))
                        tDistrict.UdfScreenName(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfScreenName_9))
                        tDistrict.UdfScreenName(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfScreenName_10))
                        tDistrict.UdfScreenName(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfScreenName_11))
                        tDistrict.UdfScreenName(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfScreenName_12))
                        tDistrict.UdfScreenName(12) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfScreenName_13))
                        tDistrict.UdfScreenName(13) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfScreenName_14))
                        tDistrict.UdfScreenName(14) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UdfScreenName_15))
                        ' Only the QDBI branch reads the audit fields. Case Else never sets
                        ' AuditDate, AuditTime or AuditId, so those keep whatever New
                        ' DISTRICT(Nothing) gave them.
                        tDistrict.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        ' CInt raises an exception if the converted number is outside the Integer
                        ' range. That exception lands in the Catch below and comes out as an
                        ' ApplicationException.
                        tDistrict.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                        tDistrict.AuditId = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditId), 0))
                    Case Else
                        ' This is the default layout, used for every format name other than QDBI.
                        sHPInt = sHPInt.FromString(str)
                        ' In this layout No is treated as plain text, the same way as Name and the
                        ' Udf fields.
                        tDistrict.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
                        tDistrict.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                        tDistrict.UdfFieldType(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfFieldType_1))
                        tDistrict.UdfFieldType(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfFieldType_2))
                        tDistrict.UdfFieldType(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfFieldType_3))
                        tDistrict.UdfFieldType(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfFieldType_4))
                        tDistrict.UdfFieldType(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfFieldType_5))
                        tDistrict.UdfFieldType(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfFieldType_6))
                        tDistrict.UdfFieldType(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfFieldType_7))
                        tDistrict.UdfFieldType(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfFieldType_8))
                        tDistrict.UdfFieldType(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfFieldType_9))
                        tDistrict.UdfFieldType(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfFieldType_10))
                        tDistrict.UdfFieldType(10) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfFieldType_11))
                        tDistrict.UdfFieldType(11) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfFieldType_12))
                        tDistrict.UdfFieldType(12) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfFieldType_13))
                        tDistrict.UdfFieldType(13) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfFieldType_14))
                        tDistrict.UdfFieldType(14) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfFieldType_15))
                        tDistrict.UdfReportName(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfReportName_1))
                        tDistrict.UdfReportName(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfReportName_2))
                        tDistrict.UdfReportName(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfReportName_3))
                        tDistrict.UdfReportName(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfReportName_4))
                        tDistrict.UdfReportName(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfReportName_5))
                        tDistrict.UdfReportName(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfReportName_6))
                        tDistrict.UdfReportName(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfReportName_7))
                        tDistrict.UdfReportName(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfReportName_8))
                        tDistrict.UdfReportName(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfReportName_9))
                        tDistrict.UdfReportName(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfReportName_10))
                        tDistrict.UdfReportName(10) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfReportName_11))
                        tDistrict.UdfReportName(11) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfReportName_12))
                        tDistrict.UdfReportName(12) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfReportName_13))
                        tDistrict.UdfReportName(13) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfReportName_14))
                        tDistrict.UdfReportName(14) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfReportName_15))
                        tDistrict.UdfScreenName(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfScreenName_1))
                        tDistrict.UdfScreenName(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfScreenName_2))
                        tDistrict.UdfScreenName(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfScreenName_3))
                        tDistrict.UdfScreenName(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfScreenName_4))
                        tDistrict.UdfScreenName(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfScreenName_5))
                        tDistrict.UdfScreenName(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfScreenName_6))
                        tDistrict.UdfScreenName(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfScreenName_7))
                        tDistrict.UdfScreenName(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfScreenName_8))
                        tDistrict.UdfScreenName(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfScreenName_9))
                        tDistrict.UdfScreenName(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfScreenName_10))
                        tDistrict.UdfScreenName(10) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfScreenName_11))
                        tDistrict.UdfScreenName(11) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfScreenName_12))
                        tDistrict.UdfScreenName(12) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfScreenName_13))
                        tDistrict.UdfScreenName(13) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfScreenName_14))
                        tDistrict.UdfScreenName(14) = QSSHPNET.HPStrToVBStr(New String(sHPInt.UdfScreenName_15))
                End Select

                ' The result is returned only after every field assignment in the chosen branch
                ' has succeeded. If any conversion throws, no partly filled DISTRICT reaches the
                ' caller.
                FromString = tDistrict

            Catch ex As Exception

                ' MsgBox is modal, so the ApplicationException is thrown only after the user
                ' closes the box. The new exception carries the original message and stack trace
                ' as text, not as its InnerException.
                MsgBox("Error in Public FromString.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

            End Try

        End Function

        ''' <summary>
        ''' The obj argument is never read. The text comes from this value's own AsString overload
        ''' that takes a format name.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The DISTRICT returned by FromString is boxed as IMasterfileRetriever, and the value this
        ''' is called on keeps its own district fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


        ''' <summary>
        ''' Gives the marshalled layout of one record in field order: No takes 2 characters, Name
        ''' 30, then 15 field types of 2, 15 report names of 8 and 15 screen names of 12. That adds
        ''' up to 2 + 30 + 30 + 120 + 180 = 362 characters. Changing any SizeConst or the field
        ''' order moves every field after it.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend No As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name As Char()
            ''' <summary>
            ''' The fifteen 2-character field types take offsets 32 through 61 of the record, right
            ''' after No (0 to 1) and Name (2 to 31).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UdfFieldType_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UdfFieldType_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UdfFieldType_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UdfFieldType_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UdfFieldType_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UdfFieldType_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UdfFieldType_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UdfFieldType_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UdfFieldType_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UdfFieldType_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UdfFieldType_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UdfFieldType_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UdfFieldType_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UdfFieldType_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UdfFieldType_15 As Char()
            ''' <summary>
            ''' The fifteen 8-character report names take offsets 62 through 181.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UdfReportName_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UdfReportName_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UdfReportName_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UdfReportName_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UdfReportName_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UdfReportName_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UdfReportName_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UdfReportName_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UdfReportName_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UdfReportName_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UdfReportName_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UdfReportName_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UdfReportName_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UdfReportName_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UdfReportName_15 As Char()
            ''' <summary>
            ''' The fifteen 12-character screen names take offsets 182 through 361, which ends the
            ''' record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend UdfScreenName_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend UdfScreenName_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend UdfScreenName_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend UdfScreenName_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend UdfScreenName_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend UdfScreenName_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend UdfScreenName_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend UdfScreenName_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend UdfScreenName_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend UdfScreenName_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend UdfScreenName_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend UdfScreenName_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend UdfScreenName_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend UdfScreenName_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend UdfScreenName_15 As Char()

            ''' <summary>
            ''' Copies the structure into unmanaged memory in its marshalled form and then reads
            ''' those bytes back as a string of one character per byte. The output length therefore
            ''' equals Marshal.SizeOf of this structure.
            ''' </summary>
            Friend Function AsString() As String

                Dim BufferSize As Integer, Buffptr As IntPtr
                Dim tempArray() As Byte

                Try
                    ' BufferSize sets both the managed byte array and the unmanaged block, so the
                    ' copy below moves exactly one whole record.
                    BufferSize = Marshal.SizeOf(Me)
                    ReDim tempArray(Marshal.SizeOf(Me) - 1)
                    Buffptr = Marshal.AllocHGlobal(BufferSize)
                    Try
                        ' StructureToPtr writes each char array into the unmanaged block in its
                        ' marshalled form, so the byte copied next is what the fixed layout holds.
                        Marshal.StructureToPtr(Me, Buffptr, True)
                        Marshal.Copy(Buffptr, tempArray, 0, BufferSize)
                    Finally
                        ' The Finally frees the unmanaged block even when StructureToPtr or Copy
                        ' throws, before the outer Catch runs.
                        Marshal.FreeHGlobal(Buffptr)
                    End Try

                    ' This happens after the free because only the managed copy in tempArray is
                    ' needed from here on.
                    AsString = ByteArrayToString(tempArray)

                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' A str shorter than one full record of 362 characters is padded with spaces first.
            ''' PtrToStructure reads Marshal.SizeOf bytes from the ANSI copy of str. Characters
            ''' outside the system ANSI code page change when that copy is made.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                ' hStruct gets a completely new value from PtrToStructure, so nothing left in Me
                ' is carried into the result.
                Dim hStruct As HPStruct

                Try
                    Dim ptr As IntPtr
                    ' The size comes from the marshalled layout, so this code follows any change
                    ' to the SizeConst values above.
                    Dim size = Marshal.SizeOf(Me)
                    ' A str longer than one record is copied in full, but PtrToStructure reads
                    ' only the first size bytes, so the extra text is ignored. A null str makes
                    ' PadRight throw, and that exception is rethrown from the Catch as
                    ' ApplicationException.
                    ptr = Marshal.StringToHGlobalAnsi(str.PadRight(size))
                    hStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' The unmanaged block is freed here, after PtrToStructure has already copied
                    ' its contents into the managed char arrays of hStruct.
                    Marshal.FreeHGlobal(ptr)

                    FromString = hStruct

                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Maps each byte to one character. A four-byte array gives a four-character string,
            ''' which keeps every field at its byte offset in the text.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Dim I As Byte
                Dim size As Integer

                Try
                    ' The size is only needed for the Nothing case, where the result is a blank
                    ' record as long as sHPInt, so callers still get full fixed-width text.
                    size = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return (New String(Space(1), size))
                    End If

                    Dim sb As New StringBuilder
                    ' Chr turns bytes 0 to 127 into the matching ASCII characters. Bytes 128 to
                    ' 255 go through the current ANSI code page, so the resulting text can depend
                    ' on system settings.
                    For Each I In byteArray
                        sb.Append(Chr(I))
                    Next

                    Return (sb.ToString)
                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' UnicodeEncoding gives two bytes per character in little-endian order, so "AB"
            ''' becomes four bytes. That differs from the one byte per character that
            ''' ByteArrayToString reads back.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
        End Structure

    End Structure

#End Region

End Class
