Partial Public Class BENMGT

    Partial Public Structure D_EMP_DED_SCHED
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds and returns a new value from a fixed-width record. The fields of the instance it
        ''' is called on are left unchanged, so callers must use the return value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_DED_SCHED
            ' Every field conversion below sits inside this one Try. A failure in any field, such
            ' as a numeric overflow or an array that is Nothing, abandons the whole record, so a
            ' partly filled value is never returned.
            Try
                ' The dummy String argument selects the structure's parameterized constructor. The
                ' indexed writes below need BdsEmpeDs and BdsEmprDs on this new value to hold at
                ' least 20 elements. If either array is Nothing, the first indexed write throws
                ' and the Catch reports it.
                Dim ReturnImage As D_EMP_DED_SCHED = New D_EMP_DED_SCHED(Nothing)

                ' The match ignores case and surrounding spaces, so " qdbi" also selects QDBI. Any
                ' other value, including an empty one, falls through to the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    ' The parsed QDBI record is stored in the sQDBIInt field rather than in a
                    ' local. That field therefore still holds the last record parsed after this
                    ' call returns, and every line in this branch reads from that refreshed copy.
                    Case "QDBI"
                        ' The QDBI layout has no BdsSsn0 field, so that member is not set in this
                        ' branch.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Only this field in the QDBI branch goes through DeflateString instead of
                        ' HPStrToVBStr. The HP branch converts the same field with HPStrToVBStr,
                        ' so the two branches are not interchangeable when edited.
                        ReturnImage.BdsDiSsn = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.BdsDiSsn), 2, "0", True)
                        ' BdsSsn is converted by the same HPStrToVBStr call as in the HP branch.
                        ' It is the one column before the code arrays that both branches treat
                        ' alike.
                        ReturnImage.BdsSsn = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsSsn))
                        ' Array index is the field suffix minus one, so BdsEmpeDs_1 goes to index
                        ' 0 and BdsEmpeDs_20 to index 19. The employer codes below follow the same
                        ' rule.
                        ReturnImage.BdsEmpeDs(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_1))
                        ' In the QDBI record each employee code is 2 characters wide. The codes
                        ' start at offset 12, so BdsEmpeDs_n covers offset 12 + 2(n-1) and the one
                        ' after it; BdsEmpeDs_2 is at 14-15.
                        ReturnImage.BdsEmpeDs(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_2))
                        ReturnImage.BdsEmpeDs(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_3))
                        ReturnImage.BdsEmpeDs(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_4))
                        ReturnImage.BdsEmpeDs(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_5))
                        ReturnImage.BdsEmpeDs(5) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_6))
                        ReturnImage.BdsEmpeDs(6) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_7))
                        ReturnImage.BdsEmpeDs(7) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_8))
                        ReturnImage.BdsEmpeDs(8) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_9))
                        ReturnImage.BdsEmpeDs(9) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_10))
                        ' BdsEmpeDs_11 lands at index 10 and covers offsets 32-33, from 12 + 2 ×
                        ' 10.
                        ReturnImage.BdsEmpeDs(10) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_11))
                        ReturnImage.BdsEmpeDs(11) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_12))
                        ReturnImage.BdsEmpeDs(12) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_13))
                        ReturnImage.BdsEmpeDs(13) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_14))
                        ReturnImage.BdsEmpeDs(14) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_15))
                        ReturnImage.BdsEmpeDs(15) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_16))
                        ReturnImage.BdsEmpeDs(16) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_17))
                        ReturnImage.BdsEmpeDs(17) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_18))
                        ReturnImage.BdsEmpeDs(18) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_19))
                        ' BdsEmpeDs_20 ends the employee block at offsets 50-51. Only indexes 0 to
                        ' 19 are written, so any later elements of BdsEmpeDs keep the values they
                        ' had after the constructor.
                        ReturnImage.BdsEmpeDs(19) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmpeDs_20))
                        ' The employer codes follow the 40 characters of employee codes, so they
                        ' start at offset 12 + 40 = 52. BdsEmprDs_1 is at 52-53.
                        ReturnImage.BdsEmprDs(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_1))
                        ReturnImage.BdsEmprDs(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_2))
                        ReturnImage.BdsEmprDs(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_3))
                        ReturnImage.BdsEmprDs(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_4))
                        ReturnImage.BdsEmprDs(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_5))
                        ReturnImage.BdsEmprDs(5) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_6))
                        ReturnImage.BdsEmprDs(6) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_7))
                        ReturnImage.BdsEmprDs(7) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_8))
                        ReturnImage.BdsEmprDs(8) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_9))
                        ' BdsEmprDs_10, at index 9, covers offsets 70-71, from 52 + 2 × 9.
                        ReturnImage.BdsEmprDs(9) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_10))
                        ReturnImage.BdsEmprDs(10) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_11))
                        ReturnImage.BdsEmprDs(11) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_12))
                        ReturnImage.BdsEmprDs(12) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_13))
                        ReturnImage.BdsEmprDs(13) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_14))
                        ReturnImage.BdsEmprDs(14) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_15))
                        ReturnImage.BdsEmprDs(15) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_16))
                        ReturnImage.BdsEmprDs(16) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_17))
                        ReturnImage.BdsEmprDs(17) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_18))
                        ReturnImage.BdsEmprDs(18) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_19))
                        ' The last employer code ends at offset 91. In this layout the three
                        ' 8-character audit columns then take offsets 92-99, 100-107 and 108-115,
                        ' which closes the 116-character record.
                        ReturnImage.BdsEmprDs(19) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsEmprDs_20))
                        ' QDBI stores the audit date and time as unsigned numbers, while the HP
                        ' branch decodes them as COMP. Each branch must keep its own decoder.
                        ReturnImage.BdsAuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BdsAuditDate))
                        ' CInt throws OverflowException when the decoded value is outside the
                        ' Int32 range. The Catch below turns that into an ApplicationException.
                        ' Fractional values are rounded to the nearest even number.
                        ReturnImage.BdsAuditTime = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BdsAuditTime), 0))
                        ' The raw audit id column passed to HPStrToVBStr is 8 characters here but
                        ' only 4 in the HP branch. The same field is therefore built from input of
                        ' a different width depending on the format.
                        ReturnImage.BdsAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdsAuditId))
                    ' After trimming and upper-casing, any format string other than QDBI lands
                    ' here. That includes Nothing, which matches no Case.
                    Case Else
                        ' The HP record has 104 characters with single-byte chars. The offsets are
                        ' listed on the HPStruct fields.
                        sHPInt = sHPInt.FromString(str)
                        ' Here the column is only 2 characters wide, at offsets 0-1, which is one
                        ' fewer than the QDBI column.
                        ReturnImage.BdsDiSsn = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsDiSsn))
                        ' This single character at offset 2 exists only in the HP record.
                        ReturnImage.BdsSsn0 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsSsn0))
                        ' BdsSsn starts at offset 3 in both layouts. Here it follows 2 + 1
                        ' characters, and in QDBI it follows the 3-character BdsDiSsn. Everything
                        ' from here through offset 91 lines up between the two records.
                        ReturnImage.BdsSsn = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsSsn))
                        ' HP employee codes use the same positions as QDBI, 12 + 2(n-1), and the
                        ' same suffix-minus-one index rule.
                        ReturnImage.BdsEmpeDs(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_1))
                        ReturnImage.BdsEmpeDs(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_2))
                        ReturnImage.BdsEmpeDs(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_3))
                        ReturnImage.BdsEmpeDs(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_4))
                        ReturnImage.BdsEmpeDs(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_5))
                        ReturnImage.BdsEmpeDs(5) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_6))
                        ReturnImage.BdsEmpeDs(6) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_7))
                        ReturnImage.BdsEmpeDs(7) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_8))
                        ReturnImage.BdsEmpeDs(8) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_9))
                        ' BdsEmpeDs_10 goes to index 9 and covers offsets 30-31 in this record.
                        ReturnImage.BdsEmpeDs(9) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_10))
                        ReturnImage.BdsEmpeDs(10) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_11))
                        ReturnImage.BdsEmpeDs(11) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_12))
                        ReturnImage.BdsEmpeDs(12) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_13))
                        ReturnImage.BdsEmpeDs(13) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_14))
                        ReturnImage.BdsEmpeDs(14) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_15))
                        ReturnImage.BdsEmpeDs(15) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_16))
                        ReturnImage.BdsEmpeDs(16) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_17))
                        ReturnImage.BdsEmpeDs(17) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_18))
                        ReturnImage.BdsEmpeDs(18) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_19))
                        ReturnImage.BdsEmpeDs(19) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmpeDs_20))
                        ' Employer codes again start at offset 52. BdsEmprDs_1 is 52-53 and
                        ' BdsEmprDs_20 is 90-91.
                        ReturnImage.BdsEmprDs(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_1))
                        ReturnImage.BdsEmprDs(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_2))
                        ReturnImage.BdsEmprDs(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_3))
                        ReturnImage.BdsEmprDs(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_4))
                        ReturnImage.BdsEmprDs(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_5))
                        ReturnImage.BdsEmprDs(5) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_6))
                        ReturnImage.BdsEmprDs(6) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_7))
                        ReturnImage.BdsEmprDs(7) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_8))
                        ReturnImage.BdsEmprDs(8) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_9))
                        ' BdsEmprDs_10 goes to index 9 and covers offsets 70-71.
                        ReturnImage.BdsEmprDs(9) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_10))
                        ReturnImage.BdsEmprDs(10) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_11))
                        ReturnImage.BdsEmprDs(11) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_12))
                        ReturnImage.BdsEmprDs(12) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_13))
                        ReturnImage.BdsEmprDs(13) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_14))
                        ReturnImage.BdsEmprDs(14) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_15))
                        ReturnImage.BdsEmprDs(15) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_16))
                        ReturnImage.BdsEmprDs(16) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_17))
                        ReturnImage.BdsEmprDs(17) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_18))
                        ReturnImage.BdsEmprDs(18) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_19))
                        ReturnImage.BdsEmprDs(19) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsEmprDs_20))
                        ' The HP layout holds audit date and time as 4-character COMP fields at
                        ' offsets 92 and 96.
                        ReturnImage.BdsAuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.BdsAuditDate))
                        ' This is the same CInt narrowing as in the QDBI branch, with the same
                        ' overflow behaviour. The difference is that the source here is a
                        ' 4-character COMP column, read with COMPToVar instead of the
                        ' unsigned-number decoder used for the 8-character QDBI column.
                        ReturnImage.BdsAuditTime = CInt(TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.BdsAuditTime), 0))
                        ' The 4-character id at offsets 100-103 is the last column. Characters in
                        ' str after offset 103 are never read, because PtrToStructure stops at the
                        ' 104-byte record size.
                        ReturnImage.BdsAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BdsAuditId))
                End Select
                ' Assigning to the function name sets the return value. This line is reached only
                ' when every field converted without an exception.
                FromString = ReturnImage
            Catch exc As Exception
                ' MsgBox shows a modal dialog and blocks the calling thread until it is dismissed,
                ' and only then is the exception thrown. Callers see an ApplicationException whose
                ' text carries the original message and stack trace.
                MsgBox("Error in Public FromString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                ' The new exception does not set InnerException. The original exception type is
                ' therefore lost, and callers can only catch ApplicationException and read its
                ' text.
                Throw New ApplicationException("Error in Public FromString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' The obj argument is never read. The text comes from this instance through AsString with
        ''' the same format string, so callers must call the method on the value they want written.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ObjectToString = AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The result is the parsed structure boxed as the interface. The receiver itself keeps its
        ''' old field values.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' The format string is passed through unchanged, so StringToObject makes the same
            ' choice between QDBI and HP that FromString makes.
            StringToObject = FromString(str, DataFormatString)
        End Function

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Field order and each SizeConst fix the byte offsets of the record, so changing
            ''' either shifts every later field. Offsets: BdsDiSsn 0-1, BdsSsn0 2, BdsSsn 3-11,
            ''' employee codes 12-51, employer codes 52-91, audit date 92-95, audit time 96-99,
            ''' audit id 100-103. That gives 2+1+9+20*2+20*2+4+4+4 = 104.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsDiSsn() As Char
            ''' <summary>
            ''' This is offset 2, one character. QDBI has no matching field; its 3-character
            ''' BdsDiSsn covers offsets 0-2 instead.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BdsSsn0() As Char
            ''' <summary>
            ''' Offsets 3-11, the same position as the QDBI BdsSsn.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend BdsSsn() As Char
            ''' <summary>
            ''' Employee code n sits at 12 + 2(n-1). This first one covers 12-13, and BdsEmpeDs_20
            ''' at 50-51 ends the 40-character block.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_1() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_2() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_3() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_4() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_5() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_6() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_7() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_8() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_9() As Char
            ''' <summary>
            ''' BdsEmpeDs_10 is at 12 + 2 × 9 = 30-31.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_10() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_11() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_12() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_13() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_14() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_15() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_16() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_17() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_18() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_19() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmpeDs_20() As Char
            ''' <summary>
            ''' The 20 employer codes start at 12 + 40 = 52, so code n is at 52 + 2(n-1).
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_1() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_2() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_3() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_4() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_5() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_6() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_7() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_8() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_9() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_10() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_11() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_12() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_13() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_14() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_15() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_16() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_17() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_18() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_19() As Char
            ''' <summary>
            ''' This is the last employer code, at 52 + 2 × 19 = 90-91.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BdsEmprDs_20() As Char
            ''' <summary>
            ''' Offsets 92-95. The QDBI column for the same value is 8 characters wide.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BdsAuditDate() As Char
            ''' <summary>
            ''' Offsets 96-99.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BdsAuditTime() As Char
            ''' <summary>
            ''' Offsets 100-103. This is the last column, so 103 + 1 = 104 is the record size.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BdsAuditId() As Char
            ''' <summary>
            ''' Writes this layout back out as fixed-width text. For characters that map one-to-one
            ''' to single bytes, it reverses FromString.
            ''' </summary>
            Friend Function AsString() As String

                ' Any marshaling failure below is reported and rethrown by the Catch at the end.
                ' That includes a field array whose length does not suit its SizeConst.
                Try
                    ' For this layout SizeOf is 104, one byte per Char. It is taken on the boxed
                    ' instance, and any HPStruct value gives the same size.
                    Dim bytesize As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' New Byte(n - 1) {} allocates n elements, so the buffer matches bytesize
                    ' exactly: 104 bytes here.
                    Dim MyBuffer As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    ' This unmanaged block is not garbage-collected. Only the Finally below
                    ' releases it.
                    Dim myIntPtr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(bytesize)
                    ' The unmanaged block holds SizeOf bytes, exactly what StructureToPtr writes
                    ' for this layout.
                    Try
                        ' Each Char array is written into its fixed slot in field order. The bytes
                        ' therefore come out in the offset order listed on the fields.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myIntPtr, True)
                        ' The block is copied into a managed array before it is freed on the next
                        ' line, because the pointer is invalid after FreeHGlobal.
                        System.Runtime.InteropServices.Marshal.Copy(myIntPtr, MyBuffer, 0, bytesize)
                    Finally
                        ' Because this runs in Finally, the block is freed even when
                        ' StructureToPtr or Copy throws, so a failed conversion does not keep the
                        ' 104 bytes allocated.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                    End Try
                    ' Each byte becomes one character, so the resulting string is as long as the
                    ' marshaled record.
                    AsString = ByteArrayToString(MyBuffer)
                Catch exc As Exception
                    ' The inner Try has no Catch, so its exceptions arrive here only after the
                    ' Finally has freed the block.
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' For a Nothing str, StringToHGlobalAnsi returns IntPtr.Zero and PtrToStructure
            ''' returns Nothing. CType then turns that into a default HPStruct whose Char arrays are
            ''' all Nothing, and FreeHGlobal accepts IntPtr.Zero. A str longer than 104 characters
            ''' is not cut short, but only its first 104 bytes are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' SizeOf depends only on the type, so it is 104 whatever values the receiver's
                    ' fields hold.
                    Dim MyBytesize As System.Int32 = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PtrToStructure reads the full record size from this buffer whatever the
                    ' length of str, so a shorter str is first padded with spaces to one whole
                    ' record, 104 characters for this layout. Each character becomes one byte in
                    ' the system ANSI code page.
                    Dim strPtr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(System.Runtime.InteropServices.Marshal.SizeOf(Me))))
                    ' PtrToStructure builds a new boxed HPStruct from the buffer, and CType
                    ' unboxes it. Me is never written, which is why the caller has to store the
                    ' return value.
                    Dim workstruct As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(strPtr, Me.GetType), HPStruct)
                    ' The char arrays in workstruct are managed copies made by PtrToStructure, so
                    ' the unmanaged buffer can be released here.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(strPtr)
                    FromString = workstruct
                Catch exc As Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                    ' The public FromString calls this method inside its own Try. That Catch also
                    ' takes this ApplicationException, so one failure shows a second message box
                    ' and the text is wrapped a second time.
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns the bytes that AsString marshaled back into text, one character per byte, with
            ''' no decoding between them.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' SizeOf is taken from the Shared HPStruct field, so the blank record always
                    ' has the HP record width.
                    Dim MyBytesize As System.Int32 = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' A missing buffer yields a blank record of full width rather than an empty
                    ' string. For this layout that is 104 spaces.
                    If byteArray Is Nothing Then
                        ' Space(1) is a one-character string and CChar takes that character, so
                        ' the result is a string of MyBytesize spaces.
                        ByteArrayToString = New String(CChar(Space(1)), MyBytesize)
                    Else
                        Dim I As Byte
                        Dim sb As New System.Text.StringBuilder()
                        ' Bytes are visited in array order, so character i of the result comes
                        ' from byte i; for example, byte 65 gives "A".
                        For Each I In byteArray
                            ' Chr returns a single Char, so bytes map one-to-one to characters and
                            ' the length is preserved.
                            sb.Append(Chr(I))
                        Next
                        ' An empty array reaches this line and gives an empty string, not the
                        ' blank record returned for Nothing.
                        ByteArrayToString = sb.ToString()
                    End If
                Catch exc As Exception
                    ' AsString calls this helper inside its own Try. An error here therefore
                    ' reaches AsString's Catch as an ApplicationException and can show a second
                    ' message box with the text wrapped again.
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>D_EMP_DED_SCHED.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure
End Class
