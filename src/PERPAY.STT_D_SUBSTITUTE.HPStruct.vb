' Converts one substitute record between fixed-width text and the STT_D_SUBSTITUTE structure,
' using either an HP layout of 110 characters or a QDBI layout of 144. Each private layout
' structure copies text into unmanaged memory and reads it back as fixed-size character arrays,
' and can write itself back out as text the same way. The public FromString picks the layout from
' a format name and parses into the matching layout, held in sHPInt or sQDBIInt. It then converts
' each field into the outer structure, choosing a helper for each field type. StringToObject and
' ObjectToString expose this parsing and text output through IMasterfileRetriever.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetCsDb

Partial Public Class PERPAY
    Partial Public Structure STT_D_SUBSTITUTE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Marshalled in declaration order, each char array takes exactly its SizeConst bytes, so
        ''' the offsets follow from the sizes. StsuSubDiNo is at 0 to 1, StsuSubSsn0 at 2 and
        ''' StsuSubSsn at 3 to 11, through to StsuRfu at 89 to 97 and the three 4-byte audit fields
        ''' at 98 to 109, which makes 110 in all. Changing any SizeConst or the field order shifts
        ''' every later field and changes the record width.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StsuSubDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StsuSubSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend StsuSubSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StsuSubFy() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StsuDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StsuYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend StsuLastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend StsuFirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StsuMidInit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StsuDayCurr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StsuDayPrior() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StsuDayTotal() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StsuDayCurrLt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StsuDayPriorLt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StsuDayTotalLt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StsuPerCurr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StsuPerPrior() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StsuPerTotal() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StsuPerCurrLt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StsuPerPriorLt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StsuPerTotalLt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StsuActiveFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend StsuRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StsuAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StsuAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StsuAuditTime() As Char

            ''' <summary>
            ''' Writes this layout into an unmanaged buffer of exactly Marshal.SizeOf bytes, then
            ''' copies those bytes into arr. Each byte becomes one character, so the HP result is
            ''' always 110 characters long. The Finally frees the buffer even when marshalling
            ''' fails, before the outer Catch reports the error.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' Each char array must hold exactly its SizeConst characters. If it does
                        ' not, the marshaller rejects the structure and the Catch below turns that
                        ' into an ApplicationException.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)

                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    ' Every method here shows the error in a message box and then throws
                    ' ApplicationException, with the message and stack trace as text. Callers
                    ' therefore see that exception type, not the original one.
                    Call MsgBox("Error in Internal AsString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns a new HPStruct parsed from str. The instance it is called on only supplies
            ''' the record width, and its own fields are left unchanged. When str is longer than 110
            ''' characters, the extra characters are ignored, because only the structure's width is
            ''' read from the buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.STT_D_SUBSTITUTE.HPStruct
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)

                    ' The string is copied as ANSI with a trailing null. PtrToStructure then reads
                    ' the full HPStruct width from that buffer, so a shorter str is first padded
                    ' with spaces to the whole 110-character record. Each character must fit one
                    ' byte of the code page.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    ' Each char array receives its slice of the buffer in declaration order. For
                    ' example, bytes 18 to 37 become StsuLastName and bytes 38 to 49 become
                    ' StsuFirstName.
                    Dim myPS As HPStruct = CType(Marshal.PtrToStructure(ptr, GetType(HPStruct)), HPStruct)

                    Marshal.FreeHGlobal(ptr)
                    FromString = myPS
                Catch ex As Exception
                    Call MsgBox("Error in Internal FromString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns marshalled bytes into text at one character per byte, so the string length
            ''' equals the array length. Both layouts' AsString use it.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim myStr As String
                Try

                    Dim numByts As Integer
                    numByts = Marshal.SizeOf(sHPInt)

                    ' A Nothing array gives a blank record: as many spaces as the HP width read
                    ' from sHPInt, which is 110.
                    If byteArray Is Nothing Then
                        myStr = New String(CChar(Space(1)), numByts)
                        Return myStr
                    End If

                    Dim lStrb As New System.Text.StringBuilder

                    Dim b As Byte
                    ' Chr maps bytes 0 to 127 directly, while bytes above that depend on the
                    ' current code page. That page must match the ANSI page FromString uses, or a
                    ' record with such bytes will not survive a round trip.
                    For Each b In byteArray
                        lStrb.Append(Chr(b))
                    Next
                    myStr = lStrb.ToString
                Catch ex As Exception
                    Call MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return myStr

            End Function

            ''' <summary>
            ''' UnicodeEncoding gives UTF-16 little-endian at two bytes per character, so a
            ''' 110-character record becomes 220 bytes. That is not the one-byte-per-character form
            ''' that AsString produces and FromString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim ue As New System.Text.UnicodeEncoding
                Try

                    Return ue.GetBytes(str)

                Catch ex As Exception
                    Call MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure 'HPStruct

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The QDBI layout, 144 bytes, is marshalled the same ordered, fixed-width way as
            ''' HPStruct. It has no StsuSubSsn0, StsuDiNo or StsuYrNo, and its fields are wider.
            ''' StsuSubDiNo is 3 bytes, StsuSubFy 4, each Day field 6, each Per field 4 and each
            ''' audit field 8.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend StsuSubDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend StsuSubSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StsuSubFy() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend StsuLastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend StsuFirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StsuMidInit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend StsuDayCurr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend StsuDayPrior() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend StsuDayTotal() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend StsuDayCurrLt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend StsuDayPriorLt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend StsuDayTotalLt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StsuPerCurr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StsuPerPrior() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StsuPerTotal() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StsuPerCurrLt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StsuPerPriorLt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StsuPerTotalLt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StsuActiveFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend StsuRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend StsuAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend StsuAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend StsuAuditTime() As Char

            ''' <summary>
            ''' Works the same way as HPStruct.AsString and yields one character per byte of this
            ''' 144-byte layout. Every char array must again hold exactly its SizeConst characters
            ''' before marshalling.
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
                    Call MsgBox("Error in Internal AsString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns a new QDBIStruct parsed from str. The instance it is called on only provides
            ''' the width, and its fields are not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.STT_D_SUBSTITUTE.QDBIStruct
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)

                    ' Same rule as the HP layout. A shorter str is first padded with spaces to
                    ' the whole 144-character QDBI record, because PtrToStructure reads that
                    ' many bytes from the copied buffer.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    ' Slices follow the declared widths. Bytes 0 to 2 become StsuSubDiNo, 3 to 11
                    ' StsuSubSsn, 12 to 15 StsuSubFy, 16 to 35 StsuLastName and 36 to 47
                    ' StsuFirstName.
                    Dim myPS As QDBIStruct = CType(Marshal.PtrToStructure(ptr, GetType(QDBIStruct)), QDBIStruct)

                    Marshal.FreeHGlobal(ptr)
                    FromString = myPS
                Catch ex As Exception
                    Call MsgBox("Error in Internal FromString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure 'QDBIStruct

        ''' <summary>
        ''' Builds a new STT_D_SUBSTITUTE from one record text. The format name is trimmed and
        ''' upper-cased first, so " qdbi " selects the QDBI layout, and any other value, including
        ''' an empty string, falls through to the HP layout. Both branches fill the same outer
        ''' fields, so callers get an object of the same shape whichever layout the text came in.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.STT_D_SUBSTITUTE
            Try

                ' A fresh object is made on each call. Any field a branch does not assign keeps
                ' its default; StsuSubSsn0, for example, is never set in the QDBI branch.
                Dim lObj As New PERPAY.STT_D_SUBSTITUTE
                Select Case Trim$(UCase$(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is stored back into sQDBIInt, so that field holds the
                        ' last QDBI record read until the next QDBI parse.
                        sQDBIInt = sQDBIInt.FromString(str)
                        lObj.StsuSubDiNo = QSSNETBase.QSSHPNET.DeflateString(New String(sQDBIInt.StsuSubDiNo), 2, "0", True)
                        lObj.StsuSubSsn = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.StsuSubSsn), 0)
                        lObj.StsuSubFy = QSSNETBase.QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.StsuSubFy), "XX")
                        ' The QDBI layout has no separate source for StsuDiNo or StsuYrNo. They
                        ' are filled from StsuSubDiNo and StsuSubFy with the same conversions as
                        ' the two fields above, so after a QDBI parse each pair holds the same
                        ' value.
                        lObj.StsuDiNo = QSSNETBase.QSSHPNET.DeflateString(New String(sQDBIInt.StsuSubDiNo), 2, "0", True)
                        lObj.StsuYrNo = QSSNETBase.QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.StsuSubFy), "XX")
                        lObj.StsuLastName = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StsuLastName))
                        lObj.StsuFirstName = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StsuFirstName))
                        lObj.StsuMidInit = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StsuMidInit))
                        ' In both branches, Day fields pass 1 and Per and audit-time fields pass 0
                        ' as the second argument of their numeric converter. Keep that pairing
                        ' when adding or moving a field.
                        lObj.StsuDayCurr = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.StsuDayCurr), 1)
                        lObj.StsuDayPrior = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.StsuDayPrior), 1)
                        lObj.StsuDayTotal = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.StsuDayTotal), 1)
                        lObj.StsuDayCurrLT = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.StsuDayCurrLt), 1)
                        lObj.StsuDayPriorLT = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.StsuDayPriorLt), 1)
                        lObj.StsuDayTotalLT = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.StsuDayTotalLt), 1)
                        lObj.StsuPerCurr = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.StsuPerCurr), 0)
                        lObj.StsuPerPrior = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.StsuPerPrior), 0)
                        lObj.StsuPerTotal = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.StsuPerTotal), 0)
                        lObj.StsuPerCurrLT = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.StsuPerCurrLt), 0)
                        lObj.StsuPerPriorLT = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.StsuPerPriorLt), 0)
                        lObj.StsuPerTotalLT = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.StsuPerTotalLt), 0)
                        lObj.StsuActiveFlag = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StsuActiveFlag))
                        lObj.StsuRfu = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StsuRfu))
                        lObj.StsuAuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StsuAuditId))
                        ' Only the audit date goes through a date converter; the audit time stays
                        ' a number converted with 0 like the Per fields.
                        lObj.StsuAuditDate = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.StsuAuditDate))
                        lObj.StsuAuditTime = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.StsuAuditTime), 0)
                    Case Else
                        ' This branch handles any format name other than QDBI. The parsed HP
                        ' layout is kept in sHPInt, the same field ByteArrayToString reads for its
                        ' blank-record width.
                        sHPInt = sHPInt.FromString(str)
                        lObj.StsuSubDiNo = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.StsuSubDiNo))
                        ' StsuSubSsn0 is filled only here, because the HP layout is the only one
                        ' with a 1-byte field ahead of the 9-byte StsuSubSsn.
                        lObj.StsuSubSsn0 = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.StsuSubSsn0), 0)
                        lObj.StsuSubSsn = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.StsuSubSsn), 0)
                        lObj.StsuSubFy = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.StsuSubFy))
                        lObj.StsuDiNo = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.StsuDiNo))
                        lObj.StsuYrNo = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.StsuYrNo))
                        lObj.StsuLastName = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.StsuLastName))
                        lObj.StsuFirstName = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.StsuFirstName))
                        lObj.StsuMidInit = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.StsuMidInit))
                        ' HP Day, Per and audit fields use COMPToVar and COMPToVBDate instead of
                        ' the QDBI converters, because the layouts store these values at different
                        ' widths. Each Day field here is 4 bytes, against 6 in QDBI, and each Per
                        ' field is 2 bytes, against 4.
                        lObj.StsuDayCurr = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.StsuDayCurr), 1)
                        lObj.StsuDayPrior = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.StsuDayPrior), 1)
                        lObj.StsuDayTotal = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.StsuDayTotal), 1)
                        lObj.StsuDayCurrLT = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.StsuDayCurrLt), 1)
                        lObj.StsuDayPriorLT = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.StsuDayPriorLt), 1)
                        lObj.StsuDayTotalLT = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.StsuDayTotalLt), 1)
                        lObj.StsuPerCurr = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.StsuPerCurr), 0)
                        lObj.StsuPerPrior = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.StsuPerPrior), 0)
                        lObj.StsuPerTotal = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.StsuPerTotal), 0)
                        lObj.StsuPerCurrLT = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.StsuPerCurrLt), 0)
                        lObj.StsuPerPriorLT = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.StsuPerPriorLt), 0)
                        lObj.StsuPerTotalLT = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.StsuPerTotalLt), 0)
                        lObj.StsuActiveFlag = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.StsuActiveFlag))
                        lObj.StsuRfu = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.StsuRfu))
                        lObj.StsuAuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.StsuAuditId))
                        lObj.StsuAuditDate = QSSNETBase.QSSHPNET.COMPToVBDate(New String(sHPInt.StsuAuditDate))
                        lObj.StsuAuditTime = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.StsuAuditTime), 0)
                End Select


                Return lObj

            Catch ex As Exception
                ' Failures from either branch end up here, including those already wrapped by a
                ' layout's FromString, and are wrapped again. A parse error therefore shows two
                ' message boxes and reaches the caller as one ApplicationException whose message
                ' contains the inner one.
                Call MsgBox("Error in Public FromString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Produces the record text for the requested format by delegating to this structure's
        ''' AsString with DataFormatString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses str through the public FromString and returns the new STT_D_SUBSTITUTE as an
        ''' IMasterfileRetriever. The parsed values are carried by the returned object and are not
        ''' copied into the value this is called on.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure 'STT_D_SUBSTITUTE
End Class 'PERPAY
