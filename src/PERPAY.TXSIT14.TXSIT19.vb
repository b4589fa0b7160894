Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure TXSIT14
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Turns marshalled bytes into text through Chr, one character per byte, so a 102-byte
            ''' buffer yields a 102-character string. The size of sQDBIInt is used only when
            ''' byteArray is Nothing, to return a run of spaces of that length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim length As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(Space(1), length)
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr maps each byte through the current ANSI code page, which reverses
                        ' the one-byte-per-character ANSI marshalling used when the structure is
                        ' written.
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    ' The modal message box blocks until it is dismissed. The new
                    ' ApplicationException carries only the text of the original exception, which
                    ' is not attached as its InnerException.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT14.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT14.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding gives two bytes per character (UTF-16 little-endian), so "AB"
            ''' becomes four bytes, unlike the single-byte path in ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT14.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT14.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure TXSIT19
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData hold caller data. Neither is written by AsString or restored by
        ''' FromString.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)


        ''' <summary>
        ''' IsDirty is in neither layout, and FromString leaves it False on the record it returns.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' The eleven fields below map one to one, in this order, onto the char-array fields of
        ''' HPStruct and QDBIStruct.
        ''' </summary>
        Public Txsit19EffDate As Date
        Public Txsit19AuditDate As Date
        Public Txsit19AuditId As String
        Public Txsit19Comment As String
        Public Txsit19TaxRateA As Double
        Public Txsit19TaxRateB As Double
        Public Txsit19Exempt As Double
        Public Txsit19Credit As Double
        Public Txsit19AddtlAmt1 As Double
        Public Txsit19AddtlAmt2 As Double
        Public Txsit19AddtlAmt3 As Double

        ''' <summary>
        ''' AsString fills one of these shared structures and serializes it, and FromString
        ''' overwrites one from its input. Between calls they hold whatever the last call on any
        ''' instance left.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct


        ''' <summary>
        ''' A VB structure cannot declare a parameterless constructor, so this never-read argument
        ''' forces Tag and ExtraData to be created. A TXSIT19 made by default has both set to
        ''' Nothing, which is why FromString calls New TXSIT19(Nothing).
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub


        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The format is trimmed and upper-cased first, as in AsString and FromString. So "QDBI"
            ' or "qdbi" gives 102; any other value gives the HP size of 66.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf counts each Char array at its SizeConst with one byte per
                    ' character: 8+8+8+30+4+4+8×5 = 102.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Same sum for HPStruct: 4+4+4+30+2+2+4×5 = 66.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function


        ''' <summary>
        ''' Each public field is encoded into its layout's char array, and the filled structure is
        ''' then serialized, so the result length equals GetSize for the same format. An empty
        ''' string picks the HP branch.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim sFormat As String = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Dates take the HP unsigned-number form here, 8 characters wide, against
                        ' 4-character COMP in the HP branch.
                        .Txsit19EffDate = QSSHPNET.VBDateToHPUnsignedNum(Txsit19EffDate)
                        .Txsit19AuditDate = QSSHPNET.VBDateToHPUnsignedNum(Txsit19AuditDate)
                        ' PadRight only lengthens, so "AB12" becomes "AB12    " for the
                        ' 8-character field. Nothing is replaced by 8 spaces, because calling
                        ' PadRight on it would throw. A longer value is passed on unshortened,
                        ' together with the width argument.
                        If Txsit19AuditId IsNot Nothing Then
                            .Txsit19AuditId = QSSHPNET.VBStrToHPStr(Txsit19AuditId.PadRight(8), 8)
                        Else
                            .Txsit19AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Txsit19Comment IsNot Nothing Then
                            .Txsit19Comment = QSSHPNET.VBStrToHPStr(Txsit19Comment.PadRight(30), 30)
                        Else
                            .Txsit19Comment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' The arguments 0, 4 and 5, 2 recur in FromString's decoding calls (4 for
                        ' rates, 2 for QDBI amounts), so both directions must change together.
                        .Txsit19TaxRateA = QSSHPNET.VarToHPUnsignedNum(Txsit19TaxRateA, 0, 4)
                        .Txsit19TaxRateB = QSSHPNET.VarToHPUnsignedNum(Txsit19TaxRateB, 0, 4)
                        .Txsit19Exempt = QSSHPNET.VarToQDBISignedNum(Txsit19Exempt, 5, 2)
                        .Txsit19Credit = QSSHPNET.VarToQDBISignedNum(Txsit19Credit, 5, 2)
                        .Txsit19AddtlAmt1 = QSSHPNET.VarToQDBISignedNum(Txsit19AddtlAmt1, 5, 2)
                        .Txsit19AddtlAmt2 = QSSHPNET.VarToQDBISignedNum(Txsit19AddtlAmt2, 5, 2)
                        .Txsit19AddtlAmt3 = QSSHPNET.VarToQDBISignedNum(Txsit19AddtlAmt3, 5, 2)
                    End With
                    ' Fields are laid out in declaration order: EffDate at 0–7, AuditDate 8–15,
                    ' AuditId 16–23, Comment 24–53, the rates 54–61 and the five amounts 62–101.
                    AsString = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' The HP branch uses COMP for dates and rates and COMP3 for amounts. This
                        ' gives fields of 4, 2 and 4 characters, narrower than the QDBI ones.
                        .Txsit19EffDate = QSSHPNET.VBDateToCOMP(Txsit19EffDate)
                        .Txsit19AuditDate = QSSHPNET.VBDateToCOMP(Txsit19AuditDate)
                        If Txsit19AuditId IsNot Nothing Then
                            ' AuditId is 4 wide here, so "AB" is sent as "AB  " and Nothing as 4
                            ' spaces.
                            .Txsit19AuditId = QSSHPNET.VBStrToHPStr(Txsit19AuditId.PadRight(4), 4)
                        Else
                            .Txsit19AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Txsit19Comment IsNot Nothing Then
                            .Txsit19Comment = QSSHPNET.VBStrToHPStr(Txsit19Comment.PadRight(30), 30)
                        Else
                            .Txsit19Comment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        .Txsit19TaxRateA = QSSHPNET.VarToCOMP(Txsit19TaxRateA, 0, 4)
                        .Txsit19TaxRateB = QSSHPNET.VarToCOMP(Txsit19TaxRateB, 0, 4)
                        .Txsit19Exempt = QSSHPNET.VarToCOMP3(Txsit19Exempt, 5, 2)
                        .Txsit19Credit = QSSHPNET.VarToCOMP3(Txsit19Credit, 5, 2)
                        .Txsit19AddtlAmt1 = QSSHPNET.VarToCOMP3(Txsit19AddtlAmt1, 5, 2)
                        .Txsit19AddtlAmt2 = QSSHPNET.VarToCOMP3(Txsit19AddtlAmt2, 5, 2)
                        .Txsit19AddtlAmt3 = QSSHPNET.VarToCOMP3(Txsit19AddtlAmt3, 5, 2)
                    End With
                    ' HP offsets: EffDate 0–3, AuditDate 4–7, AuditId 8–11, Comment 12–41, the
                    ' rates 42–45 and the amounts 46–65.
                    AsString = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function


        ''' <summary>
        ''' Reads none of Me's fields. It parses str into the shared scratch structure for the
        ''' chosen format, decodes each char array into a freshly built record and returns that
        ''' record. Pass the same format string that produced the text, since the two layouts differ
        ''' in width and encoding.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXSIT19
            Try
                Dim tmpRec As New TXSIT19(Nothing)
                Dim sFormat As String = Trim(UCase(DataFormatString))
                If sFormat = "QDBI" Then
                    ' The shared sQDBIInt is replaced by the parsed string before any field is
                    ' decoded from it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' New String turns each fixed-size char array back into text for its QSSHPNET
                    ' decoder.
                    tmpRec.Txsit19EffDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.Txsit19EffDate))
                    tmpRec.Txsit19AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.Txsit19AuditDate))
                    tmpRec.Txsit19AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit19AuditId))
                    tmpRec.Txsit19Comment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit19Comment))
                    tmpRec.Txsit19TaxRateA = CDbl(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit19TaxRateA), 4))
                    tmpRec.Txsit19TaxRateB = CDbl(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit19TaxRateB), 4))
                    tmpRec.Txsit19Exempt = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit19Exempt), 2))
                    tmpRec.Txsit19Credit = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit19Credit), 2))
                    tmpRec.Txsit19AddtlAmt1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit19AddtlAmt1), 2))
                    tmpRec.Txsit19AddtlAmt2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit19AddtlAmt2), 2))
                    tmpRec.Txsit19AddtlAmt3 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit19AddtlAmt3), 2))
                Else
                    ' The shared sHPInt is overwritten from str in the same way, using the
                    ' 66-character layout.
                    sHPInt = sHPInt.FromString(str)
                    tmpRec.Txsit19EffDate = QSSHPNET.COMPToVBDate(New String(sHPInt.Txsit19EffDate))
                    tmpRec.Txsit19AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.Txsit19AuditDate))
                    tmpRec.Txsit19AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit19AuditId))
                    tmpRec.Txsit19Comment = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit19Comment))
                    tmpRec.Txsit19TaxRateA = CDbl(QSSHPNET.COMPToVar(New String(sHPInt.Txsit19TaxRateA), 4))
                    tmpRec.Txsit19TaxRateB = CDbl(QSSHPNET.COMPToVar(New String(sHPInt.Txsit19TaxRateB), 4))
                    ' COMP3ToVar takes both 5 and 2, the same pair given to VarToCOMP3 when
                    ' writing.
                    tmpRec.Txsit19Exempt = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit19Exempt), 5, 2))
                    tmpRec.Txsit19Credit = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit19Credit), 5, 2))
                    tmpRec.Txsit19AddtlAmt1 = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit19AddtlAmt1), 5, 2))
                    tmpRec.Txsit19AddtlAmt2 = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit19AddtlAmt2), 5, 2))
                    tmpRec.Txsit19AddtlAmt3 = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit19AddtlAmt3), 5, 2))
                End If
                ' Tag and ExtraData on the result are new empty objects, not copies of Me's.
                FromString = tmpRec
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function


        ''' <summary>
        ''' obj is not read. The string is built from this instance's own fields through AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' The returned TXSIT19 is a structure, so it is boxed into the interface, and later
            ' changes made through that reference stay on the boxed copy.
            Return FromString(str, DataFormatString)
        End Function


        ''' <summary>
        ''' 66-character layout. With VB's default sequential layout, declaration order sets each
        ''' field's offset.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Txsit19EffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Txsit19AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Txsit19AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Txsit19Comment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Txsit19TaxRateA() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Txsit19TaxRateB() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Txsit19Exempt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Txsit19Credit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Txsit19AddtlAmt1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Txsit19AddtlAmt2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Txsit19AddtlAmt3() As Char


            ''' <summary>
            ''' Copies the structure into unmanaged memory, where chars become ANSI bytes, then
            ''' copies those bytes into arr. The memory is freed in Finally even if a copy fails,
            ''' and the bytes are then turned back into text one character per byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' arr holds exactly size bytes, 66 for this layout.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As HPStruct

                Try
                    Dim nSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character in the system ANSI code
                    ' page, plus a terminating null. This matches the one-byte-per-character Chr
                    ' conversion used when writing. PtrToStructure then reads Marshal.SizeOf(Me)
                    ' bytes, so a shorter str is first padded with spaces to that length: 66
                    ' characters for this layout.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nSize)))
                    ' PtrToStructure reads only the first nSize bytes, so characters beyond
                    ' position 66 in a longer str are ignored.
                    Dim hpClass As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return hpClass
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' Works like the QDBI version, but sized by sHPInt, so Nothing gives 66 spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim length As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(Space(1), length)
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Gives two bytes per character, so 66 characters would become 132 bytes, twice the
            ''' marshalled size.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure


        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' 102-character layout: the same eleven fields in the same order, with wider dates,
            ''' AuditId, rates and amounts than HPStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit19EffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit19AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit19AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Txsit19Comment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Txsit19TaxRateA() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Txsit19TaxRateB() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit19Exempt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit19Credit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit19AddtlAmt1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit19AddtlAmt2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit19AddtlAmt3() As Char


            ''' <summary>
            ''' Follows the same marshalling steps as HPStruct.AsString, producing 102 characters
            ''' for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSIT19.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

End Class
