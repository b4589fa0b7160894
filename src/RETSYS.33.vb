' Converts one RETSYS rates record between fixed-width text and a D_STRS_RATES value, in one of
' two raw layouts picked by a format string. FromString selects the layout: "QDBI" maps the text
' onto QDBIStruct (235 characters, 8 characters per date, number and audit field), and any other
' value maps it onto HPStruct (144 characters, 4 per such field). Each raw Char array is then
' decoded by a QSSHPNET converter into the typed fields of a new record. The layouts turn text
' into fields by marshalling: the string becomes ANSI bytes in unmanaged memory and is read back
' as the structure, and AsString runs the same steps in reverse. ObjectToString and StringToObject
' expose this pair through IMasterfileRetriever, and each parse overwrites sQDBIInt or sHPInt.
#Region "Imports statements"

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

#End Region

Partial Public Class RETSYS

    Partial Public Structure D_STRS_RATES
        Implements IMasterfileRetriever

#Region "AsString and FromString"

        ''' <summary>
        ''' Builds a separate new D_STRS_RATES from one record string rather than filling the
        ''' instance it is called on; apart from the returned value, only sQDBIInt or sHPInt is
        ''' assigned. The format is trimmed and upper-cased before matching, so " qdbi " selects the
        ''' QDBI layout. Any other value, including a blank one, falls through to the HP layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_STRS_RATES
            Try
                ' The indexed assignments below need DsrMaxRateType and DsrMaxAmount to have at
                ' least three slots, and DsrRfuRates and DsrRfuAmounts at least six. A plain
                ' default structure would leave its array fields Nothing, so those assignments
                ' rely on this constructor call having created the arrays.
                Dim mFromString As D_STRS_RATES = New D_STRS_RATES(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' QDBI path: the string is marshalled onto QDBIStruct, and its fields are
                        ' read at the offsets given by that layout's declaration order.
                        sQDBIInt = sQDBIInt.FromString(str)
                        mFromString.DsrDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DsrDiNo), 2, "0", True)
                        mFromString.DsrDistNo = QSSHPNET.DeflateString(New String(sQDBIInt.DsrDiNo), 2, "0", True)
                        mFromString.DsrRateId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DsrRateId))
                        mFromString.DsrRateIdType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DsrRateIdType))
                        ' Dates come from 8-character fields at offsets 9 and 17 and go through
                        ' HPUnsignedNumToVBDate. The HP branch reads 4-character date fields with
                        ' COMPToVBDate instead, so each layout needs its own converter.
                        mFromString.DsrBeginDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DsrBeginDate))
                        mFromString.DsrEndDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DsrEndDate))
                        ' The three rate fields, and the six Rfu rates below, pass 7 to
                        ' QDBISignedNumToVar, and every amount field passes 2. The HP branch uses
                        ' the same 7 and 2 as the last argument of COMP3ToVar, so keep the two
                        ' branches in step when a field is added or changed.
                        mFromString.DsrEeRate = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrEeRate), 7)
                        mFromString.DsrErNormalRate = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrErNormalRate), 7)
                        mFromString.DsrErRedwldRate = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrErRedwldRate), 7)
                        ' Raw fields numbered _1, _2 and _3 fill array slots 0, 1 and 2, so suffix
                        ' n lands at index n - 1. The six Rfu groups below follow the same
                        ' mapping.
                        mFromString.DsrMaxRateType(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DsrMaxRateType_1))
                        mFromString.DsrMaxRateType(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DsrMaxRateType_2))
                        mFromString.DsrMaxRateType(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DsrMaxRateType_3))
                        mFromString.DsrMaxAmount(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrMaxAmount_1), 2))
                        mFromString.DsrMaxAmount(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrMaxAmount_2), 2))
                        mFromString.DsrMaxAmount(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrMaxAmount_3), 2))
                        mFromString.DsrRfuX36 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DsrRfuX36))
                        mFromString.DsrRfuRates(0) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrRfuRates_1), 7)
                        mFromString.DsrRfuRates(1) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrRfuRates_2), 7)
                        mFromString.DsrRfuRates(2) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrRfuRates_3), 7)
                        mFromString.DsrRfuRates(3) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrRfuRates_4), 7)
                        mFromString.DsrRfuRates(4) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrRfuRates_5), 7)
                        mFromString.DsrRfuRates(5) = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrRfuRates_6), 7)
                        mFromString.DsrRfuAmounts(0) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrRfuAmounts_1), 2))
                        mFromString.DsrRfuAmounts(1) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrRfuAmounts_2), 2))
                        mFromString.DsrRfuAmounts(2) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrRfuAmounts_3), 2))
                        mFromString.DsrRfuAmounts(3) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrRfuAmounts_4), 2))
                        mFromString.DsrRfuAmounts(4) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrRfuAmounts_5), 2))
                        mFromString.DsrRfuAmounts(5) = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DsrRfuAmounts_6), 2))
                        mFromString.DsrAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DsrAuditId))
                        mFromString.DsrAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DsrAuditDate))
                        ' If the converted value is out of Integer range, the CType narrowing
                        ' throws OverflowException, which ends up in the Catch like any other
                        ' decoding failure.
                        mFromString.DsrAuditTime = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DsrAuditTime), 0), Integer)
                    Case Else
                        ' HP path, used for every format except QDBI: the string is marshalled
                        ' onto the 144-character HPStruct. Here DsrDiNo and DsrDistNo have
                        ' separate 2-character fields at offsets 0 and 2, and both are read as
                        ' plain text.
                        sHPInt = sHPInt.FromString(str)
                        mFromString.DsrDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DsrDiNo))
                        mFromString.DsrDistNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DsrDistNo))
                        mFromString.DsrRateId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DsrRateId))
                        mFromString.DsrRateIdType = QSSHPNET.HPStrToVBStr(New String(sHPInt.DsrRateIdType))
                        ' Begin and end dates sit at offsets 10 and 14, 4 characters each.
                        mFromString.DsrBeginDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DsrBeginDate))
                        mFromString.DsrEndDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DsrEndDate))
                        ' Rates at offsets 18, 22 and 26 pass 0 and 7 to COMP3ToVar, while amounts
                        ' below pass 5 and 2.
                        mFromString.DsrEeRate = QSSHPNET.COMP3ToVar(New String(sHPInt.DsrEeRate), 0, 7)
                        mFromString.DsrErNormalRate = QSSHPNET.COMP3ToVar(New String(sHPInt.DsrErNormalRate), 0, 7)
                        mFromString.DsrErRedwldRate = QSSHPNET.COMP3ToVar(New String(sHPInt.DsrErRedwldRate), 0, 7)
                        mFromString.DsrMaxRateType(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.DsrMaxRateType_1))
                        mFromString.DsrMaxRateType(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.DsrMaxRateType_2))
                        mFromString.DsrMaxRateType(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.DsrMaxRateType_3))
                        mFromString.DsrMaxAmount(0) = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.DsrMaxAmount_1), 5, 2), Double)
                        mFromString.DsrMaxAmount(1) = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.DsrMaxAmount_2), 5, 2), Double)
                        mFromString.DsrMaxAmount(2) = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.DsrMaxAmount_3), 5, 2), Double)
                        ' In this layout the 36-character DsrRfuX36 block spans offsets 48 to 83,
                        ' and the six Rfu rates and six Rfu amounts follow at 84 and 108, 4
                        ' characters each.
                        mFromString.DsrRfuX36 = QSSHPNET.HPStrToVBStr(New String(sHPInt.DsrRfuX36))
                        mFromString.DsrRfuRates(0) = QSSHPNET.COMP3ToVar(New String(sHPInt.DsrRfuRates_1), 0, 7)
                        mFromString.DsrRfuRates(1) = QSSHPNET.COMP3ToVar(New String(sHPInt.DsrRfuRates_2), 0, 7)
                        mFromString.DsrRfuRates(2) = QSSHPNET.COMP3ToVar(New String(sHPInt.DsrRfuRates_3), 0, 7)
                        mFromString.DsrRfuRates(3) = QSSHPNET.COMP3ToVar(New String(sHPInt.DsrRfuRates_4), 0, 7)
                        mFromString.DsrRfuRates(4) = QSSHPNET.COMP3ToVar(New String(sHPInt.DsrRfuRates_5), 0, 7)
                        mFromString.DsrRfuRates(5) = QSSHPNET.COMP3ToVar(New String(sHPInt.DsrRfuRates_6), 0, 7)
                        mFromString.DsrRfuAmounts(0) = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.DsrRfuAmounts_1), 5, 2), Double)
                        mFromString.DsrRfuAmounts(1) = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.DsrRfuAmounts_2), 5, 2), Double)
                        mFromString.DsrRfuAmounts(2) = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.DsrRfuAmounts_3), 5, 2), Double)
                        mFromString.DsrRfuAmounts(3) = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.DsrRfuAmounts_4), 5, 2), Double)
                        mFromString.DsrRfuAmounts(4) = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.DsrRfuAmounts_5), 5, 2), Double)
                        mFromString.DsrRfuAmounts(5) = CType(QSSHPNET.COMP3ToVar(New String(sHPInt.DsrRfuAmounts_6), 5, 2), Double)
                        mFromString.DsrAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DsrAuditId))
                        mFromString.DsrAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DsrAuditDate))
                        ' The audit time at offset 140 is the last 4 characters of the
                        ' 144-character record. It goes through COMPToVar with 0 and is then
                        ' narrowed to Integer, so an out-of-range value throws OverflowException
                        ' into the Catch.
                        mFromString.DsrAuditTime = CType(QSSHPNET.COMPToVar(New String(sHPInt.DsrAuditTime), 0), Integer)
                End Select
                ' Reached only when every field has decoded, so callers never get a partly filled
                ' record.
                Return mFromString
            Catch ex As Exception
                ' The failure is shown in a modal message box and then rethrown, so the caller
                ' sees the exception only after the box is closed. The new ApplicationException
                ' keeps the original message and stack trace only as text, and does not set
                ' InnerException, so the original exception type is lost.
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is never read: the text is always built from this instance through its
        ''' own AsString with the same format string. To serialize a different record, call this
        ''' method on that record.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Because D_STRS_RATES is a structure, the result is a boxed copy. Callers cast it back to
        ''' D_STRS_RATES to read its fields, and changing the copy does not touch the instance this
        ''' was called on.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Raw HP record, 144 characters. Fields are marshalled in declaration order at one byte
        ''' per Char, so a field's offset is the sum of the sizes declared before it; for example,
        ''' DsrEeRate starts at 2+2+4+2+4+4 = 18. Inserting, removing or resizing a field shifts
        ''' every later offset and changes how existing records parse.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DsrDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DsrDistNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrRateId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DsrRateIdType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrBeginDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrEndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrEeRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrErNormalRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrErRedwldRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DsrMaxRateType_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DsrMaxRateType_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DsrMaxRateType_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrMaxAmount_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrMaxAmount_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrMaxAmount_3() As Char
            ''' <summary>
            ''' DsrRfuX36 is the only field wider than 4 characters here, covering offsets 48 to 83.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend DsrRfuX36() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrRfuRates_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrRfuRates_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrRfuRates_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrRfuRates_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrRfuRates_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrRfuRates_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrRfuAmounts_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrRfuAmounts_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrRfuAmounts_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrRfuAmounts_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrRfuAmounts_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrRfuAmounts_6() As Char
            ''' <summary>
            ''' The three audit fields start at offsets 132, 136 and 140, so the last one ends
            ''' exactly at byte 144.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrAuditTime() As Char

            ''' <summary>
            ''' Serializes this layout back to text. The structure is marshalled into a new
            ''' unmanaged block of SizeOf(Me) bytes and copied into a managed array, and the Finally
            ''' frees the block even when marshalling throws. Each byte then becomes one character,
            ''' so the string has exactly the record length.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim recordSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim handle As IntPtr = Marshal.AllocHGlobal(recordSize)

                    Try
                        Marshal.StructureToPtr(Me, handle, True)
                        Marshal.Copy(handle, byteArray, 0, recordSize)
                    Finally
                        Marshal.FreeHGlobal(handle)
                    End Try

                    Return (ByteArrayToString(byteArray))
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses one HP record string into a new HPStruct; Me supplies only its size and type,
            ''' not its contents. Input longer than the layout is not cut, but PtrToStructure reads
            ''' only the first 144 bytes, so any characters past the record are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim recordSize As Integer = Marshal.SizeOf(Me)
                    ' A shorter input is first padded with spaces to 144 characters, the size of
                    ' this layout. It is converted to ANSI bytes, one byte per character, so
                    ' characters outside the ANSI code page do not survive the round trip.
                    Dim handle As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure copies each ByValArray field into a new managed Char array,
                    ' so the returned value does not depend on the unmanaged block freed on the
                    ' next line.
                    Dim tmp As HPStruct = CType(Marshal.PtrToStructure(handle, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(handle)
                    Return tmp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to the character Chr gives it. Values 0 to 127 keep their code, and
            ''' higher values go through the system ANSI code page, the same code page
            ''' StringToHGlobalAnsi uses when FromString reads the text back. A zero byte is kept as
            ''' Chr(0) rather than ending the string, so the result has one character per byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' A Shared method has no Me, so the size is taken from sHPInt, the HPStruct
                    ' value FromString fills. This means sHPInt is not per-instance state. The
                    ' size is used only on the Nothing path, which returns 144 spaces.
                    Dim recordSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), recordSize)
                        Exit Function
                    End If
                    Dim b As Byte, tmp As String
                    tmp = ""
                    For Each b In byteArray
                        tmp = tmp & Chr(b).ToString
                    Next
                    ByteArrayToString = tmp
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding gives UTF-16 little-endian bytes with no byte-order mark, two per
            ''' character, so a 144-character record becomes 288 bytes. That is not the
            ''' one-byte-per-character form the marshalling methods above read and write.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Raw QDBI record, 235 characters. The field order follows HPStruct, except that there
            ''' is no DsrDistNo field, DsrDiNo has 3 characters, and each date, rate, amount and
            ''' audit field has 8 characters instead of 4. Offsets are running sums, so DsrBeginDate
            ''' starts at 3+4+2 = 9.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DsrDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DsrRateId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DsrRateIdType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrBeginDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrEndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrEeRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrErNormalRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrErRedwldRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DsrMaxRateType_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DsrMaxRateType_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DsrMaxRateType_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrMaxAmount_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrMaxAmount_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrMaxAmount_3() As Char
            ''' <summary>
            ''' DsrRfuX36 is 36 characters wide in both layouts; here it spans offsets 79 to 114.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend DsrRfuX36() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrRfuRates_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrRfuRates_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrRfuRates_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrRfuRates_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrRfuRates_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrRfuRates_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrRfuAmounts_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrRfuAmounts_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrRfuAmounts_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrRfuAmounts_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrRfuAmounts_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrRfuAmounts_6() As Char
            ''' <summary>
            ''' The three audit fields start at offsets 211, 219 and 227, and the last one ends the
            ''' record at 235.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DsrAuditTime() As Char

            ''' <summary>
            ''' Uses the same marshal, copy and free steps as HPStruct.AsString, applied to the
            ''' 235-character layout. Its error text names D_STRS_RATES rather than QDBIStruct.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim recordSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim handle As IntPtr = Marshal.AllocHGlobal(recordSize)

                    Try
                        Marshal.StructureToPtr(Me, handle, True)
                        Marshal.Copy(handle, byteArray, 0, recordSize)
                    Finally
                        Marshal.FreeHGlobal(handle)
                    End Try

                    Return (ByteArrayToString(byteArray))
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_STRS_RATES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region

    End Structure

End Class
