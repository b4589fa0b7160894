' Converts a PCBREC record between fixed-width text and the structure's typed fields. The nested
' HPStruct handles raw text. Its AsString copies its unmanaged layout into a byte block and maps
' each byte to one character. Its FromString pads the text to the structure's marshalled size,
' copies it as ANSI into unmanaged memory and reads a new HPStruct back. The outer FromString
' picks the QDBI or HP layout from a format string, parses into sQDBIInt or sHPInt, then converts
' each raw char field through QSSHPNET helpers into a fresh PCBREC. Each Try block shows a message
' box and rethrows as ApplicationException.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

	' Begin Structure PCBREC 
	Partial Public Structure PCBREC
        Implements TELTANORNetBase.IMasterfileRetriever
        ' Begin Structure HPStruct 
        Private Structure HPStruct
            ''' <summary>
            ''' Serializes the structure by marshalling it into unmanaged memory and copying those
            ''' bytes out. The resulting string has one character per marshalled byte, so its length
            ''' equals Marshal.SizeOf of the structure.
            ''' </summary>
            Friend Function AsString() As String

                Const PROC_NAME As String = "AsString"

                Try
                    ' The size is computed once and reused for the allocation and the copy, so
                    ' both cover exactly the same span.
                    Dim lStructSize As Integer = Marshal.SizeOf(Me)

                    AsString = ""

                    ' The array is sized to the marshalled size, so Marshal.Copy fills it
                    ' completely and nothing past the block is read.
                    Dim ByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pntTempMem As IntPtr

                    'Allocate some temp memory for it.
                    pntTempMem = Marshal.AllocHGlobal(lStructSize)

                    'Copy it to that memory.
                    Try
                        ' Writes the structure's fields into the temporary block in their
                        ' marshalled layout, including the two-character PcbDiNo array.
                        Marshal.StructureToPtr(Me, pntTempMem, True)

                        'Copy the memory to the byte array
                        Marshal.Copy(pntTempMem, ByteArray, 0, lStructSize)

                        'Release that memory.
                    Finally
                        ' Freeing in Finally releases the block even when StructureToPtr or Copy
                        ' throws, so a failed call does not leak unmanaged memory.
                        Marshal.FreeHGlobal(pntTempMem)
                    End Try

                    ' Each byte becomes one character in ByteArrayToString, so the byte layout is
                    ' kept position for position in the text.
                    AsString = ByteArrayToString(ByteArray)
                Catch excep As Exception
                    ' The failure is shown to the user before being rethrown. The new exception
                    ' carries the original message and stack trace only as text, not as an inner
                    ' exception.
                    MsgBox(String.Concat("Error in Internal " & PROC_NAME & ".  Class>", "PERPAY", " and structure>", "PCBREC", ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString()))
                    Throw New System.ApplicationException("Error in Internal " & PROC_NAME & ".  Class>" & "PERPAY" & " and structure>" & "PCBREC" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Parses text into a new HPStruct. Me supplies only the size and the runtime type; the
            ''' instance it is called on is not changed, so callers must assign the return value, as
            ''' the outer FromString does with sHPInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Const PROC_NAME As String = "FromString"
                Try
                    ' This marshalled size is the minimum length the text is padded to before
                    ' copying.
                    Dim lStructSize As Integer = Marshal.SizeOf(Me)
                    Dim objTempStruct As HPStruct
                    ' The text is right-padded with spaces to at least the structure size, so
                    ' PtrToStructure never reads past the copied characters. For example, with a
                    ' size of 2, "7" becomes "7 ". Longer text is not trimmed, and Nothing is
                    ' passed on unpadded.
                    Dim pntTempMem As IntPtr

                    'Allocate some temp memory for it.
                    pntTempMem = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lStructSize)))

                    'Copy the memory to the structure
                    objTempStruct = Marshal.PtrToStructure(pntTempMem, Me.GetType())

                    'Release that memory.
                    Marshal.FreeHGlobal(pntTempMem)

                    ' The caller gets a copy built from the text, independent of the unmanaged
                    ' block just freed.
                    Return (objTempStruct)
                Catch excep As Exception
                    ' Same reporting as AsString: message box first, then a wrapped
                    ' ApplicationException whose text names this procedure.
                    MsgBox(String.Concat("Error in Internal " & PROC_NAME & ".  Class>", "PERPAY", " and structure>", "PCBREC", ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString()))
                    Throw New System.ApplicationException("Error in Internal " & PROC_NAME & ".  Class>" & "PERPAY" & " and structure>" & "PCBREC" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Turns bytes into a string with one character per byte through Chr, so values above
            ''' 127 depend on the current ANSI code page. A Nothing array returns a run of spaces
            ''' instead of an empty string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Const PROC_NAME As String = "ByteArrayToString"

                Try
                    ByteArrayToString = ""
                    Dim lArraySize As Integer = 0

                    ' The length for the Nothing case comes from sHPInt's marshalled size, not
                    ' from any array, so it matches the width AsString would produce.
                    lArraySize = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        ' Space(1) is a single space converted to a Char. For example, if sHPInt
                        ' marshals to 2 bytes, a Nothing array yields "  ".
                        ByteArrayToString = New String(CType(Space(1), Char), lArraySize)
                        Return ByteArrayToString
                    End If

                    Dim CurStr As String
                    CurStr = ""
                    ' Characters are appended in array order, so an empty array gives "" and {72,
                    ' 80} gives "HP".
                    For Each TmpByte As Byte In byteArray
                        CurStr = CurStr & Chr(TmpByte).ToString()
                    Next
                    ByteArrayToString = CurStr
                Catch excep As Exception
                    MsgBox(String.Concat("Error in " & PROC_NAME & ".  Class>", "PERPAY", " and structure>", "PCBREC", ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString()))
                    Throw New System.ApplicationException("Error in " & PROC_NAME & ".  Class>" & "PERPAY" & " and structure>" & "PCBREC" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Uses UTF-16 (UnicodeEncoding), which yields two bytes per character, for example "A"
            ''' becomes {65, 0]. Its output is therefore twice the length of the
            ''' one-byte-per-character text ByteArrayToString builds.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Const PROC_NAME As String = "StringToByteArray"
                Try
                    Dim encoder As New System.Text.UnicodeEncoding
                    Return encoder.GetBytes(str)
                Catch excep As Exception
                    MsgBox(String.Concat("Error in " & PROC_NAME & ".  Class>", "PERPAY", " and structure>", "PCBREC", ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString()))
                    Throw New System.ApplicationException("Error in " & PROC_NAME & ".  Class>" & "PERPAY" & " and structure>" & "PCBREC" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' The only field of HPStruct. It is marshalled inline as a fixed two-character array,
            ''' so it alone sets the structure's size and the padding length used in FromString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcbDiNo() As Char

        End Structure ' End Structure HPStruct

        ''' <summary>
        ''' Builds a new PCBREC from raw text. The format string decides which raw layout is parsed,
        ''' and each raw char field is converted to its typed value. As a side effect, the parsed
        ''' raw structure is stored in this value's sQDBIInt or sHPInt.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PCBREC

            Const PROC_NAME As String = "FromString"

            Try
                ' Fields not assigned below, which is all but PcbDiNo in the HP branch, keep
                ' whatever the PCBREC(Nothing) constructor sets.
                Dim tempOuterStruct As New PCBREC(Nothing)
                Const HP_DATA_STRING_PREFIX As String = "HP"
                Const QDBI_DATA_STRING_PREFIX As String = "QDBI"

                ' The format is matched after uppercasing and trimming, so " qdbi " selects QDBI.
                ' Any other value, including Nothing (which UCase turns into ""), falls through to
                ' the HP layout.
                If (Trim(UCase(DataFormatString))) = QDBI_DATA_STRING_PREFIX Then
                    ' The raw QDBI structure is parsed first; every assignment below reads its
                    ' char arrays through New String.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Unlike the HP branch, PcbDiNo here goes through DeflateString with 2, "0"
                    ' and True rather than HPUnsignedNumToVar.
                    tempOuterStruct.PcbDiNo = CInt(QSSHPNET.DeflateString(New String(sQDBIInt.PcbDiNo), 2, "0", True))
                    ' Unsigned whole-number fields use HPUnsignedNumToVar with 0 and then CInt. A
                    ' value outside the Integer range makes CInt throw, which lands in the Catch
                    ' below.
                    tempOuterStruct.PcbSsn = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcbSsn), 0))
                    tempOuterStruct.PcbRecNumber = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcbRecNumber), 0))
                    tempOuterStruct.PcbRecType = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbRecType)))
                    tempOuterStruct.PcbCRecCnt = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcbCRecCnt), 0))
                    tempOuterStruct.PcbVersion = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbVersion)))
                    tempOuterStruct.PcbPosition = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcbPosition), 0))
                    tempOuterStruct.PcbContractType = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbContractType)))
                    tempOuterStruct.PcbContractNum = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcbContractNum), 0))
                    tempOuterStruct.PcbContractEvent = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcbContractEvent), 0))
                    tempOuterStruct.PcbSeqNo = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcbSeqNo), 0))
                    tempOuterStruct.PcbRate = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRate), 2))
                    tempOuterStruct.PcbUnits = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbUnits), 2))
                    tempOuterStruct.PcbRateType = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbRateType)))
                    tempOuterStruct.PcbUnitType = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbUnitType)))
                    tempOuterStruct.PcbPayType = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbPayType)))
                    tempOuterStruct.PcbStaDedProfile = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbStaDedProfile)))
                    tempOuterStruct.PcbPaySchedule = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbPaySchedule)))
                    tempOuterStruct.PcbPayrollBeg = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbPayrollBeg)))
                    tempOuterStruct.PcbPayrollEnd = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbPayrollEnd)))
                    tempOuterStruct.PcbRetBase = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetBase), 2))
                    tempOuterStruct.PcbRetCodes = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbRetCodes)))
                    ' Date fields are converted with HPUnsignedNumToVBDate rather than a numeric
                    ' helper.
                    tempOuterStruct.PcbDateBeginMdcy = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcbDateBeginMdcy))
                    tempOuterStruct.PcbDateEndMdcy = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcbDateEndMdcy))
                    tempOuterStruct.PcbContractPay = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbContractPay), 2))
                    tempOuterStruct.PcbContractCtrl = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcbContractCtrl), 0))
                    tempOuterStruct.PcbContractAdj = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbContractAdj), 2))
                    tempOuterStruct.PcbWorkSched = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbWorkSched)))
                    tempOuterStruct.PcbUserField = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbUserField)))
                    tempOuterStruct.PcbActive = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbActive)))
                    tempOuterStruct.PcbDisposition = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbDisposition)))
                    tempOuterStruct.PcbSui = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSui)))
                    tempOuterStruct.PcbBen = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbBen)))
                    tempOuterStruct.PcbFicaGroup = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbFicaGroup)))
                    tempOuterStruct.PcbPosFlag = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbPosFlag)))
                    tempOuterStruct.PcbOvertimeType = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbOvertimeType)))
                    tempOuterStruct.PcbPU = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbPU)))
                    tempOuterStruct.PcbSource = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSource)))
                    tempOuterStruct.PcbCopied = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbCopied)))
                    tempOuterStruct.PcbRetOverAdj = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbRetOverAdj)))
                    tempOuterStruct.PcbPppcalcOverride = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbPppcalcOverride)))
                    tempOuterStruct.PcbLink2PcSeq = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbLink2PcSeq)))
                    tempOuterStruct.PcbCapersScType = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbCapersScType)))
                    tempOuterStruct.PcbMf = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbMf)))
                    tempOuterStruct.PcbExtGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbExtGross), 2))
                    tempOuterStruct.PcbAdjAmt = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbAdjAmt), 2))
                    tempOuterStruct.PcbAdjGross = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbAdjGross), 2))
                    tempOuterStruct.PcbPayCycle = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbPayCycle)))
                    tempOuterStruct.PcbPayDefer = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbPayDefer)))
                    tempOuterStruct.PcbPayClass = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbPayClass)))
                    tempOuterStruct.PcbPayrollNumber = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbPayrollNumber)))
                    tempOuterStruct.PcbNoPaid = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcbNoPaid), 0))
                    tempOuterStruct.PcbNoWork = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcbNoWork), 0))
                    tempOuterStruct.PcbMaxSubj = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcbMaxSubj), 0))
                    ' The twenty raw fields PcbSubj_1 to PcbSubj_20 fill indices 0 to 19. PcbSubj
                    ' must already hold at least 20 elements from the constructor, or the index
                    ' fails and the Catch reports it.
                    tempOuterStruct.PcbSubj(0) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_1)))
                    tempOuterStruct.PcbSubj(1) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_2)))
                    tempOuterStruct.PcbSubj(2) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_3)))
                    tempOuterStruct.PcbSubj(3) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_4)))
                    tempOuterStruct.PcbSubj(4) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_5)))
                    tempOuterStruct.PcbSubj(5) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_6)))
                    tempOuterStruct.PcbSubj(6) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_7)))
                    tempOuterStruct.PcbSubj(7) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_8)))
                    tempOuterStruct.PcbSubj(8) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_9)))
                    tempOuterStruct.PcbSubj(9) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_10)))
                    tempOuterStruct.PcbSubj(10) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_11)))
                    tempOuterStruct.PcbSubj(11) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_12)))
                    tempOuterStruct.PcbSubj(12) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_13)))
                    tempOuterStruct.PcbSubj(13) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_14)))
                    tempOuterStruct.PcbSubj(14) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_15)))
                    tempOuterStruct.PcbSubj(15) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_16)))
                    tempOuterStruct.PcbSubj(16) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_17)))
                    tempOuterStruct.PcbSubj(17) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_18)))
                    tempOuterStruct.PcbSubj(18) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_19)))
                    tempOuterStruct.PcbSubj(19) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbSubj_20)))
                    tempOuterStruct.PcbRetAdj = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetAdj), 6)
                    ' In each paired array, raw suffix _1 maps to index 0 and _2 to index 1, so
                    ' these arrays need at least two elements.
                    tempOuterStruct.PcbRetRule(0) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcbRetRule_1), 0))
                    tempOuterStruct.PcbRetRule(1) = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcbRetRule_2), 0))
                    tempOuterStruct.PcbRetOpt(0) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbRetOpt_1)))
                    tempOuterStruct.PcbRetOpt(1) = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbRetOpt_2)))
                    tempOuterStruct.PcbRetSGross(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetSGross_1), 2))
                    tempOuterStruct.PcbRetSGross(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetSGross_2), 2))
                    tempOuterStruct.PcbRetSPaid(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetSPaid_1), 2))
                    tempOuterStruct.PcbRetSPaid(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetSPaid_2), 2))
                    tempOuterStruct.PcbRetSTs(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetSTs_1), 2))
                    tempOuterStruct.PcbRetSTs(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetSTs_2), 2))
                    tempOuterStruct.PcbRetSEmpr(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetSEmpr_1), 2))
                    tempOuterStruct.PcbRetSEmpr(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetSEmpr_2), 2))
                    tempOuterStruct.PcbRetroSGross(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetroSGross_1), 2))
                    tempOuterStruct.PcbRetroSGross(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetroSGross_2), 2))
                    tempOuterStruct.PcbRetSEmprEmpr(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetSEmprEmpr_1), 2))
                    tempOuterStruct.PcbRetSEmprEmpr(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetSEmprEmpr_2), 2))
                    tempOuterStruct.PcbRetSEeRate(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetSEeRate_1), 7)
                    tempOuterStruct.PcbRetSEeRate(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetSEeRate_2), 7)
                    tempOuterStruct.PcbRetSErRate(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetSErRate_1), 7)
                    tempOuterStruct.PcbRetSErRate(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbRetSErRate_2), 7)
                    tempOuterStruct.PcbBalOfContract = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbBalOfContract)))
                    tempOuterStruct.PcbDateGenFlag = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbDateGenFlag)))
                    tempOuterStruct.PcbWorkDays = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcbWorkDays), 2))
                    tempOuterStruct.PcbAuditValidFlag = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbAuditValidFlag)))
                    tempOuterStruct.PcbAuditId = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbAuditId)))
                    ' Audit date uses the same date conversion as the begin and end dates.
                    tempOuterStruct.PcbAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcbAuditDate))
                    tempOuterStruct.PcbRfu = (QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcbRfu)))
                Else
                    ' The HP layout is parsed into sHPInt. Its only field is PcbDiNo, so that is
                    ' the single value copied out.
                    sHPInt = sHPInt.FromString(str)
                    ' The two raw characters are converted with HPUnsignedNumToVar and CInt, the
                    ' same way the QDBI branch handles its other unsigned fields.
                    tempOuterStruct.PcbDiNo = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcbDiNo), 0))
                End If
                ' The new value is returned; the receiver's own typed fields are left unchanged,
                ' and only its raw sQDBIInt or sHPInt member was replaced.
                Return tempOuterStruct
            Catch excep As Exception
                ' Errors from parsing, the QSSHPNET conversions or array indexing are reported
                ' here and rethrown as ApplicationException, so callers never get a partly filled
                ' record.
                MsgBox(String.Concat("Error in Public " & PROC_NAME & ".  Class>", "PERPAY", " and structure>", "PCBREC", ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString()))
                Throw New System.ApplicationException("Error in Public " & PROC_NAME & ".  Class>" & "PERPAY" & " and structure>" & "PCBREC" & ".  message>" & excep.Message.ToString() & "<stacktrace>" & excep.StackTrace.ToString())
            End Try
        End Function

#Region " IMasterfileRetriever members."

        ''' <summary>
        ''' The obj argument is ignored. The text comes from this value's own AsString for the given
        ''' format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed record boxed as IMasterfileRetriever. The receiver's sQDBIInt or
        ''' sHPInt is overwritten along the way by FromString.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#End Region

    End Structure

End Class
