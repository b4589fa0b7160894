Imports System.Runtime.InteropServices

Partial Public Class PERPAY
    Partial Public Structure XPI_D_EMP_PAY_INFO
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Field order and SizeConst values define the record layout. Each Char array marshals as
        ''' one byte per element, and the fields sit back to back in declaration order, so this
        ''' record is 330 bytes. Reordering, inserting or resizing any field moves every field after
        ''' it and changes the length that AsString produces and FromString expects.
        ''' </summary>
        Private Structure HPStruct
            ' Here are the actual masterfile fields
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiDiSsn() As Char ' CARRIER CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PieiSsn0() As Char ' C/BUS SEQ NUM
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PieiSsn() As Char ' SOCIAL SECURITY NUM
            ''' <summary>
            ''' Offsets 12-31 hold the district, year and record ID groups, two bytes each except
            ''' the 4-byte record IDs at 20-23 and 28-31.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiDistNo() As Char ' DISTRICT CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiYearNo() As Char ' YEAR PER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiDiNo2() As Char ' DISTRICT
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiYrNo2() As Char ' 2002
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiId2() As Char ' RECORD ID
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiDiNo() As Char ' DISTRICT
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiYrNo() As Char ' PER LEGACY
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiId() As Char ' RECORD ID
            ''' <summary>
            ''' This is a second sequence and SSN pair at offsets 32 and 33-41, separate from the
            ''' pair at offsets 2 and 3-11. Nothing here copies one pair to the other.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PieiSsn02() As Char ' C/BUS SEQ NUM
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PieiSsn2() As Char ' SOCIAL SECURITY NUMBER
            ''' <summary>
            ''' The sequence number ends the key at offsets 42-43. The current-period amounts start
            ''' at offset 44.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiSeq() As Char ' SEQUENCE NUMBER
            ' CALCULATION FOR CURRENT PERIOD (3200 TO 4499 PICTURE)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiGross() As Char ' GROSS COH
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiFedTax() As Char ' FED W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiStateTax() As Char ' STATE W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiOasdi() As Char ' OASDI W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiOasdiGross() As Char ' OTHER CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiMedicareCode() As Char ' MEDICARE W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiMedicare() As Char ' MEDICARE W/H COH
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiMedicareGross() As Char ' RETIRE OVERRIDE CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiRetCode() As Char ' RETIRE H/W
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiRetire() As Char ' RETIRE H/W COH
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiRetireGross() As Char ' RETIRE W/H DEF
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiRetDef() As Char ' RETIRE W/H ADJ COD
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiRetAdjCode1() As Char ' RETIRE W/H ADJ COD
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiRetAdjCode2() As Char ' RETIRE W/H ADJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiRetAdj() As Char ' RETIRE W/H REDEP C
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiRetRedepCode() As Char ' RETIRE W/H REDEP
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiRetRedep() As Char ' SDI MONTH END H/W
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiSdi() As Char ' SDI MONTH END GR/ ME
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiSdiGross() As Char ' EIC H/W
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiEic() As Char ' EMPLOYER CONTRIB CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiEmpcCode() As Char ' EMPLOYER SOC SEC
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiEsa() As Char ' DISABILITY H/W
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiDd() As Char ' SUMMER DEF W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiSummerDef() As Char ' SUR/SUP BENEFIT IND
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiSurvBen() As Char ' NET PAY
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiNetPay() As Char
            ''' <summary>
            ''' This is the only 8-byte field in the current-period block, at offsets 136-143.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiWrNo() As Char ' RETIRE W/H DEDUCT EM
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiRetDedEmpr() As Char ' RETIRE W/H REFUND
            ''' <summary>
            ''' The current-period block ends here at offset 151. The period-to-date block starts at
            ''' 152.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiRetAdjEmpr() As Char ' CALCULATION FOR CTD TAX
            ' FILLER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PieiCtdGross() As Char ' GROSS COH
            ''' <summary>
            ''' In the period-to-date block the gross fields are 6 bytes wide and the rest are 4.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiCtdFedTax() As Char ' FED W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiCtdStateTax() As Char ' STATE W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiCtdOasdi() As Char ' OASDI W/H
            ' FILLER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PieiCtdOasdiGross() As Char ' MEDICARE W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiCtdMedicare() As Char ' FILLER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PieiCtdMedicareGross() As Char ' SDI W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiCtdSdi() As Char ' FILLER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PieiCtdSdiGross() As Char ' RETIRE W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiCtdRetire() As Char ' FILLER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PieiCtdRetireGross() As Char ' RETIRE W/H DEF
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiCtdDeferred() As Char ' EIC H/W
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiCtdEic() As Char ' DISABILITY H/W
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiCtdEsa() As Char ' SUR/SUP BENEFIT IND
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiCtdSurvBen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiDatePerEnd() As Char
            ''' <summary>
            ''' Name and address take offsets 226-317: last name 20, first name 12, initial 2,
            ''' street 24, city 22, state 2, zip 10.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend PieiLastName() As Char ' LAST NAME
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PieiFirstName() As Char ' FIRST NAME
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiMidInit() As Char ' MIDDLE INITIAL
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend PieiStreet() As Char ' STREET ADDRESS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=22)> Friend PieiCity() As Char ' CITY
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiState() As Char ' STATE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PieiZipCode() As Char ' ZIP CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiAuditDate() As Char ' VERIFY DATE CCYYMMDD
            ''' <summary>
            ''' The three audit fields fill the last 12 bytes, offsets 318-329.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiAuditTime() As Char ' VERIFY TIME HHMMSS00
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiAuditId() As Char ' VERIFY ID
            ' ***********************************************
            ' * Here are the conversion routines to make the masterfile
            ' * buffer into an ascii string, or to set it from
            ' * an ascii string to the buffer.  (Usually from
            ' * the server code only.
            ' ***********************************************
            ''' <summary>
            ''' Convert the buffer into an ascii string.
            ''' </summary>
            ''' <returns>The memory string.</returns>
            Friend Function AsString() As String
                Try
                    Dim Len As Integer = Marshal.SizeOf(Me)
                    Dim bytearr(0 To Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr
                    ptr = Marshal.AllocHGlobal(Len)
                    ' Each Char array must hold exactly its SizeConst elements. If the array
                    ' length does not match the declared length, marshaling throws.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytearr, 0, Len)
                        ' The unmanaged buffer belongs to this method and is released only after its
                        ' bytes are copied into bytearr.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The string has one character per byte, so its length equals the record size
                    ' of 330.
                    Return ByteArrayToString(bytearr)
                Catch ex As Exception
                    ' A message box is shown before the exception is raised. Callers only ever
                    ' receive an ApplicationException, with the original message and stack trace
                    ' carried as text.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Any failure inside the Try, including in ByteArrayToString, reaches callers
                    ' as this ApplicationException.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Set the masterfile from an ascii string.
            ''' </summary>
            ''' <param name="str">The formatted string.</param>
            ''' <returns>The data.</returns>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim Len As Integer = Marshal.SizeOf(Me)
                    ' The string is written as ANSI bytes with a terminating zero. PtrToStructure
                    ' then fills the fields in declared order from that buffer, so character n of
                    ' the string lands at byte n of the layout. For example, characters 1-2 go to
                    ' PieiDiSsn, character 3 to PieiSsn0, and characters 4-12 to PieiSsn.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Len)))
                    ' The caller gets a new HPStruct back. The instance FromString is called on is
                    ' left unchanged, so the return value must be kept.
                    Dim data As HPStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return data
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Callers receive an ApplicationException whatever went wrong while reading
                    ' the string into the structure.
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                ' Use this instead of a encoding methods directly
                ' to avoid BOM issue for unicode, utf7, utf8, utf32, and bigendianunicode
                Try
                    ' This size is used only when byteArray is Nothing. In that case the result is
                    ' a string of that many spaces instead of an empty string.
                    Dim lByteArrayLength As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), lByteArrayLength)
                    Else
                        Dim sWork As String = ""
                        For Each b As Byte In byteArray
                            ' Chr maps each byte to one character, using the current ANSI code
                            ' page for values above 127. The result therefore has one character
                            ' per byte, including zero bytes. For example, the bytes 41 42 give
                            ' "AB".
                            sWork += Chr(b).ToString
                        Next
                        Return sWork
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes UTF-16 little-endian with two bytes per character and
                    ' no byte order mark. For example, "AB" becomes 41 00 42 00. A 330-character
                    ' record therefore gives 660 bytes, not the one-byte-per-field layout used by
                    ' the structure.
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ' Here are the actual masterfile fields
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PieiDiSsn() As Char ' 'CARRIER CODE
            ''' <summary>
            ''' This layout is not byte-compatible with HPStruct. The key part is 22 bytes: a 3-char
            ''' carrier code, SSN, a 4-char year, one record ID and the sequence number. Most amount
            ''' fields are twice as wide, 4 becomes 8 and 6 becomes 12. The 2-char codes, PieiWrNo,
            ''' names and address keep their widths, which makes the total 482 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PieiSsn() As Char ' 'SOCIAL SECURITY NUM
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiYearNo() As Char ' 'YEAR
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PieiId2() As Char ' 'RECORD ID
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiSeq() As Char ' 'SEQUENCE NUMBER
            ' 'CALCULATION FOR CURRENT PERIOD (3200 TO 4499 PICTURE)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiGross() As Char ' 'GROSS COH
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiFedTax() As Char ' 'FED W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiStateTax() As Char ' 'STATE W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiOasdi() As Char ' 'OASDI W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiOasdiGross() As Char ' 'OTHER CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiMedicareCode() As Char ' 'MEDICARE W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiMedicare() As Char ' 'MEDICARE W/H COH
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiMedicareGross() As Char ' 'RETIRE OVERRIDE CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiRetCode() As Char ' 'RETIRE H/W
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiRetire() As Char ' 'RETIRE H/W COH
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiRetireGross() As Char ' 'RETIRE W/H DEF
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiRetDef() As Char ' 'RETIRE W/H ADJ COD
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiRetAdjCode1() As Char ' 'RETIRE W/H ADJ COD
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiRetAdjCode2() As Char ' 'RETIRE W/H ADJ
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiRetAdj() As Char ' 'RETIRE W/H REDEP C
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiRetRedepCode() As Char ' 'RETIRE W/H REDEP
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiRetRedep() As Char ' 'SDI MONTH END H/W
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiSdi() As Char ' 'SDI MONTH END GR/ ME
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiSdiGross() As Char ' 'EIC H/W
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiEic() As Char ' 'EMPLOYER CONTRIB CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiEmpcCode() As Char ' 'EMPLOYER SOC SEC
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiEsa() As Char ' 'DISABILITY H/W
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiDd() As Char ' 'SUMMER DEF W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiSummerDef() As Char ' 'SUR/SUP BENEFIT IND
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiSurvBen() As Char ' 'NET PAY
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiNetPay() As Char ' 'RETIRE W/H DEDUCT EM
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiWrNo() As Char ' 'RETIRE W/H REFUND
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiRetDedEmpr() As Char ' 'CALCULATION FOR CTD TAX
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiRetAdjEmpr() As Char ' 'FILLER
            ' 'CALCULATION FOR CTD TAX
            ' 'FILLER
            ' 'GROSS COH
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PieiCtdGross() As Char ' 'FED W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiCtdFedTax() As Char ' 'STATE W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiCtdStateTax() As Char ' 'OASDI W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiCtdOasdi() As Char ' 'FILLER
            ' 'FILLER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PieiCtdOasdiGross() As Char ' 'MEDICARE W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiCtdMedicare() As Char ' 'FILLER
            ' 'FILLER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PieiCtdMedicareGross() As Char ' 'SDI W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiCtdSdi() As Char ' 'FILLER
            ' 'FILLER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PieiCtdSdiGross() As Char ' 'RETIRE W/H
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiCtdRetire() As Char ' 'FILLER
            ' 'FILLER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PieiCtdRetireGross() As Char ' 'RETIRE W/H DEF
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiCtdDeferred() As Char ' 'EIC H/W
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiCtdEic() As Char ' 'DISABILITY H/W
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiCtdEsa() As Char ' 'SUR/SUP BENEFIT IND
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiCtdSurvBen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiDatePerEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend PieiLastName() As Char ' 'LAST NAME
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PieiFirstName() As Char ' 'FIRST NAME
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiMidInit() As Char ' 'MIDDLE INITIAL
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend PieiStreet() As Char ' 'STREET ADDRESS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=22)> Friend PieiCity() As Char ' 'CITY
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PieiState() As Char ' 'STATE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PieiZipCode() As Char ' 'ZIP CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiAuditDate() As Char ' 'VERIFY DATE CCYYMMDD
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiAuditTime() As Char ' 'VERIFY TIME HHMMSS00
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PieiAuditId() As Char ' 'VERIFY ID
            ' ************************************************
            ' '* Here are the conversion routines to make the masterfile
            ' '* buffer into an ascii string, or to set it from
            ' '* an ascii string to the buffer.  (Usually from
            ' '* the server code only.
            ' ************************************************
            Friend Function AsString() As String
                Try
                    Dim Len As Integer = Marshal.SizeOf(Me)
                    Dim bytearr(0 To Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr
                    ptr = Marshal.AllocHGlobal(Len)
                    ' The same exact-length rule applies here: each array must match the SizeConst
                    ' of this layout, not the one in HPStruct.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytearr, 0, Len)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The result has one character per byte, so its length is 482.
                    Return ByteArrayToString(bytearr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

End Class
