' Turns one fixed-width text record into an M_EMP_PP_EX value, and exposes that parse and the
' matching AsString output through IMasterfileRetriever. A format name picks one of two column
' layouts. FromString first cuts the text into columns by marshalling it onto a nested layout
' structure: QDBIStruct for the "QDBI" format and HPStruct for any other format. It then converts
' each column with a QSSHPNET helper into the record's typed field. The parsed layout is kept in
' sQDBIInt or sHPInt, which the Shared ByteArrayToString helpers also read, so they are Shared
' members that each parse overwrites. The layouts are 170 and 136 characters wide and differ in
' column widths and in which fields they carry, so each branch's assignments must follow its own
' structure's declaration.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Runtime.InteropServices
Imports TELTANOR.TELTANORLib.Miscellaneous
Imports TELTANORNetBase
Imports Microsoft.Win32
Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class PERPAY
Partial Public Structure M_EMP_PP_EX
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds a new record from str and returns it. The only other state the call changes is
        ''' the Shared sQDBIInt or sHPInt, which receives the raw columns of the last record parsed
        ''' in that format.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_EMP_PP_EX
            Try
                ' The chosen branch leaves some fields unassigned: Ssn0 under QDBI, and
                ' AddtlAreaCode and AddtlPhoneNo under any other format. Those fields keep
                ' whatever this one-argument constructor gives them.
                Dim aRecord As New M_EMP_PP_EX(Nothing)
                ' Case and surrounding blanks are ignored, so " qdbi " takes the QDBI branch. Any
                ' other text, including an empty string, falls to Case Else and is read with the
                ' 136-character HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' sQDBIInt only supplies the structure's type and marshalled size to its
                        ' own FromString, then is replaced by the parsed result.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DiSsn is 3 columns (0–2) in QDBI but 2 columns in HP, which has a
                        ' separate one-column Ssn0. This branch passes it through DeflateString
                        ' with 2, "0", True, where the HP branch uses HPStrToVBStr.
                        aRecord.DiSsn = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                        ' Ssn is at columns 3–11 in both layouts. CInt raises OverflowException
                        ' for a value outside Integer's range, and the Catch below turns that into
                        ' an ApplicationException.
                        aRecord.Ssn = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0))
                        ' Columns 12 through 101, from Street to BtpCStatus, have the same widths
                        ' and offsets in both layouts, and both branches read them the same way.
                        aRecord.Street = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Street))
                        aRecord.StreetX = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StreetX))
                        aRecord.City = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.City))
                        aRecord.State = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.State))
                        aRecord.ZipCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ZipCode))
                        aRecord.CitCountry = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CitCountry))
                        ' The three language-code columns (84–89, two each) fill LcLangCode
                        ' indexes 0 to 2 in declaration order.
                        aRecord.LcLangCode(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LcLangCode_1))
                        aRecord.LcLangCode(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LcLangCode_2))
                        aRecord.LcLangCode(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LcLangCode_3))
                        aRecord.RetMemberNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RetMemberNo))
                        aRecord.BtpAcpFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BtpAcpFlag))
                        aRecord.BtpCStatus = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BtpCStatus))
                        ' QDBI dates are 8 columns wide (BtpEntryDate 102–109, BtpExitDate
                        ' 110–117) and are decoded with HPUnsignedNumToVBDate. The HP layout holds
                        ' them in 4 columns and uses COMPToVBDate.
                        aRecord.BtpEntryDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BtpEntryDate))
                        aRecord.BtpExitDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BtpExitDate))
                        aRecord.BtpExpYears = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BtpExpYears))
                        aRecord.BtpEvalScore = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BtpEvalScore))
                        aRecord.MdFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MdFlag))
                        aRecord.Rffu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rffu))
                        ' MdDi_1 to MdDi_4 are 3 columns each here (124–135) and land in MdDi(0)
                        ' to MdDi(3). Like DiSsn, they take DeflateString here and HPStrToVBStr in
                        ' the 2-column HP layout.
                        aRecord.MdDi(0) = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.MdDi_1), 2, "0", True)
                        aRecord.MdDi(1) = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.MdDi_2), 2, "0", True)
                        aRecord.MdDi(2) = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.MdDi_3), 2, "0", True)
                        aRecord.MdDi(3) = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.MdDi_4), 2, "0", True)
                        ' AuditId is 8 columns here (136–143) against 4 in HP; both branches read
                        ' it as text.
                        aRecord.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        aRecord.AuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        ' AuditTime is 8 columns (152–159) converted with HPUnsignedNumToVar. The
                        ' HP branch reads a 4-column value with COMPToVar instead.
                        aRecord.AuditTime = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                        ' AddtlAreaCode (160–162) and AddtlPhoneNo (163–169) exist only in the
                        ' QDBI layout.
                        aRecord.AddtlAreaCode = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AddtlAreaCode), 0))
                        aRecord.AddtlPhoneNo = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AddtlPhoneNo), 0))
                    Case Else
                        ' Same pattern with sHPInt and the 136-column layout. Characters beyond
                        ' column 135 of str never reach the record.
                        sHPInt = sHPInt.FromString(str)
                        aRecord.DiSsn = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DiSsn))
                        ' Ssn0 is column 2 of the HP layout, the position that QDBI includes in
                        ' its 3-column DiSsn.
                        aRecord.Ssn0 = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn0), 0))
                        aRecord.Ssn = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Ssn), 0))
                        aRecord.Street = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Street))
                        aRecord.StreetX = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.StreetX))
                        aRecord.City = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.City))
                        aRecord.State = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.State))
                        aRecord.ZipCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.ZipCode))
                        aRecord.CitCountry = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.CitCountry))
                        aRecord.LcLangCode(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.LcLangCode_1))
                        aRecord.LcLangCode(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.LcLangCode_2))
                        aRecord.LcLangCode(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.LcLangCode_3))
                        aRecord.RetMemberNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.RetMemberNo))
                        aRecord.BtpAcpFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BtpAcpFlag))
                        aRecord.BtpCStatus = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BtpCStatus))
                        ' HP dates are 4 columns each (102–105 and 106–109). From BtpExpYears on,
                        ' HP columns start 8 positions earlier than QDBI's (110 against 118), and
                        ' the gap grows to 12 after the narrower MdDi columns.
                        aRecord.BtpEntryDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.BtpEntryDate))
                        aRecord.BtpExitDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.BtpExitDate))
                        aRecord.BtpExpYears = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BtpExpYears))
                        aRecord.BtpEvalScore = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BtpEvalScore))
                        aRecord.MdFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MdFlag))
                        aRecord.Rffu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Rffu))
                        ' HP MdDi columns are 2 wide (116–123) and are taken as plain text.
                        aRecord.MdDi(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MdDi_1))
                        aRecord.MdDi(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MdDi_2))
                        aRecord.MdDi(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MdDi_3))
                        aRecord.MdDi(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MdDi_4))
                        aRecord.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        ' AuditDate (128–131) and AuditTime (132–135) close the 136-character
                        ' record and use the COMP converters, like the dates above.
                        aRecord.AuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        aRecord.AuditTime = CInt(TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                End Select
                ' The record is returned, not stored in Me, so a caller must keep the return
                ' value.
                FromString = aRecord
            Catch ex As Exception
                ' The message box blocks until dismissed. If the nested FromString failed, it has
                ' already shown its own box, so the user sees two and this text wraps the inner
                ' message. The original exception is not attached as InnerException; only its
                ' message and stack-trace text are carried.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' obj is not read. The text always comes from this instance's AsString for the given
        ''' format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new M_EMP_PP_EX, boxed as the interface. This instance only serves as the
        ''' receiver and keeps its own field values.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


        ''' <summary>
        ''' Column layout for every format other than QDBI: 28 Char arrays whose sizeconst values
        ''' add up to 136. Every element is one byte, so no alignment padding falls between columns.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Columns 0–1. With Ssn0 at column 2, Ssn starts at column 3, the same offset it has
            ''' in QDBIStruct.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend DiSsn() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(1))> Friend Ssn0() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(9))> Friend Ssn() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(30))> Friend Street() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(10))> Friend StreetX() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(18))> Friend City() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend State() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(10))> Friend ZipCode() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend CitCountry() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend LcLangCode_1() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend LcLangCode_2() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend LcLangCode_3() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(10))> Friend RetMemberNo() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(1))> Friend BtpAcpFlag() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(1))> Friend BtpCStatus() As Char
            ''' <summary>
            ''' Date and time columns in this layout are 4 characters, half the QDBI width, which is
            ''' why the outer FromString decodes them with the COMP converters.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(4))> Friend BtpEntryDate() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(4))> Friend BtpExitDate() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend BtpExpYears() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend BtpEvalScore() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(1))> Friend MdFlag() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(1))> Friend Rffu() As Char
            ''' <summary>
            ''' Four 2-column MdDi fields at 116–123, read in declaration order into MdDi(0) to
            ''' MdDi(3).
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend MdDi_1() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend MdDi_2() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend MdDi_3() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend MdDi_4() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(4))> Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(4))> Friend AuditDate() As Char
            ''' <summary>
            ''' Columns 132–135, the last of the 136; any field added after this one lengthens the
            ''' record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(4))> Friend AuditTime() As Char

            ''' <summary>
            ''' Reverses FromString. It marshals the structure back into SizeOf(Me) = 136 bytes and
            ''' maps each byte to one character, so the result follows the same column positions
            ''' FromString reads.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim sl As Integer
                    Dim bArr() As Byte

                    ' The byte array and the unmanaged block are both sized from the marshalled
                    ' size, so StructureToPtr writes and Copy reads exactly the allocated 136
                    ' bytes.
                    sl = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim bArr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    Dim handle As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(sl)

                    ' Copy the struct to unmanaged memory.
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, handle, True)

                        ' Copy the unmanaged struct to a managed byte array.
                        Runtime.InteropServices.Marshal.Copy(handle, bArr, 0, sl)

                        ' Free the unmanaged memory.
                    Finally
                        ' Sits in Finally, so the unmanaged block is released even when
                        ' StructureToPtr or Copy throws.
                        Runtime.InteropServices.Marshal.FreeHGlobal(handle)
                    End Try

                    ' The nested Try means a conversion error here is reported by the Catch below,
                    ' along with any marshalling error.
                    AsString = ByteArrayToString(bArr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct rather than filling Me. The outer FromString assigns the
            ''' result to sHPInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim sl As Integer
                    Dim ptr As IntPtr

                    ' SizeOf depends only on the type's declared sizeconst values, so any
                    ' instance, even one whose arrays are Nothing, gives 136.
                    sl = Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' Only shorter text is padded. For example, a 200-character str is passed
                    ' whole, PtrToStructure reads its first 136 bytes, and characters 136–199 are
                    ' dropped. A Nothing str skips the padding.
                    If str IsNot Nothing AndAlso str.Length < sl Then str = str.PadRight(sl)
                    ' Copies str into newly allocated unmanaged memory as ANSI text, one byte per
                    ' character under a single-byte code page, followed by a terminating null that
                    ' lies beyond the bytes the structure reads.
                    ptr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str)
                    Dim aStructure As New HPStruct
                    ' PtrToStructure fills the fields in declaration order, one byte per Char
                    ' under the default ANSI marshalling, so the input is cut into columns only by
                    ' the sizeconst values. A shorter str is padded with blanks to 136 characters.
                    ' Inserting, removing or reordering a field shifts every column after it.
                    aStructure = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' PtrToStructure has already copied the columns into managed Char arrays, so
                    ' the structure keeps no reference into this block once it is freed.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = aStructure
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, so 136 bytes become a 136-character
            ''' string. A Nothing array instead yields a string of blanks as long as the structure.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    ' SizeOf needs only the type, so this is 136 whatever sHPInt currently holds.
                    Dim totalSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    If (byteArray Is Nothing) Then
                        ByteArrayToString = New String(CChar(Space(1)), totalSize)
                    Else
                        ByteArrayToString = ""
                        ' Byte values 0–127 become the same character code, and a zero byte
                        ' becomes a NUL character rather than being dropped. Higher values go
                        ' through Chr's conversion with the current thread's code page.
                        For Each b As Byte In byteArray
                            ByteArrayToString = ByteArrayToString + Chr(b).ToString()
                        Next b
                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Encodes str as UTF-16 little-endian, two bytes per character, so a 136-character
            ''' record gives 272 bytes, twice this structure's marshalled size. A Nothing str makes
            ''' GetBytes throw ArgumentNullException, which the Catch reports and rethrows.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New UnicodeEncoding()

                    StringToByteArray = enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' First column of the 170-character QDBI layout of 29 Char arrays. DiSsn spans columns
            ''' 0–2, where HPStruct uses 2 columns plus Ssn0.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(3))> Friend DiSsn() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(9))> Friend Ssn() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(30))> Friend Street() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(10))> Friend StreetX() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(18))> Friend City() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend State() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(10))> Friend ZipCode() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend CitCountry() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend LcLangCode_1() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend LcLangCode_2() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend LcLangCode_3() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(10))> Friend RetMemberNo() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(1))> Friend BtpAcpFlag() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(1))> Friend BtpCStatus() As Char
            ''' <summary>
            ''' QDBI dates are 8 columns each: BtpEntryDate 102–109 and BtpExitDate 110–117.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(8))> Friend BtpEntryDate() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(8))> Friend BtpExitDate() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend BtpExpYears() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(2))> Friend BtpEvalScore() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(1))> Friend MdFlag() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(1))> Friend Rffu() As Char
            ''' <summary>
            ''' Four 3-column MdDi fields at 124–135.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(3))> Friend MdDi_1() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(3))> Friend MdDi_2() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(3))> Friend MdDi_3() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(3))> Friend MdDi_4() As Char
            ''' <summary>
            ''' AuditId 136–143, AuditDate 144–151 and AuditTime 152–159, each twice the HP width.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(8))> Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(8))> Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(8))> Friend AuditTime() As Char
            ''' <summary>
            ''' The two fields found only in this layout: columns 160–162 and 163–169, which end the
            ''' record at 170 characters.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(3))> Friend AddtlAreaCode() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=(7))> Friend AddtlPhoneNo() As Char

            ''' <summary>
            ''' Same marshal-and-copy as HPStruct.AsString, producing 170 characters in QDBI column
            ''' order.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim sl As Integer
                    Dim bArr() As Byte

                    ' SizeOf(Me) is 170 here, taken from the declared sizeconst values, not from
                    ' the arrays' current contents.
                    sl = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim bArr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    Dim handle As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(sl)

                    ' Copy the struct to unmanaged memory.
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, handle, True)

                        ' Copy the unmanaged struct to a managed byte array.
                        Runtime.InteropServices.Marshal.Copy(handle, bArr, 0, sl)

                        ' Free the unmanaged memory.
                    Finally
                        ' Sits in Finally, so the block is freed whether or not the copy succeeds.
                        Runtime.InteropServices.Marshal.FreeHGlobal(handle)
                    End Try

                    AsString = ByteArrayToString(bArr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Same approach as HPStruct.FromString over 170 columns. The new QDBIStruct it returns
            ''' is stored by the outer FromString in sQDBIInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim sl As Integer
                    Dim ptr As IntPtr

                    sl = Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' PadRight runs on every non-Nothing str and leaves text of 170 or more
                    ' characters unchanged, so this matches HPStruct's length check. For example,
                    ' a 120-character str gets 50 blanks, and BtpEvalScore through AddtlPhoneNo
                    ' read as blanks.
                    ptr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sl)))
                    Dim aStructure As New QDBIStruct
                    ' Only the first 170 bytes are read, so columns past 169 of a longer str are
                    ' ignored.
                    aStructure = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = aStructure
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Same byte-to-character mapping as HPStruct.ByteArrayToString, except that a Nothing
            ''' array yields 170 blanks, the marshalled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    Dim totalSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If (byteArray Is Nothing) Then
                        ByteArrayToString = New String(CChar(Space(1)), totalSize)
                    Else
                        ByteArrayToString = ""
                        ' Each concatenation builds a new string, and the loop makes one Chr
                        ' conversion per byte, so 170 bytes give exactly 170 characters.
                        For Each b As Byte In byteArray
                            ByteArrayToString = ByteArrayToString + Chr(b).ToString()
                        Next b
                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_EMP_PP_EX.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure
    End Structure

End Class
