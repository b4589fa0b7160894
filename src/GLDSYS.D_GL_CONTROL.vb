' Converts one record between the fields of D_GL_CONTROL and a fixed-length character string, in
' one of two layouts picked by a format name: "QDBI", or for any other name the 130-character
' layout of the nested HPStruct. Both directions go through a Shared scratch structure, sQDBIInt
' or sHPInt. AsString fills that structure field by field with QSSHPNET encoders and then flattens
' it to a string. FromString parses the string into that structure and decodes each field into a
' new D_GL_CONTROL. Every Catch block shows a message box, then rethrows as an
' ApplicationException carrying the message and stack trace text.
#Region "Imports"

Imports LorroZo.TELTANORNetBase
Imports System.Text
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

#End Region

Partial Public Class GLDSYS
#Region "Account Control Data Definitions"

    Partial Public Structure D_GL_CONTROL
        Implements IMasterfileRetriever
        'KSD=GL1
        'CRC=NULL0
        'ACCESS=RANDOM

#Region "BPI File String Structure Format"

        ' 001IDX       GL_CONTROL                ,1,4096,TX
        ' 001ELE       RefDist                   ,C, 2
        ' 002ELE       RefYear                   ,C, 2
        ' 003ELE       Code                      ,C, 2
        ' 004ELE       No                        ,C, 6
        ' 005ELE       DiNo                      ,C, 2
        ' 006ELE       YrNo                      ,C, 2
        ' 007ELE       TransCode                 ,C, 2
        ' 008ELE       Acctclass                 ,Cb,40
        ' 009ELE       Amount                    ,PD, 8
        ' 010ELE       Desc                      ,C,30
        ' 011ELE       TransSeq                  ,C, 2
        ' 012ELE       ArFlag                    ,C, 1
        ' 013ELE       MiscFlag                  ,C, 1
        ' 014ELE       Rfu                       ,C,30


#End Region

