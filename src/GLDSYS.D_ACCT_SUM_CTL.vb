' Converts one account summary control record between the public fields of D_ACCT_SUM_CTL and a
' fixed-width string, in one of two layouts picked by a format name: "QDBI", or the HP layout
' described by the nested HPStruct for any other value. To write, AsString encodes each public
' field through QSSHPNET helpers into the staging record sQDBIInt or sHPInt and then serializes
' that record. To read, FromString parses the string into the same staging record and decodes each
' field into a new D_ACCT_SUM_CTL. ObjectToString and StringToObject expose both paths through
' IMasterfileRetriever, and every call leaves its values in the staging record it used.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class GLDSYS

    Partial Public Structure D_ACCT_SUM_CTL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Fixed HP record layout, with fields laid out in declaration order. With ANSI marshaling
        ''' each Char is one byte, so the offsets are AccDist 0–1, AccYear 2–3, AccType 4–5,
        ''' AccAcctclass 6–45, AccDiNo 46–47, AccYrNo 48–49, AccTy 50–51, AccAddId 52–55, the four
        ''' date and time fields 56–71, AccRfu 72–121, AccAuditId 122–125, AccAuditDate 126–129 and
        ''' AccAuditTime 130–133, which makes 134 bytes in all.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AccDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AccYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AccType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend AccAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AccDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AccYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AccTy() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AccAddId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AccDateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AccTimeStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AccDateEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AccTimeEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend AccRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AccAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AccAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AccAuditTime() As Char

            ''' <summary>
            ''' Serializes the record by marshaling it into an unmanaged buffer of exactly SizeOf
            ''' bytes and copying those bytes back into a managed array. Each byte then becomes one
            ''' character, so a full record yields a 134-character string.
            ''' </summary>
            Friend Function AsString() As String
                Dim length As Integer
                Dim aByteArray() As Byte
                Dim pTemp As IntPtr

                Try
                    length = Marshal.SizeOf(Me)
                    ReDim aByteArray(Marshal.SizeOf(Me) - 1)
                    pTemp = Marshal.AllocHGlobal(length)
                    ' The inner Finally frees the unmanaged buffer even when StructureToPtr or
                    ' Copy throws, and the outer Catch then reports the error.
                    Try
                        Marshal.StructureToPtr(Me, pTemp, True)
                        Call Marshal.Copy(pTemp, aByteArray, 0, length)
                    Finally
                        Call Marshal.FreeHGlobal(pTemp)
                    End Try
                    ' Converts each byte to one character, so the string length equals the byte
                    ' count and the positions match the field offsets above.
                    AsString = ByteArrayToString(aByteArray)
                Catch oExcept As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL." & "  message>" & _
                        oExcept.Message.ToString & "<stacktrace>" & oExcept.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL." & _
                        "  message>" & oExcept.Message.ToString & "<stacktrace>" & oExcept.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses a record string into a new HPStruct. A shorter string is first padded with
            ''' spaces to the full record length, because PtrToStructure reads that many bytes from
            ''' the copied buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As D_ACCT_SUM_CTL.HPStruct
                Dim retVal As D_ACCT_SUM_CTL.HPStruct
                Dim length As Integer
                Dim pTemp As IntPtr
                Dim oTemp As Object

                Try
                    length = Marshal.SizeOf(Me)
                    ' PadRight never shortens a string, so a longer one is copied whole and
                    ' PtrToStructure reads only its first SizeOf bytes. Any characters beyond the
                    ' record length are ignored.
                    pTemp = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(length)))
                    ' Me is used only for its type and size. The parsed values go into a new
                    ' HPStruct, and Me's own arrays are left unchanged.
                    oTemp = Marshal.PtrToStructure(pTemp, Me.GetType())
                    retVal = CType(oTemp, D_ACCT_SUM_CTL.HPStruct)
                    Call Marshal.FreeHGlobal(pTemp)
                    FromString = retVal
                Catch oExcept As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL." & "  message>" & _
                        oExcept.Message.ToString & "<stacktrace>" & oExcept.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL." & _
                        "  message>" & oExcept.Message.ToString & "<stacktrace>" & oExcept.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds the string one character per byte through Chr, which uses the system ANSI
            ''' code page, so byte 65 becomes "A". A Nothing array returns spaces as long as the
            ''' sHPInt record, and an empty array returns an empty string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim length As Integer
                Dim sb As System.Text.StringBuilder
                Dim b As Byte

                Try
                    length = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), length)
                        Exit Function
                    End If
                    sb = New System.Text.StringBuilder
                    For Each b In byteArray
                        sb.Append(Chr(b))
                    Next
                    ByteArrayToString = sb.ToString
                Catch oExcept As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL." & "  message>" & _
                        oExcept.Message.ToString & "<stacktrace>" & oExcept.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL." & _
                        "  message>" & oExcept.Message.ToString & "<stacktrace>" & oExcept.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character with no preamble, so "AB" gives 4
            ''' bytes. This is unlike the one byte per character that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim ue As UnicodeEncoding
                Dim ba() As Byte

                Try
                    ue = New UnicodeEncoding()
                    ba = ue.GetBytes(str)
                    StringToByteArray = ba
                Catch oExcept As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_ACCT_SUM_CTL." & "  message>" & _
                        oExcept.Message.ToString & "<stacktrace>" & oExcept.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_ACCT_SUM_CTL." & _
                        "  message>" & oExcept.Message.ToString & "<stacktrace>" & oExcept.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Decoded record values. Strings that are Nothing are written as all spaces of the field's
        ''' width. The DateTime and Int32 fields are always encoded numerically by QSSHPNET, so they
        ''' have no null case.
        ''' </summary>
        Public AccDist As String
        Public AccYear As String
        Public AccType As String
        Public AccAcctclass As String
        Public AccDiNo As String
        Public AccYrNo As String
        Public AccTy As String
        Public AccAddId As String
        Public AccDateStart As System.DateTime
        Public AccTimeStart As Int32
        Public AccDateEnd As System.DateTime
        Public AccTimeEnd As Int32
        Public AccRfu As String
        Public AccAuditId As String
        Public AccAuditDate As System.DateTime
        Public AccAuditTime As Int32

        ''' <summary>
        ''' Encodes this instance into the layout named by DataFormatString. Both branches fill the
        ''' staging record field by field and then return that record's own AsString, so the output
        ''' width follows the staging record, not these fields.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Dim MYDATAFORMATSTRING As String

            ' Matching ignores case and surrounding blanks, so " qdbi " selects QDBI. Any other
            ' value, Nothing included, falls to the HP branch.
            MYDATAFORMATSTRING = Trim(UCase(DataFormatString))
            If MYDATAFORMATSTRING = "QDBI" Then
                Try
                    ' QDBI widths differ from HP. AccDist is 3 and filled with "0", AccYear is 4
                    ' through the QDBI year helper, AccAcctclass is 50 and AccAuditId is 8.
                    With sQDBIInt
                        ' PadRight only lengthens, so a value longer than the width reaches the
                        ' helper at its full length.
                        If AccDist IsNot Nothing Then .AccDist = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(AccDist.PadRight(3), 3, "0", False) Else .AccDist = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                        If AccYear IsNot Nothing Then .AccYear = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(AccYear.PadRight(4), "XXXX") Else .AccYear = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        If AccType IsNot Nothing Then .AccType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AccType.PadRight(2), 2) Else .AccType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If AccAcctclass IsNot Nothing Then .AccAcctclass = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AccAcctclass.PadRight(50), 50) Else .AccAcctclass = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                        ' The QDBI branch sets no AccDiNo, AccYrNo or AccTy, so those public
                        ' fields do not affect QDBI output.
                        If AccAddId IsNot Nothing Then .AccAddId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AccAddId.PadRight(4), 4) Else .AccAddId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' In QDBI, dates go through VBDateToHPUnsignedNum and times through
                        ' VarToHPUnsignedNum with arguments 8 and 0, the same arguments the HP
                        ' branch passes to VarToCOMP.
                        .AccDateStart = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AccDateStart)
                        .AccTimeStart = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AccTimeStart, 8, 0)
                        .AccDateEnd = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AccDateEnd)
                        .AccTimeEnd = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AccTimeEnd, 8, 0)
                        If AccRfu IsNot Nothing Then .AccRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AccRfu.PadRight(50), 50) Else .AccRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                        If AccAuditId IsNot Nothing Then .AccAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AccAuditId.PadRight(8), 8) Else .AccAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        .AccAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AccAuditDate)
                        .AccAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AccAuditTime, 8, 0)
                    End With

                    ' Serializes the staging record just filled, so the result reflects exactly
                    ' the values assigned above.
                    AsString = sQDBIInt.AsString
                Catch oExcept As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL." & "  message>" & _
                        oExcept.Message.ToString & "<stacktrace>" & oExcept.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL." & _
                        "  message>" & oExcept.Message.ToString & "<stacktrace>" & oExcept.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Each width passed here equals the SizeConst of the matching HPStruct array,
                    ' for example AccAcctclass at 40 and AccAuditId at 4.
                    With sHPInt
                        If AccDist IsNot Nothing Then .AccDist = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AccDist.PadRight(2), 2) Else .AccDist = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If AccYear IsNot Nothing Then .AccYear = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AccYear.PadRight(2), 2) Else .AccYear = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If AccType IsNot Nothing Then .AccType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AccType.PadRight(2), 2) Else .AccType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If AccAcctclass IsNot Nothing Then .AccAcctclass = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AccAcctclass.PadRight(40), 40) Else .AccAcctclass = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(40), 40)
                        If AccDiNo IsNot Nothing Then .AccDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AccDiNo.PadRight(2), 2) Else .AccDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If AccYrNo IsNot Nothing Then .AccYrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AccYrNo.PadRight(2), 2) Else .AccYrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If AccTy IsNot Nothing Then .AccTy = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AccTy.PadRight(2), 2) Else .AccTy = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If AccAddId IsNot Nothing Then .AccAddId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AccAddId.PadRight(4), 4) Else .AccAddId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' The four-character HP date and time arrays take their values from
                        ' VBDateToCOMP and VarToCOMP, not from text.
                        .AccDateStart = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AccDateStart)
                        .AccTimeStart = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AccTimeStart, 8, 0)
                        .AccDateEnd = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AccDateEnd)
                        .AccTimeEnd = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AccTimeEnd, 8, 0)
                        If AccRfu IsNot Nothing Then .AccRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AccRfu.PadRight(50), 50) Else .AccRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                        If AccAuditId IsNot Nothing Then .AccAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AccAuditId.PadRight(4), 4) Else .AccAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        .AccAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AccAuditDate)
                        .AccAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AccAuditTime, 8, 0)
                    End With
                    ' Uses HPStruct.AsString, so the result is the 134-character image laid out at
                    ' the offsets listed on HPStruct.
                    AsString = sHPInt.AsString
                Catch oExcept As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL." & "  message>" & _
                        oExcept.Message.ToString & "<stacktrace>" & oExcept.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL." & _
                        "  message>" & oExcept.Message.ToString & "<stacktrace>" & oExcept.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Decodes a record string in the named layout into a new D_ACCT_SUM_CTL. Format matching
        ''' works as in AsString, and the staging record for that layout is overwritten with the
        ''' parsed values.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_ACCT_SUM_CTL
            Try
                ' The result is built separately, so calling this on an instance leaves that
                ' instance's public fields unchanged.
                Dim retVal As New D_ACCT_SUM_CTL(Nothing)
                Dim MYDATAFORMATSTRING As String

                MYDATAFORMATSTRING = Trim(UCase(DataFormatString))
                If MYDATAFORMATSTRING = "QDBI" Then
                    ' Parses into the shared staging record first. Every field below is then
                    ' decoded from sQDBIInt, not from str directly.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With retVal
                        ' DeflateString reads the three-character QDBI district back down to a
                        ' width of 2 with "0", the reverse of the InflateString width 3 used on
                        ' write.
                        .AccDist = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.AccDist), 2, "0", True)
                        .AccYear = LorroZo.TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.AccYear), "XX")
                        .AccType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AccType))
                        .AccAcctclass = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AccAcctclass))
                        ' In QDBI, AccDiNo, AccYrNo and AccTy are decoded from the same source
                        ' arrays as AccDist, AccYear and AccType, so each pair gets equal values.
                        .AccDiNo = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.AccDist), 2, "0", True)
                        .AccYrNo = LorroZo.TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.AccYear), "XX")
                        .AccTy = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AccType))
                        .AccAddId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AccAddId))
                        ' QDBI dates and times are read with the HPUnsignedNum converters that
                        ' match the write side, and the times are decoded with argument 0.
                        .AccDateStart = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AccDateStart))
                        .AccTimeStart = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(
                              New String(sQDBIInt.AccTimeStart), 0)
                        .AccDateEnd = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AccDateEnd))
                        .AccTimeEnd = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(
                              New String(sQDBIInt.AccTimeEnd), 0)
                        .AccRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AccRfu))
                        .AccAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AccAuditId))
                        .AccAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AccAuditDate))
                        .AccAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(
                              New String(sQDBIInt.AccAuditTime), 0)
                    End With
                Else
                    ' Parses into sHPInt through HPStruct.FromString, so a string shorter than 134
                    ' characters is space-padded before its fields are split.
                    sHPInt = sHPInt.FromString(str)
                    With retVal
                        ' In the HP layout, each text field is read from its own array, including
                        ' AccDiNo, AccYrNo and AccTy.
                        .AccDist = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AccDist))
                        .AccYear = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AccYear))
                        .AccType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AccType))
                        .AccAcctclass = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AccAcctclass))
                        .AccDiNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AccDiNo))
                        .AccYrNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AccYrNo))
                        .AccTy = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AccTy))
                        .AccAddId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AccAddId))
                        ' HP dates and times are read with COMPToVBDate and COMPToVar, the
                        ' inverses used with VBDateToCOMP and VarToCOMP on write.
                        .AccDateStart = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.AccDateStart))
                        .AccTimeStart = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(
                              New String(sHPInt.AccTimeStart), 0)
                        .AccDateEnd = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.AccDateEnd))
                        .AccTimeEnd = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(
                              New String(sHPInt.AccTimeEnd), 0)
                        .AccRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AccRfu))
                        .AccAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AccAuditId))
                        .AccAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.AccAuditDate))
                        .AccAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(
                              New String(sHPInt.AccAuditTime), 0)
                    End With
                End If
                ' Returns the decoded copy. The only state left behind is the updated staging
                ' record.
                FromString = retVal
            Catch oExcept As Exception
                ' A failure inside HPStruct.FromString has already shown its own message box and
                ' thrown, so this Catch shows a second box and wraps the error again. The new
                ' exception carries the text but not the original as InnerException.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL." & "  message>" & _
                    oExcept.Message.ToString & "<stacktrace>" & oExcept.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL." & _
                    "  message>" & oExcept.Message.ToString & "<stacktrace>" & oExcept.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The obj argument is never read. The string always comes from this instance's own fields.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ObjectToString = AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns a new D_ACCT_SUM_CTL typed as the interface. The caller's instance is not filled
        ''' in.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            StringToObject = FromString(str, DataFormatString)
        End Function
    End Structure

End Class
