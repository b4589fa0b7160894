#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary
Option Infer Off

#End Region

#Region "Imports Statements"

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

#End Region

Partial Public Class PERPAY

#Region "Structures"

    Partial Public Structure D_PAY_PAYMENT
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct
            'From HP "STORAGE-DEFINITION"
            '01  MP-PPP-KEY.                                $TELTANOR-HIDE.
            '    05  MP-PPP-PPO-DI-SSN.                     $TELTANOR-HIDE.
            '        10  MP-PPP-PPO-DI-SSN-DI       PIC X(3).$TELTANOR.
            '        10  MP-PPP-PPO-DI-SSN-SSN      PIC 9(9).$TELTANOR-HIDE.
            '    05  MP-PPP-PPO-YR-NO               PIC 9(4).$TELTANOR-HIDE.
            '    05  MP-PPP-AUDIT-DATE              PIC 9(8).$TELTANOR-HIDE.
            '    05  MP-PPP-AUDIT-TIME              PIC 9(8).$TELTANOR-HIDE.
            '    05  MP-PPP-AUDIT-ID                PIC X(8).$TELTANOR-HIDE.
            '    05  MP-PPP-POSITION                PIC S9(5).$TELTANOR-HIDE.
            '    05  MP-PPP-CONTRACT-TYPE           PIC X(2).$TELTANOR-HIDE.
            '    05  MP-PPP-CONTRACT-NUM            PIC X(4).$TELTANOR-HIDE.
            '    05  MP-PPP-CONTRACT-EVENT          PIC X(4).$TELTANOR-HIDE.
            '    05  MP-PPP-SEQ-NO                  PIC 9(2).$TELTANOR-HIDE.
            '01  MP-PPP-DATA.                                  $TELTANOR-HIDE.
            '    05  MP-PPP-RATE                    PIC 9(4)V9(3).$TELTANOR-HIDE.
            '    05  MP-PPP-UNITS                   PIC 9(4)V9(3).$TELTANOR-HIDE.
            '    05  MP-PPP-RATE-TYPE               PIC X.         $TELTANOR-HIDE.
            '    05  MP-PPP-UNIT-TYPE               PIC X.         $TELTANOR-HIDE.
            '    05  MP-PPP-PAY-TYPE                PIC X(4).      $TELTANOR-HIDE.
            '    05  MP-PPP-STA-DED-PROFILE         PIC X(6).      $TELTANOR-HIDE.
            '    05  MP-PPP-PAY-SCHEDULE            PIC X(6).      $TELTANOR-HIDE.
            '    05  MP-PPP-PAYROLL-BEG             PIC 9(2).      $TELTANOR-HIDE.
            '    05  MP-PPP-PAYROLL-END             PIC 9(2).      $TELTANOR-HIDE.
            '    05  MP-PPP-RET-BASE                PIC S9(7)V99.  $TELTANOR-HIDE.
            '    05  MP-PPP-RET-CODES.                             $TELTANOR-HIDE.
            '        10  MP-PPP-RET-CODE OCCURS 7 TIMES PIC X.     $TELTANOR-HIDE.
            '    05  MP-PPP-DATE-BEGIN              PIC 9(8).      $TELTANOR-HIDE.
            '    05  MP-PPP-DATE-END                PIC 9(8).      $TELTANOR-HIDE.
            '    05  MP-PPP-CONTRACT-PAY            PIC S9(8)V99.  $TELTANOR-HIDE.
            '    05  MP-PPP-CONTROL-CNTL            PIC X(2).      $TELTANOR-HIDE.
            '    05  MP-PPP-CONTRACT-ADJ            PIC S9(8)V99.  $TELTANOR-HIDE.
            '    05  MP-PPP-WORK-SCHED              PIC X(4).      $TELTANOR-HIDE.
            '    05  MP-PPP-USER-FIELD              PIC X(6).      $TELTANOR-HIDE.
            '    05  MP-PPP-OVERTIME-RATES.                        $TELTANOR-HIDE.
            '        10  MP-PPP-OVERTIME-RATE PIC 9(6)V99 OCCURS 2 $TELTANOR.
            '    05  MP-PPP-ACTIVE                  PIC X(1).      $TELTANOR-HIDE.
            '    05  MP-PPP-DISPOSITION             PIC X(1).      $TELTANOR-HIDE.
            '    05  MP-PPP-SUI                     PIC X(1).      $TELTANOR-HIDE.
            '    05  MP-PPP-BEN                     PIC X(1).      $TELTANOR-HIDE.
            '    05  MP-PPP-FICA-GROUP              PIC X(1).      $TELTANOR-HIDE.
            '    05  MP-PPP-POS-FLAG                PIC X(1).      $TELTANOR-HIDE.
            '    05  MP-PPP-OVERTIME-TYPE           PIC X(1).      $TELTANOR-HIDE.
            '    05  MP-PPP-PU                      PIC X(1).      $TELTANOR-HIDE.
            '    05  MP-PPP-SOURCE                  PIC X(1).      $TELTANOR-HIDE.
            '    05  MP-PPP-COPIED                  PIC X(1).      $TELTANOR-HIDE.
            '    05  MP-PPP-RET-OVER-ADJ            PIC X(1).      $TELTANOR-HIDE.
            '    05  MP-PPP-PPPCALC-OVERRIDE        PIC X(1).      $TELTANOR-HIDE.
            '    05  MP-PPP-MF                      PIC 9(4)V9(4)  $TELTANOR.
            '    05  MP-PPP-STATE-MIN-SAL           PIC 9(6)V99    $TELTANOR-HIDE.
            '    05  PPP-FTD-ACCRUED-AMOUNT         PIC S9(8)V99   $TELTANOR-HIDE.
            '    05  PPP-FTD-EARNED-AMOUNT          PIC S9(8)V99   $TELTANOR-HIDE.

            ''' <summary>
            ''' Converts a string to a Unicode byte array.
            ''' </summary>
            ''' <param name="str">The current Unicode string.</param>
            ''' <returns>A Unicode byte array</returns>
            ''' <remarks>
            ''' Code must check for any chars above charCode 128 and if found,
            ''' a ? is substituted in the string. This changes the string
            ''' size in character representation but preserves the actual
            ''' byte length.
            ''' </remarks>
            ''' <history>
            ''' 	[STANDARD]	6/29/2005	Created
            ''' </history>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    'create a unicode byte array
                    Dim encoding As New System.Text.UnicodeEncoding
                    ' UnicodeEncoding writes UTF-16 little-endian with two bytes per character and
                    ' no byte order mark. For example, "AB" becomes 41 00 42 00, so the result is
                    ' twice the string's length. A Nothing str throws ArgumentNullException, which
                    ' the catch below reports.
                    Return encoding.GetBytes(str)

                Catch ex As System.Exception
                    ' Shows a modal message box and waits for it to be dismissed before
                    ' rethrowing. Callers then see an ApplicationException whose message holds the
                    ' original message and stack trace text. The original exception object is not
                    ' attached as InnerException. Every catch in these structures follows the same
                    ' pattern.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function ' StringToByteArray

        End Structure

        ''' <summary>
        ''' Fixed-width record image: each field is a Char array marshaled inline, in declaration
        ''' order, with its SizeConst as its width. Under the structure's default ANSI marshaling
        ''' each Char takes one byte and nothing pads between fields. The record is therefore 228
        ''' bytes: the key group fills offsets 0 to 57 and the data group runs from 58 to 227.
        ''' Widths come from SizeConst, not from the picture clause quoted beside each field.
        ''' Adding, removing, reordering or resizing a field shifts every later offset and the total
        ''' size.
        ''' </summary>
        Private Structure QDBIStruct
            'From DMS "NEURON"
            '01  MP-PPP-KEY.                                $TELTANOR-HIDE.
            '    05  MP-PPP-PPO-DI-SSN.                     $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> _
            Friend PppDiSsn() As Char '        10  MP-PPP-PPO-DI-SSN-DI       PIC X(3).$TELTANOR-HIDE.
            ''' <summary>
            ''' The SSN starts at offset 3, directly after the three DI characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> _
            Friend PppSsn() As Char '        10  MP-PPP-PPO-DI-SSN-SSN      PIC 9(9).$TELTANOR-HIDE.
            '    05  MP-PPP-PPO-YEAR-NO             PIC 9(4).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PppYrNo() As Char
            '    05  MP-PPP-AUDIT-DATE              PIC 9(8).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend PppAuditDate() As Char
            '    05  MP-PPP-AUDIT-TIME              PIC 9(8).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend PppAuditTime() As Char
            '    05  MP-PPP-AUDIT-ID                PIC X(8).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend PppAuditId() As Char
            '    05  MP-PPP-POSITION                PIC S9(5).     $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend PppPosition() As Char
            '    05  MP-PPP-CONTRACT-TYPE           PIC X(2).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend PppContractType() As Char
            '    05  MP-PPP-CONTRACT-NUM            PIC X(4).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PppContractNum() As Char
            '    05  MP-PPP-CONTRACT-EVENT          PIC X(4).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PppContractEvent() As Char
            '    05  MP-PPP-SEQ-NO                  PIC 9(2).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend PppSeqNo() As Char

            '01  MP-PPP-DATA.                                  $TELTANOR-HIDE.
            '    05  MP-PPP-RATE                    PIC 9(4)V9(3). $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend PppRate() As Char
            '    05  MP-PPP-UNITS                   PIC 9(4)V9(3). $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend PppUnits() As Char
            '    05  MP-PPP-RATE-TYPE               PIC X.         $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PppRateType() As Char
            '    05  MP-PPP-UNIT-TYPE               PIC X.         $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PppUnitType() As Char
            '    05  MP-PPP-PAY-TYPE                PIC X(4).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PppPayType() As Char
            '    05  MP-PPP-STA-DED-PROFILE         PIC X(6).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend PppStaDedProfile() As Char
            '    05  MP-PPP-PAY-SCHEDULE            PIC X(6).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend PppPaySchedule() As Char
            '    05  MP-PPP-PAYROLL-BEG             PIC 9(2).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend PppPayrollBeg() As Char
            '    05  MP-PPP-PAYROLL-END             PIC 9(2).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend PppPayrollEnd() As Char

            '    05  MP-PPP-RET-BASE                PIC S9(7)V99.  $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend PppRetBase() As Char
            '    05  MP-PPP-RET-CODES.                             $TELTANOR-HIDE.
            '        10  MP-PPP-RET-CODE OCCURS 7 TIMES PIC X.     $TELTANOR-HIDE.
            '            (when sent up to QSI object, these will be packed into a single value)
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend PppRetCodes() As Char

            '    05  MP-PPP-DATE-BEGIN              PIC 9(8).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend PppDateBegin() As Char
            '    05  MP-PPP-DATE-END                PIC 9(8).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend PppDateEnd() As Char
            '    05  MP-PPP-CONTRACT-PAY            PIC S9(8)V99.  $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend PppContractPay() As Char
            '    05  MP-PPP-CONTROL-CNTL            PIC X(2).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend PppControlCtrl() As Char
            '    05  MP-PPP-CONTRACT-ADJ            PIC S9(8)V99.  $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend PppContractAdj() As Char
            '    05  MP-PPP-WORK-SCHED              PIC X(4).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PppWorkSched() As Char
            '    05  MP-PPP-USER-FIELD              PIC X(6).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend PppUserField() As Char

            '    05  MP-PPP-OVERTIME-RATES.                        $TELTANOR-HIDE.
            '        10  MP-PPP-OVERTIME-RATE PIC 9(6)V99 OCCURS 2 $TELTANOR-HIDE.
            '            (when sent up to QSI object, these will be packed into separate members)
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend PppOvertimeRate1() As Char
            ''' <summary>
            ''' Each overtime rate takes its own 8 characters, at offsets 176 and 184, in place of
            ''' the copybook's OCCURS 2 group.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend PppOvertimeRate2() As Char
            '    05  MP-PPP-ACTIVE                  PIC X(1).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PppActive() As Char
            '    05  MP-PPP-DISPOSITION             PIC X(1).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PppDisposition() As Char
            '    05  MP-PPP-SUI                     PIC X(1).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PppSui() As Char
            '    05  MP-PPP-BEN                     PIC X(1).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PppBen() As Char
            '    05  MP-PPP-FICA-GROUP              PIC X(1).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PppFicaGroup() As Char
            '    05  MP-PPP-POS-FLAG                PIC X(1).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PppPosFlag() As Char
            '    05  MP-PPP-OVERTIME-TYPE           PIC X(1).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PppOvertimeType() As Char
            '    05  MP-PPP-PU                      PIC X(1).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PppPU() As Char
            '    05  MP-PPP-SOURCE                  PIC X(1).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PppSource() As Char
            '    05  MP-PPP-COPIED                  PIC X(1).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PppCopied() As Char
            '    05  MP-PPP-RET-OVER-ADJ            PIC X(1).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PppRetOverAdj() As Char
            '    05  MP-PPP-PPPCALC-OVERRIDE        PIC X(1).      $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PppPppcalcOverride() As Char
            '    05  MP-PPP-MF                      PIC 9(4)V9(4).  $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend PppMf() As Char
            '    05  MP-PPP-STATE-MIN-SAL           PIC 9(6)V99    $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend PppStateMinSalary() As Char
            '    05  PPP-FTD-ACCRUED-AMOUNT         PIC S9(8)V99   $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend PppFtdAccruedAmount() As Char
            '    05  PPP-FTD-EARNED-AMOUNT          PIC S9(8)V99   $TELTANOR-HIDE.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend PppFtdEarnedAmount() As Char

            ''' <summary>
            ''' Function returns the structure as a string.
            ''' </summary>
            ''' <returns>A string representation of the structure</returns>
            ''' <remarks></remarks>
            ''' <history>
            ''' [STANDARD] 6/18/2004    Created
            ''' </history>
            Friend Function AsString() As String
                ' Returns the marshaled record as a string of the same length, one character per
                ' byte, in field order.
                Try
                    'get intPtr for string from pre-allocated HGlobal memory
                    Dim len As Integer = Marshal.SizeOf(Me)
                    ' Sized to len, so the buffer receives the whole marshaled record.
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    ' ptr holds uninitialised memory, and the StructureToPtr call below passes
                    ' True, which asks the marshaler to release whatever the old contents at ptr
                    ' own. With only inline Char arrays there is nothing to release. A field that
                    ' owns memory, such as a String or a pointer, would make that call act on the
                    ' uninitialised bytes.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(len)

                    'copy the structure into the byte array
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' The bytes are copied out before FreeHGlobal, so the returned text never
                        ' refers to the unmanaged block.
                        Marshal.Copy(ptr, byteArray, 0, len)

                        'de-allocate HGlobal memory
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    'return the string
                    Return ByteArrayToString(byteArray)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Function fills a structure from a string.
            ''' </summary>
            ''' <param name="str">The string to be used to fill the structure</param>
            ''' <remarks></remarks>
            ''' <history>
            ''' [STANDARD] 6/18/2004    Created
            ''' </history>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' str is copied out as ANSI text with a terminating null, and PtrToStructure then
                ' reads the full marshaled size (228 bytes) from that copy. A shorter str is first
                ' padded with spaces to that size. The bytes are laid onto the fields in declaration
                ' order. Me is left unchanged; the filled record exists only as the return value.
                ' Text from AsString comes back as the same bytes only when each character
                ' converts back to the byte it came from.
                Try
                    'get the length of the structure
                    Dim len As Integer = Marshal.SizeOf(Me)

                    'get pointer to unmanaged memory of length len
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))

                    'marshal data from pointer to object (to property struct)
                    Dim newStruct As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)

                    'free HGlobal memory
                    Marshal.FreeHGlobal(ptr)

                    'Return
                    Return newStruct
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'FromString

            ''' <summary>
            ''' Converts a byte array to a string, one character per byte.
            ''' </summary>
            ''' <param name="byteArray">The bytes to be converted</param>
            ''' <remarks>
            ''' If the byte array is Nothing, a string of spaces the size of the structure is returned.
            ''' </remarks>
            ''' <history>
            ''' 	[STANDARD]	6/29/2005	Created
            ''' </history>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                ' Every byte becomes exactly one character, so a 228-byte array gives a
                ' 228-character string and an empty array gives an empty string.
                Try
                    'set up size string
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' A missing array yields a blank record: spaces to the marshaled size of
                        ' sQDBIInt.
                        Return New [String](CChar(Space(1)), size)
                    Else
                        ' Allocate the StringBuilder
                        Dim retStrBuilder As New System.Text.StringBuilder

                        ' Copy the bytes into the StringBuilder
                        For Each aChar As Byte In byteArray
                            ' Bytes 0 to 127 become the same ASCII characters. Higher bytes go
                            ' through Chr, which decodes them with the current culture's ANSI code
                            ' page, so their characters depend on the machine's settings.
                            retStrBuilder.Append(Chr(CInt(aChar)))
                        Next

                        ' Return it as one big String
                        Return retStrBuilder.ToString
                    End If
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'ByteArrayToString

            ''' <summary>
            ''' Converts a string to a Unicode byte array.
            ''' </summary>
            ''' <param name="str">The current Unicode string.</param>
            ''' <returns>A Unicode byte array</returns>
            ''' <remarks>
            ''' Code must check for any chars above charCode 128 and if found,
            ''' a ? is substituted in the string. This changes the string
            ''' size in character representation but preserves the actual
            ''' byte length.
            ''' </remarks>
            ''' <history>
            ''' 	[STANDARD]	6/29/2005	Created
            ''' </history>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try

                    'create a unicode byte array
                    Dim encoding As New System.Text.UnicodeEncoding
                    ' Same conversion as in HPStruct: two bytes per character, so a 228-character
                    ' record string becomes 456 bytes.
                    Return encoding.GetBytes(str)

                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function ' stringToByteArray

        End Structure

    End Structure

    Partial Public Structure D_PAY_POSITION
        Implements IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public PpoDiSsn As String
        Public PpoSsn0 As Integer
        Public PpoSsn As Integer
        Public PpoYrNo As String
        Public PpoSeqNo As Integer
        Public PpoPosSeqNo As Integer
        Public PpoJobCode As Integer
        Public PpoContractType As String
        Public PpoContractNo As String
        Public PpoContractRev As String
        Public PpoContractEvent As String
        Public PpoSched As String
        Public PpoRange As String
        Public PpoStep As String
        Public PpoDaysYear As Double
        Public PpoHoursDay As Double
        Public PpoMonthsYear As Double
        Public PpoFte As Double
        Public PpoWorkCalendar As String
        Public PpoWorkLocation As String
        Public PpoBuNo As String
        Public PpoClass As String
        Public PpoLinkage As String
        Public PpoDateStart As System.DateTime
        Public PpoDateEnd As System.DateTime
        Public PpoPayBase As Double
        Public PpoRetBase As Double
        Public PpoPayBonus As Double
        Public PpoRetBonus As Double
        Public PpoPayBonusAddtl As Double
        Public PpoRetBonusAddtl As Double
        Public PpoPayBonusPercent As Double
        Public PpoPayBonusPercentAmt As Double
        Public PpoRetBonusPercentAmt As Double
        <ArraySize(9)> _
        Public PpoBonusCode() As String
        <ArraySize(9)> _
        Public PpoBonusPay() As Double
        <ArraySize(9)> _
        Public PpoBonusRet() As Double
        Public PpoActive As String
        Public PpoPayBaseOver As String
        Public PpoRetBaseOver As String
        Public PpoManualCompute As String
        Public PpoRfuFlags As String
        Public PpoRateHr As Double
        Public PpoRateDa As Double
        Public PpoPositNoDoNotUse As Integer
        <ArraySize(9)> _
        Public PpoBonusRateType() As String
        <ArraySize(7)> _
        Public PpoFteCode() As String
        Public PpoCellType As String
        Public PpoCellValue As Double
        Public PpoRfu As String
        Public PpoAuditId As String
        Public PpoAuditDate As System.DateTime
        Public PpoAuditTime As Integer

        ''' <summary>
        ''' Shared, so all D_PAY_POSITION values use one instance of each layout. GetSize only
        ''' measures them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Visual Basic does not allow a parameterless constructor on a structure, so this argument
        ''' only selects this constructor and is never read. A value made with New D_PAY_POSITION()
        ''' or a plain Dim leaves Tag, ExtraData and every array as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
            ' An upper bound of 9 gives ten elements, indexes 0 to 9. PpoFteCode below gets eight,
            ' indexes 0 to 7.
            PpoBonusCode = New String(9) {}
            PpoBonusPay = New Double(9) {}
            PpoBonusRet = New Double(9) {}
            PpoBonusRateType = New String(9) {}
            PpoFteCode = New String(7) {}
        End Sub

        ''' <summary>
        ''' The name is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects the QDBI
        ''' layout. An empty string and Nothing return the HP layout's size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf depends only on the layout, not on field contents, so the
                    ' unfilled shared instance still gives the record width.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_POSITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

#End Region

End Class
