' Converts records between public .NET fields and fixed-width text in one of two marshaled
' layouts, chosen by a format name: "QDBI" or any other name. D_RCA_SUBS.AsString copies each
' public field into one of two shared layout instances and then calls that instance's own
' AsString. It pads strings to their width first, and passes numbers and dates through QSSHPNET
' converters. A layout's AsString marshals the structure into unmanaged memory, copies the bytes
' out and turns each byte into one character. QDBIStruct.FromString goes the other way, building a
' new structure from text. Every method with a Try block reports a failure in a message box and
' then throws ApplicationException.
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.FileLoad
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class RETSYS


    Partial Public Structure D_RCA_PRL_CODES
        Implements IMasterfileRetriever
        'Partial Structure has contained structures below

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Chr turns each byte into one character, so the result has exactly one character per
            ''' byte. For byte values above 127, Chr uses the current ANSI code page. A Nothing
            ''' array returns spaces, as many as the marshaled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then Return New String(CChar(Space(1)), size)
                    Dim _RC As String = ""
                    For Each _Byte As Byte In byteArray
                        _RC += Chr(_Byte).ToString
                    Next
                    Return _RC
                Catch _Exception As Exception
                    ' The message box is modal and blocks the caller until it is dismissed. The
                    ' ApplicationException thrown next carries the original message and stack
                    ' trace only as text, with no InnerException. Callers therefore cannot catch
                    ' on the original exception type.
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  " &
                           "message>" & _Exception.Message.ToString & "<" &
                           "stacktrace>" & _Exception.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  " &
                                                   "message>" & _Exception.Message.ToString & "<" &
                                                   "stacktrace>" & _Exception.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian, two bytes per character.
                    ' ByteArrayToString, by contrast, maps one byte to one character.
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch _Exception As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_PRL_CODES.  " &
                           "message>" & _Exception.Message.ToString & "<" &
                           "stacktrace>" & _Exception.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_PRL_CODES.  " &
                                                   "message>" & _Exception.Message.ToString & "<" &
                                                   "stacktrace>" & _Exception.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' With CharSet.Ansi each Char marshals as one byte, so each ByValArray takes exactly
        ''' SizeConst bytes, in declaration order and with no padding. That makes the record 120
        ''' bytes. For example, DrpDiSsn sits at offsets 0-2, DrpSsn at 3-11, DrpYrNo at 12-15,
        ''' DrpUserNote at 66-95 and DrpAuditTime at 112-119. Reordering or resizing any field
        ''' shifts every later offset in the text.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=0)> _
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DrpDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend DrpSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DrpYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DrpSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DrpPseudoCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DrpStatDedProfile_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DrpStatDedProfile_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DrpStatDedProfile_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DrpStatDedProfile_4() As Char
            ''' <summary>
            ''' DrpMaxPayRate and DrpMaxEarnings are held as 8 characters of text, not as numeric
            ''' fields, so any numeric formatting happens before they are set.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrpMaxPayRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrpMaxEarnings() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend DrpUserNote() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrpAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrpAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DrpAuditTime() As Char



            ''' <summary>
            ''' Returns the record as text with one character per marshaled byte, so a QDBIStruct
            ''' gives 120 characters whose positions match the field offsets.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' A VB array declaration gives the upper bound, so size - 1 yields exactly
                    ' size bytes.
                    Dim _Data(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr
                    ptr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, _Data, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(_Data)
                Catch _Exception As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  " &
                               "message>" & _Exception.Message.ToString & "<" &
                               "stacktrace>" & _Exception.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  " &
                                                       "message>" & _Exception.Message.ToString & "<" &
                                                       "stacktrace>" & _Exception.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Me is used only for its type, and the result is a new structure. PtrToStructure
            ''' reads a full record from the ANSI copy of str, so a shorter str is first padded
            ''' with spaces to the layout size in characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr
                    ' StringToHGlobalAnsi writes one ANSI byte per character plus a terminating
                    ' zero. A 120-character padded string therefore gives 121 bytes, of which
                    ' PtrToStructure reads the first 120. For str = "001", DrpDiSsn receives "001"
                    ' and every other field is spaces. PadRight never shortens, so characters
                    ' beyond the record size are simply not read.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim _Return As QDBIStruct
                    _Return = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    ' PtrToStructure has already copied the bytes into new managed arrays inside
                    ' _Return, so freeing the buffer here leaves the result intact.
                    Marshal.FreeHGlobal(ptr)
                    Return _Return
                Catch _Exception As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  " &
                                   "message>" & _Exception.Message.ToString & "<" &
                                   "stacktrace>" & _Exception.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  " &
                                                       "message>" & _Exception.Message.ToString & "<" &
                                                       "stacktrace>" & _Exception.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same byte-to-character mapping as HPStruct.ByteArrayToString, except that the
            ''' all-space result for a Nothing array takes its length from the marshaled size of
            ''' sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then Return New String(CChar(Space(1)), size)
                    Dim _RC As String = ""
                    For Each _Byte As Byte In byteArray
                        _RC += Chr(_Byte).ToString
                    Next
                    Return _RC
                Catch _Exception As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  " &
                           "message>" & _Exception.Message.ToString & "<" &
                           "stacktrace>" & _Exception.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_PRL_CODES.  " &
                                                   "message>" & _Exception.Message.ToString & "<" &
                                                   "stacktrace>" & _Exception.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Returns two bytes per character, so the byte count is twice the string
                    ' length.
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch _Exception As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_PRL_CODES.  " &
                           "message>" & _Exception.Message.ToString & "<" &
                           "stacktrace>" & _Exception.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_PRL_CODES.  " &
                                                   "message>" & _Exception.Message.ToString & "<" &
                                                   "stacktrace>" & _Exception.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure D_RCA_SUBS
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are assigned only by the New(String) constructor. An instance made
        ''' with the default structure initializer has both as Nothing. Neither field is written by
        ''' AsString.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Not a database field.
        ''' </summary>
        ''' <remarks></remarks>
        Public IsDirty As Boolean

        ''' <summary>
        ''' DrsDiSsn goes out as 3 characters through InflateString in QDBI format and as 2
        ''' characters through VBStrToHPStr in the other format.
        ''' </summary>
        Public DrsDiSsn As String
        ''' <summary>
        ''' DrsSsn0, DrsSsn02 and DrsSsn2 are written only in the non-QDBI format, with widths 1, 1
        ''' and 9.
        ''' </summary>
        Public DrsSsn0 As String
        Public DrsSsn As String
        Public DrsSsn02 As String
        Public DrsSsn2 As String
        ''' <summary>
        ''' Date is a value type, so an unset DrsDatePaid is still converted, as the default Date of
        ''' 1/1/0001.
        ''' </summary>
        Public DrsDatePaid As Date
        ''' <summary>
        ''' DrsPayName, DrsRetSystem and DrsRetAc use the same widths (6, 2 and 2) in both formats.
        ''' </summary>
        Public DrsPayName As String
        Public DrsRetSystem As String
        Public DrsRetAc As String

        ''' <summary>
        ''' Apply interest to all Refund cases beginning on this date
        ''' </summary>
        ''' <remarks>Item Length: 5 Size:5</remarks>
        Public DrsRate As Double
        ''' <summary>
        ''' Rate Flag E=Effective A=Annual
        ''' </summary>
        ''' <remarks>Item Length: 2 Size:2</remarks>
        Public DrsRateType As String
        ''' <summary>
        ''' Apply Units to all Refund cases beginning on this date
        ''' </summary>
        ''' <remarks>Item Length: 5 Size:5</remarks>
        Public DrsUnits As Double

        ''' <summary>
        ''' DrsAuditId is 8 characters wide in QDBI format but only 4 in the other format, so the
        ''' shorter width is what the converter is told.
        ''' </summary>
        Public DrsAuditId As String
        Public DrsAuditDate As Date
        ''' <summary>
        ''' DrsAuditTime is passed with 8 and 0 to a numeric converter in both formats.
        ''' </summary>
        Public DrsAuditTime As Integer
        ''' <summary>
        ''' DrsRfu appears only in the non-QDBI layout, 8 characters wide.
        ''' </summary>
        Public DrsRfu As String

        ''' <summary>
        ''' These instances are shared by every D_RCA_SUBS. AsString fills one of them and
        ''' serializes it straight away, so that fill-then-read sequence must not interleave with
        ''' another AsString call.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is ignored; it only selects this constructor, which creates a fresh Tag and
        ''' an empty ExtraData dictionary.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Compares the format name after the same trimming and upper-casing that AsString
        ''' applies. "qdbi" or " QDBI" therefore returns the QDBI size here.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Any other value, including an empty string or Nothing, takes the second branch,
            ' because VB compares Nothing as an empty string.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf depends only on the layout of the instance's type, so the
                    ' field values written by earlier AsString calls never change the size
                    ' returned.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch _Exception As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_RCA_SUBS.  " &
                                   "message>" & _Exception.Message.ToString & "<" &
                                   "stacktrace>" & _Exception.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_RCA_SUBS.  " &
                                                       "message>" & _Exception.Message.ToString & "<" &
                                                       "stacktrace>" & _Exception.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch _Exception As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>D_RCA_SUBS.  " &
                                   "message>" & _Exception.Message.ToString & "<" &
                                   "stacktrace>" & _Exception.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>D_RCA_SUBS.  " &
                                                       "message>" & _Exception.Message.ToString & "<" &
                                                       "stacktrace>" & _Exception.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Normalizes the format name exactly as GetSize does, so both methods pick the same layout
        ''' for a given name.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' Each string field is padded to its width before conversion, and a
                            ' Nothing field is replaced by that many spaces. PadRight never
                            ' shortens, so a longer value reaches the converter at full length,
                            ' together with the width argument.
                            If Not DrsDiSsn Is Nothing Then .DrsDiSsn = QSSHPNET.InflateString(DrsDiSsn.PadRight(3), 3, "0", False) Else .DrsDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            If Not DrsSsn Is Nothing Then .DrsSsn = QSSHPNET.VBStrToHPStr(DrsSsn.PadRight(9), 9) Else .DrsSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            ' Both date fields in this layout go through VBDateToHPUnsignedNum.
                            .DrsDatePaid = QSSHPNET.VBDateToHPUnsignedNum(DrsDatePaid)
                            If Not DrsPayName Is Nothing Then .DrsPayName = QSSHPNET.VBStrToHPStr(DrsPayName.PadRight(6), 6) Else .DrsPayName = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            If Not DrsRetSystem Is Nothing Then .DrsRetSystem = QSSHPNET.VBStrToHPStr(DrsRetSystem.PadRight(2), 2) Else .DrsRetSystem = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not DrsRetAc Is Nothing Then .DrsRetAc = QSSHPNET.VBStrToHPStr(DrsRetAc.PadRight(2), 2) Else .DrsRetAc = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' DrsRate and DrsUnits both go through VarToQDBISignedNum with
                            ' arguments 5 and 2.
                            .DrsRate = QSSHPNET.VarToQDBISignedNum(DrsRate, 5, 2)
                            If Not DrsRateType Is Nothing Then .DrsRateType = QSSHPNET.VBStrToHPStr(DrsRateType.PadRight(2), 2) Else .DrsRateType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            .DrsUnits = QSSHPNET.VarToQDBISignedNum(DrsUnits, 5, 2)
                            If Not DrsAuditId Is Nothing Then .DrsAuditId = QSSHPNET.VBStrToHPStr(DrsAuditId.PadRight(8), 8) Else .DrsAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            .DrsAuditDate = QSSHPNET.VBDateToHPUnsignedNum(DrsAuditDate)
                            ' DrsAuditTime goes through VarToHPUnsignedNum with 8 and 0. DrsSsn0,
                            ' DrsSsn02, DrsSsn2 and DrsRfu are not written in this branch.
                            .DrsAuditTime = QSSHPNET.VarToHPUnsignedNum(DrsAuditTime, 8, 0)
                        End With
                        ' The text comes from the shared instance filled just above in this same
                        ' call.
                        Return sQDBIInt.AsString
                    Catch _Exception As Exception
                        MsgBox("Error in public AsString.  Class>RETSYS and structure>D_RCA_SUBS.  " &
                               "message>" & _Exception.Message.ToString & "<" &
                               "stacktrace>" & _Exception.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_RCA_SUBS.  " &
                                                       "message>" & _Exception.Message.ToString & "<" &
                                                       "stacktrace>" & _Exception.StackTrace.ToString)
                    End Try
                ' Handles every name other than QDBI after trimming and upper-casing, including an
                ' empty or Nothing format name.
                Case Else
                    Try
                        With sHPInt
                            ' DrsDiSsn is padded to 2 here and converted like the other strings,
                            ' with no InflateString step.
                            If Not DrsDiSsn Is Nothing Then .DrsDiSsn = QSSHPNET.VBStrToHPStr(DrsDiSsn.PadRight(2), 2) Else .DrsDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not DrsSsn0 Is Nothing Then .DrsSsn0 = QSSHPNET.VBStrToHPStr(DrsSsn0.PadRight(1), 1) Else .DrsSsn0 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not DrsSsn Is Nothing Then .DrsSsn = QSSHPNET.VBStrToHPStr(DrsSsn.PadRight(9), 9) Else .DrsSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            If Not DrsSsn02 Is Nothing Then .DrsSsn02 = QSSHPNET.VBStrToHPStr(DrsSsn02.PadRight(1), 1) Else .DrsSsn02 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not DrsSsn2 Is Nothing Then .DrsSsn2 = QSSHPNET.VBStrToHPStr(DrsSsn2.PadRight(9), 9) Else .DrsSsn2 = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            ' Both date fields in this layout go through VBDateToCOMP instead of
                            ' the QDBI date converter.
                            .DrsDatePaid = QSSHPNET.VBDateToCOMP(DrsDatePaid)
                            If Not DrsPayName Is Nothing Then .DrsPayName = QSSHPNET.VBStrToHPStr(DrsPayName.PadRight(6), 6) Else .DrsPayName = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            If Not DrsRetSystem Is Nothing Then .DrsRetSystem = QSSHPNET.VBStrToHPStr(DrsRetSystem.PadRight(2), 2) Else .DrsRetSystem = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not DrsRetAc Is Nothing Then .DrsRetAc = QSSHPNET.VBStrToHPStr(DrsRetAc.PadRight(2), 2) Else .DrsRetAc = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' DrsRate and DrsUnits use VarToCOMP3 with 5 and 2 here, while
                            ' DrsAuditTime uses VarToCOMP with 8 and 0.
                            .DrsRate = QSSHPNET.VarToCOMP3(DrsRate, 5, 2)
                            If Not DrsRateType Is Nothing Then .DrsRateType = QSSHPNET.VBStrToHPStr(DrsRateType.PadRight(2), 2) Else .DrsRateType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            .DrsUnits = QSSHPNET.VarToCOMP3(DrsUnits, 5, 2)
                            If Not DrsAuditId Is Nothing Then .DrsAuditId = QSSHPNET.VBStrToHPStr(DrsAuditId.PadRight(4), 4) Else .DrsAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            .DrsAuditDate = QSSHPNET.VBDateToCOMP(DrsAuditDate)
                            .DrsAuditTime = QSSHPNET.VarToCOMP(DrsAuditTime, 8, 0)
                            ' DrsRfu is written only in this branch; a Nothing value becomes 8
                            ' spaces.
                            If Not DrsRfu Is Nothing Then .DrsRfu = QSSHPNET.VBStrToHPStr(DrsRfu.PadRight(8), 8) Else .DrsRfu = QSSHPNET.VBStrToHPStr(Space(8), 8)

                        End With
                        ' Serializes the shared HP instance, whose length GetSize reports for any
                        ' name other than QDBI.
                        Return sHPInt.AsString
                    Catch _Exception As Exception
                        MsgBox("Error in public AsString.  Class>RETSYS and structure>D_RCA_SUBS.  " &
                               "message>" & _Exception.Message.ToString & "<" &
                               "stacktrace>" & _Exception.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_RCA_SUBS.  " &
                                                       "message>" & _Exception.Message.ToString & "<" &
                                                       "stacktrace>" & _Exception.StackTrace.ToString)
                    End Try
            End Select

        End Function

    End Structure

End Class
