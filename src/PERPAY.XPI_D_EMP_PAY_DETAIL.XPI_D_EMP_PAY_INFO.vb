Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QDBShared

Partial Public Class PERPAY
    Partial Public Structure XPI_D_EMP_PAY_DETAIL
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Sequential layout with Pack:=1 places the fields back to back in declaration order
        ''' with no padding. CharSet.Ansi marshals each Char as one byte. So each field's offset
        ''' is the sum of the SizeConst values above it, and the whole record is 544 bytes.
        ''' Adding, removing, reordering or resizing any field moves every later offset and
        ''' changes that length. AsString, FromString and any text already stored all depend on
        ''' it.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)> _
        Private Structure QDBIStruct
            ''' <summary>
            ''' PietDiSsn covers offsets 0-2, PietYrNo 3-6, PietId 7-10 and PietSsn2 11-19.
            ''' Arrays read back through PtrToStructure always have exactly SizeConst elements.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PietDiSsn() As Char                              'fld nbr   1   //'                Dist&Ssn for Pseudo Id only.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PietYrNo() As Char                               'fld nbr   2   //'                Split year & number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PietId() As Char                                 'fld nbr   3   //'                Pseudo Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PietSsn2() As Char                               'fld nbr   4   //'                Actual Ssn
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PietSeq() As Char                                'fld nbr   5   //'                Sequence
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PietSeqNo() As Char                              'fld nbr   6   //'                Sequence Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PietJobNo() As Char                              'fld nbr   7   //'                Dependent on seq
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietPayType() As Char                            'fld nbr   8   //'                S=Semi M=Monthly
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietPayType2() As Char                           'fld nbr   9   //'                H=Hourly s=salary h=hourly d=daily
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietPayRate() As Char                            'fld nbr  10   //'                Rate of pay (hrly&dly only)
            ''' <summary>
            ''' Kept as 8 characters of text; nothing in this structure converts it to a number.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietPctWorked() As Char                          'fld nbr  11   //'                Percentage worked when part time
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietRetCode() As Char                            'fld nbr  12   //'                Retirement Code
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietRetOvCode() As Char                          'fld nbr  13   //'                Retirement override code.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietContCode() As Char                           'fld nbr  14   //'                Employer contribute code
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietContCode2() As Char                          'fld nbr  15   //'                Continued from piet-cont-code
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PietSpCode() As Char                             'fld nbr  16   //'                Special codes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PietPayFreq() As Char                            'fld nbr  17   //'                Pay Frequency
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietAssignDate() As Char                         'fld nbr  18   //'                Assignment effective date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietFund() As Char                               'fld nbr  19   //'                MPE Fund
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietObject() As Char                             'fld nbr  20   //'                MPE Object
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietProgram() As Char                            'fld nbr  21   //'                MPE Program
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietLocation() As Char                           'fld nbr  22   //'                MPE Location
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PietAdjPayCode_1() As Char                       'fld nbr  23   //'                Adjust pay code
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PietAdjPayCode_2() As Char                       'fld nbr  24   //'                Adjust pay code
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PietAdjPayCode_3() As Char                       'fld nbr  25   //'                Adjust pay code
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietAdjUnits_1() As Char                         'fld nbr  26   //'                Adjust units
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietAdjUnits_2() As Char                         'fld nbr  27   //'                Adjust units
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietAdjUnits_3() As Char                         'fld nbr  28   //'                Adjust units
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietAdjAmount_1() As Char                        'fld nbr  29   //'                Adjust amount
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietAdjAmount_2() As Char                        'fld nbr  30   //'                Adjust amount
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietAdjAmount_3() As Char                        'fld nbr  31   //'                Adjust amount
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietGross() As Char                              'fld nbr  32   //'                Output
            ''' <summary>
            ''' PietPrimeJob starts at offset 162, right after the 8-character PietGross.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PietPrimeJob() As Char                           'fld nbr  33   //'                Primary job number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PietUicCode() As Char                            'fld nbr  34   //'                Unemployment Insurance Code
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PietMemberCode() As Char                         'fld nbr  35   //'                Bargaining Code
            ''' <summary>
            ''' PietPseudoCode spans offsets 170-193, and PietAcctclass follows at 194-243.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend PietPseudoCode() As Char                        'fld nbr  36   //'                Pseudo Code for Pl/1 process
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PietAcctclass() As Char                         'fld nbr  37   //'                First pos long id second short, commas between
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PietPositNo() As Char                            'fld nbr  38   //'                Position number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietPseudoErrFlag() As Char                      'fld nbr  39   //'                Error flag for pseudo codes
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietPositionErrFlag() As Char                    'fld nbr  40   //'                Error flag for position
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietMiscFlag_1() As Char                         'fld nbr  41   //'                Flag to indicate something unusual
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietMiscFlag_2() As Char                         'fld nbr  42   //'                Flag to indicate something unusual
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietMiscFlag_3() As Char                         'fld nbr  43   //'                Flag to indicate something unusual
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietMiscFlag_4() As Char                         'fld nbr  44   //'                Flag to indicate something unusual
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietMiscFlag_5() As Char                         'fld nbr  45   //'                Flag to indicate something unusual
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietMiscFlag_6() As Char                         'fld nbr  46   //'                Flag to indicate something unusual
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietMiscFlag_7() As Char                         'fld nbr  47   //'                Flag to indicate something unusual
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietMiscFlag_8() As Char                         'fld nbr  48   //'                Flag to indicate something unusual
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietMiscFlag_9() As Char                         'fld nbr  49   //'                Flag to indicate something unusual
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PietMiscFlag_10() As Char                        'fld nbr  50   //'                Flag to indicate something unusual
            ''' <summary>
            ''' At 12 characters this is wider than the other amounts; it spans offsets 262-273.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PietSumdefAmt() As Char                         'fld nbr  51   //'                Summer Deferred amount
            ''' <summary>
            ''' The 24 benefit amounts of 8 characters each fill offsets 274-465 as one
            ''' contiguous block.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_1() As Char                           'fld nbr  52   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_2() As Char                           'fld nbr  53   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_3() As Char                           'fld nbr  54   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_4() As Char                           'fld nbr  55   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_5() As Char                           'fld nbr  56   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_6() As Char                           'fld nbr  57   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_7() As Char                           'fld nbr  58   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_8() As Char                           'fld nbr  59   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_9() As Char                           'fld nbr  60   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_10() As Char                          'fld nbr  61   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_11() As Char                          'fld nbr  62   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_12() As Char                          'fld nbr  63   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_13() As Char                          'fld nbr  64   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_14() As Char                          'fld nbr  65   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_15() As Char                          'fld nbr  66   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_16() As Char                          'fld nbr  67   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_17() As Char                          'fld nbr  68   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_18() As Char                          'fld nbr  69   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_19() As Char                          'fld nbr  70   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_20() As Char                          'fld nbr  71   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_21() As Char                          'fld nbr  72   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_22() As Char                          'fld nbr  73   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_23() As Char                          'fld nbr  74   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietBenAmt_24() As Char                          'fld nbr  75   //'                Benefit Amount Table to beh Extracted
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietRetEarn() As Char                            'fld nbr  76   //'                Retirement Eligible Earnings.
            ''' <summary>
            ''' These 46 characters keep the audit fields at offsets 520, 528 and 536, ending
            ''' the record at 544; resizing them changes the record length.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=46)> Friend PietRfu() As Char                                'fld nbr  77   //'                RFU
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietAuditDate() As Char                          'fld nbr  78   //'                VC Audit Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietAuditTime() As Char                          'fld nbr  79   //'                VC Audit Time
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PietAuditId() As Char                            'fld nbr  80   //'                VC Audit Id

            'SOURCE FILE:  ZKSCPD0.CPY ************************************************'
            '*Used in XCPI*'
            '*SEE ALSO ZKSCPI0.CPY'
            '*PIET-DI-SSN  3 CHARACTER CHAR(3)'
            '*PIET-YR-NO  3+ CHAR(1,GROUP(PIET-DI-SSN PIET-YR-NO))'
            '*PIET-ID   CHAR(4,AUX(AUX-PIET-ID))'
            '*PIET-SSN   CHAR(1,GROUP(PIET-SEQ? PIET-SEQ-NO?);FORMAT(OVERLAY))'
            '*PIET-SSN-2  9 CHARACTER CHAR(9,ALT(PIET-SSN))'
            '*PIET-SEQ   NUL 2 ALPH CHAR(2,DEFAULT(''  ''))'
            '*PIET-SEQ-NO  NUL NUM  CHAR(2,OVERLAY,DEFAULT(''00''))'
            '*PIET-JOB-NO'
            '**Retirement code'
            'PIET-PAY-TYPE'
            '*New Pay rate field.  E=Salary A=Hourly'
            '*C/OBOL.  It is the FIPPS 6.'
            'PIET-PAY-RATE(PIET-RET-OV-CODE)'
            'PIET-PCT-WORKED  4 + 4 PRECISION  NUM,FORMAT(SCALE=4,FORMATCHAR=''.'')'
            'PIET-RET-OV-CODE'
            'PIET-CONT-CODE'
            'PIET-CONT-CODE-2'
            'PIET-SP-CODE'
            'PIET-PAY-CODES'
            'PIET-PAY-FREQ'
            'PIET-ASSIGN-DATE'
            'PIET-FUND'
            'MPE FUND &ORG'
            '*PIET-OBJECT   CHAR(4,DEFAULT(''0000''))'
            'MPE OBJECT'
            'PIET-PROGRAM  &ORG'
            'MPE PROGRAM'
            'PIET-LOCATION  NOT USED'
            'MPE LOCATION'
            'PIET-ADJ-PAY-CODE  '
            'EXPENSE UNITS'
            'PIET-ADJ-UNITS'
            'ADJUST AMOUNT - EFFECT ON SUPER'
            'GROSS'
            'PIET-PRIME-JOB  EXPAND by 3'
            'Primary Job Number'
            'PIET-UIC-CODE'
            'Member Code'
            'PIET-MEMBER-CODE'
            'PIET-PSEUDO-CODE'
            'PIET-ACCTCLASS'
            'PIET-POSIT-NO  6+ CHAR(6,GROUP(PIET-POSIT-DIST PIET-POSIT-NO);FORMAT(OVERLAY))'
            'PIET-PSEUDO-ERR-FLAG'
            'PIET-POSITION-ERR-FLAG'
            'Bargaining Exclude Flag'
            'Re-employed Flag'
            'PIET-BEN-AMT  NUM  CHAR(8,FILL,OCCURS(16),ARRAY(BEN-AMT-TBL))'

            Friend Function AsString() As String
                ' Produces the record as text, one character per byte, so the returned string
                ' is as long as the marshaled record (544 characters).
                Try
                    ' Marshal.SizeOf measures the unmanaged layout, not the managed structure,
                    ' so the buffer and the unmanaged block are both exactly the record
                    ' length.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim buffer(Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged block is released right after the bytes are copied out;
                    ' nothing returned points into it.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    ' Each Char array is converted to ANSI bytes and written at its field's
                    ' fixed offset.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, buffer, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(buffer)
                Catch ex As Exception
                    ' The dialog is modal and blocks until dismissed, and the
                    ' ApplicationException is raised afterwards regardless. The original
                    ' message and stack trace reach callers only as text in its message, not
                    ' as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds and returns a new record from text; Me is left unchanged. A shorter str is
            ''' first padded with spaces to the 544 characters of a full record, one character per
            ''' byte. Characters past 544 are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Marshal.SizeOf(Me)
                    ' The ANSI copy has one byte per character plus a terminating zero, so a
                    ' 544-character string gives a 545-byte block.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure reads exactly Marshal.SizeOf bytes from the start of the
                    ' block and splits them at the fixed field offsets.
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    ' The returned record holds its own managed arrays, so the block can be
                    ' freed before returning.
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into one character, so the string length equals the array
            ''' length. An empty array gives an empty string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A Nothing array yields a blank record, Marshal.SizeOf(sQDBIInt) spaces
                    ' long, rather than Nothing or an empty string.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If

                    Dim sba As String = ""
                    For Each b As Byte In byteArray
                        ' Chr gives bytes 0-127 the character with the same code; higher bytes
                        ' depend on the current code page. Zero bytes stay in the string as
                        ' Chr(0), so the length is never shortened.
                        sba &= Chr(b).ToString()
                    Next

                    Return sba
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
    Partial Public Structure XPI_D_EMP_PAY_INFO
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' A structure made with the default constructor, or left as Nothing, has Tag and
        ''' ExtraData set to Nothing; only New(dummy) creates them. Copies of the structure
        ''' share the same Tag object and ExtraData dictionary, while IsDirty and the value
        ''' fields are copied separately.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        Public PieiDiSsn As String                     'Dist/Ssn for Pseudo Id only.
        Public PieiSsn0 As String                      '2*Temp at this point in time but may show up later

        Public PieiSsn As String                       '4 Actual social security number

        Public PieiDistNo As String                    '2*Distributed Payr Distribution Num.

        Public PieiYearNo As String                    '1*Distributed Payr Year Code From Key.

        Public PieiDiNo2 As String                     '2*Distributed Payr Distribution Num.
        Public PieiYrNo2 As String                     '1*Distributed Payr Year Code From Key.
        Public PieiId2 As String                       '3*ID from pseudo key.

        '*At this point I have consolidated some fields.
        Public PieiDiNo As String                      '2*Distributed Payr Distribution Num.
        Public PieiYrNo As String                      '1*Distributed Payr Year Code From Key.
        Public PieiId As String                        '3*ID from pseudo key.

        Public PieiSsn02 As String
        Public PieiSsn2 As String

        Public PieiSeq As String                       '2*Sequence code.

        Public PieiGross As Double                     '4*Regular payment gross.
        Public PieiFedTax As Double                    '4*Federal income tax.
        Public PieiStateTax As Double                  '4*State income tax.
        Public PieiOasdi As Double                     '4*Oasdi employee contributions.   *** QX2DM200.cbl PIDT-OASDI.  Changed for coSt to real. five digit amount because of reasonableness check on input.
        Public PieiOasdiGross As Double                '4*Oasdi gross income.
        Public PieiMedicareCode As String              '*Medicare indicator.
        Public PieiMedicare As Double                  '4*Medicare employee contributions.
        Public PieiMedicareGross As Double             '4*Medicare gross income.
        Public PieiRetCode As String                   '*Retirement program indicator.
        Public PieiRetire As Double                    '4*Retirement employee contributions.
        Public PieiRetireGross As Double               '4*Retirement gross income.
        Public PieiRetDef As Double                    '4*Retirement deferred.
        Public PieiRetAdjCode1 As String               '*Retirement CoSt Of Living Allowance cd.
        Public PieiRetAdjCode2 As String               '*Retirement CoSt Of Living Allowance cd.
        Public PieiRetAdj As Double                    '4*Retirement CoSt Of Living Allowance.
        Public PieiRetRedepCode As String              '*Retirement Redeposit code.
        Public PieiRetRedep As Double                  '4*Retirement Redeposit amount.

        Public PieiSdi As Double                       '4*SDI withholding.
        Public PieiSdiGross As Double                  '4*State gross income.
        Public PieiEic As Double                       '4*Earned income credit.
        Public PieiEmpcCode As String                  '*Employer Contribution Code.
        Public PieiEsa As Double                       '4*Employer Sharing Account
        Public PieiDd As Double                        '4*Direct deposit amount.
        Public PieiSummerDef As Double                 '4*Summer deferred amount.
        Public PieiSurvBen As Double                   '4*Survivors benefit.

        Public PieiNetPay As Double                    '*Total Regular listing.
        Public PieiWrNo As String                      '*Warrant num and Employee name.
        Public PieiRetDedEmpr As Double                '4*Retirement employer paid deductions.
        Public PieiRetAdjEmpr As Double                '4*Retirement employer paid increases.
        Public PieiCtdGross As Double                  '4*Regular payment gross.
        Public PieiCtdFedTax As Double                 '4*Federal income tax.
        Public PieiCtdStateTax As Double               '4*State income tax.
        Public PieiCtdOasdi As Double                  '4*Oasdi employee contributions.
        Public PieiCtdOasdiGross As Double             '4*Oasdi gross income.
        Public PieiCtdMedicare As Double               '4*Medicare employee contributions.
        Public PieiCtdMedicareGross As Double          '4*Medicare gross income.
        Public PieiCtdSdi As Double                    '4*SDI employee contributions.
        Public PieiCtdSdiGross As Double               '4*State gross income.
        Public PieiCtdRetire As Double                 '4*Retirement employee contributions.
        Public PieiCtdRetireGross As Double            '4*Retirement gross income.
        Public PieiCtdDeferred As Double               '4*Retirement deferred.
        Public PieiCtdEic As Double                    '4*Earned income credit.
        Public PieiCtdEsa As Double                    '4*Employer sharing account.
        Public PieiCtdSurvBen As Double                '4*Survivors benefit.

        '*Regular  NOTE: needs to match with XPP in QSSDSS01.
        Public PieiDatePerEnd As Date                  '4*End of week date first check date for mult payments.
        Public PieiLastName As String                  '*Employee last name.
        Public PieiFirstName As String                 '*Employee first name.
        Public PieiMidInit As String                   '*Employee middle name.

        '******************* ADDRESS FIELDS *****************************************************
        Public PieiStreet As String                    '*Employee street address.
        Public PieiCity As String                      '*Employee city.
        Public PieiState As String                     '*Employee state address.
        Public PieiZipCode As String                   '*Employee zip code.

        '*VC elements
        Public PieiAuditDate As Date                   '4*Audit date.
        Public PieiAuditTime As Integer                '4*Date time.
        Public PieiAuditId As String                   '*Last four digits of terminal number.

        ''' <summary>
        ''' GetSize measures these shared instances. Marshal.SizeOf reports their marshaled byte
        ''' size, which has no relation to the public fields above.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        'SOURCE FILE:  ZKSCPI0.CPY ************************************************'
        '*Used in XCPI*'
        '*SEE ALSO ZKSCPD0.CPY'
        'PIEI-RET-DED-EMPR  4+ NUM PRECISION  CHAR(4,OVERLAY,AUX(AUX-PIEI-RET-DED-EMPR);FORMAT(SCALE=2,FORMATCHAR=''.''))'
        'EMPLOYEE NAME,NO MIDDLE INIT   OUTPUT'
        'PIEI-REDEPOSIT  EXPANDED BY 2 CHAR?  AND PIEI-SUM-TOT-REDEP   CHAR(6,OVERLAY,AUX(AUX-PIEI-SUM-TOT-REDEP);FORMAT(SCALE=2,FORMATCHAR=''.''))'
        'PIEI-SUM-TOT-REGULAR-NET-PAY  4 + 3 ALPH NUM PRECISION CHAR(6,OVERLAY,AUX(AUX-PIEI-SUM-TOT-REGULAR-NET-PAY);FORMAT(SCALE=2,FORMATCHAR=''.''))'
        'PIEI-SUM-RET-DED-EMPR  4+ NUM PRECISION  CHAR(4,OVERLAY,AUX(AUX-PIEI-SUM-RET-DED-EMPR);FORMAT(SCALE=2,FORMATCHAR=''.''))'
        'PIEI-SUM-REDEPOSIT  EXPANDED BY 2 CHAR?  AND PIEI-SUM-TOT-REDEP   CHAR(6,OVERLAY,AUX(AUX-PIEI-SUM-TOT-REDEP);FORMAT(SCALE=2,FORMATCHAR=''.''))'

        Public Sub New(ByVal dummy As String)
            ' Visual Basic does not allow a Structure to declare a parameterless Sub New, so
            ' the dummy argument only lets callers reach this initializer and is never read.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshaled record length for the named format. "QDBI" gives the sQDBIInt
        ''' size; every other value, including Nothing or an empty string, gives the sHPInt
        ''' size. The result never depends on this instance's data.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    ' The error text names this branch GetSizeMPE, so a failure here is
                    ' reported under that label rather than GetSize.
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure
End Class
