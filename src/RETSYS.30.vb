' Converts one fixed-length record between its text form and the D_RCA_SUBS fields, using one of
' two private byte layouts chosen by a format string: QDBIStruct for "QDBI" and HPStruct for
' anything else. On the way in, the public FromString has the chosen layout marshal the text into
' fixed-size Char arrays and stores that layout in sQDBIInt or sHPInt. It then passes each slot
' through a QSSHPNET helper into the matching public field. On the way out, a layout's AsString
' marshals the struct to unmanaged bytes and maps each byte back to one character. The
' IMasterfileRetriever members route through these methods, and D_RET_MASTER.GetSize reports the
' byte length of its own layout for each format.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class RETSYS
    Partial Public Structure D_RCA_SUBS
        Implements IMasterfileRetriever

        ' * 0 DRS-DI-SSN                               PIC X(02).
        ' * 0 DRS-SSN0      REDEFINES DRS-DI-SSN       PIC  9(02).
        ' * 0 DRS-SSN                                  PIC X(09).
        ' * 0 DRS-SSN02                                PIC X(01).
        ' * 0 DRS-SSN2      REDEFINES DRS-SSN          PIC X(09).
        ' * 0 DRS-DATE-PAID                            PIC 9(08).
        ' * 0 DRS-PAY-NAME.
        ' * 05 DRS-RET-SYSTEM                          PIC X(02).
        ' * 05 DRS-RET-AC                              PIC X(02).
        ' * 0 DRS-RATE                                 PIC 9(05)V9(02).
        ' * 0 DRS-RATE-TYPE                            PIC X(02).
        ' * 0 DRS-UNITS                                PIC 9(05)V9(02).
        ' * 0 DRS-AUDIT-ID                             PIC X(04).
        ' * 0 DRS-AUDIT-DATE                           PIC 9(08).
        ' * 0 DRS-AUDIT-TIME                           PIC 9(08).
        ' * 0 DRS-RFU                                  PIC X(08).
        ''' <summary>
        ''' Packed layout, one byte per Char under the default Ansi marshaling, laid out in
        ''' declaration order: 2+1+9+1+9+4+6+2+2+4+2+4+4+4+4+8 = 66 bytes. The REDEFINES fields get
        ''' their own slots here rather than sharing bytes, so resizing or reordering any field
        ''' shifts every later offset.
        ''' </summary>
        Private Structure HPStruct
            '* 0 DRS-DI-SSN                               PIC X(02).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DrsDiSsn As Char()
            '* 0 DRS-SSN0      REDEFINES DRS-DI-SSN       PIC  9(02).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DrsSsn0 As Char()
            '* 0 DRS-SSN                                  PIC X(09).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DrsSsn As Char()
            '* 0 DRS-SSN02                                PIC X(01).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DrsSsn02 As Char()
            '* 0 DRS-SSN2      REDEFINES DRS-SSN          PIC X(09).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DrsSsn2 As Char()
            '* 0 DRS-DATE-PAID                            PIC 9(08).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DrsDatePaid As Char()
            '* 0 DRS-PAY-NAME.
            'next is a class DrsPayName As NAME_F_AREA_club
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend DrsPayName As Char()
            '* 05 DRS-RET-SYSTEM                          PIC X(02).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DrsRetSystem As Char()
            '* 05 DRS-RET-AC                              PIC X(02).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DrsRetAc As Char()
            '* 0 DRS-RATE                                 PIC 9(05)V9(02).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DrsRate As Char()
            '* 0 DRS-RATE-TYPE                            PIC X(02).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DrsRateType As Char()
            '* 0 DRS-UNITS                                PIC 9(05)V9(02).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DrsUnits As Char()
            '* 0 DRS-AUDIT-ID                             PIC X(04).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DrsAuditId As Char()
            '* 0 DRS-AUDIT-DATE                           PIC 9(08).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DrsAuditDate As Char()
            '* 0 DRS-AUDIT-TIME                           PIC 9(08).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DrsAuditTime As Char()
            '* 0 DRS-RFU                                  PIC X(08).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DrsRfu As Char()
            ''' <summary>
            ''' Serializes the layout into a 66-character string. The struct is marshaled into a
            ''' block of unmanaged memory of its own size, that block is copied into a managed byte
            ''' array, and ByteArrayToString turns each byte into one character. Slot order and
            ''' SizeConst values fix where each field lands, so the string keeps the record's
            ''' offsets; DrsRate, for example, sits at offsets 36 to 39.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' SizeOf(Me) is the marshaled record length, 66 here, and the same value sizes
                    ' the array, the allocation and the copy, so all three agree.
                    Dim sz As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim Arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr = Runtime.InteropServices.Marshal.AllocHGlobal(sz)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, Arr, 0, sz)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when StructureToPtr
                        ' or Copy throws, before the outer Catch runs.
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(Arr)
                Catch ex As Exception
                    ' A failure is shown in a modal message box and then rethrown as an
                    ' ApplicationException. The new exception's text carries the original message
                    ' and stack trace, and the label names the struct and method that failed.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds and returns a new HPStruct from record text and leaves Me unchanged, so the
            ''' caller must assign the result. A longer str is not cut, but only its first 66 bytes
            ''' are read into the slots.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim sz As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Each character becomes one byte through the system ANSI code page, and
                    ' PtrToStructure reads the full record size from that buffer, so a shorter str
                    ' is first padded with spaces to 66 characters. Packed bytes above 127 come
                    ' through only where the code page maps them back unchanged.
                    Dim strptr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
                    ' PtrToStructure fills the slots in declaration order: bytes 0-1 go to
                    ' DrsDiSsn, byte 2 to DrsSsn0, bytes 3-11 to DrsSsn, byte 12 to DrsSsn02 and
                    ' bytes 13-21 to DrsSsn2. The rest follow the same way through DrsRfu at bytes
                    ' 58-65.
                    Dim retstruct As HPStruct = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(strptr, Me.GetType()), HPStruct)
                    ' The buffer from StringToHGlobalAnsi must be released with FreeHGlobal, and
                    ' it is freed only after PtrToStructure has copied the bytes out into
                    ' retstruct.
                    Runtime.InteropServices.Marshal.FreeHGlobal(strptr)
                    Return retstruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to one character with Chr, which reads values 128 to 255 through the
            ''' system ANSI code page, so the string is as long as the array. A Nothing array
            ''' instead gives a string of spaces as long as the marshaled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim RecLen As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is a one-character string; under Option Strict Off it converts
                        ' to the Char that New String repeats RecLen times.
                        Return New String(Space(1), RecLen)
                    End If
                    Dim str As String = ""
                    ' Characters are appended in byte order, so byte offset n becomes character n
                    ' of the result and the field offsets carry over unchanged.
                    For Each I As Byte In byteArray
                        str = str & Chr(I).ToString
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes str as UTF-16 little-endian, two bytes per character with no byte-order
            ''' mark, unlike the one-byte-per-character ANSI path used by AsString and FromString. A
            ''' Nothing str makes GetBytes throw, which ends in the message box and
            ''' ApplicationException below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Text layout for the "QDBI" format: 3+9+8+6+2+2+8+2+8+8+8+8 = 72 bytes in declaration
        ''' order, one byte per Char. It has no slots for DRS-SSN0, DRS-SSN02, DRS-SSN2 or DRS-RFU.
        ''' DrsDatePaid, DrsRate, DrsUnits, DrsAuditDate and DrsAuditTime take 8 bytes here against
        ''' 4 in HPStruct, so each layout must match the record it reads.
        ''' </summary>
        Private Structure QDBIStruct
            '      * 0 DRS-DI-SSN                    PIC X(02).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DrsDiSsn As Char()
            '      * 0 DRS-SSN                       PIC X(09).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DrsSsn As Char()
            '      * 0 DRS-DATE-PAID                 PIC 9(08).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DrsDatePaid As Char()
            '      * 0 DRS-PAY-NAME.
            '    next is a class DrsPayName As NAME_F_AREA_club
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend DrsPayName As Char()

            '      * 05 DRS-RET-SYSTEM               PIC X(02).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DrsRetSystem As Char()
            '      * 05 DRS-RET-AC                   PIC X(02).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DrsRetAc As Char()
            '      * 0 DRS-RATE                      PIC 9(05)V9(02).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DrsRate As Char()
            '      * 0 DRS-RATE-TYPE                 PIC X(02).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DrsRateType As Char()
            '      * 0 DRS-UNITS                     PIC 9(05)V9(02).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DrsUnits As Char()
            '      * 0 DRS-AUDIT-ID                  PIC X(04).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DrsAuditId As Char()
            '      * 0 DRS-AUDIT-DATE                PIC 9(08).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DrsAuditDate As Char()
            '      * 0 DRS-AUDIT-TIME                PIC 9(08).
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DrsAuditTime As Char()
            ''' <summary>
            ''' Uses the same marshal-and-copy path as HPStruct.AsString but yields a 72-character
            ''' string; DrsDatePaid, for example, lands at offsets 12 to 19.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim sz As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim Arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr = Runtime.InteropServices.Marshal.AllocHGlobal(sz)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, Arr, 0, sz)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(Arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new QDBIStruct and leaves Me unchanged; a string longer than 72 characters
            ''' is not cut, but only its first 72 bytes are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim sz As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Same rule as the packed layout, with a shorter str padded to 72 characters.
                    Dim strptr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
                    ' Slots fill in declaration order: bytes 0-2 go to DrsDiSsn, 3-11 to DrsSsn,
                    ' 12-19 to DrsDatePaid and 30-37 to DrsRate, ending with DrsAuditTime at
                    ' 64-71.
                    Dim retstruct As QDBIStruct = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(strptr, Me.GetType()), QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(strptr)
                    Return retstruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Works like HPStruct's version, except that a Nothing array yields spaces as long as
            ''' the marshaled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim RecLen As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), RecLen)
                    End If
                    Dim str As String = ""
                    For Each I As Byte In byteArray
                        str = str & Chr(I).ToString
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Gives the same UTF-16 encoding as HPStruct.StringToByteArray, two bytes per
            ''' character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Parses one record text into a new D_RCA_SUBS without reading the fields of Me. The
        ''' format string is trimmed and upper-cased, so " qdbi " selects the 72-byte layout, and
        ''' every other value, empty included, selects the 66-byte HP layout. Each Char slot is made
        ''' into a String and handed to a QSSHPNET helper whose extra arguments follow that field's
        ''' picture clause.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_RCA_SUBS
            Try
                ' Fields the chosen layout has no slot for keep whatever this constructor sets.
                ' Under QDBI, those fields are DrsSsn0, DrsSsn02 and DrsRfu.
                Dim returnStruct As New D_RCA_SUBS(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout replaces sQDBIInt, so after this call that field holds
                        ' the last QDBI record read.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The QDBI slot is 3 characters while DRS-DI-SSN is PIC X(02); the helper
                        ' is given width 2 and the fill character "0".
                        returnStruct.DrsDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.DrsDiSsn), 2, "0", True)
                        returnStruct.DrsSsn = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DrsSsn))
                        ' QDBI has no own slot for DRS-SSN2, which REDEFINES DRS-SSN, so DrsSsn2
                        ' is filled from the same DrsSsn characters.
                        returnStruct.DrsSsn2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DrsSsn))
                        ' Dates here come from 8-character slots matching the PIC 9(08) width; the
                        ' HP branch reads the same fields from 4-byte slots through COMPToVBDate.
                        returnStruct.DrsDatePaid = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DrsDatePaid))
                        returnStruct.DrsPayName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DrsPayName))
                        returnStruct.DrsRetSystem = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DrsRetSystem))
                        returnStruct.DrsRetAc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DrsRetAc))
                        ' The argument 2 matches the two digits after V in PIC 9(05)V9(02);
                        ' DrsUnits below uses the same scale.
                        returnStruct.DrsRate = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DrsRate), 2)
                        returnStruct.DrsRateType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DrsRateType))
                        returnStruct.DrsUnits = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DrsUnits), 2)
                        returnStruct.DrsAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DrsAuditId))
                        returnStruct.DrsAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DrsAuditDate))
                        ' DrsAuditTime is read with 0 as the second argument, matching a PIC 9(08)
                        ' with no digits after a V.
                        returnStruct.DrsAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DrsAuditTime), 0)
                    Case Else
                        ' The HP layout gives each REDEFINES field its own slot, so here DrsSsn2
                        ' comes from bytes 13-21 rather than from the DrsSsn bytes as in the QDBI
                        ' branch.
                        sHPInt = sHPInt.FromString(str)
                        returnStruct.DrsDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.DrsDiSsn))
                        returnStruct.DrsSsn0 = QSSHPNET.HPStrToVBStr(New String(sHPInt.DrsSsn0))
                        returnStruct.DrsSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.DrsSsn))
                        returnStruct.DrsSsn02 = QSSHPNET.HPStrToVBStr(New String(sHPInt.DrsSsn02))
                        returnStruct.DrsSsn2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.DrsSsn2))
                        ' DrsDatePaid occupies 4 bytes in this layout against 8 digits in its PIC
                        ' 9(08), which is why it goes through COMPToVBDate and not an
                        ' unsigned-text helper.
                        returnStruct.DrsDatePaid = QSSHPNET.COMPToVBDate(New String(sHPInt.DrsDatePaid))
                        returnStruct.DrsPayName = QSSHPNET.HPStrToVBStr(New String(sHPInt.DrsPayName))
                        returnStruct.DrsRetSystem = QSSHPNET.HPStrToVBStr(New String(sHPInt.DrsRetSystem))
                        returnStruct.DrsRetAc = QSSHPNET.HPStrToVBStr(New String(sHPInt.DrsRetAc))
                        ' The arguments 5 and 2 follow PIC 9(05)V9(02): five integer digits and
                        ' two decimal digits, held in the 4-byte DrsRate slot at offsets 36 to 39.
                        returnStruct.DrsRate = QSSHPNET.COMP3ToVar(New String(sHPInt.DrsRate), 5, 2)
                        returnStruct.DrsRateType = QSSHPNET.HPStrToVBStr(New String(sHPInt.DrsRateType))
                        returnStruct.DrsUnits = QSSHPNET.COMP3ToVar(New String(sHPInt.DrsUnits), 5, 2)
                        returnStruct.DrsAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DrsAuditId))
                        returnStruct.DrsAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DrsAuditDate))
                        returnStruct.DrsAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.DrsAuditTime), 0)
                        ' DrsRfu is filled only in this branch, since QDBIStruct has no slot for
                        ' it.
                        returnStruct.DrsRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.DrsRfu))
                End Select
                Return returnStruct
            Catch ex As Exception
                ' An error raised inside a layout's FromString has already shown its own message
                ' box and is shown again here. The new text nests the inner exception's message
                ' within this one.
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and structure>D_RCA_SUBS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Produces the text from Me through AsString, passing the same format string.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new D_RCA_SUBS built by FromString, boxed as IMasterfileRetriever. Me is
        ''' left as it was, but sHPInt or sQDBIInt is overwritten with the parsed layout.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure
    Partial Public Structure D_RET_MASTER
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are set only by New(dummy), so a D_RET_MASTER created from its default
        ''' value has both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean
        Public DrmSsn0 As String
        ' * 0 DRM-SSN                                     PIC X(09).
        Public DrmSsn As String
        ' * 0 DRM-DI-NO                                   PIC X(02).
        Public DrmDiNo As String
        ' * 0 DRM-LAST-NAME                               PIC X(08).
        Public DrmLastName As String
        ' * 0 DRM-FIRST-NAME                              PIC X(06).
        Public DrmFirstName As String
        ' * 0 DRM-MID-INIT                                PIC X(01).
        Public DrmMidInit As String
        ' * 0 DRM-STATUS                                  PIC X(02).
        Public DrmStatus As String
        ' * 0 DRM-AUDIT-ID                                PIC X(04).
        Public DrmAuditId As String
        ' * 0 DRM-AUDIT-DATE                              PIC 9(08).
        Public DrmAuditDate As Date
        ' * 0 DRM-AUDIT-TIME                              PIC 9(08).
        Public DrmAuditTime As Integer
        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless constructor, so this one takes a
        ''' string it does not read. Calling it gives Tag a fresh Object and ExtraData an empty
        ''' dictionary.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object()
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub
        'D RET Master File global variables for QDBI and VB Conversions
        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' The two layout instances are Shared, so all D_RET_MASTER values share one pair, and that
        ''' pair is what GetSize measures.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' Returns the marshaled byte length of the layout for the given format. The length is read
        ''' from a shared instance rather than from record data, so it is the same on every call
        ''' with the same format.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The value is trimmed and upper-cased before the match, so "qdbi" or " QDBI" also
            ' matches here, just as FromString would parse it as text.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf measures the unmanaged layout of the value's type, not the
                    ' length of any record text.
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_RET_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_RET_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any format other than QDBI, including an empty or Nothing string, falls
                    ' through to the HP layout size.
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>D_RET_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>D_RET_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
End Class
