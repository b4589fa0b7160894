' Turns one fixed-width text record into an M_RCA_DI_GROUP value, reading it in one of two byte
' layouts chosen by a format string. The public FromString sends "QDBI" text into the private
' QDBIStruct and any other text into the private HPStruct. Each layout marshals the string through
' unmanaged memory so that every Char array field takes its fixed slice, and the public method
' then converts each slice into the matching public field with a QSSHPNET helper. The parsed
' layout is kept in sQDBIInt or sHPInt, which every call overwrites, and the IMasterfileRetriever
' members route through FromString and AsString. Failures show a message box and are rethrown as
' an ApplicationException carrying the same text.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Partial Public Class RETSYS
    Partial Public Structure M_RCA_DI_GROUP
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''CHANGED FROM OCCURS 10 TIMES, X(02 ) 09/07/01

        
        'UPGRADE_WARNING: Fixed-length string size must fit in the buffer. Click for Low requirements. 1.0.1187.24352 decreased fixed Size of Variable: 'MrdgStrsAc58Pc' within Structure: 'sStruct'.

        'UPGRADE_INFO (#1016): MrdgQDBI Type was added for use in QDBIServers
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, pack:=8)> _
        Private Structure HPStruct
            ''' <summary>
            ''' HPStruct lays its fields out in declaration order, and with CharSet.Ansi each Char
            ''' of a ByValArray marshals to one byte. A field of SizeConst n therefore takes exactly
            ''' n bytes, and Pack 8 adds no gaps between these byte-sized members. The second number
            ''' in each trailing comment is the running byte offset: DI NO is bytes 0-1, GROUP is
            ''' 2-3, and the unit codes start at 4 and 8. Resizing or reordering any field moves
            ''' every later slice.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgDiNo() As Char '+2^0^2^T03^DI NO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgGroup() As Char '+2^2^2^T03^GROUP
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdgStrsUnitCode() As Char '+2^4^4^T04^00 UNIT CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdgPersUnitCode() As Char '+2^8^4^T04^02 UNIT CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrdgPersOfficeCode() As Char '+2^12^6^T06^OFFICE CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrdgPersCoverageCode() As Char '+2^18^6^T06^COVERAGE CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgStrsOvertimeFlag() As Char '+2^24^2^T02^00 OVERTIME FLAG
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdgWscMo() As Char '+2^26^4^T04^MONDAY
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdgWscDa() As Char '+2^30^4^T04^TUESDAY
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdgWscHr() As Char '+2^34^4^T04^WEDNESDAY
            ''' <summary>
            ''' The two one-byte options sit at offsets 38 and 39. The two 4-byte BoPercent slices
            ''' that follow, at 40 and 44, are decoded by COMP3ToVar in the public FromString rather
            ''' than read as text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrdgPersOption() As Char '+3^38^1^T01^OPTION
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrdgStrsOption() As Char '+3^39^1^T01^OPTION
            'UPGRADE_WARNING: Fixed-length string size must fit in the buffer. Click for Low requirements. 1.0.1187.24352 decreased fixed Size of Variable: 'MrdgPersBoPercent' within Structure: 'sStruct'.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdgPersBoPercent() As Char '+3^40^4^P06^% BO ADJUSTMENT
            'UPGRADE_WARNING: Fixed-length string size must fit in the buffer. Click for Low requirements. 1.0.1187.24352 decreased fixed Size of Variable: 'MrdgStrsBoPercent' within Structure: 'sStruct'.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdgStrsBoPercent() As Char '+3^44^4^P06^% BO ADJUSTMENT
            ''' <summary>
            ''' The ten 2-byte ControlRs fields run from offset 48 to 67, making up the 20 bytes
            ''' given in the first trailing comment. The public FromString copies _1 through _10
            ''' into MrdgControlRs(0) through MrdgControlRs(9), in that order.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_1() As Char '+4^48^20^T20^Control Rs
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_10() As Char
            'UPGRADE_WARNING: Fixed-length string size must fit in the buffer. Click for Low requirements. 1.0.1187.24352 decreased fixed Size of Variable: 'MrdgStrsAc58Pc' within Structure: 'sStruct'.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrdgStrsAc58Pc() As Char '+2^68^1^T01^FLAG & 62 ACCUM
            ''' <summary>
            ''' The two one-byte flags at offsets 68 and 69 come just before the 10-byte division
            ''' id, which fills bytes 70-79.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrdgStrsRepCcClass() As Char ' +2^69^1^T01^REP C&C CLASS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend MrdgPersDivisionId() As Char ' +2^70^10^T10^DIVISION ID                                         ''changed from 8 01/01/02
            ''' <summary>
            ''' The 24-byte RFU slice, bytes 80-103, is converted like any other text field, so
            ''' whatever bytes it holds reach the public MrdgRfu.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend MrdgRfu() As Char ' +2^80^24^X(24)^RFU
            'UPGRADE_WARNING: Fixed-length string size must fit in the buffer. Click for Low requirements. 1.0.1187.24352 decreased fixed Size of Variable: 'MrdgAuditId' within Structure: 'sStruct'.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdgAuditId() As Char ' +2^104^4^X(04)^AUDIT-ID                                ''SCR-286190 X(08)->X(04)
            ''' <summary>
            ''' The audit date and time are the last two 4-byte slices, at 108-111 and 112-115,
            ''' which end the record at 116 bytes. The public FromString reads them with
            ''' COMPToVBDate and COMPToVar instead of as text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdgAuditDate() As Char ' +2^108^4^S^AUDIT-DATE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdgAuditTime() As Char ' +2^112^4^N^AUDIT-TIME


            ''' <summary>
            ''' Reverses FromString. It marshals the current field arrays into a fresh unmanaged
            ''' buffer of SizeOf(HPStruct) bytes, copies that buffer into a managed array and frees
            ''' it, then turns each byte into one character. A successful call therefore returns 116
            ''' characters for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try


                    Dim start As IntPtr
                    Dim len As Integer
                    ' Both the buffer and myBytes take the marshalled size of 116, not the managed
                    ' size, because Marshal.Copy must move exactly the bytes that StructureToPtr
                    ' wrote.
                    len = Marshal.SizeOf(Me)
                    Dim myBytes(Marshal.SizeOf(Me) - 1) As Byte
                    start = Marshal.AllocHGlobal(len)
                    Try
                        ' StructureToPtr writes each Char array into its byte slot in declaration
                        ' order, turning every char into one ANSI byte as the CharSet.Ansi
                        ' attribute specifies.
                        Marshal.StructureToPtr(Me, start, True)
                        Marshal.Copy(start, myBytes, 0, len)
                        ' The buffer is freed after Marshal.Copy has taken all len bytes out of it,
                        ' or when either call throws.
                    Finally
                        Marshal.FreeHGlobal(start)
                    End Try

                    ' ByteArrayToString maps byte for byte, so the layout's offsets become
                    ' character positions: GROUP, for example, is zero-based characters 2 and 3 of
                    ' the result.
                    AsString = ByteArrayToString(myBytes)
                Catch ex As Exception
                    ' The message box appears before the rethrow, and the new ApplicationException
                    ' carries only the text, so callers see ApplicationException whatever the
                    ' original type was. When a nested call such as ByteArrayToString has already
                    ' failed, the user sees its box first and then this one.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new HPStruct from text rather than changing Me; Me only supplies the
            ''' marshalled size and the type for PtrToStructure. Each field takes its slice of the
            ''' padded string, so for the 2-character input "07" MrdgDiNo gets "07" and every later
            ''' field is spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try


                    Dim size As Integer
                    size = Marshal.SizeOf(Me)
                    Dim myStruct As HPStruct
                    Dim myStr As IntPtr
                    Dim TempStruct As Object

                    ' StringToHGlobalAnsi converts the text to the system ANSI code page, one byte
                    ' per character for single-byte code pages, and adds a terminating null. The
                    ' If keeps PadRight from being called on Nothing, so a Nothing str is passed
                    ' through and gives a zero pointer. Text longer than 116 characters is not
                    ' cut, but only its first 116 bytes are read.
                    myStr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    ' PtrToStructure reads SizeOf(HPStruct) bytes, which is 116, from the start of
                    ' the buffer, so a shorter str is first padded with spaces to 116 characters,
                    ' and every field comes from that padded copy.
                    TempStruct = Marshal.PtrToStructure(myStr, Me.GetType)
                    ' A Nothing result gives a default HPStruct whose Char arrays are all Nothing,
                    ' so the caller gets a structure back rather than Nothing.
                    If TempStruct Is Nothing Then
                        Dim TempStruct1 As New HPStruct
                        myStruct = TempStruct1
                    Else
                        myStruct = CType(TempStruct, HPStruct)
                    End If


                    ' The buffer can be freed here because PtrToStructure has already built
                    ' managed Char arrays of its own. FreeHGlobal also accepts the zero pointer
                    ' that a Nothing str produces.
                    Marshal.FreeHGlobal(myStr)
                    FromString = myStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into one character with Chr, in order, so n bytes give an
            ''' n-character string and byte positions carry over as character positions.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try


                    ' lngth is used only for Nothing input; it is the marshalled size of sHPInt.
                    Dim lngth As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        ' A Nothing array yields a string of that many spaces rather than an empty
                        ' string or an exception.
                        ByteArrayToString = New String(CChar(Space(1)), lngth)
                        Exit Function
                    End If

                    Dim retStr As String = ""
                    For Each myByte As Byte In byteArray
                        ' Chr keeps 0-127 unchanged and maps 128-255 through the current ANSI code
                        ' page, the same page StringToHGlobalAnsi uses in FromString. For a
                        ' single-byte code page, AsString therefore gives back the padded text
                        ' FromString read, cut to 116 characters.
                        retStr = retStr & Chr(myByte).ToString
                    Next

                    ByteArrayToString = retStr
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character with the low byte first, so
            ''' "AB" becomes 41 00 42 00. This is not the one-byte-per-character form that
            ''' FromString and AsString use. A Nothing str makes GetBytes throw, which ends in the
            ''' message box and ApplicationException below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try


                    'This will return a byte array of 2 * str.Length
                    Dim unicodeStr As New System.Text.UnicodeEncoding()
                    'UPGRADE_WARNING: Couldn't resolve default property of object StringToByteArray. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    StringToByteArray = unicodeStr.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        'MANUALLY UPDATED WITH CHANGES IN WORKDAYS OVERHAUL IN FY2018, 1/23/2018
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBIStruct keeps the HP field order but widens some slices. DI NO takes 3 chars
            ''' instead of 2, and both BoPercent fields and the three audit fields take 8 instead of
            ''' 4, so its Char counts add up to 137 against the 116 of HPStruct. The QDBI branch of
            ''' the public FromString reads its slices.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend MrdgDiNo() As Char '+2^0^2^T03^DI NO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgGroup() As Char '+2^2^2^T03^GROUP
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdgStrsUnitCode() As Char '+2^4^4^T04^00 UNIT CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdgPersUnitCode() As Char '+2^8^4^T04^02 UNIT CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrdgPersOfficeCode() As Char '+2^12^6^T06^OFFICE CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MrdgPersCoverageCode() As Char '+2^18^6^T06^COVERAGE CODE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgStrsOvertimeFlag() As Char '+2^24^2^T02^00 OVERTIME FLAG
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdgWscMo() As Char '+2^26^4^T04^MONDAY
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdgWscDa() As Char '+2^30^4^T04^TUESDAY
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MrdgWscHr() As Char '+2^34^4^T04^WEDNESDAY
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrdgPersOption() As Char '+3^38^1^T01^OPTION
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrdgStrsOption() As Char '+3^39^1^T01^OPTION
            ''' <summary>
            ''' The two 8-char BoPercent slices are decoded by QDBISignedNumToVar, whereas the
            ''' 4-byte HP slices go through COMP3ToVar.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MrdgPersBoPercent() As Char '+8^40^8^P06^ % BO ADJUSTMENT
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MrdgStrsBoPercent() As Char '+8^48^8^P06^ % BO ADJUSTMENT
            ''' <summary>
            ''' These are the same ten 2-char ControlRs fields as in HPStruct, 20 chars in all. Only
            ''' their position changes, because wider fields come before them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_1() As Char '+4^56^20^T10^CONTROL RS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MrdgControlRs_10() As Char
            'UPGRADE_WARNING: Fixed-length string size must fit in the buffer. Click for Low requirements. 1.0.1187.24352 decreased fixed Size of Variable: 'MrdgStrsAc58Pc' within Structure: 'sStruct'.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrdgStrsAc58Pc() As Char '+2^76^1^T01^FLAG & 62 ACCUM
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MrdgStrsRepCcClass() As Char '+2^77^1^T01^REP C&C CLASS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend MrdgPersDivisionId() As Char '+2^78^10^T10^DIVISION ID                                         ''changed from 8 01/01/02
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend MrdgRfu() As Char '+2^88^24^X(24)^RFU
            ''' <summary>
            ''' The three 8-char audit fields close the record. The QDBI branch reads the id as
            ''' text, the date with HPUnsignedNumToVBDate and the time with HPUnsignedNumToVar.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MrdgAuditId() As Char '+8^112^8^X(08)^AUDIT-ID
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MrdgAuditDate() As Char '+8^120^8^S^AUDIT-DATE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MrdgAuditTime() As Char '+8^128^8^N^AUDIT-TIME

            ''' <summary>
            ''' Takes the same steps as HPStruct.AsString on this layout, so the result length is
            ''' the marshalled size of QDBIStruct rather than 116.
            ''' </summary>
            Friend Function AsString() As String
                Try


                    Dim start As IntPtr
                    Dim len As Integer
                    len = Marshal.SizeOf(Me)
                    Dim myBytes(Marshal.SizeOf(Me) - 1) As Byte
                    start = Marshal.AllocHGlobal(len)
                    Try
                        Marshal.StructureToPtr(Me, start, True)
                        Marshal.Copy(start, myBytes, 0, len)
                    Finally
                        Marshal.FreeHGlobal(start)
                    End Try

                    AsString = ByteArrayToString(myBytes)
                Catch ex As Exception
                    ' The text matches HPStruct.AsString's error text, so only the stack trace
                    ' tells the two layouts apart.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure


        ''' <summary>
        ''' Parses str into a new M_RCA_DI_GROUP. First the chosen private layout cuts the text into
        ''' fixed slices, then each slice is converted into the public field of the same name. The
        ''' result is built in MyStruct and returned as a separate value, so callers must use the
        ''' return value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_RCA_DI_GROUP
            Try
                'UPGRADE_WARNING: Arrays in structure MyStruct may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFE2-999A78A0EBE2"'
                Dim MyStruct As New M_RCA_DI_GROUP(Nothing)


                ' The format test ignores case and surrounding spaces, so " qdbi " selects the
                ' QDBI layout. Any other text, including empty or Nothing, falls to Case Else and
                ' is read as the HP layout.
                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"
                        ' The parsed QDBIStruct replaces sQDBIInt, which then holds the last QDBI
                        ' record read; the With block below takes every value from it.
                        sQDBIInt = sQDBIInt.FromString(str)

                        With MyStruct
                            ' DI NO is the only field here that goes through DeflateString, with 2
                            ' and "0", rather than HPStrToVBStr. Its source slice is 3 chars here
                            ' against 2 in the HP branch.
                            .MrdgDiNo = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.MrdgDiNo), 2, "0", True)
                            .MrdgGroup = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgGroup))
                            .MrdgStrsUnitCode = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgStrsUnitCode))
                            .MrdgPersUnitCode = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgPersUnitCode))
                            .MrdgPersOfficeCode = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgPersOfficeCode))
                            .MrdgPersCoverageCode = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgPersCoverageCode))
                            .MrdgStrsOvertimeFlag = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgStrsOvertimeFlag))
                            .MrdgWscMo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgWscMo))
                            .MrdgWscDa = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgWscDa))
                            .MrdgWscHr = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgWscHr))
                            .MrdgPersOption = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgPersOption))
                            .MrdgStrsOption = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgStrsOption))
                            ' Both BoPercent values are decoded with QDBISignedNumToVar and 7,
                            ' where the HP branch uses COMP3ToVar with 0 and 7.
                            .MrdgPersBoPercent = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MrdgPersBoPercent), 7)
                            .MrdgStrsBoPercent = LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.MrdgStrsBoPercent), 7)
                            ' MrdgControlRs must already have at least ten elements, because
                            ' indexes 0 to 9 are written directly. ControlRs_1 lands in index 0
                            ' and ControlRs_10 in index 9.
                            .MrdgControlRs(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgControlRs_1))
                            .MrdgControlRs(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgControlRs_2))
                            .MrdgControlRs(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgControlRs_3))
                            .MrdgControlRs(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgControlRs_4))
                            .MrdgControlRs(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgControlRs_5))
                            .MrdgControlRs(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgControlRs_6))
                            .MrdgControlRs(6) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgControlRs_7))
                            .MrdgControlRs(7) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgControlRs_8))
                            .MrdgControlRs(8) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgControlRs_9))
                            .MrdgControlRs(9) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgControlRs_10))
                            .MrdgStrsAc58Pc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgStrsAc58Pc))
                            .MrdgStrsRepCcClass = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgStrsRepCcClass))
                            .MrdgPersDivisionId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgPersDivisionId))
                            .MrdgRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgRfu))
                            .MrdgAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MrdgAuditId))
                            ' In this branch the audit date and time use the HPUnsigned helpers,
                            ' where the HP branch uses the COMP helpers.
                            .MrdgAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.MrdgAuditDate))
                            ' CInt rounds a fractional result to the nearest integer, with halves
                            ' going to even, and turns a Nothing result into 0. A value outside
                            ' the Integer range throws OverflowException, which the Catch turns
                            ' into the ApplicationException.
                            .MrdgAuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.MrdgAuditTime), 0))
                        End With

                    Case Else
                        ' Text that is not QDBI is cut into the 116-byte HP layout and stored in
                        ' sHPInt, whose marshalled size ByteArrayToString also reads.
                        sHPInt = sHPInt.FromString(str)

                        With MyStruct
                            .MrdgDiNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgDiNo))
                            .MrdgGroup = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgGroup))
                            .MrdgStrsUnitCode = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgStrsUnitCode))
                            .MrdgPersUnitCode = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgPersUnitCode))
                            .MrdgPersOfficeCode = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgPersOfficeCode))
                            .MrdgPersCoverageCode = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgPersCoverageCode))
                            .MrdgStrsOvertimeFlag = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgStrsOvertimeFlag))
                            .MrdgWscMo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgWscMo))
                            .MrdgWscDa = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgWscDa))
                            .MrdgWscHr = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgWscHr))
                            .MrdgPersOption = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgPersOption))
                            .MrdgStrsOption = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgStrsOption))
                            ' The 4-byte BoPercent slices are read with COMP3ToVar, passing 0 and
                            ' 7, while every other field before the audit date is read as text.
                            .MrdgPersBoPercent = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.MrdgPersBoPercent), 0, 7)
                            .MrdgStrsBoPercent = LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.MrdgStrsBoPercent), 0, 7)
                            .MrdgControlRs(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgControlRs_1))
                            .MrdgControlRs(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgControlRs_2))
                            .MrdgControlRs(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgControlRs_3))
                            .MrdgControlRs(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgControlRs_4))
                            .MrdgControlRs(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgControlRs_5))
                            .MrdgControlRs(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgControlRs_6))
                            .MrdgControlRs(6) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgControlRs_7))
                            .MrdgControlRs(7) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgControlRs_8))
                            .MrdgControlRs(8) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgControlRs_9))
                            .MrdgControlRs(9) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgControlRs_10))
                            .MrdgStrsAc58Pc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgStrsAc58Pc))
                            .MrdgStrsRepCcClass = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgStrsRepCcClass))
                            .MrdgPersDivisionId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgPersDivisionId))
                            .MrdgRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgRfu))
                            .MrdgAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.MrdgAuditId))
                            ' The audit date and time come from COMPToVBDate and COMPToVar, the HP
                            ' counterparts of the HPUnsigned calls in the QDBI branch. The time
                            ' passes through CInt in both branches.
                            .MrdgAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.MrdgAuditDate))
                            .MrdgAuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.MrdgAuditTime), 0))
                        End With

                End Select


                'RETURN THE STRUCT
                FromString = MyStruct
            Catch ex As Exception
                ' A failure in either branch shows this box and is rethrown, including one already
                ' reported by an inner FromString. An inner failure therefore produces two message
                ' boxes, the inner one first.
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and structure>M_RCA_DI_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function


#Region "IMasterfileRetriever Members"

        ''' <summary>
        ''' obj is never read. The text comes from this instance's AsString with the same format
        ''' string, so the call must be made on the value that is to be written out.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new M_RCA_DI_GROUP from FromString, boxed as IMasterfileRetriever. The call
        ''' does not fill the public fields of the value it is invoked on, so the caller must keep
        ''' the return value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#End Region
    End Structure

End Class
