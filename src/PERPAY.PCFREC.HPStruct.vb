' Converts PCFREC records to and from fixed-width text for the IMasterfileRetriever interface.
' StringToObject passes the text and a format name to the public FromString. That method parses
' the text into a fixed-layout intermediate, sQDBIInt for QDBI and sHPInt, an HPStruct, for any
' other format. It then converts each character-array field of that intermediate into a typed
' PCFREC member. HPStruct moves between a string and its marshaled bytes through a block of
' unmanaged memory that each call allocates for itself, and ObjectToString goes the other way by
' calling AsString with the format name.
#Region "Option Statements"

Option Strict On
Option Explicit On

#End Region

#Region "Imports Statements"

Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.QSSHPNET.Utilities.MsgBox
Imports LorroZo.TELTANORNetBase.QSSHPNET.Utilities.General
Imports LorroZo.TELTANORNetBase.QSSHPNET.ArraysNet
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetShared.MasterfileConstantNet
Imports LorroZo.TELTANORNetShared.MasterfileStructureNet

#End Region


Partial Public Class PERPAY

#Region "Partial Structures"

#Region "PCFREC : IMasterfileRetriever"

    Partial Public Structure PCFREC : Implements IMasterfileRetriever
        ''' <summary>
        ''' Layout for the non-QDBI format: one two-character field marshaled inline as a fixed
        ''' array, so Marshal.SizeOf reports the record width rather than a reference size.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcfDiNo() As Char
            ''' <summary>
            ''' Returns the marshaled bytes as text. The structure is copied into an unmanaged block
            ''' sized by Marshal.SizeOf, then copied back into a byte array. ByteArrayToString turns
            ''' each byte into one character, so the result is as long as the marshaled size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim sz As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(sz)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, sz)
                    Finally
                        ' Freeing in Finally releases the block even when StructureToPtr or Copy
                        ' throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    ' Each Try block in this file shows the failure through MsgBox and then throws
                    ' an ApplicationException. Callers get the original message and stack trace
                    ' only as text inside that exception's message.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds a new HPStruct from text and leaves this one unchanged, since Me supplies
            ''' only its size and type. Example: if the size is 2, "7" is padded to "7 ", so PcfDiNo
            ''' gets '7' and ' '. Longer text is not cut; only its first Size bytes are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts through the system ANSI code page and appends a
                    ' null. Padding first makes the block hold at least Size bytes before that
                    ' null, so the PtrToStructure read of Size bytes stays inside the block.
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    Dim retstruct As HPStruct = CType(Marshal.PtrToStructure(i, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(i)
                    FromString = retstruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to one character with Chr, so the string has one character per byte,
            ''' and byte values above 127 go through the current ANSI code page. A Nothing array
            ''' instead gives spaces as many as the marshaled size of sHPInt, e.g. two spaces for a
            ''' two-byte layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim length As Integer

                    length = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), length)
                    End If
                    Dim s As String = ""
                    For Each b As Byte In byteArray
                        s &= Chr(CInt(b)).ToString
                    Next
                    Return s

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character, so "AB" gives 41 00 42 00
            ''' in hex. Passing that to ByteArrayToString yields "A", a null, "B", a null, not the
            ''' original text.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Returns a new PCFREC built from text, with DataFormatString choosing the layout. QDBI
        ''' fills the fields listed below from sQDBIInt. Any other name fills only PcfDiNo from
        ''' sHPInt. The parsed intermediate is stored in sQDBIInt or sHPInt before the fields are
        ''' read, so it holds the last record parsed.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PCFREC
            Try
                Dim ReturnStruct As New PCFREC(Nothing)

                ' The name is trimmed and upper-cased first, so " qdbi " selects QDBI, while "HP",
                ' an empty string or any other name falls to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' PcfDiNo here goes through DeflateString with 2, "0" and True before
                        ' CInt, unlike the HP branch below; text CInt cannot convert throws and
                        ' lands in the Catch.
                        ReturnStruct.PcfDiNo = CInt(DeflateString(New String(sQDBIInt.PcfDiNo), 2, "0", True))
                        ' Each numeric field is passed as a string built from its character array.
                        ' The second argument is 0 wherever the result is cast with CInt and 2 or
                        ' 4 wherever it is cast with CDbl. A value outside Integer range makes
                        ' CInt throw, which abandons the whole record.
                        ReturnStruct.PcfSsn = CInt(HPUnsignedNumToVar(New String(sQDBIInt.PcfSsn), 0))
                        ReturnStruct.PcfRecNumber = CInt(HPUnsignedNumToVar(New String(sQDBIInt.PcfRecNumber), 0))
                        ' Text fields go through HPStrToVBStr and date fields through
                        ' HPUnsignedNumToVBDate, each reading its full fixed-width array.
                        ReturnStruct.PcfRecType = HPStrToVBStr(New String(sQDBIInt.PcfRecType))
                        ReturnStruct.PcfVersion = HPStrToVBStr(New String(sQDBIInt.PcfVersion))
                        ReturnStruct.PcfSeqNo = CInt(HPUnsignedNumToVar(New String(sQDBIInt.PcfSeqNo), 0))
                        ReturnStruct.PcfPosSeqNo = CInt(HPUnsignedNumToVar(New String(sQDBIInt.PcfPosSeqNo), 0))
                        ReturnStruct.PcfJobCode = CInt(HPUnsignedNumToVar(New String(sQDBIInt.PcfJobCode), 0))
                        ReturnStruct.PcfPayBaseOver = HPStrToVBStr(New String(sQDBIInt.PcfPayBaseOver))
                        ReturnStruct.PcfRetBaseOver = HPStrToVBStr(New String(sQDBIInt.PcfRetBaseOver))
                        ' From here some fields use QDBISignedNumToVar, while the HP unsigned
                        ' helper still serves the remaining numeric fields in this layout.
                        ReturnStruct.PcfRateHr = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfRateHr), 2))
                        ReturnStruct.PcfRateDa = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfRateDa), 2))
                        ReturnStruct.PcfSched = HPStrToVBStr(New String(sQDBIInt.PcfSched))
                        ReturnStruct.PcfRange = HPStrToVBStr(New String(sQDBIInt.PcfRange))
                        ReturnStruct.PcfStep = CInt(HPUnsignedNumToVar(New String(sQDBIInt.PcfStep), 0))
                        ReturnStruct.PcfDaysYear = CDbl(HPUnsignedNumToVar(New String(sQDBIInt.PcfDaysYear), 2))
                        ReturnStruct.PcfHoursDay = CDbl(HPUnsignedNumToVar(New String(sQDBIInt.PcfHoursDay), 2))
                        ReturnStruct.PcfMonthsYear = CDbl(HPUnsignedNumToVar(New String(sQDBIInt.PcfMonthsYear), 2))
                        ' PcfFte and PcfPayBonusPercent are the only fields read with 4 as the
                        ' second argument; every other CDbl field uses 2.
                        ReturnStruct.PcfFte = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfFte), 4))
                        ReturnStruct.PcfWorkCalendar = CInt(HPUnsignedNumToVar(New String(sQDBIInt.PcfWorkCalendar), 0))
                        ReturnStruct.PcfWorkLocation = CInt(HPUnsignedNumToVar(New String(sQDBIInt.PcfWorkLocation), 0))
                        ReturnStruct.PcfBuNo = HPStrToVBStr(New String(sQDBIInt.PcfBuNo))
                        ReturnStruct.PcfClass = HPStrToVBStr(New String(sQDBIInt.PcfClass))
                        ReturnStruct.PcfLinkage = HPStrToVBStr(New String(sQDBIInt.PcfLinkage))
                        ReturnStruct.PcfDateStart = HPUnsignedNumToVBDate(New String(sQDBIInt.PcfDateStart))
                        ReturnStruct.PcfDateEnd = HPUnsignedNumToVBDate(New String(sQDBIInt.PcfDateEnd))
                        ReturnStruct.PcfPayBase = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfPayBase), 2))
                        ReturnStruct.PcfRetBase = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfRetBase), 2))
                        ReturnStruct.PcfPayBonus = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfPayBonus), 2))
                        ReturnStruct.PcfRetBonus = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfRetBonus), 2))
                        ReturnStruct.PcfPayBonusAddtl = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfPayBonusAddtl), 2))
                        ReturnStruct.PcfRetBonusAddtl = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfRetBonusAddtl), 2))
                        ReturnStruct.PcfPayBonusPercent = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfPayBonusPercent), 4))
                        ReturnStruct.PcfPayBonusPctAmt = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfPayBonusPctAmt), 2))
                        ReturnStruct.PcfRetBonusPctAmt = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfRetBonusPctAmt), 2))
                        ' The flat fields PcfFteCode_1 to _8 fill indices 0 to 7, so New
                        ' PCFREC(Nothing) must already have created this array with at least 8
                        ' elements. The bonus code, pay and ret arrays below likewise need 10.
                        ReturnStruct.PcfFteCode(0) = HPStrToVBStr(New String(sQDBIInt.PcfFteCode_1))
                        ReturnStruct.PcfFteCode(1) = HPStrToVBStr(New String(sQDBIInt.PcfFteCode_2))
                        ReturnStruct.PcfFteCode(2) = HPStrToVBStr(New String(sQDBIInt.PcfFteCode_3))
                        ReturnStruct.PcfFteCode(3) = HPStrToVBStr(New String(sQDBIInt.PcfFteCode_4))
                        ReturnStruct.PcfFteCode(4) = HPStrToVBStr(New String(sQDBIInt.PcfFteCode_5))
                        ReturnStruct.PcfFteCode(5) = HPStrToVBStr(New String(sQDBIInt.PcfFteCode_6))
                        ReturnStruct.PcfFteCode(6) = HPStrToVBStr(New String(sQDBIInt.PcfFteCode_7))
                        ReturnStruct.PcfFteCode(7) = HPStrToVBStr(New String(sQDBIInt.PcfFteCode_8))
                        ReturnStruct.PcfBonusCode(0) = HPStrToVBStr(New String(sQDBIInt.PcfBonusCode_1))
                        ReturnStruct.PcfBonusCode(1) = HPStrToVBStr(New String(sQDBIInt.PcfBonusCode_2))
                        ReturnStruct.PcfBonusCode(2) = HPStrToVBStr(New String(sQDBIInt.PcfBonusCode_3))
                        ReturnStruct.PcfBonusCode(3) = HPStrToVBStr(New String(sQDBIInt.PcfBonusCode_4))
                        ReturnStruct.PcfBonusCode(4) = HPStrToVBStr(New String(sQDBIInt.PcfBonusCode_5))
                        ReturnStruct.PcfBonusCode(5) = HPStrToVBStr(New String(sQDBIInt.PcfBonusCode_6))
                        ReturnStruct.PcfBonusCode(6) = HPStrToVBStr(New String(sQDBIInt.PcfBonusCode_7))
                        ReturnStruct.PcfBonusCode(7) = HPStrToVBStr(New String(sQDBIInt.PcfBonusCode_8))
                        ReturnStruct.PcfBonusCode(8) = HPStrToVBStr(New String(sQDBIInt.PcfBonusCode_9))
                        ReturnStruct.PcfBonusCode(9) = HPStrToVBStr(New String(sQDBIInt.PcfBonusCode_10))
                        ReturnStruct.PcfBonusPay(0) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusPay_1), 2))
                        ReturnStruct.PcfBonusPay(1) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusPay_2), 2))
                        ReturnStruct.PcfBonusPay(2) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusPay_3), 2))
                        ReturnStruct.PcfBonusPay(3) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusPay_4), 2))
                        ReturnStruct.PcfBonusPay(4) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusPay_5), 2))
                        ReturnStruct.PcfBonusPay(5) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusPay_6), 2))
                        ReturnStruct.PcfBonusPay(6) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusPay_7), 2))
                        ReturnStruct.PcfBonusPay(7) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusPay_8), 2))
                        ReturnStruct.PcfBonusPay(8) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusPay_9), 2))
                        ReturnStruct.PcfBonusPay(9) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusPay_10), 2))
                        ReturnStruct.PcfBonusRet(0) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusRet_1), 2))
                        ReturnStruct.PcfBonusRet(1) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusRet_2), 2))
                        ReturnStruct.PcfBonusRet(2) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusRet_3), 2))
                        ReturnStruct.PcfBonusRet(3) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusRet_4), 2))
                        ReturnStruct.PcfBonusRet(4) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusRet_5), 2))
                        ReturnStruct.PcfBonusRet(5) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusRet_6), 2))
                        ReturnStruct.PcfBonusRet(6) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusRet_7), 2))
                        ReturnStruct.PcfBonusRet(7) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusRet_8), 2))
                        ReturnStruct.PcfBonusRet(8) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusRet_9), 2))
                        ReturnStruct.PcfBonusRet(9) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PcfBonusRet_10), 2))
                        ReturnStruct.PcfAuditValidFlag = HPStrToVBStr(New String(sQDBIInt.PcfAuditValidFlag))
                        ReturnStruct.PcfAuditId = HPStrToVBStr(New String(sQDBIInt.PcfAuditId))
                        ReturnStruct.PcfAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.PcfAuditDate))
                        ReturnStruct.PcfRfu = HPStrToVBStr(New String(sQDBIInt.PcfRfu))

                    Case Else
                        ' The HP layout holds only PcfDiNo, so every other member of the result
                        ' stays as the constructor left it.
                        sHPInt = sHPInt.FromString(str)
                        ' Here PcfDiNo goes through HPUnsignedNumToVar with 0 instead of
                        ' DeflateString as in the QDBI branch.
                        ReturnStruct.PcfDiNo = CInt(HPUnsignedNumToVar(New String(sHPInt.PcfDiNo), 0))

                End Select
                FromString = ReturnStruct
            Catch ex As Exception
                ' A failure inside HPStruct.FromString is shown twice, once there and again here,
                ' and this message embeds the inner exception's message and stack trace a second
                ' time.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Serializes this instance through AsString with the given format. The obj argument is
        ''' never read, so the call must be made on the record to be written.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, _
                                       ByVal DataFormatString As String) _
                                       As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Delegates to FromString. Casting the PCFREC structure to the interface boxes a copy, so
        ''' changes made through the returned object do not reach any other copy of the value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return CType(FromString(str, DataFormatString), TELTANORNetBase.IMasterfileRetriever)
        End Function
    End Structure 'PCFREC

#End Region


#End Region

End Class 'PERPAY