#Region "Standard Subroutines"

        ''' <summary>
        ''' Fourteen fixed-width character arrays in the same order and widths as the layout comment
        ''' above. Structures marshal as ANSI by default, so each Char becomes one byte and the
        ''' record is 130 bytes. Declaration order fixes the offsets, for example RefDist 0-1, No
        ''' 6-11, Acctclass 18-57, Amount 58-65, Desc 66-95, TransSeq 96-97 and Rfu 100-129.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend RefDist() As Char         'OcxString * 2
            <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend RefYear() As Char         'OcxString * 2
            <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend Code() As Char         'OcxString * 2
            <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> Friend No() As Char         'OcxString * 6
            <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend DiNo() As Char         'OcxString * 2
            <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend YrNo() As Char         'OcxString * 2
            <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend TransCode() As Char         'OcxString * 2
            <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=40)> Friend Acctclass() As Char         'OcxString * 40
            ''' <summary>
            ''' Holds the 8 raw characters that VarToCOMP3 produces for the packed-decimal Amount
            ''' element. It is not text, so it must stay exactly 8 characters to keep Desc and later
            ''' fields at their offsets.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend Amount() As Char         'OcxString * 8
            <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Friend Desc() As Char         'OcxString * 30
            <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend TransSeq() As Char         'OcxString * 2
            <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend ArFlag() As Char         'OcxString * 1
            <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend MiscFlag() As Char         'OcxString * 1
            <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Friend Rfu() As Char         'OcxString * 30

            ''' <summary>
            ''' Flattens this structure to a string with one character per marshalled byte. It is
            ''' the inverse of FromString for characters that survive the ANSI conversion.
            ''' </summary>
            Friend Function AsString() As String
                Dim ByteArray() As Byte
                Dim Length As Integer

                Try
                    ' SizeOf reports the unmanaged size, 130 here, not the managed size, so the
                    ' buffer and byte array match the record exactly.
                    Length = Marshal.SizeOf(Me)
                    ReDim ByteArray(Marshal.SizeOf(Me) - 1)

                    ' The unmanaged buffer is released in the Finally block, so a failure in
                    ' StructureToPtr or Copy does not leave it allocated.
                    Dim ptrBuf As IntPtr = Marshal.AllocHGlobal(Length)
                    Try
                        ' Writes each Char array into the buffer at its offset as ANSI bytes,
                        ' giving the flat record image that is then copied out byte by byte.
                        Marshal.StructureToPtr(Me, ptrBuf, True)
                        Marshal.Copy(ptrBuf, ByteArray, 0, Length)
                    Finally
                        Marshal.FreeHGlobal(ptrBuf)
                    End Try

                    ' ByteArrayToString turns each byte into one character through Chr, so a
                    ' 130-byte image yields a 130-character string.
                    Return ByteArrayToString(ByteArray)
                Catch ex As Exception
                    ' When this runs inside public AsString, that caller's Catch shows a second
                    ' message box and wraps this exception again, so one failure produces two
                    ' dialogs.
                    MsgBox("Error in Internal " +
                                    "AsString.  Class>GLDSYS and structure>D_GL_CONTROL.  " +
                                    "message>" + ex.Message.ToString + "<" +
                                    "stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal " +
                                    "AsString.  Class>GLDSYS and structure>D_GL_CONTROL.  " +
                                    "message>" + ex.Message.ToString + "<" +
                                    "stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Shorter input is first padded with spaces to a full record, 130 characters for
            ''' HPStruct, because PtrToStructure reads SizeOf bytes from the ANSI copy of str.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try
                    ' Length is the full record width, used to pad short input so that
                    ' PtrToStructure never reads past the end of the copied string.
                    Dim Length As Integer = Marshal.SizeOf(Me)

                    ' StringToHGlobalAnsi copies the string into unmanaged memory as one byte per
                    ' character. PadRight never shortens, so longer input is passed whole, and
                    ' only its first Length bytes are read. A Nothing string is passed through
                    ' unpadded.
                    Dim ptrBuf As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Length)))
                    Dim obj As Object
                    ' Builds a new HPStruct from the bytes rather than changing Me. Callers must
                    ' therefore use the return value, as public FromString does by assigning it
                    ' back to sHPInt.
                    obj = Marshal.PtrToStructure(ptrBuf, Me.GetType)
                    Dim myStruct As HPStruct = DirectCast(obj, HPStruct)
                    ' The buffer is freed only after PtrToStructure has copied everything it needs
                    ' into the managed structure.
                    Marshal.FreeHGlobal(ptrBuf)

                    Return myStruct
                Catch ex As Exception
                    MsgBox("Error in Internal " +
                                    "FromString.  Class>GLDSYS and structure>D_GL_CONTROL.  " +
                                    "message>" + ex.Message.ToString + "<" +
                                    "stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal " +
                                    "FromString.  Class>GLDSYS and structure>D_GL_CONTROL.  " +
                                    "message>" + ex.Message.ToString + "<" +
                                    "stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Builds one character per byte. It is Shared, so it reads the record size from the
            ''' Shared sHPInt instead of an instance.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Dim StructHPSize As Integer

                Try
                    ' The size is needed only for the Nothing case, to return a blank record of
                    ' full width.
                    StructHPSize = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing = True Then
                        ' A missing byte array becomes a string of spaces as long as the record,
                        ' for example 130 spaces, so callers still get a fixed-width value.
                        Return New String(Space(1), StructHPSize)
                    Else
                        Dim sb As New System.Text.StringBuilder()
                        ' Chr maps byte values below 128 to the same ASCII character, so plain
                        ' text fields come back unchanged.
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next

                        Return sb.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " +
                                            "Class>GLDSYS and structure>D_GL_CONTROL.  " +
                                            "message>" + ex.Message.ToString + "<" +
                                            "stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  " +
                                            "Class>GLDSYS and structure>D_GL_CONTROL.  " +
                                            "message>" + ex.Message.ToString + "<" +
                                            "stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two little-endian bytes per character with no byte order
            ''' mark. A 130-character string would give 260 bytes, so this is not the inverse of
            ''' ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " +
                                    "Class>GLDSYS and structure>D_GL_CONTROL.  " +
                                    "message>" + ex.Message.ToString + "<" +
                                    "stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  " +
                                    "Class>GLDSYS and structure>D_GL_CONTROL.  " +
                                    "message>" + ex.Message.ToString + "<" +
                                    "stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        '---------------------------------------------------------------

        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            'convert the file data to a fixed length non-comma delimted string

            Dim OutString As String

            Dim DataFormat As String


            ' Trimming and upper-casing make " qdbi " select the QDBI layout. Any other text,
            ' including an empty string, selects the HP layout in the Else branch.
            DataFormat = Trim(UCase(DataFormatString))

            ' The QDBI layout differs from the HP one. It widens RefDist and DiNo to 3, RefYear to
            ' 4 and Acctclass to 50, omits YrNo, TransCode and Rfu, and adds the three Audit
            ' fields.
            If DataFormat = "QDBI" Then
                Try
                    ' The With block writes straight into the Shared sQDBIInt, so every conversion
                    ' overwrites it. Two conversions that interleave would mix their fields.
                    With LorroZo.Databases.GLDSYS.D_GL_CONTROL.sQDBIInt
                        If RefDist Is Nothing = False Then
                            ' Each string field follows the same rule: a Nothing value is replaced
                            ' by spaces of the target width, so the encoders always receive text.
                            ' Here RefDist is padded to 3 and passed to InflateString with the
                            ' fill character "0".
                            .RefDist = QSSHPNET.InflateString(RefDist.PadRight(3), 3, "0", False)
                        Else
                            .RefDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If

                        If RefYear Is Nothing = False Then
                            ' RefYear is padded to 4 characters and converted with the "XXXX"
                            ' pattern. The HP layout keeps it at 2 characters as plain text.
                            .RefYear = QSSHPNET.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX")
                        Else
                            .RefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If

                        If Code Is Nothing = False Then
                            .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2)
                        Else
                            .Code = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If No Is Nothing = False Then
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If

                        If DiNo Is Nothing = False Then
                            .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False)
                        Else
                            .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If

                        ' Acctclass gets 50 positions here against 40 in the HP branch, so values
                        ' longer than 40 can only fit this layout.
                        If Acctclass Is Nothing = False Then
                            .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50)
                        Else
                            .Acctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If

                        ' Amount is encoded with 13 digits, 2 of them decimals, the same precision
                        ' the HP branch gives VarToCOMP3. Only the target encoding differs.
                        .Amount = QSSHPNET.VarToQDBISignedNum(Amount, 13, 2)

                        If Desc Is Nothing = False Then
                            .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30)
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        ' TransSeq is an unsigned number of 4 digits with no decimals here, while
                        ' the HP branch stores it as COMP.
                        .TransSeq = QSSHPNET.VarToHPUnsignedNum(TransSeq, 4, 0)

                        If ArFlag Is Nothing = False Then
                            .ArFlag = QSSHPNET.VBStrToHPStr(ArFlag.PadRight(1), 1)
                        Else
                            .ArFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If MiscFlag Is Nothing = False Then
                            .MiscFlag = QSSHPNET.VBStrToHPStr(MiscFlag.PadRight(1), 1)
                        Else
                            .MiscFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' The Audit fields exist only in this layout. The HP branch never writes
                        ' them, and HP parsing never sets them.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)

                        If AuditId Is Nothing = False Then
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)

                        ' Flattens the filled Shared structure. The result goes to OutString,
                        ' which the single Return at the end hands back.
                        OutString = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public " +
                                    "AsString.  Class>GLDSYS and structure>D_GL_CONTROL.  " +
                                    "message>" + ex.Message.ToString + "<" +
                                    "stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public " +
                                    "AsString.  Class>GLDSYS and structure>D_GL_CONTROL.  " +
                                    "message>" + ex.Message.ToString + "<" +
                                    "stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP layout follows HPStruct exactly. For example, RefDist "5" becomes "5
                    ' " through PadRight(2) before VBStrToHPStr receives it with width 2.
                    With LorroZo.Databases.GLDSYS.D_GL_CONTROL.sHPInt

                        ' PadRight only lengthens, so a value longer than its slot reaches
                        ' VBStrToHPStr at full length, and how it is fitted depends on that
                        ' encoder.
                        If RefDist Is Nothing = False Then
                            .RefDist = QSSHPNET.VBStrToHPStr(RefDist.PadRight(2), 2)
                        Else
                            .RefDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If RefYear Is Nothing = False Then
                            .RefYear = QSSHPNET.VBStrToHPStr(RefYear.PadRight(2), 2)
                        Else
                            .RefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If Code Is Nothing = False Then
                            .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2)
                        Else
                            .Code = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If No Is Nothing = False Then
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If

                        If DiNo Is Nothing = False Then
                            .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If YrNo Is Nothing = False Then
                            .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2)
                        Else
                            .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If TransCode Is Nothing = False Then
                            .TransCode = QSSHPNET.VBStrToHPStr(TransCode.PadRight(2), 2)
                        Else
                            .TransCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If Acctclass Is Nothing = False Then
                            .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40), 40)
                        Else
                            .Acctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If

                        ' Packs Amount as COMP-3 with 13 digits and 2 decimals into the
                        ' 8-character Amount slot.
                        .Amount = QSSHPNET.VarToCOMP3(Amount, 13, 2)

                        If Desc Is Nothing = False Then
                            .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30)
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        ' TransSeq becomes a COMP value for up to 4 digits with no decimals,
                        ' stored in the 2-character TransSeq slot.
                        .TransSeq = QSSHPNET.VarToCOMP(TransSeq, 4, 0)

                        If ArFlag Is Nothing = False Then
                            .ArFlag = QSSHPNET.VBStrToHPStr(ArFlag.PadRight(1), 1)
                        Else
                            .ArFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If MiscFlag Is Nothing = False Then
                            .MiscFlag = QSSHPNET.VBStrToHPStr(MiscFlag.PadRight(1), 1)
                        Else
                            .MiscFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Rfu is written only in this layout, as 30 characters, or 30 spaces when
                        ' it is Nothing.
                        If Rfu Is Nothing = False Then
                            .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(30), 30)
                        Else
                            .Rfu = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        ' Marshals the Shared sHPInt into its 130-character form, as described for
                        ' HPStruct.AsString.
                        OutString = sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public " +
                                    "AsString.  Class>GLDSYS and structure>D_GL_CONTROL.  " +
                                    "message>" + ex.Message.ToString + "<" +
                                    "stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public " +
                                    "AsString.  Class>GLDSYS and structure>D_GL_CONTROL.  " +
                                    "message>" + ex.Message.ToString + "<" +
                                    "stacktrace>" + ex.StackTrace.ToString)
                End Try

            End If

            Return OutString
        End Function

        ''' <summary>
        ''' Builds and returns a new D_GL_CONTROL and leaves this instance unchanged, so callers
        ''' must use the result. Parsing also overwrites the Shared scratch structure of the chosen
        ''' layout.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_GL_CONTROL
            'Convert the Fixed Length non-comma delimited string into a structure.

            Dim TempFile As D_GL_CONTROL
            Dim DataFormat As String


            Try
                ' Fields that the chosen branch does not decode keep whatever this constructor
                ' sets. The HP branch leaves the Audit fields untouched, and the QDBI branch
                ' leaves Rfu untouched.
                TempFile = New D_GL_CONTROL(Nothing)

                ' The same normalisation as in AsString, so a given format name picks the same
                ' layout in both directions.
                DataFormat = Trim(UCase(DataFormatString))


                If DataFormat = "QDBI" Then
                    ' The parsed structure is stored back into the Shared field, because
                    ' FromString returns a new value instead of filling the one it is called on.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' RefDist is taken back down to 2 characters from the 3-character QDBI slot
                    ' with the "0" fill, reversing the widening done in AsString.
                    TempFile.RefDist = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                    TempFile.RefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                    TempFile.Code = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
                    TempFile.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
                    TempFile.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                    TempFile.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                    TempFile.TransCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
                    TempFile.Acctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Acctclass))
                    ' QDBISignedNumToVar decodes with 2 decimals, and CDbl turns the result into a
                    ' Double before it is stored in Amount.
                    TempFile.Amount = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Amount), 2))
                    TempFile.Desc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Desc))
                    TempFile.TransSeq = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TransSeq), 0)
                    TempFile.ArFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ArFlag))
                    TempFile.MiscFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlag))
                    ' The Audit fields are recovered only from QDBI input, using the decoders that
                    ' match their encoders in AsString.
                    TempFile.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    TempFile.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    TempFile.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                Else
                    ' Short input is padded to 130 characters inside HPStruct.FromString, so
                    ' missing trailing fields decode from spaces.
                    sHPInt = sHPInt.FromString(str)
                    TempFile.RefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDist))
                    TempFile.RefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYear))
                    TempFile.Code = QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
                    TempFile.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
                    TempFile.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                    TempFile.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
                    TempFile.TransCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.TransCode))
                    TempFile.Acctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.Acctclass))
                    ' Decodes the 8-character packed Amount with the same 13 digits and 2 decimals
                    ' used when it was encoded.
                    TempFile.Amount = QSSHPNET.COMP3ToVar(New String(sHPInt.Amount), 13, 2)
                    TempFile.Desc = QSSHPNET.HPStrToVBStr(New String(sHPInt.Desc))
                    ' COMPToVar reads the 2-character binary TransSeq with no decimal places,
                    ' reversing VarToCOMP.
                    TempFile.TransSeq = QSSHPNET.COMPToVar(New String(sHPInt.TransSeq), 0)
                    TempFile.ArFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.ArFlag))
                    TempFile.MiscFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlag))
                    TempFile.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                End If

                ' TempFile is a value type, so the caller receives its own copy.
                Return TempFile
            Catch ex As Exception
                ' Any failure while parsing or decoding shows a dialog here. If
                ' HPStruct.FromString failed first, its own dialog has already appeared.
                MsgBox("Error in Public " +
                                "FromString.  Class>GLDSYS and structure>D_GL_CONTROL.  " +
                                "message>" + ex.Message.ToString + "<" +
                                "stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public " +
                                "FromString.  Class>GLDSYS and structure>D_GL_CONTROL.  " +
                                "message>" + ex.Message.ToString + "<" +
                                "stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Formats the instance this is called on with AsString. The obj argument is not read.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new record parsed by FromString. Returning it as IMasterfileRetriever boxes
        ''' the structure.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#End Region

    End Structure

#End Region

End Class
