Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Data

Partial Public Class PERPAY
    Partial Public Structure PCDREC
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Two-character layout used whenever the format name is not QDBI. It holds only the DI
        ''' number, which here is two characters wide, whereas QDBIStruct gives that field three.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' SizeConst fixes the record width. FromString pads its input to this width and
            ''' AsString emits exactly this many characters, so changing it changes both directions
            ''' at once.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend PcdDiNo() As Char

            ''' <summary>
            ''' Builds the fixed-width text by marshalling Me into unmanaged memory and reading the
            ''' bytes back, one character per byte. With the default ANSI marshalling a DI number of
            ''' "07" comes back as the two-character text "07".
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' One length drives the allocation, the byte array and the copy, so all three
                    ' stay the same size.
                    Dim myLen As Integer = Marshal.SizeOf(Me)
                    Dim myByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    ' Memory from AllocHGlobal is not managed by the garbage collector, which is
                    ' why it is released in the Finally block below.
                    Dim myBuffer As IntPtr = Marshal.AllocHGlobal(myLen)
                    Try
                        ' Writes the char array into the buffer as single bytes; the copy on the
                        ' next line must follow it, or the buffer would hold nothing useful.
                        Marshal.StructureToPtr(Me, myBuffer, True)
                        Marshal.Copy(myBuffer, myByteArray, 0, myLen)
                    Finally
                        ' Runs even when StructureToPtr or Copy throws, so a failure cannot leave
                        ' the unmanaged buffer allocated.
                        Marshal.FreeHGlobal(myBuffer)
                    End Try
                    AsString = ByteArrayToString(myByteArray)
                Catch myException As Exception
                    ' A failure shows a message box and then raises ApplicationException; the
                    ' original message and stack trace survive only as text inside the new
                    ' message.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PCDREC.  message>" & myException.Message.ToString & "<stacktrace>" & myException.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PCDREC.  message>" & myException.Message.ToString & "<stacktrace>" & myException.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new HPStruct parsed from str and leaves Me unchanged, so the caller must
            ''' assign the result, as the public FromString does with sHPInt. PcdRec and PCDREC name
            ''' the same type because Visual Basic ignores case.
            ''' </summary>
            Friend Function FromString(str As String) As PcdRec.HPStruct
                Try
                    Dim myLen As Integer = Marshal.SizeOf(Me)
                    ' Short input is padded with spaces to the record width, so with a width of 2
                    ' the text "7" becomes "7 " and PtrToStructure has enough bytes to read.
                    ' Longer input is not cut; only its first two bytes are read into the layout.
                    Dim myBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myLen)))
                    ' Me.GetType() is HPStruct, so the bytes are read back with the same layout
                    ' that AsString writes. The Object result converts implicitly because Option
                    ' Strict is Off.
                    Dim myData As HPStruct = Marshal.PtrToStructure(myBuffer, Me.GetType())
                    ' The buffer is released only after PtrToStructure has copied the characters
                    ' into myData.
                    Marshal.FreeHGlobal(myBuffer)
                    FromString = myData
                Catch myException As Exception
                    ' When this fails under the public FromString, this box appears first and the
                    ' outer handler shows a second one, whose message embeds this one's text.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PCDREC.  message>" & myException.Message.ToString & "<stacktrace>" & myException.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PCDREC.  message>" & myException.Message.ToString & "<stacktrace>" & myException.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns marshalled bytes into text with one character per byte, so character n of the
            ''' string matches byte n of the record.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    ' sHPInt is used only to measure the layout width, so its current contents do
                    ' not change the result.
                    Dim myLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then

                        ' A missing array still yields a full-width record of spaces, two for this
                        ' layout, rather than an empty string.
                        ByteArrayToString = New String(CChar(Space(1)), myLen)
                    Else
                        Dim myString As String = ""
                        For Each myByte As Byte In byteArray
                            ' Chr gives bytes 0 to 127 the same character code, so ASCII record
                            ' text round-trips unchanged through AsString and FromString.
                            myString &= Chr(myByte).ToString
                        Next
                        ByteArrayToString = myString
                    End If
                Catch myException As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PCDREC.  message>" & myException.Message.ToString & "<stacktrace>" & myException.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PCDREC.  message>" & myException.Message.ToString & "<stacktrace>" & myException.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 with two bytes per character, so a two-character record gives four
            ''' bytes. The result is therefore not in the one-byte-per-character form that
            ''' ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim myEncoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    ' GetBytes throws on a Nothing string, and that exception ends up in the
                    ' handler below.
                    StringToByteArray = myEncoding.GetBytes(str)
                Catch myException As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PCDREC.  message>" & myException.Message.ToString & "<stacktrace>" & myException.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PCDREC.  message>" & myException.Message.ToString & "<stacktrace>" & myException.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Chooses the layout from the format name after trimming and upper-casing it, so " qdbi "
        ''' selects the QDBI branch. A Nothing name trims to an empty string and, like every other
        ''' name, falls to the HP branch.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As PcdRec
            Try
                ' Starts from a default PcdRec, so any field a branch does not assign keeps its
                ' default value. The HP branch sets only PcdDiNo.
                Dim RetVal As PcdRec = New PcdRec
                Select Case UCase(Trim(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is stored back into sQDBIInt, replacing what it held
                        ' before, and every field below is read from that stored copy.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The three-character DI number goes through DeflateString with 2 and "0".
                        ' The HP branch instead converts its two-character DI number with the
                        ' unsigned-number conversion.
                        RetVal.PcdDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.PcdDiNo), 2, "0", True)        'DI NO
                        ' In the header, SSN, record number and VD count use the unsigned
                        ' conversion with 0 as the second argument, while record type and version
                        ' stay as text.
                        RetVal.PcdSsn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcdSsn), 0)        'PCD_SSN
                        RetVal.PcdRecNumber = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcdRecNumber), 0)        'PCD_REC_NUMBER
                        RetVal.PcdRecType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdRecType))        'PCD_REC_TYPE
                        RetVal.PcdVdCount = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PcdVdCount), 0)        'PCD_VD_COUNT
                        RetVal.PcdVersion = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdVersion))        'PCD_VERSION
                        ' Each group converts by field kind. Amount, limit, balance, minimum,
                        ' maximum and comp-basis fields pass 2 to QDBISignedNumToVar, the two
                        ' percentage fields pass 4, the start, end and audit dates go through
                        ' HPUnsignedNumToVBDate, and the remaining fields stay as text.
                        RetVal.PcdFreq_1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdFreq_1))        'PCD_FREQ_1
                        RetVal.PcdVdNo_1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdVdNo_1))        'PCD_VD_NO_1
                        RetVal.PcdEmpeAmount_1 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmpeAmount_1), 2)        'PCD_EMPE_AMOUNT_1
                        RetVal.PcdEmprAmount_1 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmprAmount_1), 2)        'PCD_EMPR_AMOUNT_1
                        RetVal.PcdIdentNo_1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdIdentNo_1))        'PCD_IDENT_NO_1
                        RetVal.PcdSubjectivity_1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdSubjectivity_1))        'PCD_SUBJECTIVITY_1
                        RetVal.PcdLimitAmount_1 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdLimitAmount_1), 2)        'PCD_LIMIT_AMOUNT_1
                        RetVal.PcdType_1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdType_1))        'PCD_TYPE_1
                        RetVal.PcdFlag_1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdFlag_1))        'PCD_FLAG_1
                        RetVal.PcdBalAmount_1 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdBalAmount_1), 2)        'PCD_BAL_AMOUNT_1
                        RetVal.PcdEmpePct_1 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmpePct_1), 4)        'PCD_EMPE_PCT_1
                        RetVal.PcdEmprPct_1 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmprPct_1), 4)        'PCD_EMPR_PCT_1
                        RetVal.PcdRule_1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdRule_1))        'PCD_RULE_1
                        RetVal.PcdDecBal_1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdDecBal_1))        'PCD_DEC_BAL_1
                        RetVal.PcdFlagRfu_1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdFlagRfu_1))        'PCD_FLAG_RFU_1
                        RetVal.PcdMinAmount_1 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdMinAmount_1), 2)        'PCD_MIN_AMOUNT_1
                        RetVal.PcdMaxAmount_1 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdMaxAmount_1), 2)        'PCD_MAX_AMOUNT_1
                        RetVal.PcdPlan_1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdPlan_1))        'PCD_PLAN_1
                        RetVal.PcdDateStart_1 = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcdDateStart_1))        'PCD_DATE_START_1
                        RetVal.PcdDateEnd_1 = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcdDateEnd_1))        'PCD_DATE_END_1
                        RetVal.PcdEmpeCompBasis_1 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmpeCompBasis_1), 2)        'PCD_EMPE_COMP_BASIS_1
                        RetVal.PcdEmprCompBasis_1 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmprCompBasis_1), 2)        'PCD_EMPR_COMP_BASIS_1
                        RetVal.PcdAuditValidFlag_1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdAuditValidFlag_1))        'PCD_AUDIT_VALID_FLAG_1
                        RetVal.PcdAuditId_1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdAuditId_1))        'PCD_AUDIT_ID_1
                        RetVal.PcdAuditDate_1 = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcdAuditDate_1))        'PCD_AUDIT_DATE_1
                        RetVal.PcdRfu_1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdRfu_1))        'PCD_RFU_1
                        ' The second group repeats the first one field for field under suffix _2.
                        ' A change to one group's conversion belongs in all three groups so that
                        ' they decode alike.
                        RetVal.PcdFreq_2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdFreq_2))        'PCD_FREQ_2
                        RetVal.PcdVdNo_2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdVdNo_2))        'PCD_VD_NO_2
                        RetVal.PcdEmpeAmount_2 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmpeAmount_2), 2)        'PCD_EMPE_AMOUNT_2
                        RetVal.PcdEmprAmount_2 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmprAmount_2), 2)        'PCD_EMPR_AMOUNT_2
                        RetVal.PcdIdentNo_2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdIdentNo_2))        'PCD_IDENT_NO_2
                        RetVal.PcdSubjectivity_2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdSubjectivity_2))        'PCD_SUBJECTIVITY_2
                        RetVal.PcdLimitAmount_2 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdLimitAmount_2), 2)        'PCD_LIMIT_AMOUNT_2
                        RetVal.PcdType_2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdType_2))        'PCD_TYPE_2
                        RetVal.PcdFlag_2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdFlag_2))        'PCD_FLAG_2
                        RetVal.PcdBalAmount_2 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdBalAmount_2), 2)        'PCD_BAL_AMOUNT_2
                        RetVal.PcdEmpePct_2 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmpePct_2), 4)        'PCD_EMPE_PCT_2
                        RetVal.PcdEmprPct_2 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmprPct_2), 4)        'PCD_EMPR_PCT_2
                        RetVal.PcdRule_2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdRule_2))        'PCD_RULE_2
                        RetVal.PcdDecBal_2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdDecBal_2))        'PCD_DEC_BAL_2
                        RetVal.PcdFlagRfu_2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdFlagRfu_2))        'PCD_FLAG_RFU_2
                        RetVal.PcdMinAmount_2 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdMinAmount_2), 2)        'PCD_MIN_AMOUNT_2
                        RetVal.PcdMaxAmount_2 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdMaxAmount_2), 2)        'PCD_MAX_AMOUNT_2
                        RetVal.PcdPlan_2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdPlan_2))        'PCD_PLAN_2
                        RetVal.PcdDateStart_2 = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcdDateStart_2))        'PCD_DATE_START_2
                        RetVal.PcdDateEnd_2 = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcdDateEnd_2))        'PCD_DATE_END_2
                        RetVal.PcdEmpeCompBasis_2 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmpeCompBasis_2), 2)        'PCD_EMPE_COMP_BASIS_2
                        RetVal.PcdEmprCompBasis_2 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmprCompBasis_2), 2)        'PCD_EMPR_COMP_BASIS_2
                        RetVal.PcdAuditValidFlag_2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdAuditValidFlag_2))        'PCD_AUDIT_VALID_FLAG_2
                        RetVal.PcdAuditId_2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdAuditId_2))        'PCD_AUDIT_ID_2
                        RetVal.PcdAuditDate_2 = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcdAuditDate_2))        'PCD_AUDIT_DATE_2
                        RetVal.PcdRfu_2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdRfu_2))        'PCD_RFU_2
                        ' The third group uses the same conversions under suffix _3. Together with
                        ' the header, the three groups read every field that QDBIStruct declares.
                        RetVal.PcdFreq_3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdFreq_3))        'PCD_FREQ_3
                        RetVal.PcdVdNo_3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdVdNo_3))        'PCD_VD_NO_3
                        RetVal.PcdEmpeAmount_3 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmpeAmount_3), 2)        'PCD_EMPE_AMOUNT_3
                        RetVal.PcdEmprAmount_3 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmprAmount_3), 2)        'PCD_EMPR_AMOUNT_3
                        RetVal.PcdIdentNo_3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdIdentNo_3))        'PCD_IDENT_NO_3
                        RetVal.PcdSubjectivity_3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdSubjectivity_3))        'PCD_SUBJECTIVITY_3
                        RetVal.PcdLimitAmount_3 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdLimitAmount_3), 2)        'PCD_LIMIT_AMOUNT_3
                        RetVal.PcdType_3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdType_3))        'PCD_TYPE_3
                        RetVal.PcdFlag_3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdFlag_3))        'PCD_FLAG_3
                        RetVal.PcdBalAmount_3 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdBalAmount_3), 2)        'PCD_BAL_AMOUNT_3
                        RetVal.PcdEmpePct_3 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmpePct_3), 4)        'PCD_EMPE_PCT_3
                        RetVal.PcdEmprPct_3 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmprPct_3), 4)        'PCD_EMPR_PCT_3
                        RetVal.PcdRule_3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdRule_3))        'PCD_RULE_3
                        RetVal.PcdDecBal_3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdDecBal_3))        'PCD_DEC_BAL_3
                        RetVal.PcdFlagRfu_3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdFlagRfu_3))        'PCD_FLAG_RFU_3
                        RetVal.PcdMinAmount_3 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdMinAmount_3), 2)        'PCD_MIN_AMOUNT_3
                        RetVal.PcdMaxAmount_3 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdMaxAmount_3), 2)        'PCD_MAX_AMOUNT_3
                        RetVal.PcdPlan_3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdPlan_3))        'PCD_PLAN_3
                        RetVal.PcdDateStart_3 = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcdDateStart_3))        'PCD_DATE_START_3
                        RetVal.PcdDateEnd_3 = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcdDateEnd_3))        'PCD_DATE_END_3
                        RetVal.PcdEmpeCompBasis_3 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmpeCompBasis_3), 2)        'PCD_EMPE_COMP_BASIS_3
                        RetVal.PcdEmprCompBasis_3 = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PcdEmprCompBasis_3), 2)        'PCD_EMPR_COMP_BASIS_3
                        RetVal.PcdAuditValidFlag_3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdAuditValidFlag_3))        'PCD_AUDIT_VALID_FLAG_3
                        RetVal.PcdAuditId_3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdAuditId_3))        'PCD_AUDIT_ID_3
                        RetVal.PcdAuditDate_3 = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PcdAuditDate_3))        'PCD_AUDIT_DATE_3
                        RetVal.PcdRfu_3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PcdRfu_3))        'PCD_RFU_3
                        ' Visual Basic Case blocks never fall through, so this only leaves the
                        ' Select; either way, execution continues at the assignment of the result.
                        Exit Select
                    ' Any format name other than QDBI, including an empty or misspelled one, is
                    ' parsed with the two-character HP layout.
                    Case Else
                        ' As in the QDBI branch, the parsed layout is kept in sHPInt before its
                        ' single field is converted.
                        sHPInt = sHPInt.FromString(str)
                        RetVal.PcdDiNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PcdDiNo), 0)        'PCD_DI_NO
                End Select
                FromString = RetVal
            Catch myException As Exception
                ' A failure inside a nested FromString has already shown its own box and been
                ' wrapped once. The caller therefore sees a second box, and the exception message
                ' nests the first one's text.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PCDREC.  message>" & myException.Message.ToString & "<stacktrace>" & myException.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PCDREC.  message>" & myException.Message.ToString & "<stacktrace>" & myException.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Produces the text of the current record through AsString with the given format name.
        ''' Reading it back needs the same name, because StringToObject chooses the layout by it.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' FromString returns a PcdRec structure, so returning it as IMasterfileRetriever boxes it
        ''' into a new object.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
End Class
