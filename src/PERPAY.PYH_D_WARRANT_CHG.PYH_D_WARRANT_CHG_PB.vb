Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY
    REM Definitions for structure PYH_D_WARRANT_CHG
    REM Common Collaboration Language Structure
    Partial Structure PYH_D_WARRANT_CHG
        Implements IMasterfileRetriever

        REM Structure for BTS
        Private Structure QDBIStruct
            ''' <summary>
            ''' Fields marshal in declaration order at one byte per Char under the default ANSI
            ''' setting, so this record is 107 bytes: 8+2+8+3+4+2+6+2+6+1+41+8+8+8. Changing any
            ''' SizeConst changes the record length and every offset after it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend WclWrNo() As Char 'WARRANT NUMBER
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend WclSeqNo() As Char 'SEQUENCE NUMBER
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend WclChangeDate() As Char 'DATE CHANGE APPLIED
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend WclDiNo() As Char 'DI NBR
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend WclYrNo() As Char 'DI YR NBR
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WclCode() As Char ' EX-OFF-CD
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend WclNo() As Char ' 6-O-CHG-RTC-NO 3-9-3
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WclRtcCode() As Char ' EX-RTC-AID-CD
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend WclRtcNo() As Char ' 6-O-AID-RTC-NO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend WclRefStatus() As Char ' 3-O-STATUS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=41)> Friend WclRfu() As Char ' 41 RFU
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WclAuditId() As Char ' 8-X-AUD-ID
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WclAuditDate() As Char ' 8-9-AUD-DATE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WclAuditTime() As Char ' 8-9-AUD-TIME
            REM Convert Current Structure to string
            REM Return String
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer
                    ' The structure goes out to unmanaged memory and is copied back as bytes, so
                    ' the result is the exact fixed-width record with one character per byte.
                    iSize = Marshal.SizeOf(Me)
                    Dim data(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, data, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(data)
                Catch exp As Exception
                    ' The box is shown before the throw, so each failure waits for the user. The
                    ' caught exception is passed on only as message and stack text, not as
                    ' InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            REM Convert string in QDBI format into current structure
            REM With String
            REM Return QDBIStruct
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim iSize As Integer
                    iSize = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies str plus a terminating null. PtrToStructure then
                    ' reads the full record length, so a shorter str is first padded with spaces to
                    ' that many characters (107 here). Characters the current ANSI code page cannot
                    ' map do not survive the copy.
                    Dim iPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    FromString = CType(Marshal.PtrToStructure(iPtr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(iPtr)
                Catch exp As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim len As Integer = Marshal.SizeOf(sQDBIInt)
                    ' If the input is Nothing, the result is a blank record of full length instead
                    ' of an error.
                    If byteArray Is Nothing Then Return New String(Space(1), len) ' avoid null refernce
                    Dim sbld As New System.Text.StringBuilder
                    For Each byt As Byte In byteArray
                        ' Chr maps each byte through the current ANSI code page, one character per
                        ' byte, so the string length equals the record length.
                        sbld.Append(Chr(byt))
                    Next
                    Return (sbld.ToString)
                Catch exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim ue As New System.Text.UnicodeEncoding()
                    Dim byteArray As Byte() = ue.GetBytes(str) ' convert to byte
                    Return byteArray ' return the string of bytes
                Catch exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_CHG.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Structure PYH_D_WARRANT_CHG_PB
        Implements IMasterfileRetriever
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean
        Public WcbWrNo As String ' 8-X Warrant Number
        Public WcbWrNo2 As String ' 8-X Warrant Number
        Public WcbSeqNo As String ' 2-X Sequence
        Public WcbData As String ' 1448X Data for Warrent Chg
        Public WcbAuditId As String ' 4-X WU Audit ID
        Public WcbAuditDate As Date ' 4-9 WA Audit Date
        Public WcbAuditTime As Integer ' 4-9 WA Audit Time
        ''' <summary>
        ''' Every instance shares these. Each AsString and FromString call overwrites them, so
        ''' conversions must not run on different threads at the same time.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
        ''' <summary>
        ''' A structure cannot declare a parameterless constructor, so this one takes an unused
        ''' argument. Me.New() first resets every field, then Tag and ExtraData get fresh objects.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.New()
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' The name is trimmed and uppercased first here, as in AsString and FromString, so "qdbi"
        ''' or " QDBI" also selects that layout. Any other value returns the HP size of 1478
        ''' bytes.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch exp As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch exp As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End If
            Return GetSize
        End Function

        REM Convert Current Structure to string
        REM Return String
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Format names are trimmed and uppercased. Anything other than QDBI, including Nothing
            ' or an empty string, produces the HP layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' A field that is Nothing is written as spaces of the full width.
                            ' PadRight never shortens, so a longer value reaches VBStrToHPStr at
                            ' its full length.
                            If WcbWrNo IsNot Nothing Then
                                .WcbWrNo = VBStrToHPStr(WcbWrNo.PadRight(8), 8) ' 8-X Warrant Number
                            Else
                                .WcbWrNo = VBStrToHPStr(Space(8), 8) ' 8-X Warrant Number
                            End If
                            If WcbSeqNo IsNot Nothing Then
                                .WcbSeqNo = VBStrToHPStr(WcbSeqNo.PadRight(2), 2) ' 2-X Sequence
                            Else
                                .WcbSeqNo = VBStrToHPStr(Space(2), 2) ' 2-X Sequence
                            End If
                            If WcbData IsNot Nothing Then
                                ' The data area is 2048 wide in the QDBI layout and 1448 wide in
                                ' the HP layout, so the value is blank-padded to the width of the
                                ' chosen layout.
                                .WcbData = VBStrToHPStr(WcbData.PadRight(2048), 2048) ' 1448X Data for Warrent Chg
                            Else
                                .WcbData = VBStrToHPStr(Space(2048), 2048) ' 1448X Data for Warrent Chg
                            End If
                            If WcbAuditId IsNot Nothing Then
                                .WcbAuditId = VBStrToHPStr(WcbAuditId.PadRight(8), 8) ' 4-X WC Audit ID
                            Else
                                .WcbAuditId = VBStrToHPStr(Space(8), 8) ' 4-X WC Audit ID
                            End If
                            ' Audit date and time use different helpers per layout. FromString
                            ' must decode them with the matching pair: HPUnsignedNum helpers for
                            ' QDBI, COMP helpers for HP.
                            .WcbAuditDate = VBDateToHPUnsignedNum(WcbAuditDate) ' 4-9 WA Audit Date
                            .WcbAuditTime = VarToHPUnsignedNum(WcbAuditTime, 8, 0) ' 4-9 WA Audit Time
                        End With
                        Return sQDBIInt.AsString
                    Catch exp As Exception
                        ' Errors raised inside sQDBIInt.AsString arrive here already wrapped, so
                        ' the user sees two boxes and the message is nested twice.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        With sHPInt
                            If WcbWrNo IsNot Nothing Then
                                .WcbWrNo = VBStrToHPStr(WcbWrNo.PadRight(8), 8) ' 8-X Warrant Number
                            Else
                                .WcbWrNo = VBStrToHPStr(Space(8), 8) ' 8-X Warrant Number
                            End If
                            If WcbWrNo2 IsNot Nothing Then
                                .WcbWrNo2 = VBStrToHPStr(WcbWrNo2.PadRight(8), 8) ' 8-X Warrant Number
                            Else
                                .WcbWrNo2 = VBStrToHPStr(Space(8), 8) ' 8-X Warrant Number
                            End If
                            If WcbSeqNo IsNot Nothing Then
                                .WcbSeqNo = VBStrToHPStr(WcbSeqNo.PadRight(2), 2) ' 2-X Sequence
                            Else
                                .WcbSeqNo = VBStrToHPStr(Space(2), 2) ' 2-X Sequence
                            End If
                            If WcbData IsNot Nothing Then
                                .WcbData = VBStrToHPStr(WcbData.PadRight(1448), 1448) ' 1448X Data for Warrent Chg
                            Else
                                .WcbData = VBStrToHPStr(Space(1448), 1448) ' 1448X Data for Warrent Chg
                            End If
                            If WcbAuditId IsNot Nothing Then
                                .WcbAuditId = VBStrToHPStr(WcbAuditId.PadRight(4), 4) ' 4-X WC Audit ID
                            Else
                                .WcbAuditId = VBStrToHPStr(Space(4), 4) ' 4-X WC Audit ID
                            End If
                            ' In the HP record these values go into 4-character fields (see
                            ' HPStruct).
                            .WcbAuditDate = VBDateToCOMP(WcbAuditDate) ' 4-9 WA Audit Date
                            .WcbAuditTime = VarToCOMP(WcbAuditTime, 8, 0) ' 4-9 WA Audit Time
                        End With
                        Return sHPInt.AsString
                    Catch exp As Exception
                        ' Errors raised inside sHPInt.AsString arrive here already wrapped, so the
                        ' user sees two boxes and the message is nested twice.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    End Try
            End Select
        End Function

        REM Convert string in a DataFormatString format into current structure
        REM With String
        REM Return PYH_D_WARRANT_CHG_PB
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PYH_D_WARRANT_CHG_PB
            Try
                ' A new value is built and returned, and Me is not changed, so callers must use
                ' the result. Tag and ExtraData start empty and IsDirty starts False; none of them
                ' are copied from this instance.
                Dim objReturn As New PYH_D_WARRANT_CHG_PB(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Parsing overwrites the shared buffer before the fields are read out of
                        ' it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            objReturn.WcbWrNo = HPStrToVBStr(New String(.WcbWrNo)) ' 8-X Warrant Number
                            objReturn.WcbWrNo2 = HPStrToVBStr(New String(.WcbWrNo)) ' 8-X Warrant Number
                            objReturn.WcbSeqNo = HPStrToVBStr(New String(.WcbSeqNo)) ' 2-X Sequence
                            objReturn.WcbData = HPStrToVBStr(New String(.WcbData)) ' 1448X Data for Warrent Chg
                            objReturn.WcbAuditId = HPStrToVBStr(New String(.WcbAuditId)) ' 4-X WC Audit ID
                            objReturn.WcbAuditDate = HPUnsignedNumToVBDate(New String(.WcbAuditDate)) ' 4-9 WA Audit Date
                            objReturn.WcbAuditTime = HPUnsignedNumToVar(New String(.WcbAuditTime), 0) ' 4-9 WA Audit Time
                        End With
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            objReturn.WcbWrNo = HPStrToVBStr(New String(.WcbWrNo)) ' 8-X Warrant Number
                            objReturn.WcbWrNo2 = HPStrToVBStr(New String(.WcbWrNo2)) ' 8-X Warrant Number
                            objReturn.WcbSeqNo = HPStrToVBStr(New String(.WcbSeqNo)) ' 2-X Sequence
                            objReturn.WcbData = HPStrToVBStr(New String(.WcbData)) ' 1448X Data for Warrent Chg
                            objReturn.WcbAuditId = HPStrToVBStr(New String(.WcbAuditId)) ' 4-X WC Audit ID
                            objReturn.WcbAuditDate = COMPToVBDate(New String(.WcbAuditDate)) ' 4-9 WA Audit Date
                            objReturn.WcbAuditTime = COMPToVar(New String(.WcbAuditTime), 0) ' 4-9 WA Audit Time
                        End With
                End Select
                Return objReturn
            Catch exp As Exception
                ' Errors from the inner FromString arrive here already wrapped, so the user sees
                ' two boxes and the message is nested twice.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  " & "message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  " & "message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not read. This instance is the one converted.
        ''' </summary>
        Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return (AsString(DataFormatString))
        End Function

        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return (FromString(str, DataFormatString))
        End Function


        ''' <summary>
        ''' The fields follow the same rule as QDBIStruct: 8+8+2+1448+4+4+4 = 1478 bytes, one byte
        ''' per Char, in this order. Any change in width shifts every later field.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend WcbWrNo() As Char 'WARRANT NUMBER
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend WcbWrNo2() As Char 'WARRANT NUMBER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WcbSeqNo() As Char ' 2   SEQUENCE NUMBER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1448)> Friend WcbData() As Char ' 1448 DATA FOR WARRANT CHGS.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WcbAuditId() As Char ' 4  WC-AUDIT-ID
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WcbAuditDate() As Char ' 4  consider num9,num9
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend WcbAuditTime() As Char ' 4  consider num9,num9
            REM Convert Current Structure to string
            REM Return String
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer
                    iSize = Marshal.SizeOf(Me)
                    Dim data(Marshal.SizeOf(Me) - 1) As Byte
                    ' The record passes through unmanaged memory so the returned text matches the
                    ' 1478-byte layout byte for byte.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, data, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(data)
                Catch exp As Exception
                    ' The box is shown before the throw, so each failure waits for the user. The
                    ' caught exception is passed on only as text, not as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            REM Convert string in Hewlett Packard format into current structure
            REM With String
            REM Return HPStruct
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim iSize As Integer
                    iSize = Marshal.SizeOf(Me)
                    ' The same rule applies here: a shorter str is first padded with spaces to 1478
                    ' characters, since the full record is read from the ANSI copy.
                    Dim iPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    FromString = CType(Marshal.PtrToStructure(iPtr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(iPtr)
                Catch exp As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim len As Integer = Marshal.SizeOf(sHPInt)
                    ' If the input is Nothing, the result is 1478 spaces rather than an error.
                    If byteArray Is Nothing Then Return New String(Space(1), len) ' avoid null refernce
                    Dim sbld As New System.Text.StringBuilder
                    For Each byt As Byte In byteArray
                        ' Chr maps each byte through the current ANSI code page, so the string
                        ' length equals the record length.
                        sbld.Append(Chr(byt))
                    Next
                    Return (sbld.ToString)
                Catch exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim ue As New System.Text.UnicodeEncoding()
                    Dim byteArray As Byte() = ue.GetBytes(str) ' convert to byte
                    Return byteArray ' return the string of bytes
                Catch exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
End Class
