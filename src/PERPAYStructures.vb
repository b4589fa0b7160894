' Converts employee credential records between typed .NET fields and fixed-width character
' records. A nested sequential structure under D_EMP_CRED declares one record as fixed-length char
' arrays. It turns the record into a string, one character per marshalled byte, and builds it back
' from a string. D_EMP_CREDENTIAL holds a record as typed public fields; its AsString encodes each
' field through QSSHPNET helpers into one of two shared layouts, chosen by the format string
' "QDBI" or anything else, then asks that layout for its string. GetSize uses the same format test
' to report the marshalled size of the matching layout, and every method that catches an error
' shows a message box and then rethrows it as an ApplicationException carrying the message and
' stack trace text.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    Partial Public Structure D_EMP_CRED
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Sequential layout keeps the fields in declaration order. Under the default ANSI
        ''' character set each Char of a ByValArray marshals as one byte, so the record length is
        ''' the sum of the SizeConst values, 204 bytes, with no gaps.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> Private Structure QDBIStruct

            ''' <summary>
            ''' Offsets follow from the widths above each field: EcrdDiSsn is bytes 0-2, EcrdSsn
            ''' 3-11 and EcrdSeqNo 12-13, so changing any SizeConst shifts every later field and the
            ''' total length.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend EcrdDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EcrdSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrdSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrdCrCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrdDateBegin() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrdDateExpire() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrdDateReg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrdDateOrig() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrdCertLevel() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrdCertType() As Char
            ''' <summary>
            ''' EcrdDocument starts at offset 58, after 3+9+2+8*5+2+2 bytes, and runs 20 bytes to
            ''' offset 77.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend EcrdDocument() As Char
            ''' <summary>
            ''' The twelve authorisation codes fill 48 consecutive bytes from offset 78, code n
            ''' starting at 78 + 4*(n-1); the twelve renewal codes repeat that pattern from offset
            ''' 126.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdAuthCode_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrdRenewCode_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrdAutoLoadFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrdRfuFlag1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrdRfuFlag2() As Char
            ''' <summary>
            ''' The three audit fields fill the last 24 bytes, offsets 180 to 203.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrdAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrdAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrdAuditTime() As Char

            ''' <summary>
            ''' Marshals this record into a temporary unmanaged block, copies the block into a
            ''' managed byte array and turns each byte into one character, so the result is as long
            ''' as the marshalled size. FromString reads the same one-byte-per-character form back.
            ''' </summary>
            Friend Function AsString() As String
                Dim sReturn As String
                Try
                    Dim bufferSize As Integer = Marshal.SizeOf(Me)
                    Dim arrBuffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim varPtr As IntPtr = Marshal.AllocHGlobal(bufferSize)
                    Try
                        ' Each char array is written out as ANSI bytes at its field offset.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, varPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(varPtr, arrBuffer, 0, bufferSize)
                    Finally
                        Marshal.FreeHGlobal(varPtr)
                    End Try
                    ' The bytes become text only after the unmanaged block has been freed.
                    sReturn = ByteArrayToString(arrBuffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_CRED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_CRED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return sReturn
            End Function

            ''' <summary>
            ''' The string is copied to unmanaged memory as ANSI, one byte per character, and read
            ''' back as a whole record. A shorter string is first padded with spaces to one full
            ''' record width, because PtrToStructure reads that many bytes from the copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim QDBI As QDBIStruct
                Try
                    Dim bufferSize As Integer = Marshal.SizeOf(Me)
                    ' Nothing passes straight through: StringToHGlobalAnsi returns IntPtr.Zero,
                    ' PtrToStructure returns Nothing for a zero pointer, and the test below then
                    ' yields a default QDBIStruct whose arrays are all Nothing. For example, "12"
                    ' is padded to 204 characters, giving EcrdDiSsn "12 " and spaces in every
                    ' later field. A longer string keeps its length, but only its first 204 bytes
                    ' are read.
                    Dim varPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(bufferSize)))
                    Dim tmp As Object
                    ' A new boxed record is built from the bytes, and Me is left unchanged, so
                    ' callers must use the returned value.
                    tmp = Marshal.PtrToStructure(varPtr, Me.GetType)
                    If tmp Is Nothing Then
                        QDBI = New QDBIStruct
                    Else
                        QDBI = DirectCast(tmp, QDBIStruct)
                    End If
                    ' Freeing IntPtr.Zero, as happens for Nothing input, does nothing.
                    Marshal.FreeHGlobal(varPtr)
                    FromString = QDBI
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_CRED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_CRED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Chr maps byte values 0 to 127 to the same ASCII characters and higher values through
            ''' the current ANSI code page. Each byte gives exactly one Char, so string positions
            ''' match byte offsets in the record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim sReturn As String
                Dim ParamLength As Integer
                Try
                    ' The fallback length is taken before the Nothing test, so a Nothing array
                    ' yields that many spaces instead of an empty string.
                    ParamLength = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        sReturn = New String(CChar(Space(1)), ParamLength)
                        Return sReturn
                    End If
                    Dim ResultBuilder As StringBuilder = New StringBuilder
                    For Each itm As Byte In byteArray
                        ResultBuilder.Append(Chr(itm))
                    Next
                    sReturn = ResultBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_CRED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_CRED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return sReturn
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian with no byte-order mark, two bytes per
            ''' character, so "AB" becomes 65,0,66,0. This is not the one-byte-per-character form
            ''' produced by AsString and read by FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim enc As Text.UnicodeEncoding = New Text.UnicodeEncoding
                Try
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "D_EMP_CRED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "D_EMP_CRED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure D_EMP_CREDENTIAL
        Implements IMasterfileRetriever

        'BusinessLogic properties
        Public Tag As Object
        ''' <summary>
        ''' Tag and ExtraData are created only by the String constructor; the default value of the
        ''' structure leaves both Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        'DBIO Structure contents
        Public DiSsn As String
        ''' <summary>
        ''' Ssn0 and DiNo are written only in the HP layout; the QDBI branch of AsString does not
        ''' read them.
        ''' </summary>
        Public Ssn0 As Integer
        Public Ssn As Integer
        Public DiNo As String
        Public CrCode As String
        ''' <summary>
        ''' Dates are encoded per format: VBDateToHPUnsignedNum for QDBI and VBDateToCOMP for HP,
        ''' for both DateExp and AuditDate.
        ''' </summary>
        Public DateExp As Date
        Public CertLevel As String
        Public CertNumber As String
        Public CertType As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer

        ''' <summary>
        ''' Each layout has one shared instance used by every D_EMP_CREDENTIAL value. AsString
        ''' overwrites its fields and then serializes it, so the buffer keeps the last record
        ''' encoded, and GetSize measures these same instances.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' A Structure cannot declare a parameterless Sub New, so this constructor takes an
        ''' argument; calling it is how a value gets Tag and ExtraData created.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The argument is trimmed and upper-cased first, as in AsString, so "QDBI" or "qdbi"
        ''' selects the QDBI size; any other value, including Nothing, returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim iReturn As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf of the boxed shared instance gives its unmanaged, marshalled
                    ' size.
                    iReturn = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "D_EMP_CREDENTIAL" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "D_EMP_CREDENTIAL" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    iReturn = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "D_EMP_CREDENTIAL" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "D_EMP_CREDENTIAL" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return iReturn
        End Function

        ''' <summary>
        ''' Applies the same trimmed, upper-cased format test as GetSize. Each string field is
        ''' padded right to its width, or replaced by that many spaces when Nothing, before its
        ''' QSSHPNET conversion. PadRight only lengthens, so a longer value reaches the helper at
        ''' full length. Numbers are passed with a digit count and zero decimals.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim sReturn As String
            Dim sFormat As String = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        If DiSsn IsNot Nothing Then
                            ' In the QDBI layout DiSsn goes through InflateString with width 3 and
                            ' "0" rather than VBStrToHPStr. For example "A" is passed as "A  ".
                            .DiSsn = CType(QSSHPNET.InflateString(DiSsn.PadRight(3), 3, "0", False), Char())
                        Else
                            .DiSsn = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        ' Ssn is encoded as a 9-digit unsigned number with no decimals, the same
                        ' call the HP branch uses.
                        .Ssn = CType(QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0), Char())
                        If CrCode IsNot Nothing Then
                            .CrCode = CType(QSSHPNET.VBStrToHPStr(CrCode.PadRight(8), 8), Char())
                        Else
                            .CrCode = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        .DateExp = CType(QSSHPNET.VBDateToHPUnsignedNum(DateExp), Char())
                        If CertLevel IsNot Nothing Then
                            .CertLevel = CType(QSSHPNET.VBStrToHPStr(CertLevel.PadRight(2), 2), Char())
                        Else
                            .CertLevel = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If CertNumber IsNot Nothing Then
                            .CertNumber = CType(QSSHPNET.VBStrToHPStr(CertNumber.PadRight(10), 10), Char())
                        Else
                            .CertNumber = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
                        End If
                        If CertType IsNot Nothing Then
                            .CertType = CType(QSSHPNET.VBStrToHPStr(CertType.PadRight(2), 2), Char())
                        Else
                            .CertType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If AuditId IsNot Nothing Then
                            ' AuditId is 8 characters wide in the QDBI layout but 4 in the HP
                            ' layout.
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                        ' AuditTime is encoded as an 8-digit unsigned number with no decimals.
                        .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                    End With
                    ' Every field is encoded by now, so the shared buffer is serialized as a
                    ' whole.
                    sReturn = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_CREDENTIAL" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_CREDENTIAL" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If DiSsn IsNot Nothing Then
                            ' The HP layout gives DiSsn 2 characters and stores it as a plain
                            ' string.
                            .DiSsn = CType(QSSHPNET.VBStrToHPStr(DiSsn.PadRight(2), 2), Char())
                        Else
                            .DiSsn = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' Ssn0 is a single digit placed ahead of the 9-digit Ssn.
                        .Ssn0 = CType(QSSHPNET.VarToHPUnsignedNum(Ssn0, 1, 0), Char())
                        .Ssn = CType(QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0), Char())
                        If DiNo IsNot Nothing Then
                            .DiNo = CType(QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
                        Else
                            .DiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If CrCode IsNot Nothing Then
                            .CrCode = CType(QSSHPNET.VBStrToHPStr(CrCode.PadRight(8), 8), Char())
                        Else
                            .CrCode = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' HP dates go through VBDateToCOMP rather than the unsigned-number form
                        ' used for QDBI.
                        .DateExp = CType(QSSHPNET.VBDateToCOMP(DateExp), Char())
                        If CertLevel IsNot Nothing Then
                            .CertLevel = CType(QSSHPNET.VBStrToHPStr(CertLevel.PadRight(2), 2), Char())
                        Else
                            .CertLevel = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If CertNumber IsNot Nothing Then
                            .CertNumber = CType(QSSHPNET.VBStrToHPStr(CertNumber.PadRight(10), 10), Char())
                        Else
                            .CertNumber = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
                        End If
                        If CertType IsNot Nothing Then
                            .CertType = CType(QSSHPNET.VBStrToHPStr(CertType.PadRight(2), 2), Char())
                        Else
                            .CertType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If AuditId IsNot Nothing Then
                            ' A value such as "ABCDE" stays 5 characters after PadRight(4) and
                            ' reaches the helper with width 4.
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())
                        ' AuditTime is encoded with VarToCOMP, 8 digits and no decimals.
                        .AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
                    End With
                    ' The HP buffer is serialized only after all of its fields have been set
                    ' above.
                    sReturn = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_CREDENTIAL" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_EMP_CREDENTIAL" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return sReturn
        End Function

    End Structure

End Class
