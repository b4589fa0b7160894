' Defines two partial structures of PERPAY. D_PAY_POSITION holds a private fixed-width record,
' QDBIStruct, made of character-array fields. Its AsString method marshals the record to unmanaged
' memory and reads it back as a flat string with one character per marshalled byte. FromString
' goes the other way and returns a new record parsed from such a string, so a string from AsString
' can be fed back to FromString. D_PC_ASN_BONUS carries public bookkeeping fields and typed bonus
' fields, and GetSize reports the marshalled width of one of two shared layouts, chosen by a
' format name. Every method shown reports a failure in a message box and then rethrows it as an
' ApplicationException.
Option Strict Off
Option Explicit On

Imports System.Text
Imports LorroZo.TELTANORNetBase

Imports LorroZo.Databases.QSSNETDatabaseBase


Partial Public Class PERPAY


#Region " PERPAY Structures "

#Region "Structures"

#Region "D_PAY_POSITION"

    Partial Public Structure D_PAY_POSITION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Holds a fixed-width record whose fields are laid out in declaration order. Because the
        ''' field order and SizeConst values define the record width, reordering, resizing or
        ''' inserting a field changes what Marshal.SizeOf returns. It also shifts every later field,
        ''' so strings stored in the old width no longer parse the same way.
        ''' </summary>
        Private Structure QDBIStruct 'Internal Only 
            ''' <summary>
            ''' VBFixedArray(n) declares bounds 0 to n, which is n + 1 elements, so SizeConst must
            ''' stay one more than the bound, as here (2 and 3). PpoDiSsn takes the first 3
            ''' elements, PpoSsn the next 9 (elements 3 to 11), and PpoYrNo the next 4 (12 to 15).
            ''' </summary>
            <VBFixedArray(2), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend PpoDiSsn() As Char
            <VBFixedArray(8), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend PpoSsn() As Char
            <VBFixedArray(3), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoYrNo() As Char
            <VBFixedArray(1), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoSeqNo() As Char
            <VBFixedArray(1), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoPosSeqNo() As Char
            <VBFixedArray(5), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoJobCode() As Char
            <VBFixedArray(1), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoContractType() As Char
            <VBFixedArray(1), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoContractNo() As Char
            <VBFixedArray(1), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoContractRev() As Char
            <VBFixedArray(3), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoContractEvent() As Char
            <VBFixedArray(1), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoSched() As Char
            <VBFixedArray(3), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoRange() As Char
            <VBFixedArray(1), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoStep() As Char
            <VBFixedArray(6), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend PpoDaysYear() As Char
            <VBFixedArray(4), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend PpoHoursDay() As Char
            <VBFixedArray(4), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend PpoMonthsYear() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoFte() As Char
            <VBFixedArray(3), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoWorkCalendar() As Char
            <VBFixedArray(3), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoWorkLocation() As Char
            <VBFixedArray(1), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoBuNo() As Char
            <VBFixedArray(1), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoClass() As Char
            <VBFixedArray(1), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoLinkage() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoDateStart() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoDateEnd() As Char
            <VBFixedArray(9), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend PpoPayBase() As Char
            <VBFixedArray(9), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend PpoRetBase() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoPayBonus() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoRetBonus() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoPayBonusAddtl() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoRetBonusAddtl() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoPayBonusPercent() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoPayBonusPercentAmt() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoRetBonusPercentAmt() As Char
            ''' <summary>
            ''' The ten bonus codes are separate 6-element fields in a row, not one array. The
            ''' fields above add up to 175 elements, so PpoBonusCode_1 starts at element 175 and the
            ''' codes fill 175 to 234.
            ''' </summary>
            <VBFixedArray(5), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_1() As Char
            <VBFixedArray(5), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_2() As Char
            <VBFixedArray(5), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_3() As Char
            <VBFixedArray(5), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_4() As Char
            <VBFixedArray(5), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_5() As Char
            <VBFixedArray(5), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_6() As Char
            <VBFixedArray(5), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_7() As Char
            <VBFixedArray(5), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_8() As Char
            <VBFixedArray(5), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_9() As Char
            <VBFixedArray(5), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_10() As Char
            ''' <summary>
            ''' The ten pay amounts follow the codes at 8 elements each, so PpoBonusPay_1 starts at
            ''' element 235. The ten PpoBonusRet fields start at 315.
            ''' </summary>
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusPay_1() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusPay_2() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusPay_3() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusPay_4() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusPay_5() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusPay_6() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusPay_7() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusPay_8() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusPay_9() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusPay_10() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusRet_1() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusRet_2() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusRet_3() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusRet_4() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusRet_5() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusRet_6() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusRet_7() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusRet_8() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusRet_9() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoBonusRet_10() As Char
            ''' <summary>
            ''' VBFixedArray(0) with SizeConst 1 is a one-element array, so each of these flags is a
            ''' single character at a fixed position; PpoActive is at element 395.
            ''' </summary>
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoActive() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoPayBaseOver() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoRetBaseOver() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoManualCompute() As Char
            <VBFixedArray(15), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Friend PpoRfuFlags() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoRateHr() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoRateDa() As Char
            <VBFixedArray(5), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoPositNoDoNotUse() As Char
            ''' <summary>
            ''' The ten rate-type flags and then the eight FTE code flags are one element each, so
            ''' these eighteen fields take eighteen consecutive positions.
            ''' </summary>
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_1() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_2() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_3() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_4() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_5() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_6() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_7() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_8() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_9() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_10() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoFteCode_1() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoFteCode_2() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoFteCode_3() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoFteCode_4() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoFteCode_5() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoFteCode_6() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoFteCode_7() As Char
            <VBFixedArray(0), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoFteCode_8() As Char
            <VBFixedArray(1), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoCellType() As Char
            <VBFixedArray(11), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend PpoCellValue() As Char
            <VBFixedArray(9), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend PpoRfu() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoAuditId() As Char
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoAuditDate() As Char
            ''' <summary>
            ''' The SizeConst values of all fields add up to 503 elements. A field added after this
            ''' one leaves the earlier offsets unchanged, but it still changes the total width.
            ''' </summary>
            <VBFixedArray(7), Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PpoAuditTime() As Char

            'Process AsString Internally 
            Friend Function AsString() As String 'Internal Only 

                ' Each method here uses the same handler: any exception is shown in a modal
                ' MsgBox, which waits until it is dismissed. It is then rethrown as a new
                ' ApplicationException carrying the message and stack-trace text, so callers catch
                ' ApplicationException rather than the original exception type.
                Try

                    'Load all fields into BytArray 
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' strBuf has bounds 0 to size - 1, which is exactly iSize bytes, so the Copy
                    ' below fills it with no slack.
                    Dim strBuf(0 To (Runtime.InteropServices.Marshal.SizeOf(Me) - 1)) As Byte
                    ' An unmanaged block is needed because StructureToPtr only writes to native
                    ' memory. The managed array is filled from that block in the next step.
                    Dim iPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(iSize)

                    Try
                        ' Marshalling writes each array field into its fixed slot in declaration
                        ' order, giving the same layout that FromString reads back.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, iPtr, True)
                        ' Copies the whole marshalled record, all iSize bytes, into the managed
                        ' buffer that ByteArrayToString turns into text.
                        Runtime.InteropServices.Marshal.Copy(iPtr, strBuf, 0, iSize)
                    Finally
                        ' Freeing in Finally releases the block even when the marshal or copy
                        ' throws. The outer Catch still reports and rethrows the error.
                        Runtime.InteropServices.Marshal.FreeHGlobal(iPtr)
                    End Try

                    'Return string built from byte array 
                    Return (ByteArrayToString(strBuf))

                Catch XP As Exception

                    'Log error and display error message 
                    Call MsgBox("Error in Internal AsString." & "  Class>PERPAY and structure>D_PAY_POSITION." & "  message>" & XP.Message.ToString & "<stacktrace>" & XP.StackTrace.ToString)

                    'Throw error to next error handler 
                    Throw New System.ApplicationException("Error in Internal AsString." & "  Class>PERPAY and structure>D_PAY_POSITION." & "  message>" & XP.Message.ToString & "<stacktrace>" & XP.StackTrace.ToString)

                End Try

            End Function 'AsString 

            'Process FromString Internally  
            Friend Function FromString(ByVal str As String) As QDBIStruct 'Internal Only

                Try

                    ' Uses the same record width as AsString, so a string from AsString parses
                    ' back to the same record without padding.
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A shorter str is first padded with spaces to the full record width, because
                    ' PtrToStructure reads a whole record from this copy. The copy uses the system
                    ' ANSI code page, one byte per character, plus a terminating null.
                    Dim iPtr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' PtrToStructure builds a new boxed QDBIStruct from iSize bytes at iPtr and
                    ' leaves Me unchanged, so the caller must use the returned value. For example,
                    ' FromString("ABC") pads the string to the record width: PpoDiSsn gets "ABC"
                    ' and every other field is all spaces. A string longer than iSize is read only
                    ' up to iSize, so the extra characters are ignored.
                    Dim newStruct As Object = Runtime.InteropServices.Marshal.PtrToStructure(iPtr, Me.GetType)
                    ' If nothing comes back, a default QDBIStruct is returned instead. Its array
                    ' fields are left as Nothing rather than space-filled.
                    Dim lgLocal As QDBIStruct = If(newStruct Is Nothing, New QDBIStruct, DirectCast(newStruct, QDBIStruct))

                    ' The record has already been copied out into managed arrays by this point, so
                    ' the ANSI copy of the string can be released.
                    Runtime.InteropServices.Marshal.FreeHGlobal(iPtr)
                    Return lgLocal

                Catch XP As Exception

                    'Log error and display error message 
                    Call MsgBox("Error in Internal FromString." & "  Class>PERPAY and structure>D_PAY_POSITION." & "  message>" & XP.Message.ToString & "<stacktrace>" & XP.StackTrace.ToString)

                    'Throw error to next error handler 
                    Throw New System.ApplicationException("Error in Internal FromString." & "  Class>PERPAY and structure>D_PAY_POSITION." & "  message>" & XP.Message.ToString & "<stacktrace>" & XP.StackTrace.ToString)

                End Try

            End Function 'FromString 

            'ByteArrayToString Function: 
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try

                    ' Record width taken from the marshalled size of the shared sQDBIInt field. It
                    ' is used only to size the blank result when no bytes are given.
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt) 'Must match File definition 
                    ' With a Nothing array, the result is iSize space characters: a blank record
                    ' of full width rather than an empty string.
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), iSize)

                    ' A StringBuilder avoids building a new string for every byte.
                    Dim returnString As New StringBuilder
                    ' Chr maps each byte to exactly one character, so the result is as long as the
                    ' input array. Bytes below 128 become the same ASCII characters, and higher
                    ' values go through the current code page.
                    For Each thisByte As Byte In byteArray
                        returnString.Append(Chr(thisByte))
                    Next 'thisByte 
                    ' For a buffer from AsString, this returns a string whose length equals the
                    ' record's marshalled size.
                    Return (returnString.ToString)

                Catch XP As Exception

                    'Log error and display error message 
                    Call MsgBox("Error in ByteArrayToString." & "  Class>PERPAY and structure>D_PAY_POSITION." & "  message>" & XP.Message.ToString & "<stacktrace>" & XP.StackTrace.ToString)

                    'Throw error to next error handler 
                    Throw New System.ApplicationException("Error in ByteArrayToString." & "  Class>PERPAY and structure>D_PAY_POSITION." & "  message>" & XP.Message.ToString & "<stacktrace>" & XP.StackTrace.ToString)

                End Try

            End Function 'ByteArrayToString 

            'StringToByteArray Function: 
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try

                    ' UnicodeEncoding writes UTF-16 little-endian with no byte-order mark, two
                    ' bytes per character. For example, "AB" becomes the four bytes 41 00 42 00.
                    ' This is a different byte form from the one-byte-per-character text that
                    ' ByteArrayToString produces. A Nothing str makes GetBytes throw, and the
                    ' handler below reports and rethrows that.
                    Return (New System.Text.UnicodeEncoding().GetBytes(str))

                Catch XP As Exception

                    'Log error and display error message 
                    Call MsgBox("Error in StringToByteArray." & "  Class>PERPAY and structure>D_PAY_POSITION." & "  message>" & XP.Message.ToString & "<stacktrace>" & XP.StackTrace.ToString)

                    'Throw error to next error handler 
                    Throw New System.ApplicationException("Error in StringToByteArray." & "  Class>PERPAY and structure>D_PAY_POSITION." & "  message>" & XP.Message.ToString & "<stacktrace>" & XP.StackTrace.ToString)

                End Try

            End Function 'StringToByteArray 

        End Structure 'QDBIStruct

    End Structure 'D_PAY_POSITION

