' Converts master-file records between .NET structures and fixed-length text records in one of two
' layouts. M_ORG_LEVEL's private QDBIStruct is a packed ANSI layout. Its AsString copies the
' structure through unmanaged memory into a string with one character per byte, and its FromString
' reads a padded string back into a new instance. M_PAF_CATEGORIES holds its record in public
' fields. Its AsString picks the QDBI layout for "QDBI" and the HP layout for any other format
' name, fills the matching shared layout instance field by field through QSSHPNET helpers, and
' returns that instance's own text. GetSize reports the byte length of the layout that the same
' format name selects, so buffers can be sized to match AsString.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    Partial Public Structure M_ORG_LEVEL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Sequential layout with Pack 1 leaves no gaps between fields, so offsets simply add up:
        ''' MolDiNo 0–2, MolOrgLevels 3–22, MolName 23–52, MolAbbr 53–60, MolRfu 61–110, MolAuditId
        ''' 111–118, MolAuditDate 119–126 and MolAuditTime 127–134. That gives 135 bytes in all.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, pack:=1)> _
        Private Structure QDBIStruct

            '< Ansi
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend MolDiNo() As Char '3
            ''' <summary>
            ''' With CharSet.Ansi each Char in these ByValArray fields marshals to one byte.
            ''' Changing any SizeConst changes Marshal.SizeOf, every later offset, and the padding
            ''' length FromString uses.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)> Friend MolOrgLevels() As Char '20

            '< Ansi
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend MolName() As Char '30
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend MolAbbr() As Char '8
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend MolRfu() As Char   '50
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend MolAuditId() As Char   '8
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend MolAuditDate() As Char   '8
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend MolAuditTime() As Char   '8

            ''' <summary>
            ''' Produces the record as text of exactly Marshal.SizeOf characters. It marshals Me
            ''' into unmanaged memory, copies those bytes into a managed array, and maps each byte
            ''' to one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim myStructureSize As Integer = Marshal.SizeOf(Me)
                    Dim myByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged block is freed in the Finally, so it is released even when
                    ' StructureToPtr or Copy throws.
                    Dim myIntPtr As IntPtr = Marshal.AllocHGlobal(myStructureSize)
                    Try
                        Marshal.StructureToPtr(Me, myIntPtr, True)
                        Marshal.Copy(myIntPtr, myByteArray, 0, myStructureSize)
                    Finally
                        Marshal.FreeHGlobal(myIntPtr)
                    End Try

                    Return ByteArrayToString(myByteArray)

                Catch ex As Exception
                    ' Shows a message box and then throws an ApplicationException. The new
                    ' exception carries only the original message and stack trace as text; the
                    ' original exception is not attached as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' PtrToStructure reads Marshal.SizeOf bytes from the ANSI copy of str. A shorter
            ''' input is first padded with spaces to the full record length, 135 characters, so
            ''' that the read stays inside the buffer. The result is a new instance, and Me is left
            ''' unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim myStructureSize As Integer = Marshal.SizeOf(Me)
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myStructureSize)))

                    ' Only the first Marshal.SizeOf bytes of the ANSI buffer are read. In a longer
                    ' input, any bytes past the record length are ignored.
                    Dim myAns As QDBIStruct = DirectCast(Marshal.PtrToStructure(i, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(i)

                    Return myAns
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' The string it returns has one character per byte, so for a 135-byte record it is 135
            ''' characters long.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The shared sQDBIInt instance supplies the record length that the Nothing
                    ' case needs.
                    Dim sizeOfStructure As Integer = Marshal.SizeOf(sQDBIInt)

                    'if the byte array is nothing return an empty string with the correct length
                    If byteArray Is Nothing Then
                        ' For a Nothing array this returns a run of spaces as long as the record,
                        ' for example 135 spaces.
                        Return New String(CChar(Space(1)), sizeOfStructure)
                    End If
                    'convert the byte array to a string
                    Dim retStr As New StringBuilder()
                    For Each aByte As Byte In byteArray
                        ' Chr maps bytes 0–127 to the same character codes. Bytes above 127 are
                        ' mapped through the current ANSI code page.
                        retStr.Append(Chr(aByte))
                    Next
                    Return retStr.ToString


                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding is UTF-16 little-endian, which uses two bytes per character.
                    ' For example, "AB" gives 4 bytes, unlike the one-byte-per-character text of
                    ' AsString.
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
        End Structure

    End Structure
    Partial Public Structure M_PAF_CATEGORIES
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty are not written by AsString, so they never appear in the
        ''' record text.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DiNo As String
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        ''' <summary>
        ''' VBFixedArray(5) means bounds 0 to 5, which is six elements. AsString reads indexes 0
        ''' through 5 into DistrList_1 through DistrList_6, so it needs DistrList allocated with at
        ''' least six elements. A default instance has DistrList set to Nothing, and AsString then
        ''' fails with the wrapped ApplicationException.
        ''' </summary>
        <VBFixedArray(5), ArraySize(5)> Public DistrList() As String
        Public PrintPresetDataFlag As String
        Public Filler As String
        Public AuditId As String
        Public AuditDate As Date
        ''' <summary>
        ''' AuditTime is passed with the arguments 8 and 0 to VarToHPUnsignedNum in the QDBI layout
        ''' and to VarToCOMP in the HP layout.
        ''' </summary>
        Public AuditTime As Integer

        ''' <summary>
        ''' Both layout buffers are shared by every M_PAF_CATEGORIES instance. Each AsString call
        ''' overwrites the fields it sets and serializes the buffer at once, and the values stay in
        ''' the buffer after the call returns.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' VB structures cannot declare a parameterless constructor, so this overload takes a
        ''' parameter it never reads and uses it only to run this initialisation.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim DistrList(5) allocates indexes 0 to 5, which is exactly the six slots AsString
            ' reads.
            ReDim DistrList(5)
        End Sub

