' Defines fixed-width record layouts and turns a bfte control transaction's .NET fields into a
' flat record string, one character per byte, in either a QDBI or an HP layout chosen by a format
' string. D_BFTE_CTL_TRANS.AsString passes each field through a QSSHPNET converter into a shared
' layout buffer, sHPInt or sQDBIInt, then calls that buffer's AsString to get the string. GetSize
' reports the byte length for the same format choice. The nested layouts under D_BFTE_CTL_SCHED
' pair AsString with FromString, which marshals a record string back into a layout value. Every
' catch block shows a message box and then rethrows as ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetShared.QSSNETGLOBAL
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetBase.HPDef

Partial Public Class PERPAY

    Partial Public Structure D_BFTE_CTL_SCHED
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Uses sequential layout with the default ANSI char set, so each char array takes exactly
        ''' its SizeConst bytes, in declaration order: 2+2+8+2+2+4+4+10+4+8+8 gives a 54-byte
        ''' record. Field order is the byte order of the record, so reordering or resizing a field
        ''' shifts every later field.
        ''' </summary>
        <Runtime.InteropServices.StructLayoutAttribute(Runtime.InteropServices.LayoutKind.Sequential)>
        Private Structure HPStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BfcsDiNo() As Char 'di number
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BfcsYrNo() As Char 'year
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BfcsIdNo() As Char 'employee number
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BfcsSeqNo() As Char 'sequence number
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BfcsSsNo() As Char 'subset number
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BfcsRangeBeg() As Char 'range (start)
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BfcsRangeEnd() As Char 'range (end)
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend BfcsMfRfu() As Char 'master file rfu
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BfcsAuditId() As Char 'audit user id
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BfcsAuditDate() As Char 'audit date
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BfcsAuditTime() As Char 'audit time

            ''' <summary>
            ''' Marshals the value into an unmanaged buffer of SizeOf(Me) bytes, copies those bytes
            ''' into a managed array, and converts that array to text. The result therefore has the
            ''' record's length, 54 characters for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim nBufferSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arrByte(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(nBufferSize)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrBuffer, True)
                        Runtime.InteropServices.Marshal.Copy(ptrBuffer, arrByte, 0, nBufferSize)
                    Finally
                        ' Runs in Finally, so the unmanaged buffer is released even when
                        ' StructureToPtr or Copy throws.
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptrBuffer)
                    End Try
                    ' Each byte becomes one character, so string positions match byte offsets. For
                    ' example, BfcsDiNo fills characters 1–2, BfcsYrNo 3–4 and BfcsIdNo 5–12.
                    Return ByteArrayToString(arrByte)
                Catch ex As Exception
                    ' The message box is shown before the rethrow. The new ApplicationException
                    ' carries the original message and stack trace only as text, so callers can
                    ' catch ApplicationException but not the original exception type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Me is read only for its type and size, and the record comes back as a new value. The
            ''' string is copied out as ANSI text and PtrToStructure reads a full record from it, so
            ''' a shorter str is first padded with spaces to the record length.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                'added for consistency
                Try
                    ' A short string is padded to the record length. For example, "AB" becomes
                    ' "AB" plus 52 spaces for the 54-byte HP layout. PadRight never shortens, so a
                    ' longer string goes through whole and PtrToStructure reads only its first
                    ' size bytes.
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim myIntPtr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Fills each char array from consecutive bytes in field order, the reverse of
                    ' what AsString does.
                    Dim myStruct As HPStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(myIntPtr, Me.GetType), HPStruct)
                    ' Released as soon as the structure is built, because the returned value holds
                    ' managed arrays and no longer refers to this buffer.
                    Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                    Return myStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Appends Chr of each byte in turn, so an array of n bytes gives an n-character
            ''' string. A Nothing array instead returns as many spaces as sHPInt's marshalled size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim nLen As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return Space(nLen)
                    Else
                        Dim i As Byte
                        Dim sReturn As String = ""
                        For Each i In byteArray
                            sReturn = sReturn & Chr(i).ToString()
                        Next

                        Return sReturn
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian, two bytes per character. Its output is
            ''' twice the string's length and does not match the one-byte-per-character form that
            ''' AsString produces.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim oEncoding As New System.Text.UnicodeEncoding
                    Return oEncoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure


        ''' <summary>
        ''' Holds the same eleven fields in the same order as HPStruct, but di number is 3 bytes,
        ''' year 4 and audit id 8, giving 61 bytes. VB structures are laid out sequentially with
        ''' ANSI characters even without a StructLayout attribute, so Marshal treats it like
        ''' HPStruct.
        ''' </summary>
        Private Structure QDBIStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend BfcsDiNo() As Char 'di number
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BfcsYrNo() As Char 'year
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BfcsIdNo() As Char 'employee number
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BfcsSeqNo() As Char 'sequence number
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BfcsSsNo() As Char 'subset number
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BfcsRangeBeg() As Char 'range (start)
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BfcsRangeEnd() As Char 'range (end)
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend BfcsMfRfu() As Char 'master file rfu
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BfcsAuditId() As Char 'audit user id
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BfcsAuditDate() As Char 'audit date
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BfcsAuditTime() As Char 'audit time

            ''' <summary>
            ''' Works like HPStruct.AsString, but the result is 61 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim nBufferSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arrByte(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(nBufferSize)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrBuffer, True)
                        Runtime.InteropServices.Marshal.Copy(ptrBuffer, arrByte, 0, nBufferSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptrBuffer)
                    End Try
                    ' With this layout, BfcsDiNo fills characters 1–3, BfcsYrNo 4–7 and BfcsIdNo
                    ' 8–15 of the returned string.
                    Return ByteArrayToString(arrByte)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' As in the HP layout, a shorter str is first padded with spaces to the full
            ''' record, here 61 bytes.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                'added for consistency
                Try
                    ' PadRight to 61 means "AB" becomes "AB" plus 59 spaces. Characters past 61
                    ' are not read into the structure.
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim myIntPtr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim myStruct As QDBIStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(myIntPtr, Me.GetType), QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                    Return myStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The size comes from sQDBIInt, so a Nothing array returns that many spaces
                    ' instead of the HP length.
                    Dim nLen As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return Space(nLen)
                    Else
                        Dim i As Byte
                        Dim sReturn As String = ""
                        For Each i In byteArray
                            sReturn = sReturn & Chr(i).ToString()
                        Next

                        Return sReturn
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim oEncoding As New System.Text.UnicodeEncoding
                    Return oEncoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure D_BFTE_CTL_TRANS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are set only by New(dummy). A structure created any other way starts
        ''' with both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public BfctDiNo As String 'di number
        Public BfctYrNo As String 'year number
        Public BfctIdNo As Integer 'employee number
        Public BfctEffDate As DateTime 'effective date
        Public BfctTranFlag As String 'transaction type
        Public BfctRfu As String 'reserved for future use
        ''' <summary>
        ''' Numeric fields cannot be Nothing, so AsString converts them without a null check. A
        ''' default value gives 0 here and DateTime.MinValue in the date fields.
        ''' </summary>
        Public BfctBfteAmt As Double 'bfte amount per payperiod
        Public BfctDesc As String 'description
        Public BfctAuditId As String 'last user to update the record
        Public BfctAuditDate As DateTime 'last date record updated
        Public BfctAuditTime As Integer 'last time record updated

        ''' <summary>
        ''' A single copy of each layout is shared by every instance. AsString writes its eleven
        ''' fields into the chosen copy and serializes it in the same call. GetSize uses these
        ''' copies only for SizeOf.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' VB structures cannot declare a parameterless constructor, so this one takes a parameter
        ''' it ignores, only to create Tag and ExtraData. "Dim x As D_BFTE_CTL_TRANS" leaves both
        ''' Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
        End Sub


        ''' <summary>
        ''' As in AsString, the value is trimmed and upper-cased first, so "qdbi" also selects the
        ''' QDBI size here.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' Any other value takes the HP branch, including an empty string or Nothing, since
            ' Trim returns "" for Nothing.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt) 'total length in bytes
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt) 'total length in bytes
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Selects the layout with the same trim-and-upper-case test as GetSize, so a given format
        ''' string always picks the same layout in both methods.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim dfs As String = Trim(UCase(DataFormatString))

            If dfs = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each string field follows this pattern: Nothing becomes blanks of the
                        ' field width, so it never fails on the null. Otherwise PadRight widens
                        ' the value first, turning "7" into "7" plus two spaces before
                        ' InflateString. PadRight only lengthens, so a value wider than 3 reaches
                        ' the converter unshortened.
                        If BfctDiNo IsNot Nothing Then
                            .BfctDiNo = QSSHPNET.InflateString(BfctDiNo.PadRight(3), 3, "0", False)
                        Else
                            .BfctDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If BfctYrNo IsNot Nothing Then
                            ' The literal 0004 is just 4; leading zeros in these numeric arguments
                            ' do not change their value. The year is widened to 4 characters and
                            ' passed to VBStrToQDBIYear with the pattern "XXXX".
                            .BfctYrNo = QSSHPNET.VBStrToQDBIYear(BfctYrNo.PadRight(0004), "XXXX")
                        Else
                            .BfctYrNo = QSSHPNET.VBStrToQDBIYear(Space(0004), "XXXX")
                        End If
                        ' The employee number goes through VarToHPUnsignedNum with 8 and 0 in both
                        ' branches, so only the other fields differ between the layouts.
                        .BfctIdNo = QSSHPNET.VarToHPUnsignedNum(BfctIdNo, 0008, 0)
                        ' In this branch both dates go through VBDateToHPUnsignedNum, while the HP
                        ' branch uses VBDateToCOMP. An unset date arrives as DateTime.MinValue.
                        .BfctEffDate = QSSHPNET.VBDateToHPUnsignedNum(BfctEffDate)
                        If BfctTranFlag IsNot Nothing Then
                            .BfctTranFlag = QSSHPNET.VBStrToHPStr(BfctTranFlag.PadRight(1), 1)
                        Else
                            .BfctTranFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfctRfu IsNot Nothing Then
                            .BfctRfu = QSSHPNET.VBStrToHPStr(BfctRfu.PadRight(1), 1)
                        Else
                            .BfctRfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' The amount is passed with 5 and 4 in both branches, through
                        ' VarToQDBISignedNum here and VarToCOMP in the HP branch.
                        .BfctBfteAmt = QSSHPNET.VarToQDBISignedNum(BfctBfteAmt, 0005, 4)
                        If BfctDesc IsNot Nothing Then
                            ' For example, "Overtime" becomes "Overtime" followed by 22 spaces, 30
                            ' characters in all.
                            .BfctDesc = QSSHPNET.VBStrToHPStr(BfctDesc.PadRight(30), 30)
                        Else
                            .BfctDesc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If BfctAuditId IsNot Nothing Then
                            ' The audit user id is 8 wide in this layout, against 4 in the HP
                            ' branch.
                            .BfctAuditId = QSSHPNET.VBStrToHPStr(BfctAuditId.PadRight(8), 8)
                        Else
                            .BfctAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        .BfctAuditDate = QSSHPNET.VBDateToHPUnsignedNum(BfctAuditDate)
                        .BfctAuditTime = QSSHPNET.VarToHPUnsignedNum(BfctAuditTime, 0008, 0)

                    End With
                    ' Serializes the shared buffer just filled, so the returned text reflects this
                    ' instance's current field values.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' Handles every format string other than QDBI, matching GetSize's HP case.
                Try
                    With sHPInt
                        If BfctDiNo IsNot Nothing Then
                            ' Di number and year are both 2 wide here and both go through
                            ' VBStrToHPStr. The QDBI branch uses widths of 3 and 4 and its own
                            ' converters.
                            .BfctDiNo = QSSHPNET.VBStrToHPStr(BfctDiNo.PadRight(2), 2)
                        Else
                            .BfctDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BfctYrNo IsNot Nothing Then
                            .BfctYrNo = QSSHPNET.VBStrToHPStr(BfctYrNo.PadRight(2), 2)
                        Else
                            .BfctYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .BfctIdNo = QSSHPNET.VarToHPUnsignedNum(BfctIdNo, 0008, 0)
                        .BfctEffDate = QSSHPNET.VBDateToCOMP(BfctEffDate)
                        If BfctTranFlag IsNot Nothing Then
                            .BfctTranFlag = QSSHPNET.VBStrToHPStr(BfctTranFlag.PadRight(1), 1)
                        Else
                            .BfctTranFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BfctRfu IsNot Nothing Then
                            .BfctRfu = QSSHPNET.VBStrToHPStr(BfctRfu.PadRight(1), 1)
                        Else
                            .BfctRfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        .BfctBfteAmt = QSSHPNET.VarToCOMP(BfctBfteAmt, 0005, 4)
                        If BfctDesc IsNot Nothing Then
                            .BfctDesc = QSSHPNET.VBStrToHPStr(BfctDesc.PadRight(30), 30)
                        Else
                            .BfctDesc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If BfctAuditId IsNot Nothing Then
                            ' Only 4 characters are reserved here, so an 8-character id padded for
                            ' QDBI would reach VBStrToHPStr at full length.
                            .BfctAuditId = QSSHPNET.VBStrToHPStr(BfctAuditId.PadRight(4), 4)
                        Else
                            .BfctAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .BfctAuditDate = QSSHPNET.VBDateToCOMP(BfctAuditDate)
                        ' Audit time uses VarToCOMP with 8 and 0, where the QDBI branch uses
                        ' VarToHPUnsignedNum with the same arguments.
                        .BfctAuditTime = QSSHPNET.VarToCOMP(BfctAuditTime, 0008, 0)

                    End With
                    ' Serializes the shared HP buffer just filled, the HP counterpart of the QDBI
                    ' return.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure

End Class
