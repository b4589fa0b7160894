' Converts fixed-width text records to and from the M_RCA_PSEUDOCODE structure, and is compiled
' only when COMP_HP is defined. StringToObject passes the text to FromString, which picks one of
' two nested layouts by format name: QDBIStruct for "QDBI" and HPStruct for anything else. The
' chosen layout is filled by marshalling the text into unmanaged memory and reading it back as
' fixed Char arrays. Each array is then converted into the string, date and integer members.
' Parsed layouts are stored in two Shared fields, so every instance and every call writes to the
' same scratch copies.
#If COMP_HP Then
Imports System.Text
Imports System.IO.MemoryStream
Imports System.IO.BinaryWriter
Imports System.IO.BinaryReader
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.QSSNETBase


Partial Public Class RETSYS

    Partial Public Structure M_RCA_PSEUDOCODE
        Implements TELTANORNetBase.IMasterfileRetriever

        Dim MrpPseudoCode As String        ' Pseudocode
        Dim MrpSeqNo As String        ' Sequence No.
        ''' <summary>
        ''' FromString writes indexes 0 to 4 here, one from each of the five two-character wire
        ''' fields MrpRs_1 to MrpRs_5.
        ''' </summary>
        <ArraySize(4)> Dim MrpRs() As String ' Fund Recovery State
        Dim MrpAc As String        ' Appeal County (FIP)
        Dim MrpPc As String        ' Pay Code
        Dim MrpCc As String        ' Charge code
        Dim MrpListType As String        ' List type (PC/Audit)
        ''' <summary>
        ''' FromString writes indexes 0 to 19 here, one from each of the twenty four-character wire
        ''' fields MrpPayType_1 to MrpPayType_20.
        ''' </summary>
        <ArraySize(19)> Dim MrpPayType() As String ' Program/HII Payment Type
        Dim MrpAuditId As String        '  Last Audit ID
        ''' <summary>
        ''' Each layout uses its own converter for this field: HPUnsignedNumToVBDate for QDBI text
        ''' and COMPToVBDate for HP text.
        ''' </summary>
        Dim MrpAuditDate As Date        '  Last Audit Date
        ''' <summary>
        ''' Converted to Integer with CInt after the layout-specific numeric conversion, so a value
        ''' outside the Integer range throws inside FromString's Try block.
        ''' </summary>
        Dim MrpAuditTime As Integer        ' Last Audit Time
        ''' <summary>
        ''' Only HPStruct has a matching 36-character field, so the QDBI branch of FromString never
        ''' assigns this member.
        ''' </summary>
        Dim MrpRfu As String        ' Reserved for Expansion

        ''' <summary>
        ''' Shared scratch copies of the last parsed layout. Every FromString call on any instance
        ''' overwrites one of them before its fields are copied out.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct


        ''' <summary>
        ''' Builds a new record from the text rather than changing this instance, so the caller must
        ''' use the return value. Any exception from parsing or conversion is shown in a message box
        ''' and then rethrown as an ApplicationException.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As M_RCA_PSEUDOCODE

            Try
                Dim rec As New M_RCA_PSEUDOCODE(Nothing)
                ' Trimming and upper-casing make " qdbi " select the QDBI layout. An empty string,
                ' "HP" or any other name falls through to the HP layout.
                Dim normalizedDataFormatString As String = Trim(UCase(DataFormatString))
                If normalizedDataFormatString = "QDBI" Then
                    ' The parsed layout is stored in the Shared field first, and the record
                    ' members are then read from that field.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ' Each member comes from its Char array through HPStrToVBStr. The five MrpRs_n
                    ' and twenty MrpPayType_n fields map to array indexes n-1.
                    rec.MrpPseudoCode = HPStrToVBStr(sQDBIInt.MrpPseudoCode)
                    rec.MrpSeqNo = HPStrToVBStr(sQDBIInt.MrpSeqNo)
                    rec.MrpRs(0) = HPStrToVBStr(sQDBIInt.MrpRs_1)
                    rec.MrpRs(1) = HPStrToVBStr(sQDBIInt.MrpRs_2)
                    rec.MrpRs(2) = HPStrToVBStr(sQDBIInt.MrpRs_3)
                    rec.MrpRs(3) = HPStrToVBStr(sQDBIInt.MrpRs_4)
                    rec.MrpRs(4) = HPStrToVBStr(sQDBIInt.MrpRs_5)
                    rec.MrpAc = HPStrToVBStr(sQDBIInt.MrpAc)
                    rec.MrpPc = HPStrToVBStr(sQDBIInt.MrpPc)
                    rec.MrpCc = HPStrToVBStr(sQDBIInt.MrpCc)
                    rec.MrpListType = HPStrToVBStr(sQDBIInt.MrpListType)
                    rec.MrpPayType(0) = HPStrToVBStr(sQDBIInt.MrpPayType_1)
                    rec.MrpPayType(1) = HPStrToVBStr(sQDBIInt.MrpPayType_2)
                    rec.MrpPayType(2) = HPStrToVBStr(sQDBIInt.MrpPayType_3)
                    rec.MrpPayType(3) = HPStrToVBStr(sQDBIInt.MrpPayType_4)
                    rec.MrpPayType(4) = HPStrToVBStr(sQDBIInt.MrpPayType_5)
                    rec.MrpPayType(5) = HPStrToVBStr(sQDBIInt.MrpPayType_6)
                    rec.MrpPayType(6) = HPStrToVBStr(sQDBIInt.MrpPayType_7)
                    rec.MrpPayType(7) = HPStrToVBStr(sQDBIInt.MrpPayType_8)
                    rec.MrpPayType(8) = HPStrToVBStr(sQDBIInt.MrpPayType_9)
                    rec.MrpPayType(9) = HPStrToVBStr(sQDBIInt.MrpPayType_10)
                    rec.MrpPayType(10) = HPStrToVBStr(sQDBIInt.MrpPayType_11)
                    rec.MrpPayType(11) = HPStrToVBStr(sQDBIInt.MrpPayType_12)
                    rec.MrpPayType(12) = HPStrToVBStr(sQDBIInt.MrpPayType_13)
                    rec.MrpPayType(13) = HPStrToVBStr(sQDBIInt.MrpPayType_14)
                    rec.MrpPayType(14) = HPStrToVBStr(sQDBIInt.MrpPayType_15)
                    rec.MrpPayType(15) = HPStrToVBStr(sQDBIInt.MrpPayType_16)
                    rec.MrpPayType(16) = HPStrToVBStr(sQDBIInt.MrpPayType_17)
                    rec.MrpPayType(17) = HPStrToVBStr(sQDBIInt.MrpPayType_18)
                    rec.MrpPayType(18) = HPStrToVBStr(sQDBIInt.MrpPayType_19)
                    rec.MrpPayType(19) = HPStrToVBStr(sQDBIInt.MrpPayType_20)
                    rec.MrpAuditId = HPStrToVBStr(sQDBIInt.MrpAuditId)
                    ' In this layout the audit date and time are eight-character fields, decoded
                    ' with the HPUnsignedNum converters instead of the COMP ones used by the HP
                    ' branch.
                    rec.MrpAuditDate = HPUnsignedNumToVBDate(sQDBIInt.MrpAuditDate)
                    rec.MrpAuditTime = CInt(HPUnsignedNumToVar(sQDBIInt.MrpAuditTime, 0))

                Else
                    ' Handles every format name other than QDBI. It parses with HPStruct, whose
                    ' audit fields are four characters wide and which adds the 36-character
                    ' reserved block.
                    sHPInt = sHPInt.FromString(str)

                    rec.MrpPseudoCode = HPStrToVBStr(sHPInt.MrpPseudoCode)
                    rec.MrpSeqNo = HPStrToVBStr(sHPInt.MrpSeqNo)
                    rec.MrpRs(0) = HPStrToVBStr(sHPInt.MrpRs_1)
                    rec.MrpRs(1) = HPStrToVBStr(sHPInt.MrpRs_2)
                    rec.MrpRs(2) = HPStrToVBStr(sHPInt.MrpRs_3)
                    rec.MrpRs(3) = HPStrToVBStr(sHPInt.MrpRs_4)
                    rec.MrpRs(4) = HPStrToVBStr(sHPInt.MrpRs_5)
                    rec.MrpAc = HPStrToVBStr(sHPInt.MrpAc)
                    rec.MrpPc = HPStrToVBStr(sHPInt.MrpPc)
                    rec.MrpCc = HPStrToVBStr(sHPInt.MrpCc)
                    rec.MrpListType = HPStrToVBStr(sHPInt.MrpListType)
                    rec.MrpPayType(0) = HPStrToVBStr(sHPInt.MrpPayType_1)
                    rec.MrpPayType(1) = HPStrToVBStr(sHPInt.MrpPayType_2)
                    rec.MrpPayType(2) = HPStrToVBStr(sHPInt.MrpPayType_3)
                    rec.MrpPayType(3) = HPStrToVBStr(sHPInt.MrpPayType_4)
                    rec.MrpPayType(4) = HPStrToVBStr(sHPInt.MrpPayType_5)
                    rec.MrpPayType(5) = HPStrToVBStr(sHPInt.MrpPayType_6)
                    rec.MrpPayType(6) = HPStrToVBStr(sHPInt.MrpPayType_7)
                    rec.MrpPayType(7) = HPStrToVBStr(sHPInt.MrpPayType_8)
                    rec.MrpPayType(8) = HPStrToVBStr(sHPInt.MrpPayType_9)
                    rec.MrpPayType(9) = HPStrToVBStr(sHPInt.MrpPayType_10)
                    rec.MrpPayType(10) = HPStrToVBStr(sHPInt.MrpPayType_11)
                    rec.MrpPayType(11) = HPStrToVBStr(sHPInt.MrpPayType_12)
                    rec.MrpPayType(12) = HPStrToVBStr(sHPInt.MrpPayType_13)
                    rec.MrpPayType(13) = HPStrToVBStr(sHPInt.MrpPayType_14)
                    rec.MrpPayType(14) = HPStrToVBStr(sHPInt.MrpPayType_15)
                    rec.MrpPayType(15) = HPStrToVBStr(sHPInt.MrpPayType_16)
                    rec.MrpPayType(16) = HPStrToVBStr(sHPInt.MrpPayType_17)
                    rec.MrpPayType(17) = HPStrToVBStr(sHPInt.MrpPayType_18)
                    rec.MrpPayType(18) = HPStrToVBStr(sHPInt.MrpPayType_19)
                    rec.MrpPayType(19) = HPStrToVBStr(sHPInt.MrpPayType_20)
                    rec.MrpAuditId = HPStrToVBStr(sHPInt.MrpAuditId)
                    ' COMPToVBDate and COMPToVar decode the four-character audit date and time
                    ' fields. The time then goes through CInt like the QDBI branch.
                    rec.MrpAuditDate = COMPToVBDate(sHPInt.MrpAuditDate)
                    rec.MrpAuditTime = CInt(COMPToVar(sHPInt.MrpAuditTime, 0))
                    ' This assignment exists only in this branch, because QDBIStruct has no
                    ' reserved field.
                    rec.MrpRfu = HPStrToVBStr(sHPInt.MrpRfu)
                End If
                Return rec
            Catch ex As System.Exception
                ' The user sees a dialog before the exception propagates. The caller receives an
                ' ApplicationException whose message text carries the original message and stack
                ' trace, rather than the original exception type.
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read. The text comes from this instance's AsString, called with
        ''' the same format name.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Interface entry point for parsing. It forwards to FromString, so the format name picks
        ''' the layout in the same way.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' HP wire layout. The SizeConst counts add up to 154 characters: 6 + 2 + 5×2 + 4×2 + 20×4
        ''' + 3×4 + 36. Field order must match the record text, because marshalling maps the fields
        ''' by position.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrpPseudoCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpRs_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpRs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpRs_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpRs_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpRs_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpAc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpPc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpCc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpListType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend MrpRfu() As Char

            ''' <summary>
            ''' Serializes the layout by marshalling it into a temporary unmanaged buffer of
            ''' Marshal.SizeOf bytes. It copies that buffer into a managed byte array and turns each
            ''' byte into one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' Sized from the same Marshal.SizeOf value as the buffer, so Marshal.Copy
                    ' fills the array exactly.
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' Each Char array is written as its fixed SizeConst count, so the output
                        ' width does not depend on the length of the member strings.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                        ' Freed after Marshal.Copy has moved the bytes into the managed array, and
                        ' also when either call throws.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Produces one character per byte, so the returned string has the same length
                    ' as the marshalled size.
                    Return ByteArrayToString(bytes)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses a record by copying the text into unmanaged memory as ANSI bytes and reading
            ''' it back as an HPStruct.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' Padding with spaces makes the buffer at least as long as the structure, so a
                    ' short record reads trailing spaces instead of running past its end. For
                    ' example, a 150-character record gains 4 spaces to reach 154. PadRight does
                    ' not truncate, so extra characters in a longer record are simply not read.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Marshal.PtrToStructure reads only Marshal.SizeOf bytes from the buffer and
                    ' fills each Char array with its SizeConst characters in declaration order.
                    Dim rec As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    ' The unmanaged copy is freed only after PtrToStructure has built the managed
                    ' structure.
                    Marshal.FreeHGlobal(ptr)
                    Return rec
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, which converts byte values through the
            ''' current ANSI code page. The result is the same length as the array.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' For a Nothing array, returns a blank record as wide as the HPStruct
                        ' layout, measured on the Shared sHPInt.
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim result As String = ""
                    For Each b As Byte In byteArray
                        ' Strings are immutable, so each += builds a new string. The cost grows
                        ' with the record length, which is 154 for this layout.
                        result += Chr(b).ToString
                    Next
                    Return result
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian with no byte-order mark, giving two bytes per
            ''' character. AsString, by contrast, works with one byte per character.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_PSEUDOCODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI wire layout: 130 characters by SizeConst count. It has no reserved block, and
            ''' the same marshalling rules apply, so field order must match the text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrpPseudoCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpRs_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpRs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpRs_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpRs_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpRs_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpAc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpPc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpCc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrpListType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrpPayType_20() As Char
            ''' <summary>
            ''' The audit ID, date and time are eight characters wide here, twice the width of the
            ''' HP layout, which shifts nothing before them but ends the record at 130.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MrpAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MrpAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MrpAuditTime() As Char
        End Structure

    End Structure

End Class
#End If
