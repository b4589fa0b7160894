' Maps fixed-width payroll master records between text and typed structures. Inside
' M_PC_BONUS_CODE, the nested QDBIStruct fixes an ANSI byte layout of character fields. AsString
' marshals a filled instance into unmanaged memory and turns its bytes into a string. FromString
' does the reverse: it copies a string into unmanaged ANSI memory and reads the structure back
' from it. M_PEND_RET_CODE holds a record as public typed fields, and GetSize reports its record
' length by choosing between two layouts held as shared instances. Each helper shows an error in a
' message box and then rethrows it as ApplicationException.
Option Strict Off
Option Explicit On
Imports System
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure M_PC_BONUS_CODE
        Implements IMasterfileRetriever


#Region "   Interfaces to be implemented  "
        ''' <summary>
        ''' Sequential layout with CharSet.Ansi makes each Char element one byte, so the record is
        ''' the fields joined in declaration order with no padding: a header of 3+4+6+8+8+8+30+8+4+4
        ''' = 83 bytes, then 20×8 amounts, 20×4 levels, 20×6 level bonus codes, six 1-byte flags and
        ''' 4+6+4 more, giving 463 bytes.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Each SizeConst is the field's byte width in the record, and declaration order is
            ''' byte order, so resizing or moving a field shifts the offset of every field after it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend MpbDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)>
            Friend MpbName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbRule() As Char
            ''' <summary>
            ''' The twenty amounts occupy offsets 83 to 242, with MpbAmount_n starting at 83 +
            ''' 8×(n−1); for example MpbAmount_3 starts at byte 99.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend MpbAmount_20() As Char
            ''' <summary>
            ''' Levels follow from offset 243, with MpbLevel_n at 243 + 4×(n−1), so MpbLevel_20
            ''' starts at 319 and ends at byte 322.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLevel_20() As Char
            ''' <summary>
            ''' Level bonus codes start at offset 323, with MpbLevelBonusCode_n at 323 + 6×(n−1), so
            ''' MpbLevelBonusCode_20 covers bytes 437 to 442.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbLevelBonusCode_20() As Char
            ''' <summary>
            ''' The one-character flags sit at offsets 443 to 448 in declaration order. They are
            ''' followed by MpbFlagsRfu at 449–452, MpbDefPayBonusCode at 453–458 and MpbLoadPayType
            ''' at 459–462, the last byte of the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpbProrateFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpbUseFteFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpbPayrollLoadFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpbDPFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpbClassFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend MpbInclInHistFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbFlagsRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend MpbDefPayBonusCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend MpbLoadPayType() As Char
            ''' <summary>
            ''' Marshals the structure into an unmanaged block of exactly Marshal.SizeOf bytes and
            ''' copies it into a managed byte array. It then turns each byte into one character, so
            ''' a full record gives a 463-character string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim tmpSize As Integer = Marshal.SizeOf(Me)
                    Dim tmpArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim tmppointer As IntPtr = Marshal.AllocHGlobal(tmpSize)
                    Try
                        ' Marshalling writes each Char array as single ANSI bytes at its offset in
                        ' the layout, and the copy then reads the whole block of tmpSize bytes
                        ' into tmpArray.
                        Marshal.StructureToPtr(Me, tmppointer, True)
                        Marshal.Copy(tmppointer, tmpArray, 0, tmpSize)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when marshalling or
                        ' copying throws, before the outer handler reports the error.
                        Marshal.FreeHGlobal(tmppointer)
                    End Try
                    Return ByteArrayToString(tmpArray)
                Catch ex As Exception
                    ' The failure is shown to the user and then rethrown as ApplicationException
                    ' with the original message and stack trace as text; the original exception
                    ' object is not attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" _
                           + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" _
                           + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function 'AsString
            ''' <summary>
            ''' Builds a new QDBIStruct from record text and leaves Me unchanged; Me only supplies
            ''' the size and the type that PtrToStructure needs. Only the first record-length bytes
            ''' of the converted text are read, so anything past byte 463 has no effect.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim tmpSize As Integer = Marshal.SizeOf(Me)
                    ' The text is converted to ANSI with a terminating null. The fields are filled
                    ' from the first record-length bytes, so a shorter str is first padded with
                    ' spaces to one full record.
                    Dim tmppointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(tmpSize)))
                    ' PtrToStructure reads the record-length bytes from the buffer and splits them
                    ' into the Char arrays by position. With str = "ABC" padded to 463, MpbDiNo
                    ' becomes "ABC" and every later field is spaces.
                    Dim tmp As QDBIStruct = CType(Marshal.PtrToStructure(tmppointer, Me.GetType), QDBIStruct)
                    ' PtrToStructure has already copied the bytes into managed arrays, so the
                    ' buffer can be released before returning.
                    Marshal.FreeHGlobal(tmppointer)
                    Return tmp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" _
                           + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" _
                           + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function 'FromString
            ''' <summary>
            ''' Turns marshalled bytes into text with Chr, one character per byte, so the result has
            ''' the same length as the input. A Nothing array instead yields spaces as long as the
            ''' record, with the length taken from the shared sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' this looks really strange, but VB skrinks the byte array to 
                    ' the maximum declared length when marshalling, but at the
                    ' same time it fills behind the data with randomness
                    Dim expectedLength As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(Chr(32), expectedLength)
                    Dim builder As New System.Text.StringBuilder
                    Dim bbyte As Byte
                    For Each bbyte In byteArray
                        ' Chr maps bytes 0–127 to the matching ASCII characters, while for higher
                        ' bytes the character depends on the current code page.
                        builder.Append(Chr(bbyte))
                    Next 'byte
                    Return builder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" _
                           + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" _
                           + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function 'ByteArrayToString
            ''' <summary>
            ''' Encodes text as UTF-16 little-endian with two bytes per character, so "AB" gives 4
            ''' bytes; this differs from the one-byte-per-character ANSI form that AsString and
            ''' FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" _
                           + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" _
                           + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function 'StringToByteArray
        End Structure
#End Region

    End Structure 'M_PC_BONUS_CODE

    Partial Public Structure M_PEND_RET_CODE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' A free slot for caller data, set to a new Object by the String constructor and left
        ''' Nothing on a default-initialized structure.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Values keyed by name. It is created by the String constructor, so a structure made with
        ''' New M_PEND_RET_CODE() or left at its default holds Nothing here until a caller assigns a
        ''' dictionary.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public PrsDiNo As String
        Public PrsCode As String
        Public PrsName As String
        Public PrsAbbr As String
        Public PrsRfu As String
        Public PrsAuditId As String
        ''' <summary>
        ''' The audit date is a DateTime, while the audit time is kept separately as an Integer.
        ''' </summary>
        Public PrsAuditDate As DateTime
        Public PrsAuditTime As Integer

        ''' <summary>
        ''' Shared instances used by GetSize, which only asks Marshal.SizeOf for each layout's byte
        ''' length and reads none of their field values.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare their own parameterless constructor, so this
        ''' overload takes a string only to give callers a way to have Tag and ExtraData created;
        ''' the argument is ignored.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the record length in bytes for the requested layout, measured by Marshal.SizeOf
        ''' on the matching shared instance.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" also selects the QDBI layout. Any
            ' other value, including Nothing or an empty string, returns the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The label GetSizeQDBI marks a failure in the QDBI branch, and GetSizeMPE
                    ' below marks the other branch; in both the error is shown and then rethrown
                    ' as ApplicationException.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" _
                           + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" _
                           + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Every format name other than QDBI, including misspellings, falls through to
                    ' this size.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" _
                           + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_PEND_RET_CODE.  message>" _
                           + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function 'GetSize

        ' DO NOT AMEND THIS INTERNAL STRUCTURE
#Region "   Interfaces to be implemented  "

#End Region

    End Structure 'M_PEND_RET_CODE


End Class 'PERPAY
