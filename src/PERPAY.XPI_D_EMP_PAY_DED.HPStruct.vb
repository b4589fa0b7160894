' Converts one employee pay-deduction record between its .NET fields and two fixed-width text
' layouts: a 44-byte HP layout and a 66-byte QDBI layout, chosen by a format string. The public
' AsString passes each field through a TELTANORNetBase.QSSHPNet converter into a scratch instance
' of the matching private structure (sHPInt or sQDBIInt). That structure then marshals itself to
' unmanaged memory and reads the bytes back as a string. FromString runs the same path in reverse,
' marshaling the text into the scratch structure and converting each field back into a new record.
' sHPInt must be Shared, because the Shared ByteArrayToString reads it, so every record writes to
' the same instance.
Imports System.Runtime.InteropServices

Partial Public Class PERPAY


    Partial Public Structure XPI_D_EMP_PAY_DED


        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Fields"
#End Region

#Region "Structure Format for Transfer"
        ''' <summary>
        ''' Byte image of the HP record. Each Char array is marshaled as SizeConst one-byte
        ''' characters, in declaration order, so the widths sum to 2+2+4+1+9+2+4+4+4+4+4+4 = 44.
        ''' Offsets follow: PiedDiNo 0-1, PiedYrNo 2-3, PiedId 4-7, PiedSsn0 8, PiedSsn 9-17,
        ''' PiedSeq 18-19, PiedDedCode 20-23, the two amounts 24-31, the audit date and time 32-39,
        ''' and PiedAuditId 40-43. Reordering or resizing a field shifts every later one.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PiedDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PiedYrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PiedId As Char()
            ''' <summary>
            ''' PiedSsn0 exists only in this layout; QDBIStruct has no slot for it, so a QDBI round
            ''' trip never carries it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PiedSsn0 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PiedSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PiedSeq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PiedDedCode As Char()
            ''' <summary>
            ''' The amount, audit date, time and audit-id fields are 4 bytes here, against 8 in the
            ''' QDBI layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PiedDedAmt As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PiedCtdDedAmt As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PiedAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PiedAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PiedAuditId As Char()
            ''' <summary>
            ''' Returns the record as text with one character per marshaled byte, so for this layout
            ''' the result is always 44 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The byte array is sized from the same SizeOf value, so the Copy below fills
                    ' it exactly.
                    Dim InflatedSize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim bytes(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim pHpStruct As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(InflatedSize)
                    Try
                        ' StructureToPtr writes each Char array into its fixed byte slot in the
                        ' unmanaged block, in field order.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, pHpStruct, True)
                        Runtime.InteropServices.Marshal.Copy(pHpStruct, bytes, 0, InflatedSize)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when marshaling or
                        ' copying throws.
                        Runtime.InteropServices.Marshal.FreeHGlobal(pHpStruct)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    ' Every catch in this file shows a modal message box and then throws a new
                    ' ApplicationException built from the message and stack-trace text. The caught
                    ' exception is not attached as InnerException, so callers see only
                    ' ApplicationException.
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds a new HPStruct from text. Me supplies only the size and type, and its field
            ''' values are not read. For example, given "0524", bytes 0-1 become PiedDiNo "05",
            ''' bytes 2-3 become PiedYrNo "24", and the padding leaves every later field as spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim HPSize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The text is converted to ANSI and the structure is read from its start. A
                    ' str shorter than the record (44 characters) is first padded with spaces.
                    Dim p As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(HPSize)))
                    ' PtrToStructure copies exactly SizeOf bytes from the start of the ANSI
                    ' buffer, so characters beyond position 44 in a longer string are never read.
                    Dim HpStruct As HPStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(p, Me.GetType()), HPStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(p)
                    Return HpStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into one character with Chr, so the output length equals the byte
            ''' count. A Nothing array instead yields spaces sized from sHPInt, which is 44
            ''' whichever layout calls it.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' Reading sHPInt from this Shared method means sHPInt is a Shared member of
                    ' the outer structure.
                    Dim HPSize = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then Return New String(Space(1), HPSize)
                    Dim strTemp As String = ""
                    ' For bytes above 127, Chr depends on the current thread's code page, so the
                    ' same bytes can give different characters on machines with different ANSI
                    ' settings.
                    For Each b As Byte In byteArray
                        strTemp += (Chr(b)).ToString
                    Next
                    Return strTemp
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding yields UTF-16 bytes, two per character, so a 44-character string
            ''' gives 88 bytes, not 44.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