#End Region '"D_PAY_POSITION"

#Region "D_PC_ASN_BONUS"

    Partial Public Structure D_PC_ASN_BONUS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Shared layout instance used only so Marshal.SizeOf can measure the HP record width in
        ''' GetSize. Its field values never matter, only its type.
        ''' </summary>
        Private Shared sHPInt As HPStruct 'Internal Only
        ''' <summary>
        ''' Shared instance of this structure's QDBI layout, likewise used only for sizing in
        ''' GetSize.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct 'Internal Only

        'This strcutures tags are shared with other structures. 
        'Keep these lines for any bookeeping that depends on whether or not to write the structure data.
        Public Tag As Object
        ''' <summary>
        ''' Stays Nothing unless the structure is created through New(dummy). Code that adds entries
        ''' must first check for Nothing on values declared with plain Dim.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Defaults to False. Nothing in this file sets it, so the caller manages it.
        ''' </summary>
        Public IsDirty As Boolean

        ''' <summary>
        ''' In a Structure, Dim declares Public fields, so these Eob fields are as visible to
        ''' callers as Tag and IsDirty.
        ''' </summary>
        Dim EobDiSsn As String 'Only dept number
        Dim EobSsn0 As Integer 'SSN - first 2
        Dim EobSsn As Integer 'SSN - last 7
        Dim EobYear As String 'Output year CCYY-yes this is year of eob output
        Dim EobSeqNo As String 'Eob sequence number
        Dim EobDistNo As String 'Eob distribution number
        Dim EobSsn20 As Integer 'year number
        Dim EobSsn2 As Integer 'sequence
        Dim EobYearNo As String
        Dim EobSeqNo2 As String '2nd part of link key sequence number in yearno
        Dim EobDetSeqNo As String 'Eob detail sequence number
        ''' <summary>
        ''' Unlike most of the other fields, the audit date is held as a Date, while the audit time
        ''' is held as an Integer.
        ''' </summary>
        Dim EobAuditDate As Date 'AUDIT DATE
        Dim EobAuditTime As Integer 'AUDIT TIME HHMMSS99
        Dim EobAuditId As String 'AUDIT USER ID

        Dim EobBonusCode As String 'Bonus code
        Dim EobBonusType As String 'Bonus rate type (P)ercent (A)mount
        Dim EobRule As String 'Legacy rule number id="RU"
        Dim EobProrateFlag As String 'Prorate rate type (P)ercent (A)mount
        Dim EobUseFteFlag As String 'Use Fte flag
        Dim EobPayrollLoadFlag As String 'Payroll load flag
        Dim EobDPFlag As String 'Do Not Pay flag If "D" then Do NOT Pay any of the ASN Bonuses
        Dim EobFlagsRfu As String
        Dim EobPayBonusCode As String 'Pay bonus code
        Dim EobLevel As Integer 'level entered as 1 means primary bonus code; 2 = Quals bonus - no of grids
        ''' <summary>
        ''' Percent, amount, projection and payroll amount are Doubles and start at 0 in a
        ''' default-initialised structure.
        ''' </summary>
        Dim EobPercent As Double 'Output percent
        Dim EobAmount As Double
        Dim EobProjection As Double 'Output projection Actual dollar amount
        Dim EobPayrollAmount As Double 'Output payroll amount
        Dim EobRfu As String 'Rfu fields filler

#Region "Constructors & Shared Functions"
        'Constructors
        Public Sub New(dummy As String)

            ' The value of dummy is ignored. The parameter exists because a Visual Basic structure
            ' cannot declare a parameterless Sub New. A structure made without this constructor
            ' keeps Tag and ExtraData as Nothing.
            Me.Tag = New Object
            ' Because the structure is a value type, a copy of it shares this same Dictionary
            ' instance. Changes made through one copy show in every copy, while IsDirty is copied
            ' independently.
            Me.ExtraData = New Dictionary(Of String, Object)

        End Sub

#End Region '  Constructors & Shared Functions
        ''' <summary>
        ''' Returns the marshalled record width for a data format. It uses the QDBI layout when the
        ''' name is "QDBI" and the HP layout otherwise.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim sSize As Integer

            ' The name is trimmed and upper-cased before the match, so "qdbi" also counts as
            ' "QDBI". Any other value, including Nothing or an empty string, returns the HP
            ' layout size instead.
            If Trim(UCase(DataFormatString)) = "QDBI" Then

                Try
                    ' SizeOf measures the layout of the boxed value's type, so the shared
                    ' instance's contents do not affect the result.
                    sSize = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                Catch XP As Exception
                    ' Reports the failure in a modal dialog, then rethrows it as an
                    ' ApplicationException labelled GetSizeQDBI.
                    Call MsgBox("Error in GetSizeQDBI." & "  Class>PERPAY and structure>D_PC_ASN_BONUS." & "  message>" & XP.Message.ToString & "<stacktrace>" & XP.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI." & "  Class>PERPAY and structure>D_PC_ASN_BONUS." & "  message>" & XP.Message.ToString & "<stacktrace>" & XP.StackTrace.ToString)
                End Try

            Else

                Try
                    ' This branch handles every format name that is not "QDBI". Trimming applies
                    ' only after UCase, so " qdbi " still matches the branch above.
                    sSize = Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                Catch XP As Exception
                    ' The label in this branch reads GetSizeMPE, although it measures the HP
                    ' layout. Callers searching logs should match on that text.
                    Call MsgBox("Error in GetSizeMPE." & "  Class>PERPAY and structure>D_PC_ASN_BONUS." & "  message>" & XP.Message.ToString & "<stacktrace>" & XP.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE." & "  Class>PERPAY and structure>D_PC_ASN_BONUS." & "  message>" & XP.Message.ToString & "<stacktrace>" & XP.StackTrace.ToString)
                End Try

            End If

            ' Both catches rethrow, so this line is reached only after one of the SizeOf calls has
            ' assigned sSize.
            Return sSize

        End Function

    End Structure 'D_PC_ASN_BONUS

#End Region '  "D_PC_ASN_BONUS" 

#End Region

#End Region

End Class
