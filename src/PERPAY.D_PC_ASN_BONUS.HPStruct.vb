' Parses one fixed-width text record into the fields of D_PC_ASN_BONUS, choosing between two byte
' layouts by a format name. HPStruct (150 bytes) and QDBIStruct (122 bytes) describe those layouts
' as runs of fixed-size character arrays. Their FromString copies the padded text into unmanaged
' memory and lets the marshaler cut it into fields, and their AsString does the reverse, turning
' each byte back into one character. The public FromString keeps the parsed layout in sHPInt or
' sQDBIInt, then converts each raw field with a helper matched to that field's encoding. Failures
' inside these methods show a message box and are rethrown as ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Partial Public Class PERPAY
    Partial Public Structure D_PC_ASN_BONUS : Implements IMasterfileRetriever
        ''' <summary>
        ''' Sequential layout of the 150-byte HP record. The structure has no StructLayout or
        ''' CharSet attribute, so each Char element marshals as one ANSI byte, and each field's
        ''' SizeConst is its width in bytes.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Offsets in the HP record run in declaration order: EobDiSsn 0-1, EobSsn0 2, EobSsn
            ''' 3-11, EobYear 12-13, EobSeqNo 14-15, EobDistNo 16-17. Inserting, removing or
            ''' resizing a field moves every later offset and changes the record length.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend EobDiSsn() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend EobSsn0() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)> Friend EobSsn() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EobYear() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EobSeqNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EobDistNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend EobSsn20() As Char
            ''' <summary>
            ''' The second key group repeats the shape of the first: EobSsn20 at 18, EobSsn2 19-27,
            ''' EobYearNo 28-29, EobSeqNo2 30-31, then EobDetSeqNo 32-33.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend EobSsn2() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EobYearNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EobSeqNo2() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EobDetSeqNo() As Char
            ''' <summary>
            ''' EobAuditDate 34-37, EobAuditTime 38-41 and EobAuditId 42-45. The date and time are
            ''' read with COMPToVBDate and COMPToVar rather than as text.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend EobAuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend EobAuditTime() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend EobAuditId() As Char
            ''' <summary>
            ''' Character fields run from EobBonusCode at 46 to EobPayBonusCode ending at 75, with
            ''' the four one-byte flags at 60 to 63.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend EobBonusCode() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend EobBonusType() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend EobRule() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend EobProrateFlag() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend EobUseFteFlag() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend EobPayrollLoadFlag() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend EobDPFlag() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend EobFlagsRfu() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend EobPayBonusCode() As Char
            ''' <summary>
            ''' EobLevel 76-77 is read with COMPToVar. EobPercent 78-81 and the three 6-byte amounts
            ''' at 82, 88 and 94 are read with COMP3ToVar.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EobLevel() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend EobPercent() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> Friend EobAmount() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> Friend EobProjection() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> Friend EobPayrollAmount() As Char
            ''' <summary>
            ''' The 50-byte EobRfu at offset 100 ends the record, so 100 + 50 gives the 150 bytes
            ''' that Marshal.SizeOf returns for this structure.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)> Friend EobRfu() As Char
            ''' <summary>
            ''' Serializes this structure back to its fixed-width text. It marshals the fields into
            ''' a buffer of exactly SizeOf bytes and maps each byte to one character, so the result
            ''' is always 150 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim rtn As String
                    Dim stSize As Integer
                    Dim aByteArray() As Byte
                    Dim ptrMem As IntPtr
                    ' The size comes from the marshaled layout, not from the managed fields, so it
                    ' stays 150 whatever the arrays currently hold.
                    stSize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim aByteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    ptrMem = Runtime.InteropServices.Marshal.AllocHGlobal(stSize)
                    Try
                        ' StructureToPtr writes each Char array as ANSI bytes at its fixed offset
                        ' in the unmanaged block.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrMem, True)
                        Runtime.InteropServices.Marshal.Copy(ptrMem, aByteArray, 0, stSize)
                        ' The memory is freed after Copy has moved the bytes into aByteArray, or
                        ' when StructureToPtr or Copy throws.
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptrMem)
                    End Try
                    ' ByteArrayToString turns byte n into Chr(n), giving one character per byte.
                    ' The result therefore lines up with the positions that FromString expects.
                    rtn = ByteArrayToString(aByteArray)
                    Return rtn
                Catch ex As System.Exception
                    ' The dialog blocks until dismissed. The caller then receives a new
                    ' ApplicationException whose text embeds the original message and stack trace.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds a new HPStruct from text. Me is used only for its size and type, so the
            ''' fields of the instance it is called on do not affect the result. The caller assigns
            ''' the returned copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim stSize As Integer
                    Dim ptrMem As IntPtr
                    Dim retStruct As HPStruct
                    stSize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A shorter str is padded with spaces to the layout size, because PtrToStructure
                    ' reads Marshal.SizeOf bytes from this buffer. The buffer holds the ANSI bytes of
                    ' str plus a terminator. On a single-byte code page each character becomes one
                    ' byte, so a field's position in str equals its offset in the record.
                    ptrMem = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(stSize)))
                    ' PtrToStructure reads only the first 150 bytes. Characters past that length
                    ' in a longer str are ignored, and each field gets its slice, for example
                    ' bytes 3-11 for EobSsn.
                    retStruct = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(ptrMem, Me.GetType), HPStruct)
                    ' The unmanaged copy of str is released once the marshaler has filled the
                    ' managed arrays.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptrMem)
                    Return retStruct
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Converts marshaled bytes to a string with one character per byte, using VB Chr.
            ''' Bytes 0-127 map to the same ASCII characters, and higher bytes go through the
            ''' current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim stSize As Integer
                    ' The size comes from the shared sHPInt layout because this method is Shared
                    ' and has no instance of its own to measure.
                    stSize = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a blank record of full length, 150 spaces, rather
                        ' than an empty string.
                        Return New [String](Chr(32), stSize)
                    Else
                        Dim sbuilder As System.Text.StringBuilder = New System.Text.StringBuilder
                        Dim b As Byte
                        For Each b In byteArray
                            sbuilder.Append(Chr(b))
                        Next
                        Return sbuilder.ToString
                    End If
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Sequential layout of the 122-byte QDBI record, again one ANSI byte per Char.
            ''' EobDiSsn is 3 bytes here against 2 in HP, and there is no EobSsn0, second key group
            ''' or EobRfu.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> Friend EobDiSsn As Char()
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)> Friend EobSsn As Char()
            ''' <summary>
            ''' QDBI offsets: EobYear 12-15, EobSeqNo 16-17, EobDetSeqNo 18-19, then the three
            ''' 8-byte audit fields at 20, 28 and 36.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend EobYear() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EobSeqNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend EobDetSeqNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EobAuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EobAuditTime() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend EobAuditId() As Char
            ''' <summary>
            ''' From EobBonusCode at 44 to EobPayBonusCode ending at 73, the character fields keep
            ''' their HP widths. Only their offsets shift.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend EobBonusCode() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend EobBonusType() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend EobRule() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend EobProrateFlag() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend EobUseFteFlag() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend EobPayrollLoadFlag() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend EobDPFlag() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend EobFlagsRfu() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend EobPayBonusCode() As Char
            ''' <summary>
            ''' EobLevel 74-77, EobPercent 78-85, then the three 12-character amounts at 86, 98 and
            ''' 110. Each numeric field here is twice as wide as its HP counterpart, for example 12
            ''' characters against 6 bytes for EobAmount.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend EobLevel() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend EobPercent() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> Friend EobAmount() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> Friend EobProjection() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)> Friend EobPayrollAmount() As Char
            ''' <summary>
            ''' Same byte-for-character serialization as in HPStruct, producing 122 characters for
            ''' this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim rtn As String
                    Dim stSize As Integer
                    Dim aByteArray() As Byte
                    Dim ptrMem As IntPtr
                    stSize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim aByteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    ptrMem = Runtime.InteropServices.Marshal.AllocHGlobal(stSize)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrMem, True)
                        Runtime.InteropServices.Marshal.Copy(ptrMem, aByteArray, 0, stSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptrMem)
                    End Try
                    rtn = ByteArrayToString(aByteArray)
                    Return rtn
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds a new QDBIStruct from text. Me supplies only the size and type, and the
            ''' caller keeps the returned copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim stSize As Integer
                    Dim ptrMem As IntPtr
                    Dim retStruct As QDBIStruct
                    stSize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ptrMem = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(stSize)))
                    ' As in the HP layout, a shorter str is first padded with spaces to the record
                    ' length, here 122 characters.
                    retStruct = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(ptrMem, Me.GetType), QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptrMem)
                    Return retStruct
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same byte-to-character mapping as in HPStruct. The blank record for a Nothing array
            ''' is sized from sQDBIInt, so it is 122 spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim stSize As Integer
                    stSize = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New [String](Chr(32), stSize)
                    Else
                        Dim sbuilder As System.Text.StringBuilder = New System.Text.StringBuilder
                        Dim b As Byte
                        For Each b In byteArray
                            sbuilder.Append(Chr(b))
                        Next
                        Return sbuilder.ToString
                    End If
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Parses str in the layout named by DataFormatString and returns a new D_PC_ASN_BONUS. It
        ''' first refreshes the shared sQDBIInt or sHPInt with the raw fields, then converts each
        ''' field into rtn. Any helper failure is caught here, so an error in an inner FromString
        ''' shows two message boxes before the caller sees the exception.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PC_ASN_BONUS
            Try
                ' Fields that a branch does not assign keep whatever the constructor sets for this
                ' argument. The QDBI branch leaves EobSsn0, EobSsn20 and EobRfu this way.
                Dim rtn As New D_PC_ASN_BONUS(Nothing)
                ' The match is case-insensitive and ignores surrounding spaces, so " qdbi "
                ' selects QDBI. Any other value, including an empty one, takes the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record is stored in sQDBIInt, not a local. Later reads of
                        ' that field see this record until the next parse replaces it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        rtn.EobDiSsn = DeflateString(sQDBIInt.EobDiSsn, 2, "0", True)
                        rtn.EobSsn = HPUnsignedNumToVar(sQDBIInt.EobSsn, 0)
                        rtn.EobYear = QDBIYearToVBStr(sQDBIInt.EobYear, "XX")
                        rtn.EobSeqNo = HPStrToVBStr(sQDBIInt.EobSeqNo)
                        ' The QDBI layout has no district, second SSN, year-number or second
                        ' sequence fields. These four values are filled from the same raw fields
                        ' and helpers as EobDiSsn, EobSsn, EobYear and EobSeqNo.
                        rtn.EobDistNo = DeflateString(sQDBIInt.EobDiSsn, 2, "0", True)
                        rtn.EobSsn2 = HPUnsignedNumToVar(sQDBIInt.EobSsn, 0)
                        rtn.EobYearNo = QDBIYearToVBStr(sQDBIInt.EobYear, "XX")
                        rtn.EobSeqNo2 = HPStrToVBStr(sQDBIInt.EobSeqNo)
                        rtn.EobDetSeqNo = HPStrToVBStr(sQDBIInt.EobDetSeqNo)
                        rtn.EobAuditDate = HPUnsignedNumToVBDate(sQDBIInt.EobAuditDate)
                        rtn.EobAuditTime = HPUnsignedNumToVar(sQDBIInt.EobAuditTime, 0)
                        rtn.EobAuditId = HPStrToVBStr(sQDBIInt.EobAuditId)
                        rtn.EobBonusCode = HPStrToVBStr(sQDBIInt.EobBonusCode)
                        rtn.EobBonusType = HPStrToVBStr(sQDBIInt.EobBonusType)
                        rtn.EobRule = HPStrToVBStr(sQDBIInt.EobRule)
                        rtn.EobProrateFlag = HPStrToVBStr(sQDBIInt.EobProrateFlag)
                        rtn.EobUseFteFlag = HPStrToVBStr(sQDBIInt.EobUseFteFlag)
                        rtn.EobPayrollLoadFlag = HPStrToVBStr(sQDBIInt.EobPayrollLoadFlag)
                        rtn.EobDPFlag = HPStrToVBStr(sQDBIInt.EobDPFlag)
                        rtn.EobFlagsRfu = HPStrToVBStr(sQDBIInt.EobFlagsRfu)
                        rtn.EobPayBonusCode = HPStrToVBStr(sQDBIInt.EobPayBonusCode)
                        rtn.EobLevel = HPUnsignedNumToVar(sQDBIInt.EobLevel, 0)
                        ' The numeric text fields go through QDBISignedNumToVar. The second
                        ' argument is 4 for EobPercent and 2 for the three amount fields, matching
                        ' the last argument the HP branch passes to COMP3ToVar for the same
                        ' fields.
                        rtn.EobPercent = QDBISignedNumToVar(sQDBIInt.EobPercent, 4)
                        rtn.EobAmount = QDBISignedNumToVar(sQDBIInt.EobAmount, 2)
                        rtn.EobProjection = QDBISignedNumToVar(sQDBIInt.EobProjection, 2)
                        rtn.EobPayrollAmount = QDBISignedNumToVar(sQDBIInt.EobPayrollAmount, 2)
                    Case Else
                        ' Every other format name parses the 150-byte HP record into the shared
                        ' sHPInt and reads all of its fields, including both key groups and
                        ' EobRfu.
                        sHPInt = sHPInt.FromString(str)
                        rtn.EobDiSsn = HPStrToVBStr(sHPInt.EobDiSsn)
                        ' EobSsn0 and EobSsn20 are single bytes converted with HPUnsignedNumToVar.
                        ' Each sits directly before the 9-byte SSN field of its key group.
                        rtn.EobSsn0 = HPUnsignedNumToVar(sHPInt.EobSsn0, 0)
                        rtn.EobSsn = HPUnsignedNumToVar(sHPInt.EobSsn, 0)
                        rtn.EobYear = HPStrToVBStr(sHPInt.EobYear)
                        rtn.EobSeqNo = HPStrToVBStr(sHPInt.EobSeqNo)
                        rtn.EobDistNo = HPStrToVBStr(sHPInt.EobDistNo)
                        rtn.EobSsn20 = HPUnsignedNumToVar(sHPInt.EobSsn20, 0)
                        rtn.EobSsn2 = HPUnsignedNumToVar(sHPInt.EobSsn2, 0)
                        rtn.EobYearNo = HPStrToVBStr(sHPInt.EobYearNo)
                        rtn.EobSeqNo2 = HPStrToVBStr(sHPInt.EobSeqNo2)
                        rtn.EobDetSeqNo = HPStrToVBStr(sHPInt.EobDetSeqNo)
                        ' The HP audit date, audit time and level are converted with the COMP
                        ' helpers. The QDBI branch reads the same fields through
                        ' HPUnsignedNumToVBDate and HPUnsignedNumToVar instead.
                        rtn.EobAuditDate = COMPToVBDate(sHPInt.EobAuditDate)
                        rtn.EobAuditTime = COMPToVar(sHPInt.EobAuditTime, 0)
                        rtn.EobAuditId = HPStrToVBStr(sHPInt.EobAuditId)
                        rtn.EobBonusCode = HPStrToVBStr(sHPInt.EobBonusCode)
                        rtn.EobBonusType = HPStrToVBStr(sHPInt.EobBonusType)
                        rtn.EobRule = HPStrToVBStr(sHPInt.EobRule)
                        rtn.EobProrateFlag = HPStrToVBStr(sHPInt.EobProrateFlag)
                        rtn.EobUseFteFlag = HPStrToVBStr(sHPInt.EobUseFteFlag)
                        rtn.EobPayrollLoadFlag = HPStrToVBStr(sHPInt.EobPayrollLoadFlag)
                        rtn.EobDPFlag = HPStrToVBStr(sHPInt.EobDPFlag)
                        rtn.EobFlagsRfu = HPStrToVBStr(sHPInt.EobFlagsRfu)
                        rtn.EobPayBonusCode = HPStrToVBStr(sHPInt.EobPayBonusCode)
                        rtn.EobLevel = COMPToVar(sHPInt.EobLevel, 0)
                        ' COMP3ToVar takes two counts after the raw bytes: 3 and 4 for the 4-byte
                        ' percent, and 9 and 2 for each 6-byte amount.
                        rtn.EobPercent = COMP3ToVar(sHPInt.EobPercent, 3, 4)
                        rtn.EobAmount = COMP3ToVar(sHPInt.EobAmount, 9, 2)
                        rtn.EobProjection = COMP3ToVar(sHPInt.EobProjection, 9, 2)
                        rtn.EobPayrollAmount = COMP3ToVar(sHPInt.EobPayrollAmount, 9, 2)
                        ' EobRfu is copied as text only in this branch, since the QDBI layout has
                        ' no matching field.
                        rtn.EobRfu = HPStrToVBStr(sHPInt.EobRfu)
                End Select
                Return rtn
            Catch ex As System.Exception
                ' This handler also catches ApplicationException raised by the inner FromString or
                ' by a helper, and wraps it again with the Public FromString prefix.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PC_ASN_BONUS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Interface entry point for parsing. The returned D_PC_ASN_BONUS is a structure, so
        ''' returning it as IMasterfileRetriever boxes a copy.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Interface entry point for serializing. The text comes from this instance's AsString for
        ''' the given format name.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

    End Structure
End Class
