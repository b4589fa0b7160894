' Turns a fixed-width text record into an EMP_ACH_DISTRIBUTION value, choosing one of two byte
' layouts by the format name. The text is first laid over a private marshalling structure,
' HPStruct or QDBIStruct, whose fields are fixed-length Char arrays placed in declaration order.
' Each raw field is then converted into the matching field of the result as a string, unsigned
' number, date, packed decimal or signed number. The parsed raw record is kept in the shared
' sHPInt or sQDBIInt, which also supplies the type and size used for marshalling. The
' IMasterfileRetriever methods send string-to-object through FromString and object-to-string
' through AsString, and each method with a Try block shows a message box and then rethrows.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.XMLHelper
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY
    Partial Structure EMP_ACH_DISTRIBUTION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' The format name is upper-cased and trimmed before matching, so " qdbi " selects the QDBI
        ''' layout. Any other value, including an empty string, falls to the HP layout. rVal starts
        ''' as a new structure, so any field a branch does not assign keeps its default value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As EMP_ACH_DISTRIBUTION
            Try
                Dim rVal As New EMP_ACH_DISTRIBUTION
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"

                        ' Parses the text into the 183-byte QDBI layout and stores it in the
                        ' shared sQDBIInt, replacing what the previous call left there. The value
                        ' already held only supplies the type and size for marshalling, so a
                        ' default sQDBIInt works.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' EadDiSsn is 3 characters wide in the QDBI layout against 2 in HPStruct,
                        ' so this branch passes it to DeflateString with 2, "0" and True instead
                        ' of HPStrToVBStr.
                        rVal.EadDiSsn = QSSNETBase.QSSHPNET.DeflateString(CStr(sQDBIInt.EadDiSsn), 2, "0", True)

                        rVal.EadSsn = HPStrToVBStr(sQDBIInt.EadSsn)

                        rVal.EadEmpAchSeq = HPStrToVBStr(sQDBIInt.EadEmpAchSeq)

                        rVal.EadName = HPStrToVBStr(sQDBIInt.EadName)

                        ' Unsigned numeric text read with 0 decimal places; the same converter and
                        ' scale serve EadSSeqNo and EadAuditTime in both branches.
                        rVal.EadRSeqNo = HPUnsignedNumToVar(sQDBIInt.EadRSeqNo, 0)

                        rVal.EadSSeqNo = HPUnsignedNumToVar(sQDBIInt.EadSSeqNo, 0)

                        rVal.EadClass = HPStrToVBStr(sQDBIInt.EadClass)

                        rVal.EadValueFlag = HPStrToVBStr(sQDBIInt.EadValueFlag)

                        ' In QDBI the percentage is 8 characters of signed numeric text read with
                        ' 4 decimals, while the HP branch decodes 4 packed bytes. EadAmtValue and
                        ' EadCode have no QDBI field and stay at their defaults.
                        rVal.EadPctValue = QDBISignedNumToVar(sQDBIInt.EadPctValue, 4)

                        rVal.EadAbaRouting = HPStrToVBStr(sQDBIInt.EadAbaRouting)

                        rVal.EadBankAcct = HPStrToVBStr(sQDBIInt.EadBankAcct)

                        rVal.EadUseFlag = HPStrToVBStr(sQDBIInt.EadUseFlag)

                        ' Both layouts hold dates as 8-character unsigned numeric text, and both
                        ' branches turn them into date values with HPUnsignedNumToVBDate.
                        rVal.EadPrenoteSetupDate = HPUnsignedNumToVBDate(sQDBIInt.EadPrenoteSetupDate)

                        rVal.EadMadeLiveDatePaid = HPUnsignedNumToVBDate(sQDBIInt.EadMadeLiveDatePaid)

                        rVal.EadMadeLiveWrNo = HPStrToVBStr(sQDBIInt.EadMadeLiveWrNo)

                        rVal.EadMadeLivePayName = HPStrToVBStr(sQDBIInt.EadMadeLivePayName)

                        rVal.EadMadeLiveDate = HPUnsignedNumToVBDate(sQDBIInt.EadMadeLiveDate)

                        rVal.EadLastUsedWrNo = HPStrToVBStr(sQDBIInt.EadLastUsedWrNo)

                        ' The QDBI amount is 10 characters of signed numeric text with 2 decimals,
                        ' where HP packs the same amount into 5 bytes. EadLastUsedDatePaid has no
                        ' QDBI field and is left at its default.
                        rVal.EadLastUsedAmount = QDBISignedNumToVar(sQDBIInt.EadLastUsedAmount, 2)

                        rVal.EadLastUsedPayName = HPStrToVBStr(sQDBIInt.EadLastUsedPayName)

                        rVal.EadLastUsedDate = HPUnsignedNumToVBDate(sQDBIInt.EadLastUsedDate)

                        rVal.EadAuditId = HPStrToVBStr(sQDBIInt.EadAuditId)

                        rVal.EadAuditDate = HPUnsignedNumToVBDate(sQDBIInt.EadAuditDate)

                        ' EadAuditTime is read as a plain number with no decimals, not as a date,
                        ' in both layouts.
                        rVal.EadAuditTime = HPUnsignedNumToVar(sQDBIInt.EadAuditTime, 0)

                    Case Else
                        ' Any format name other than QDBI parses the 188-byte HP layout into the
                        ' shared sHPInt. This branch also sets EadAmtValue, EadCode and
                        ' EadLastUsedDatePaid, which the QDBI branch does not set.
                        sHPInt = sHPInt.FromString(str)

                        rVal.EadDiSsn = HPStrToVBStr(sHPInt.EadDiSsn)

                        rVal.EadSsn = HPStrToVBStr(sHPInt.EadSsn)

                        rVal.EadEmpAchSeq = HPStrToVBStr(sHPInt.EadEmpAchSeq)

                        rVal.EadName = HPStrToVBStr(sHPInt.EadName)

                        rVal.EadRSeqNo = HPUnsignedNumToVar(sHPInt.EadRSeqNo, 0)

                        rVal.EadSSeqNo = HPUnsignedNumToVar(sHPInt.EadSSeqNo, 0)

                        rVal.EadClass = HPStrToVBStr(sHPInt.EadClass)

                        rVal.EadValueFlag = HPStrToVBStr(sHPInt.EadValueFlag)

                        ' COMP3ToVar decodes packed decimal. With the arguments 3 and 4, the 3 + 4
                        ' = 7 digits plus one sign nibble make 8 nibbles, which is the 4 bytes
                        ' given to EadPctValue in HPStruct.
                        rVal.EadPctValue = COMP3ToVar(sHPInt.EadPctValue, 3, 4)

                        ' Likewise 7 and 2 give 9 digits plus a sign nibble, 10 nibbles or 5
                        ' bytes, the width of both EadAmtValue and EadLastUsedAmount.
                        rVal.EadAmtValue = COMP3ToVar(sHPInt.EadAmtValue, 7, 2)

                        rVal.EadCode = HPStrToVBStr(sHPInt.EadCode)

                        rVal.EadAbaRouting = HPStrToVBStr(sHPInt.EadAbaRouting)

                        rVal.EadBankAcct = HPStrToVBStr(sHPInt.EadBankAcct)

                        rVal.EadUseFlag = HPStrToVBStr(sHPInt.EadUseFlag)

                        rVal.EadPrenoteSetupDate = HPUnsignedNumToVBDate(sHPInt.EadPrenoteSetupDate)

                        rVal.EadMadeLiveDatePaid = HPUnsignedNumToVBDate(sHPInt.EadMadeLiveDatePaid)

                        rVal.EadMadeLiveWrNo = HPStrToVBStr(sHPInt.EadMadeLiveWrNo)

                        rVal.EadMadeLivePayName = HPStrToVBStr(sHPInt.EadMadeLivePayName)

                        rVal.EadMadeLiveDate = HPUnsignedNumToVBDate(sHPInt.EadMadeLiveDate)

                        rVal.EadLastUsedWrNo = HPStrToVBStr(sHPInt.EadLastUsedWrNo)

                        rVal.EadLastUsedAmount = COMP3ToVar(sHPInt.EadLastUsedAmount, 7, 2)

                        rVal.EadLastUsedDatePaid = HPUnsignedNumToVBDate(sHPInt.EadLastUsedDatePaid)

                        rVal.EadLastUsedPayName = HPStrToVBStr(sHPInt.EadLastUsedPayName)

                        rVal.EadLastUsedDate = HPUnsignedNumToVBDate(sHPInt.EadLastUsedDate)

                        rVal.EadAuditId = HPStrToVBStr(sHPInt.EadAuditId)

                        rVal.EadAuditDate = HPUnsignedNumToVBDate(sHPInt.EadAuditDate)

                        rVal.EadAuditTime = HPUnsignedNumToVar(sHPInt.EadAuditTime, 0)

                End Select
                ' The structure is returned by value, so the caller gets its own copy, while the
                ' raw record stays in sHPInt or sQDBIInt until the next call.
                Return rVal
            Catch ex As Exception
                ' The message box blocks until it is dismissed. The error then reaches the caller
                ' as an ApplicationException that carries the original message and stack trace as
                ' text rather than as an inner exception.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Delegates to AsString with the same format name, so the text is built from this
        ''' instance's own fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' The returned EMP_ACH_DISTRIBUTION is boxed into the interface, so the caller holds a new
        ''' value, and this instance's fields are not changed by the call.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
        ''' <summary>
        ''' Fixed 188-byte HP record. Each Char array is marshalled inline with SizeConst elements
        ''' in declaration order, so a field's offset is the sum of the widths before it; EadName,
        ''' for example, starts at 2 + 9 + 4 = 15 and ends at 44. Changing any width or the order
        ''' shifts every later field and breaks records that are already stored.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend EadDiSsn() As Char 'HPChar2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend EadSsn() As Char 'HPChar9
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EadEmpAchSeq() As Char 'HPChar4
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend EadName() As Char 'HPChar30
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend EadRSeqNo() As Char 'HPUnSignedNum2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend EadSSeqNo() As Char 'HPUnSignedNum2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EadClass() As Char 'HPChar1
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EadValueFlag() As Char 'HPChar1
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EadPctValue() As Char 'HPComp34
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> _
            Friend EadAmtValue() As Char 'HPComp72
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend EadCode() As Char 'HPChar2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend EadAbaRouting() As Char 'HPChar10
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=18)> _
            Friend EadBankAcct() As Char 'HPChar18
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EadUseFlag() As Char 'HPChar1
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadPrenoteSetupDate() As Char 'HPUnsignedNum8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadMadeLiveDatePaid() As Char 'HPUnsignedNum8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadMadeLiveWrNo() As Char 'HPChar8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend EadMadeLivePayName() As Char 'HPChar6
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadMadeLiveDate() As Char 'HPUnsignedNum8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadLastUsedWrNo() As Char 'HPChar8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> _
            Friend EadLastUsedAmount() As Char 'HPComp72
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadLastUsedDatePaid() As Char 'HPUnsignedNum8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend EadLastUsedPayName() As Char 'HPChar6
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadLastUsedDate() As Char 'HPUnsignedNum8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadAuditId() As Char 'HPChar8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadAuditDate() As Char 'HPUnsignedNum8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadAuditTime() As Char 'HPUnSignedNum8
            ''' <summary>
            ''' StructureToPtr writes the fields to unmanaged memory, Marshal.Copy reads the same
            ''' count of bytes into the managed array, and ByteArrayToString maps each byte to one
            ''' character. The result therefore always has exactly Marshal.SizeOf characters, 188
            ''' for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim hGlobal As IntPtr = Marshal.AllocHGlobal(iLen)
                    Try
                        Marshal.StructureToPtr(Me, hGlobal, True)
                        System.Runtime.InteropServices.Marshal.Copy(hGlobal, byteArray, 0, iLen)
                    Finally
                        ' The Finally frees the unmanaged block even when marshalling or copying
                        ' throws, so a failed conversion does not hold on to memory.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(hGlobal)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' PtrToStructure reads exactly Marshal.SizeOf(HPStruct) bytes (188) from the Ansi copy
            ''' of str. So a shorter str is first padded with spaces to one full record, and any
            ''' characters past byte 188 are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As EMP_ACH_DISTRIBUTION.HPStruct
                Try
                    ' Me only supplies the type and size, and its field values are not read, which
                    ' is why the outer FromString can call this on the shared sHPInt whatever it
                    ' currently holds.
                    Dim Size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' As a worked example, a 50-character input gets 138 trailing spaces. It fills
                    ' the record up to EadClass at offset 49, and EadValueFlag together with every
                    ' field after it reads as spaces.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    Dim rVal As EMP_ACH_DISTRIBUTION.HPStruct = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), EMP_ACH_DISTRIBUTION.HPStruct)
                    ' PtrToStructure has already built new managed arrays from the block, so the
                    ' unmanaged copy can be released before returning.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return rVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into one character with Chr, which maps values above 127 through the
            ''' ANSI code page, so the output has one character per byte. A null array yields a
            ''' blank record of Marshal.SizeOf(sHPInt) spaces, which is 188 of them.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim len As Integer
                    ' The width comes from the shared sHPInt, so the blank record follows any
                    ' change to the HPStruct layout.
                    len = Marshal.SizeOf(EMP_ACH_DISTRIBUTION.sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New [String](CChar(Space(1)), len)
                        Return ByteArrayToString
                    End If
                    Dim str As String = ""
                    For Each b As Byte In byteArray
                        str &= Chr(b).ToString
                    Next b
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian at two bytes per character, so a
            ''' 188-character record becomes 376 bytes. This differs from the one byte per character
            ''' that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI record of 183 bytes, laid out the same way as HPStruct. EadDiSsn is one
            ''' character wider, the percentage and last-used amount are signed numeric text instead
            ''' of packed bytes, and EadAmtValue, EadCode and EadLastUsedDatePaid are absent. As a
            ''' result, EadAbaRouting starts at offset 60 here against 62 in HPStruct.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend EadDiSsn() As Char 'HPChar2 'qdbi 3
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend EadSsn() As Char 'HPChar9
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend EadEmpAchSeq() As Char 'HPChar4
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend EadName() As Char 'HPChar30
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend EadRSeqNo() As Char 'HPUnSignedNum2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend EadSSeqNo() As Char 'HPUnSignedNum2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EadClass() As Char 'HPChar1
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EadValueFlag() As Char 'HPChar1
            ''' <summary>
            ''' Eight characters of signed text in place of HPStruct's 4 packed bytes; the outer
            ''' FromString reads it with 4 decimal places.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadPctValue() As Char 'qdbi sz8 signed num -870.0000 - converted to field normal
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend EadAbaRouting() As Char 'HPChar10
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=18)> _
            Friend EadBankAcct() As Char 'HPChar18
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend EadUseFlag() As Char 'HPChar1
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadPrenoteSetupDate() As Char 'HPUnsignedNum8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadMadeLiveDatePaid() As Char 'HPUnsignedNum8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadMadeLiveWrNo() As Char 'HPChar8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend EadMadeLivePayName() As Char 'HPChar6
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadMadeLiveDate() As Char 'HPUnsignedNum8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadLastUsedWrNo() As Char 'HPChar8
            ''' <summary>
            ''' Ten characters of text in place of 5 packed bytes, so the fields after it sit at
            ''' other offsets than in the HP record; EadLastUsedPayName starts at 145 here and at
            ''' 150 there.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend EadLastUsedAmount() As Char 'QDBI SZ10    Num -99999999 - and field is 82 which is a comp72 which is 5 bytes will be 10 bytes in the server
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend EadLastUsedPayName() As Char 'HPChar6
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadLastUsedDate() As Char 'HPUnsignedNum8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadAuditId() As Char 'HPChar8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadAuditDate() As Char 'HPUnsignedNum8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend EadAuditTime() As Char 'HPUnSignedNum8
            ''' <summary>
            ''' Same serialisation as HPStruct.AsString, giving exactly 183 characters for this
            ''' layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim hGlobal As IntPtr = Marshal.AllocHGlobal(iLen)
                    Try
                        Marshal.StructureToPtr(Me, hGlobal, True)
                        System.Runtime.InteropServices.Marshal.Copy(hGlobal, byteArray, 0, iLen)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(hGlobal)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Works like HPStruct.FromString but reads 183 bytes, so a shorter str is first
            ''' padded with spaces to one full QDBI record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As EMP_ACH_DISTRIBUTION.QDBIStruct
                Try
                    ' As in HPStruct, Me supplies only type and size. A 20-character input gets
                    ' 163 spaces, so the text ends inside EadName, which spans offsets 16 to 45,
                    ' and every later field reads as spaces.
                    Dim Size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    Dim rVal As EMP_ACH_DISTRIBUTION.QDBIStruct = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), EMP_ACH_DISTRIBUTION.QDBIStruct)
                    ' The unmanaged copy is freed only after PtrToStructure has copied the bytes
                    ' into the managed arrays.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return rVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Same byte-to-character mapping as in HPStruct, but a null array gives
            ''' Marshal.SizeOf(sQDBIInt) spaces, which is 183 of them.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim len As Integer
                    len = Marshal.SizeOf(EMP_ACH_DISTRIBUTION.sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New [String](CChar(Space(1)), len)
                        Return ByteArrayToString
                    End If
                    Dim str As String = ""
                    For Each b As Byte In byteArray
                        str &= Chr(b).ToString
                    Next b
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
End Class
