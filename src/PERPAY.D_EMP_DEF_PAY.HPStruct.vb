Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


    ''''' <summary>
    ''''' Contians formating for entries in an employees's deferred payroll list.
    ''''' </summary>
    ''''' <remarks>
    ''''' Stored in D-EMP-DEF-PAY.DAT;2.
    ''''' Keys:
    ''''' SSN * 100 + data sequence number (not used in US Methods)
    ''''' Referenced in BD-EMP-DEF-PAY.DAT;2.  Has 0 DataFields, 0 Strings and 0 Prompts.
    ''''' </remarks>
    Partial Public Structure D_EMP_DEF_PAY
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Sequential layout with CharSet.Ansi marshals each Char as one byte and lays fields end
        ''' to end in declaration order, so this record is 132 bytes with no padding. Reordering,
        ''' adding or resizing a field shifts the offset of every later field in the stored text.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Structure HPStruct
            ''' <summary>
            ''' DedDiSsn takes offsets 0-1, DedSsn0 offset 2 and DedSsn offsets 3-11.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DedDiSsn()     As Char                     '##@ MPE: X(02); DATE: 09/06/85; PROC: 05
                                                              '       Debt Management FICA Social Security Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DedSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend DedSsn()       As Char                     '##@ MPE: X(09); DATE: 09/06/85; PROC: 05
                                                              '       Social Security Number ( Duplicates allowed )
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DedDiSsn2()     As Char                     '##@ MPE: X(02); DATE: 09/06/85; PROC: 05
                                                              '       Debt Management FICA Social Security Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DedSsn02() As Char
            ''' <summary>
            ''' The second group repeats the first: DedDiSsn2 at 12-13, DedSsn02 at 14 and DedSsn2
            ''' at 15-23.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend DedSsn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DedYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DedDistNo()    As Char                     '##@ MPE: X(02); DATE: 02/18/93; PROC:  
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DedYearNo()    As Char                     '##@ MPE: X(02); DATE: 01/23/86; PROC: 05
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DedWrNo()      As Char                     '##@ MPE: X(08); DATE: 09/06/85; PROC: 05
                                                              '       Work RULE NUMBER OR SEQUENCE NUMBER ( MMDDYYCC )
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DedDatePaid()  As Char                     '##@ MPE: X(04); DATE: 09/06/85; PROC: 05
                                                              '       Date of Last Payment to Deferred Account ( CCYY )
            '
            ' REMARKS: 
            '       Deferred Payroll Accounts are maintained in the following
            ' types:
            '       1.      Regular Accounts
            '       2.      Tax Sheltered Annuity Accounts
            '       3.      Employer Reserve Account
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend DedPostingCtl() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend DedPaySched()  As Char                     '##@ MPE: X(06); DATE: 09/06/85; PROC: 05
                                                              '       Pay Schedule ( SEE D-PAY-SKD.DAT;2 )
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DedPayrollNo() As Char
            ''' <summary>
            ''' Two characters, so a count stored as decimal text is limited to 0 through 99.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DedNumDefPays() As Char                    '##@ MPE: 9(02); DATE: 09/06/85; PROC: 05
                                                              '       NUMBER OF DEFERRED PAYMENTS ( MAXIMUM + 12 )
            '
            ' REMARKS: 
            '       The maximum number of defered payments that can be
            ' with holded from a teachers check.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DedNumTotPays() As Char                    '##@ MPE: 9(02); DATE: 09/06/85; PROC: 05
                                                              '       TOTAL NUMBER OF DEFERRED PAYMENTS MADE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DedAmount()    As Char                     '##@ MPE: 9(08); DATE: 09/06/85; PROC: 05
                                                              '       Deferred Annuity Amount
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DedVdNo()      As Char                     '##@ MPE: X(04); DATE: 09/06/85; PROC: 05
                                                              '       Vendor Number
            '                                               '##@ This value is compared with M-BANK-ACCTS-VDNO
            '                                               '   to process interest income and dividends.
            '                                               '   Further refer to F-IEX-CONTROL.DAT;2
            '                                               '   Greater control to Payroll Operations.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DedFlag()      As Char                     '##@ MPE: X(02); DATE: 09/06/85; PROC: 05
                                                              '       Record Status Condition Flag
            '                                               '       BLANK        - Active Record
            '                                               '       *            - Record condition does not meet
            '                                               '                      criteria of active
            '                                               '                      applied against D-EMP-DED-PAY.DAT;2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend DedRfu()       As Char                     '##@ MPE: X(50);
            ''' <summary>
            ''' The three audit fields are four characters each, at offsets 120, 124 and 128, and
            ''' end the 132-byte record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DedAuditId()   As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DedAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DedAuditTime() As Char

            ''' <summary>
            ''' Returns the record as a string of exactly Marshal.SizeOf(Me) characters, one
            ''' character per byte of the marshaled layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer

                    size = Marshal.SizeOf(Me)
                    ' The managed buffer matches the unmanaged block in size so Copy moves exactly
                    ' one record.
                    Dim dataBuffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pBuff As IntPtr = Marshal.AllocHGlobal(size)
                    ' Each Char becomes one ANSI byte here, so characters outside the system ANSI
                    ' code page may be altered by this conversion.
                    Try
                        Marshal.StructureToPtr(Me, pBuff, True)

                        Marshal.Copy(pBuff, dataBuffer, 0, size)

                        ' The unmanaged block is released only after its bytes are in dataBuffer, and
                        ' the string is built from that managed copy.
                    Finally
                        Marshal.FreeHGlobal(pBuff)
                    End Try

                    AsString = ByteArrayToString(dataBuffer)

                Catch Ex As Exception
                    ' The dialog blocks until it is dismissed. The exception thrown after it
                    ' carries the original message and stack trace only as text, not as
                    ' InnerException, so callers see ApplicationException rather than the original
                    ' exception type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new record parsed from str. Me supplies only the type and is left
            ''' unchanged.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim size = Marshal.SizeOf(Me)
                    ' Converts with the system ANSI code page and appends a terminating null byte.
                    Dim pStr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Reads exactly Marshal.SizeOf(Me) bytes, 132 for this layout, from the start
                    ' of the converted text, so a shorter str is first padded with spaces to that
                    ' many characters. Characters past that length are ignored.
                    Dim a = CType(Marshal.PtrToStructure(pStr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(pStr)
                    Return a

                Catch Ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try

                    ' nSize comes from sHPInt and is used only to build a blank record when no
                    ' bytes are given.
                    Dim nSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        ' A Nothing array yields a record made entirely of spaces, nSize
                        ' characters long.
                        Return New String(CChar(Space(1)), nSize)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            ' Chr uses the system ANSI code page, the same one StringToHGlobalAnsi
                            ' uses in FromString. Each byte maps to one character, so the string
                            ' length equals the byte count.
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString
                    End If

                Catch Ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding
                    ' UnicodeEncoding is UTF-16 little-endian, two bytes per character. A
                    ' 132-character record string becomes 264 bytes here, unlike the
                    ' one-byte-per-character marshaled layout.
                    enc = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)

                Catch Ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' Uses the same field names as HPStruct but has fewer fields and different widths,
        ''' totalling 138 bytes. Text laid out for one structure cannot be read with the other
        ''' because the offsets differ.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DedDiSsn()     As Char                     '##@ MPE: X(02); DATE: 09/06/85; PROC: 05
                                                              '       Debt Management FICA Social Security Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend DedSsn()       As Char                     '##@ MPE: X(09); DATE: 09/06/85; PROC: 05
                                                              '       Social Security Number ( Duplicates allowed )
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DedYrNo()      As Char                     '##@ MPE: X(02); DATE: 02/18/93; PROC:  
            ''' <summary>
            ''' Offsets in this layout are DedDiSsn 0-2, DedSsn 3-11, DedYrNo 12-15, DedWrNo 16-23
            ''' and DedDatePaid 24-31.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DedWrNo()      As Char                     '##@ MPE: X(08); DATE: 09/06/85; PROC: 05
                                                              '       Work RULE NUMBER OR SEQUENCE NUMBER ( MMDDYYCC )
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DedDatePaid()  As Char                     '##@ MPE: X(04); DATE: 09/06/85; PROC: 05
                                                              '       Date of Last Payment to Deferred Account ( CCYY )
            '
            ' REMARKS: 
            '       Deferred Payroll Accounts are maintained in the following
            ' types:
            '       1.      Regular Accounts
            '       2.      Tax Sheltered Annuity Accounts
            '       3.      Employer Reserve Account
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend DedPostingCtl() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend DedPaySched()  As Char                     '##@ MPE: X(06); DATE: 09/06/85; PROC: 05
                                                              '       Pay Schedule ( SEE D-PAY-SKD.DAT;2 )
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DedPayrollNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DedNumDefPays() As Char                    '##@ MPE: 9(02); DATE: 09/06/85; PROC: 05
                                                              '       NUMBER OF DEFERRED PAYMENTS ( MAXIMUM + 12 )
            '
            ' REMARKS: 
            '       The maximum number of defered payments that can be
            ' with holded from a teachers check.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DedNumTotPays() As Char                    '##@ MPE: 9(02); DATE: 09/06/85; PROC: 05
                                                              '       TOTAL NUMBER OF DEFERRED PAYMENTS MADE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DedAmount()    As Char                     '##@ MPE: 9(08); DATE: 09/06/85; PROC: 05
                                                              '       Deferred Annuity Amount
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DedVdNo()      As Char                     '##@ MPE: X(04); DATE: 09/06/85; PROC: 05
                                                              '       Vendor Number
            '                                               '##@ This value is compared with M-BANK-ACCTS-VDNO
            '                                               '   to process interest income and dividends.
            '                                               '   Further refer to F-IEX-CONTROL.DAT;2
            '                                               '   Greater control to Payroll Operations.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DedFlag()      As Char                     '##@ MPE: X(02); DATE: 09/06/85; PROC: 05
                                                              '       Record Status Condition Flag
            '                                               '       BLANK        - Active Record
            '                                               '       *            - Record condition does not meet
            '                                               '                      criteria of active
            '                                               '                      applied against D-EMP-DED-PAY.DAT;2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend DedRfu()       As Char                     '##@ MPE: X(50);
            ''' <summary>
            ''' The audit fields are eight characters each, at offsets 114, 122 and 130.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DedAuditId()   As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DedAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DedAuditTime() As Char

            ''' <summary>
            ''' Follows the same steps as HPStruct.AsString, and the result is 138 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer

                    size = Marshal.SizeOf(Me)
                    Dim dataBuffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pBuff As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, pBuff, True)

                        Marshal.Copy(pBuff, dataBuffer, 0, size)

                    Finally
                        Marshal.FreeHGlobal(pBuff)
                    End Try

                    AsString = ByteArrayToString(dataBuffer)

                Catch Ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim size = Marshal.SizeOf(Me)
                    Dim pStr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Reads 138 bytes, so a shorter str is first padded with spaces to 138
                    ' characters.
                    Dim a = CType(Marshal.PtrToStructure(pStr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(pStr)
                    Return a

                Catch Ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try

                    Dim nSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        ' A Nothing array yields a blank record of spaces, sized from sQDBIInt.
                        Return New String(CChar(Space(1)), nSize)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString
                    End If

                Catch Ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding
                    ' Produces two bytes per character, as in HPStruct.StringToByteArray.
                    enc = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)

                Catch Ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_DEF_PAY.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure

End Class