#Region " Methods "

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This comparison trims and upper-cases first, like AsString. So "qdbi" returns the
            ' QDBI size here, as it selects the QDBI layout
            ' there.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' Any other value, including "HP", an empty string or Nothing, falls through here
                ' and returns the HP layout size.
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The same trim and upper-case rule as in GetSize selects the layout, so " qdbi "
            ' gives QDBI output.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    ' Each string field is padded with PadRight to its field width and then passed
                    ' with that width to the helper, and a Nothing field becomes spaces of the
                    ' same width. For example, Code "A" becomes "A " for width 2. PadRight never
                    ' shortens a string, so a longer value reaches the helper at its full length.
                    Try
                        With sQDBIInt
                            If DiNo IsNot Nothing Then
                                ' In this layout DiNo is 3 wide and goes through InflateString
                                ' with the "0" argument. In the HP layout at the Case Else branch
                                ' it is 2 wide and goes through VBStrToHPStr.
                                .DiNo = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False)
                            Else
                                .DiNo = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If


                            If Code IsNot Nothing Then
                                .Code = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2)
                            Else
                                .Code = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Name IsNot Nothing Then
                                .Name = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                            Else
                                .Name = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If NameAbbr IsNot Nothing Then
                                .NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If

                            ' DistrList index i fills DistrList_(i+1), and each slot is one
                            ' character wide.
                            If DistrList(0) IsNot Nothing Then
                                .DistrList_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DistrList(0).PadRight(1), 1)
                            Else
                                .DistrList_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If DistrList(1) IsNot Nothing Then
                                .DistrList_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DistrList(1).PadRight(1), 1)
                            Else
                                .DistrList_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If DistrList(2) IsNot Nothing Then
                                .DistrList_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DistrList(2).PadRight(1), 1)
                            Else
                                .DistrList_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If DistrList(3) IsNot Nothing Then
                                .DistrList_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DistrList(3).PadRight(1), 1)
                            Else
                                .DistrList_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If DistrList(4) IsNot Nothing Then
                                .DistrList_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DistrList(4).PadRight(1), 1)
                            Else
                                .DistrList_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If DistrList(5) IsNot Nothing Then
                                .DistrList_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DistrList(5).PadRight(1), 1)
                            Else
                                .DistrList_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If PrintPresetDataFlag IsNot Nothing Then
                                .PrintPresetDataFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PrintPresetDataFlag.PadRight(1), 1)
                            Else
                                .PrintPresetDataFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Filler IsNot Nothing Then
                                .Filler = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Filler.PadRight(1), 1)
                            Else
                                .Filler = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            ' AuditId is 8 wide in this layout but 4 wide in the HP layout.
                            If AuditId IsNot Nothing Then
                                .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                            Else
                                .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' The date and time use VBDateToHPUnsignedNum and VarToHPUnsignedNum
                            ' here, while the HP layout uses VBDateToCOMP and VarToCOMP. The same
                            ' AuditDate and AuditTime values are therefore encoded differently in
                            ' the two layouts.
                            .AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)

                        End With

                        ' This returns the text of the shared sQDBIInt buffer that was just
                        ' filled, not the text of this instance.
                        Return sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Every format name that is not "QDBI" after trimming and upper-casing takes the
                ' HP layout, including Nothing and empty strings.
                Case Else
                    Try
                        With sHPInt
                            If DiNo IsNot Nothing Then
                                .DiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                            Else
                                .DiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            If Code IsNot Nothing Then
                                .Code = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2)
                            Else
                                .Code = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Name IsNot Nothing Then
                                .Name = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                            Else
                                .Name = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If NameAbbr IsNot Nothing Then
                                .NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If

                            If DistrList(0) IsNot Nothing Then
                                .DistrList_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DistrList(0).PadRight(1), 1)
                            Else
                                .DistrList_1 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If DistrList(1) IsNot Nothing Then
                                .DistrList_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DistrList(1).PadRight(1), 1)
                            Else
                                .DistrList_2 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If DistrList(2) IsNot Nothing Then
                                .DistrList_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DistrList(2).PadRight(1), 1)
                            Else
                                .DistrList_3 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If DistrList(3) IsNot Nothing Then
                                .DistrList_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DistrList(3).PadRight(1), 1)
                            Else
                                .DistrList_4 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If DistrList(4) IsNot Nothing Then
                                .DistrList_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DistrList(4).PadRight(1), 1)
                            Else
                                .DistrList_5 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If DistrList(5) IsNot Nothing Then
                                .DistrList_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(DistrList(5).PadRight(1), 1)
                            Else
                                .DistrList_6 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If PrintPresetDataFlag IsNot Nothing Then
                                .PrintPresetDataFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PrintPresetDataFlag.PadRight(1), 1)
                            Else
                                .PrintPresetDataFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Filler IsNot Nothing Then
                                .Filler = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Filler.PadRight(1), 1)
                            Else
                                .Filler = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If AuditId IsNot Nothing Then
                                ' The HP layout keeps only a 4-wide AuditId. A value padded to 4
                                ' that is longer than 4 is passed whole to VBStrToHPStr along with
                                ' the width 4.
                                .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                            Else
                                .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            .AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(AuditDate)
                            .AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(AuditTime, 8, 0)

                        End With

                        ' This returns the text of the shared sHPInt buffer, whose length matches
                        ' GetSize for a format name other than "QDBI".
                        Return sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAF_CATEGORIES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

#End Region
    End Structure
End Class
