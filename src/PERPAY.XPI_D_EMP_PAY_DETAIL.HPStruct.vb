' Holds the private fixed-width layout of one XPI_D_EMP_PAY_DETAIL record and converts it to and
' from a flat string. Record positions come from field order and each field's declared width.
' FromString copies a record string into unmanaged memory and marshals it into the fields.
' AsString does the reverse: it marshals the fields into unmanaged memory, copies the bytes out
' and turns each byte into one character through ByteArrayToString. Each method that fails shows a
' message box, then throws an ApplicationException that carries the message and stack trace text.
Imports System
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text


Partial Public Class PERPAY
    Partial Public Structure XPI_D_EMP_PAY_DETAIL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Class Specific Code"
        ''' <summary>
        ''' Sequential layout makes field order the record's byte order, so inserting, removing,
        ''' reordering or resizing a field shifts every later position. For example, PietSsn starts
        ''' at offset 3 (2 + 1) and PietDiNo at offset 12. With the default Ansi character set each
        ''' Char marshals as one byte, so the widths add up to a 374-byte record.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure HPStruct
            ''' <summary>
            ''' Marshaling reads only SizeConst as the field's width. The trailing picture notes are
            ''' never read by code.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PietDiSsn() As Char          '9(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietSsn0() As Char           '9(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend PietSsn() As Char            '9(9)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PietDiNo() As Char           '9(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PietYrNo() As Char           '9(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietId() As Char             '9(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietSsn02() As Char          '9(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend PietSsn2() As Char           '9(9)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PietSeq() As Char            '9(2) '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PietSeqNo() As Char          '9(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietJobNo() As Char          '9(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietPayType() As Char        'x(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietPayType2() As Char       'x(1)
            ''' <summary>
            ''' Offset 40, four positions wide. The width comes from SizeConst, whatever the picture
            ''' note says.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietPayRate() As Char        '9(2).99
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietPctWorked() As Char      '9v999
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietRetCode() As Char        'x(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietRetOvCode() As Char      'x(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietContCode() As Char       'x(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietContCode2() As Char     'x(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PietSpCode() As Char         'x(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PietPayFreq() As Char        'x(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietAssignDate() As Char     '9(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PietFund() As Char           'x(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PietObject() As Char         'x(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PietProgram() As Char        'x(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend PietLocation() As Char       'x(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietAdjPayCode_1() As Char    '9(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietAdjPayCode_2() As Char    '9(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietAdjPayCode_3() As Char    '9(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietAdjUnits_1() As Char     '9v999
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietAdjUnits_2() As Char     '9v999
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietAdjUnits_3() As Char      '9v999
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietAdjAmount_1() As Char     '9(4)v99
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietAdjAmount_2() As Char     '9(4)v99
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietAdjAmount_3() As Char     '9(4)v99
            ''' <summary>
            ''' Offset 128, four positions wide.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietGross() As Char           'S9(5)v99
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietPrimeJob() As Char        '9999
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PietUicCode() As Char        'x(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PietMemberCode() As Char     '99
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend PietPseudoCode() As Char     'x(12)
            ''' <summary>
            ''' Offset 152, 40 positions wide, the widest field in the layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend PietAcctclass() As Char      'x(40)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend PietPositNo() As Char        'x(6)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietPseudoErrFlag() As Char  'x(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietPositionErrFlag() As Char    'x(1)
            ''' <summary>
            ''' The ten single-position flags PietMiscFlag_1 to PietMiscFlag_10 fill offsets 200
            ''' through 209.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietMiscFlag_1() As Char        'x(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietMiscFlag_2() As Char        'x(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietMiscFlag_3() As Char        'x(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietMiscFlag_4() As Char        'x(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietMiscFlag_5() As Char        'x(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietMiscFlag_6() As Char        'x(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietMiscFlag_7() As Char        'x(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietMiscFlag_8() As Char        'x(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietMiscFlag_9() As Char        'x(1)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend PietMiscFlag_10() As Char        'x(1)
            ''' <summary>
            ''' Offset 210, six positions wide.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend PietSumdefAmt() As Char         '9(6)
            ''' <summary>
            ''' The 24 four-position slots PietBenAmt_1 to PietBenAmt_24 run from offset 216 to 311.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_1() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_2() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_3() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_4() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_5() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_6() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_7() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_8() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_9() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_10() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_11() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_12() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_13() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_14() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_15() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_16() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_17() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_18() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_19() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_20() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_21() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_22() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_23() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietBenAmt_24() As Char         'X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietRetEarn() As Char         '9(4)
            ''' <summary>
            ''' Offset 316, 46 positions wide. Only the three audit fields follow it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=46)> _
            Friend PietRfu() As Char             'x(46)
            ''' <summary>
            ''' The three audit fields fill the last 12 positions, offsets 362 through 373.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietAuditDate() As Char      '9(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietAuditTime() As Char      '9(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend PietAuditId() As Char        '9(4)


            ''' <summary>
            ''' Serializes the fields into a record string with one character per marshaled byte, so
            ''' the result's length equals Marshal.SizeOf of the structure.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The size is the marshaled size, which comes from the SizeConst values, not
                    ' from the managed array lengths.
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte

                    ' The unmanaged block is scratch space that lives only for this call. The
                    ' Finally below releases it even if marshaling or copying throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        ' Writes each Char array, in declaration order, as single bytes at that
                        ' field's offset.
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' Copies exactly iSize bytes back into managed memory, so arr holds the
                        ' whole record image.
                        Marshal.Copy(ptr, arr, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character. For example, the 374 bytes become a
                    ' 374-character string.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The message box blocks until it is dismissed. The exception below is thrown
                    ' only after that, and the original exception is passed on only as text.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new HPStruct from a record string. Me supplies only the size and type, and
            ''' its own fields are neither read nor changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' The target width is the marshaled record size, so a short string must be
                    ' padded to this length.
                    Dim i As Integer = Marshal.SizeOf(Me)

                    Dim ptr As IntPtr
                    ' PadRight fills a short string with spaces up to the record width. For
                    ' example, a 100-character string gets 274 spaces to reach 374. A longer
                    ' string is not cut here, but only the first i bytes are read.
                    ' StringToHGlobalAnsi writes one byte per character plus a terminator.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(i)))

                    ' Slices the buffer into the fields in declaration order, using each SizeConst
                    ' as the slice width.
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' The buffer is released once the result holds its own managed arrays.
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into one character with Chr, so the output has exactly as many
            ''' characters as the input has bytes.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' When there is no array, sHPInt sets the width of the blank fallback string.
                    Dim i As Integer = Marshal.SizeOf(sHPInt)
                    ' Nothing yields an all-space string of the record width rather than an empty
                    ' string.
                    If byteArray Is Nothing Then
                        Return New String(" "c, i)
                    Else
                        Dim result As String = ""
                        ' Appends characters in byte order, so position n in the string matches
                        ' offset n in the record.
                        For Each ss As Byte In byteArray
                            result = result & Chr(ss).ToString
                        Next
                        Return result
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes with UTF-16 little-endian, two bytes per character, so "AB" becomes four
            ''' bytes. This is not the one-byte-per-character scheme the other methods use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' A Nothing argument makes GetBytes throw. The Catch below then reports it and
                    ' rethrows it as an ApplicationException.
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_EMP_PAY_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

    End Structure
End Class