#Region "Structure Format for Output"
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI byte image, 3+4+4+9+2+4+8+8+8+8+8 = 66 bytes. PiedDiNo and PiedYrNo are wider
            ''' here than in HP (3 and 4 against 2 and 2), and there is no PiedSsn0, so the same
            ''' record produces different text in each format.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PiedDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PiedYrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PiedId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PiedSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PiedSeq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PiedDedCode As Char()
            ''' <summary>
            ''' The amounts, audit date, audit time and audit id each occupy 8 bytes in this layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PiedDedAmt As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PiedCtdDedAmt As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PiedAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PiedAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PiedAuditId As Char()
            ''' <summary>
            ''' Uses the same marshal-and-copy steps as HPStruct.AsString, giving 66 characters for
            ''' this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim InflatedSize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim bytes(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim pHpStruct As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(InflatedSize)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, pHpStruct, True)
                        Runtime.InteropServices.Marshal.Copy(pHpStruct, bytes, 0, InflatedSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(pHpStruct)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Same steps as HPStruct.FromString, with padding to 66. For example, a 44-character
            ''' string fills bytes 0-43 and leaves the rest of PiedAuditDate, all of PiedAuditTime
            ''' and all of PiedAuditId as spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim HPSize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim p As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(HPSize)))
                    Dim HpStruct As QDBIStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(p, Me.GetType()), QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(p)
                    Return HpStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

        ''' <summary>
        ''' Formats Me as text. Each field goes through a converter into the scratch structure of
        ''' the chosen layout, and that structure's own AsString produces the final string.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Only "QDBI" after trimming and upper-casing selects the QDBI layout. " qdbi " does,
            ' while "HP", an empty string or any other text takes the HP branch.
            Dim fmt As String = Trim(UCase(DataFormatString))
            If fmt = "QDBI" Then

                Try

                    ' Every one of the eleven QDBI fields is assigned below, so nothing left in
                    ' sQDBIInt by an earlier record survives into the output.
                    With sQDBIInt
                        If Me.PiedDiNo IsNot Nothing Then
                            ' String fields share one pattern. A value is right-padded with spaces
                            ' to the field width, and Nothing becomes that many spaces. PadRight
                            ' never shortens, so a longer value reaches the converter at full
                            ' length. PiedDiNo uses width 3 here but 2 in the HP branch.
                            .PiedDiNo = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Me.PiedDiNo.PadRight(3), 3, "0", False)
                        Else
                            .PiedDiNo = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If Me.PiedYrNo IsNot Nothing Then
                            ' The year goes through VBStrToQDBIYear with the pattern "XXXX" into a
                            ' 4-byte field, whereas the HP branch stores it as a plain 2-character
                            ' string.
                            .PiedYrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Me.PiedYrNo.PadRight(4), "XXXX")
                        Else
                            .PiedYrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If Me.PiedId IsNot Nothing Then
                            .PiedId = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Me.PiedId.PadRight(4), 4)
                        Else
                            .PiedId = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.PiedSsn IsNot Nothing Then
                            .PiedSsn = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Me.PiedSsn.PadRight(9), 9)
                        Else
                            .PiedSsn = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(9), 9)
                        End If
                        If Me.PiedSeq IsNot Nothing Then
                            .PiedSeq = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Me.PiedSeq.PadRight(2), 2)
                        Else
                            .PiedSeq = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.PiedDedCode IsNot Nothing Then
                            .PiedDedCode = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Me.PiedDedCode.PadRight(4), 4)
                        Else
                            .PiedDedCode = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If
                        ' The amounts get no Nothing check. They pass straight to the converter
                        ' with 5 and 2, the same pair the HP branch gives VarToCOMP3, but here
                        ' they fill 8-byte fields.
                        .PiedDedAmt = LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Me.PiedDedAmt, 5, 2)
                        .PiedCtdDedAmt = LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Me.PiedCtdDedAmt, 5, 2)
                        ' The audit date and time use unsigned-number converters; the time passes
                        ' 8 and 0.
                        .PiedAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Me.PiedAuditDate)
                        .PiedAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.PiedAuditTime, 8, 0)
                        If Me.PiedAuditId IsNot Nothing Then
                            ' PiedAuditId is padded to 8 here but to 4 in the HP branch, matching
                            ' the two layouts' widths.
                            .PiedAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.PiedAuditId.PadRight(8), 8)
                        Else
                            .PiedAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                    End With

                    ' Marshals the filled sQDBIInt to its 66-character text.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else

                Try
                    ' The HP branch assigns all twelve HPStruct fields in the Shared sHPInt. A
                    ' call from any record overwrites whatever another record left there.
                    With sHPInt
                        If Me.PiedDiNo IsNot Nothing Then
                            .PiedDiNo = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Me.PiedDiNo.PadRight(2), 2)
                        Else
                            .PiedDiNo = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.PiedYrNo IsNot Nothing Then
                            .PiedYrNo = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Me.PiedYrNo.PadRight(2), 2)
                        Else
                            .PiedYrNo = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.PiedId IsNot Nothing Then
                            .PiedId = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Me.PiedId.PadRight(4), 4)
                        Else
                            .PiedId = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If
                        ' PiedSsn0 is written only in this branch, since the QDBI layout has no
                        ' place for it.
                        If Me.PiedSsn0 IsNot Nothing Then
                            .PiedSsn0 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Me.PiedSsn0.PadRight(1), 1)
                        Else
                            .PiedSsn0 = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.PiedSsn IsNot Nothing Then
                            .PiedSsn = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Me.PiedSsn.PadRight(9), 9)
                        Else
                            .PiedSsn = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(9), 9)
                        End If
                        If Me.PiedSeq IsNot Nothing Then
                            .PiedSeq = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Me.PiedSeq.PadRight(2), 2)
                        Else
                            .PiedSeq = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.PiedDedCode IsNot Nothing Then
                            .PiedDedCode = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Me.PiedDedCode.PadRight(4), 4)
                        Else
                            .PiedDedCode = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If
                        ' The amounts are encoded by VarToCOMP3 with 5 and 2 into the 4-byte HP
                        ' amount fields.
                        .PiedDedAmt = TELTANORNetBase.QSSHPNet.VarToCOMP3(Me.PiedDedAmt, 5, 2)
                        .PiedCtdDedAmt = TELTANORNetBase.QSSHPNet.VarToCOMP3(Me.PiedCtdDedAmt, 5, 2)
                        ' The audit date and time use the COMP converters into 4-byte fields; the
                        ' time passes 8 and 0.
                        .PiedAuditDate = TELTANORNetBase.QSSHPNet.VBDateToCOMP(Me.PiedAuditDate)
                        .PiedAuditTime = TELTANORNetBase.QSSHPNet.VarToCOMP(Me.PiedAuditTime, 8, 0)
                        If Me.PiedAuditId IsNot Nothing Then
                            .PiedAuditId = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Me.PiedAuditId.PadRight(4), 4)
                        Else
                            .PiedAuditId = TELTANORNetBase.QSSHPNet.VBStrToHPStr(Space(4), 4)
                        End If
                    End With

                    ' Returns the 44-character HP text.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses str into a new record. Me's fields are neither read nor changed, but the scratch
        ''' structure for the chosen layout is replaced. The format test matches AsString's, so text
        ''' must be read back with the format it was written in.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As XPI_D_EMP_PAY_DED
            Try
                ' obj starts with every field at its default. After a QDBI parse, PiedSsn0 keeps
                ' that default because the layout does not carry it.
                Dim obj As New XPI_D_EMP_PAY_DED
                Dim fmt As String = Trim(UCase(DataFormatString))
                If fmt = "QDBI" Then
                    ' The parsed layout replaces sQDBIInt, which then feeds the field conversions
                    ' below.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With obj
                        ' DeflateString takes the 3-character QDBI PiedDiNo with width 2 and "0",
                        ' matching the 3 and "0" given to InflateString in AsString; the year
                        ' below likewise uses "XX" against "XXXX".
                        .PiedDiNo = (LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.PiedDiNo, 2, "0")).Trim
                        .PiedYrNo = (LorroZo.TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(sQDBIInt.PiedYrNo, "XX")).Trim
                        ' Every string field is trimmed, so padding added on output disappears,
                        ' along with any leading or trailing spaces the original value had.
                        .PiedId = (TELTANORNetBase.QSSHPNet.HPStrToVBStr(sQDBIInt.PiedId)).Trim
                        .PiedSsn = (TELTANORNetBase.QSSHPNet.HPStrToVBStr(sQDBIInt.PiedSsn)).Trim
                        .PiedSeq = (TELTANORNetBase.QSSHPNet.HPStrToVBStr(sQDBIInt.PiedSeq)).Trim
                        .PiedDedCode = (TELTANORNetBase.QSSHPNet.HPStrToVBStr(sQDBIInt.PiedDedCode)).Trim
                        .PiedDedAmt = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.PiedDedAmt, 2)
                        .PiedCtdDedAmt = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.PiedCtdDedAmt, 2)
                        .PiedAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PiedAuditDate)
                        .PiedAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PiedAuditTime, 0)
                        .PiedAuditId = (TELTANORNetBase.QSSHPNet.HPStrToVBStr(sQDBIInt.PiedAuditId)).Trim
                    End With
                Else
                    ' The parsed layout replaces the Shared sHPInt, which then feeds the field
                    ' conversions below.
                    sHPInt = sHPInt.FromString(str)
                    With obj
                        .PiedDiNo = (TELTANORNetBase.QSSHPNet.HPStrToVBStr(sHPInt.PiedDiNo)).Trim
                        .PiedYrNo = (TELTANORNetBase.QSSHPNet.HPStrToVBStr(sHPInt.PiedYrNo)).Trim
                        .PiedId = (TELTANORNetBase.QSSHPNet.HPStrToVBStr(sHPInt.PiedId)).Trim
                        .PiedSsn0 = (TELTANORNetBase.QSSHPNet.HPStrToVBStr(sHPInt.PiedSsn0)).Trim
                        .PiedSsn = (TELTANORNetBase.QSSHPNet.HPStrToVBStr(sHPInt.PiedSsn)).Trim
                        .PiedSeq = (TELTANORNetBase.QSSHPNet.HPStrToVBStr(sHPInt.PiedSeq)).Trim
                        .PiedDedCode = (TELTANORNetBase.QSSHPNet.HPStrToVBStr(sHPInt.PiedDedCode)).Trim
                        .PiedDedAmt = Convert.ToDouble(LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.PiedDedAmt, 5, 2))
                        .PiedCtdDedAmt = Convert.ToDouble(LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.PiedCtdDedAmt, 5, 2))
                        ' The audit date and time are read from their 4-byte COMP fields; the time
                        ' passes 0 as its second argument.
                        .PiedAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.PiedAuditDate)
                        .PiedAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.PiedAuditTime, 0)
                        .PiedAuditId = (TELTANORNetBase.QSSHPNet.HPStrToVBStr(sHPInt.PiedAuditId)).Trim
                    End With
                End If
                ' The record is a structure, so the caller receives a copy independent of sHPInt
                ' and sQDBIInt.
                Return obj
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>" & "PERPAY and structure>" & "XPI_D_EMP_PAY_DED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The text comes from Me's fields through AsString. The obj argument is not read, so this
        ''' formats the record it is called on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Delegates to FromString. The returned structure is boxed into the interface type, so
        ''' casting it back to XPI_D_EMP_PAY_DED gives a copy.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
