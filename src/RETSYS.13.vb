' Converts D_PERS_EXTRA records between fixed-width strings and structure values, in either a
' 136-character HP layout or a 162-character QDBI layout. Each layout is a private structure of
' ANSI char arrays whose sizes fix every field's offset. The public FromString chooses a layout by
' format name and parses the text into a shared layout instance. It then converts each char field
' with helper routines into the D_PERS_EXTRA members. The IMasterfileRetriever methods route to
' these parsers and to AsString, and every failure shows a message box before an
' ApplicationException is raised.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.Collections
Imports LorroZo.TELTANORNetBase.Extensions
Imports LorroZo.TELTANORNetBase.ModelsOldDatatypes

Partial Public Class RETSYS

#Region "Structure Definitions"


    Partial Public Structure D_PERS_EXTRA
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' HP record layout, 136 characters in all, each marshaled as one ANSI byte. Worked
        ''' offsets: RpeSsn0 at 0, RpeSsn at 1–9, RpeSsn02 at 10, RpeSsn2 at 11–19, RpeServBegDate
        ''' at 38–45, RpeRetBase at 54–57 and RpeAuditTime at 132–135. Changing any SizeConst shifts
        ''' every later field and the total size.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpeSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend RpeSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpeSsn02() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend RpeSsn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RpeRepYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RpeRepMonth() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RpeDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RpeSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RpeStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RpeTransType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RpeServBegDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RpeServEndDate() As Char
            ''' <summary>
            ''' The five amount fields are 4 bytes each here but 8 characters in QDBIStruct, because
            ''' FromString decodes them with COMP3ToVar rather than as text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RpeRetBase() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RpeRetGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RpeUnits() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RpeContAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RpeBoContAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpeFlag01() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpeFlag02() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpeFlag03() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpeFlag04() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RpeFlag05() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)>
            Friend RpeFlagsRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend RpeRfu() As Char
            ''' <summary>
            ''' The three audit fields are 4 bytes each and are decoded as COMP values, unlike the
            ''' 8-character QDBI audit fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RpeAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RpeAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RpeAuditTime() As Char

            ''' <summary>
            ''' Serializes the current field values by marshaling the structure into unmanaged
            ''' memory, copying out exactly SizeOf bytes, and turning each byte into one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim totalBytes As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteBuffer(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged block is freed in the Finally, so it is released even when
                    ' StructureToPtr or Copy throws.
                    Dim dataPointer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(totalBytes)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, dataPointer, True)
                        System.Runtime.InteropServices.Marshal.Copy(dataPointer, byteBuffer, 0, totalBytes)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(dataPointer)
                    End Try
                    ' The result has one character per marshaled byte, so its length equals the
                    ' record size, 136 for this layout.
                    Return ByteArrayToString(byteBuffer)
                Catch ex As System.Exception
                    ' The message box appears before the rethrow, so a caller that catches the
                    ' ApplicationException still shows the user the error. Only the message text
                    ' and stack trace are kept, not the original exception object.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct parsed from str. Only the type of Me is used, not its
            ''' contents. PtrToStructure reads Marshal.SizeOf bytes from the ANSI copy, so a shorter
            ''' str is first padded with spaces to a complete 136-character record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim totalBytes As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A null str is passed through unpadded, and StringToHGlobalAnsi then returns
                    ' a zero pointer. A str longer than 136 characters is not cut, but only its
                    ' first 136 bytes are read.
                    Dim newStruct As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(totalBytes)))
                    Dim structContainer = System.Runtime.InteropServices.Marshal.PtrToStructure(newStruct, Me.GetType())
                    ' A zero pointer makes PtrToStructure return Nothing, so a null input yields a
                    ' default HPStruct whose char arrays are all Nothing.
                    Dim retVal As HPStruct = If(structContainer Is Nothing, New HPStruct(), DirectCast(structContainer, HPStruct))
                    ' The buffer is released after the copy. Freeing a zero pointer from a null
                    ' input does nothing.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(newStruct)
                    Return retVal
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds the string form of a marshaled buffer. A null array gives an all-space string
            ''' of the record length, taken from the shared sHPInt, which AsString never hits
            ''' because it always passes a filled buffer.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim ret As String
                Try
                    Dim recordSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ret = New String(CChar(Space(1)), recordSize)
                    Else
                        ret = ""
                        For Each b As Byte In byteArray
                            ' Chr maps each byte to exactly one character. Bytes above 127 are
                            ' mapped through the current ANSI code page.
                            ret += Chr(b).ToString
                        Next
                    End If
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                Return ret
            End Function
            ''' <summary>
            ''' Encodes with UTF-16, giving two bytes per character, so it is not the inverse of
            ''' ByteArrayToString's one-byte-per-character mapping. A null str raises inside
            ''' GetBytes and is rewrapped below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI record layout, 162 characters in all. Worked offsets: RpeSsn at 0–8, RpeRepYear at
        ''' 9–12, RpeDiNo at 15–17, RpeSeqNo at 18–21, RpeRetBase at 48–55 and RpeAuditTime at
        ''' 154–161. It has no RpeSsn0, RpeSsn02 or RpeSsn2 field, so those D_PERS_EXTRA members are
        ''' filled differently by FromString.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
            Friend RpeSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend RpeRepYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RpeRepMonth() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend RpeDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend RpeSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RpeStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RpeTransType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RpeServBegDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RpeServEndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RpeRetBase() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RpeRetGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RpeUnits() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RpeContAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RpeBoContAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend RpeFlag01() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend RpeFlag02() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend RpeFlag03() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend RpeFlag04() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend RpeFlag05() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=15)>
            Friend RpeFlagsRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)>
            Friend RpeRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RpeAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RpeAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RpeAuditTime() As Char

            ''' <summary>
            ''' Same marshal-copy-convert path as HPStruct.AsString, producing 162 characters for
            ''' this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim totalBytes As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteBuffer(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim dataPointer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(totalBytes)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, dataPointer, True)
                        System.Runtime.InteropServices.Marshal.Copy(dataPointer, byteBuffer, 0, totalBytes)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(dataPointer)
                    End Try
                    Return ByteArrayToString(byteBuffer)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new QDBIStruct built from str; only the type of Me is used. Input shorter
            ''' than 162 characters is padded with spaces, and longer input is read only up to 162
            ''' bytes. Null input gives a default QDBIStruct with all arrays Nothing.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim totalBytes As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim newStruct As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(totalBytes)))
                    Dim structContainer = System.Runtime.InteropServices.Marshal.PtrToStructure(newStruct, Me.GetType())
                    Dim retVal As QDBIStruct = If(structContainer Is Nothing, New QDBIStruct(), DirectCast(structContainer, QDBIStruct))
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(newStruct)
                    Return retVal
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim ret As String
                Try
                    ' The blank fallback length comes from the shared sQDBIInt, so it is 162
                    ' rather than HPStruct's 136.
                    Dim recordSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ret = New String(CChar(Space(1)), recordSize)
                    Else
                        ret = ""
                        For Each b As Byte In byteArray
                            ret += Chr(b).ToString
                        Next
                    End If
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                Return ret
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Parses str into a new D_PERS_EXTRA. It writes into the shared layout instance first and
        ''' then converts field by field, so concurrent calls can overwrite each other's parsed
        ''' fields.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As RETSYS.D_PERS_EXTRA
            Try
                Dim ret As New D_PERS_EXTRA(Nothing)
                ' Matching is case-insensitive and ignores surrounding spaces, so " qdbi " selects
                ' QDBI. Any other value, including empty or Nothing, falls to the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The result replaces the shared sQDBIInt, so a later call to FromString
                        ' overwrites it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ret.RpeSsn = HPStrToVBStr(New String(sQDBIInt.RpeSsn))
                        ' QDBI has a single SSN field, so RpeSsn and RpeSsn2 both receive it.
                        ' RpeSsn0 and RpeSsn02 keep whatever the new D_PERS_EXTRA was built with.
                        ret.RpeSsn2 = HPStrToVBStr(New String(sQDBIInt.RpeSsn))
                        ' The year is 4 characters in QDBI but 2 in HP, so it is converted with
                        ' QDBIYearToVBStr instead of being copied as text.
                        ret.RpeRepYear = QDBIYearToVBStr(New String(sQDBIInt.RpeRepYear), "XX")
                        ret.RpeRepMonth = HPStrToVBStr(New String(sQDBIInt.RpeRepMonth))
                        ' The QDBI field is 3 characters wide, while the HP field read in the
                        ' other branch is 2. DeflateString is called with 2, "0" and True.
                        ret.RpeDiNo = DeflateString(New String(sQDBIInt.RpeDiNo), 2, "0", True)
                        ' A 4-character unsigned number, forced to Integer with CInt. A value
                        ' outside Integer range makes CInt throw, which lands in the Catch below.
                        ret.RpeSeqNo = CInt(HPUnsignedNumToVar(New String(sQDBIInt.RpeSeqNo), 0))
                        ret.RpeStatus = HPStrToVBStr(New String(sQDBIInt.RpeStatus))
                        ret.RpeTransType = HPStrToVBStr(New String(sQDBIInt.RpeTransType))
                        ret.RpeServBegDate = HPUnsignedNumToVBDate(New String(sQDBIInt.RpeServBegDate))
                        ret.RpeServEndDate = HPUnsignedNumToVBDate(New String(sQDBIInt.RpeServEndDate))
                        ' All five amount fields use the same signed conversion with 2 as its
                        ' second argument, on 8-character fields starting at offset 48.
                        ret.RpeRetBase = QDBISignedNumToVar(New String(sQDBIInt.RpeRetBase), 2)
                        ret.RpeRetGross = QDBISignedNumToVar(New String(sQDBIInt.RpeRetGross), 2)
                        ret.RpeUnits = QDBISignedNumToVar(New String(sQDBIInt.RpeUnits), 2)
                        ret.RpeContAmt = QDBISignedNumToVar(New String(sQDBIInt.RpeContAmt), 2)
                        ret.RpeBoContAmt = QDBISignedNumToVar(New String(sQDBIInt.RpeBoContAmt), 2)
                        ret.RpeFlag01 = HPStrToVBStr(New String(sQDBIInt.RpeFlag01))
                        ret.RpeFlag02 = HPStrToVBStr(New String(sQDBIInt.RpeFlag02))
                        ret.RpeFlag03 = HPStrToVBStr(New String(sQDBIInt.RpeFlag03))
                        ret.RpeFlag04 = HPStrToVBStr(New String(sQDBIInt.RpeFlag04))
                        ret.RpeFlag05 = HPStrToVBStr(New String(sQDBIInt.RpeFlag05))
                        ret.RpeFlagsRfu = HPStrToVBStr(New String(sQDBIInt.RpeFlagsRfu))
                        ret.RpeRfu = HPStrToVBStr(New String(sQDBIInt.RpeRfu))
                        ret.RpeAuditId = HPStrToVBStr(New String(sQDBIInt.RpeAuditId))
                        ' QDBI audit date and time are 8-character unsigned numbers, whereas the
                        ' HP branch decodes 4-byte COMP fields for the same members.
                        ret.RpeAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.RpeAuditDate))
                        ret.RpeAuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.RpeAuditTime), 0))
                    Case Else
                        ' The HP path is the default layout. It fills the shared sHPInt, which a
                        ' later call overwrites.
                        sHPInt = sHPInt.FromString(str)
                        ' Only this layout carries RpeSsn0 and RpeSsn02, one character each, at
                        ' offsets 0 and 10.
                        ret.RpeSsn0 = HPStrToVBStr(New String(sHPInt.RpeSsn0))
                        ret.RpeSsn = HPStrToVBStr(New String(sHPInt.RpeSsn))
                        ret.RpeSsn02 = HPStrToVBStr(New String(sHPInt.RpeSsn02))
                        ret.RpeSsn2 = HPStrToVBStr(New String(sHPInt.RpeSsn2))
                        ret.RpeRepYear = HPStrToVBStr(New String(sHPInt.RpeRepYear))
                        ret.RpeRepMonth = HPStrToVBStr(New String(sHPInt.RpeRepMonth))
                        ret.RpeDiNo = HPStrToVBStr(New String(sHPInt.RpeDiNo))
                        ' The 2-byte sequence field at offset 26 is decoded as COMP binary rather
                        ' than text.
                        ret.RpeSeqNo = COMPToVar(New String(sHPInt.RpeSeqNo), 0)
                        ret.RpeStatus = HPStrToVBStr(New String(sHPInt.RpeStatus))
                        ret.RpeTransType = HPStrToVBStr(New String(sHPInt.RpeTransType))
                        ret.RpeServBegDate = HPUnsignedNumToVBDate(New String(sHPInt.RpeServBegDate))
                        ret.RpeServEndDate = HPUnsignedNumToVBDate(New String(sHPInt.RpeServEndDate))
                        ' Each 4-byte amount at offsets 54, 58, 62, 66 and 70 goes through
                        ' COMP3ToVar with the same 5 and 2 arguments.
                        ret.RpeRetBase = COMP3ToVar(New String(sHPInt.RpeRetBase), 5, 2)
                        ret.RpeRetGross = COMP3ToVar(New String(sHPInt.RpeRetGross), 5, 2)
                        ret.RpeUnits = COMP3ToVar(New String(sHPInt.RpeUnits), 5, 2)
                        ret.RpeContAmt = COMP3ToVar(New String(sHPInt.RpeContAmt), 5, 2)
                        ret.RpeBoContAmt = COMP3ToVar(New String(sHPInt.RpeBoContAmt), 5, 2)
                        ret.RpeFlag01 = HPStrToVBStr(New String(sHPInt.RpeFlag01))
                        ret.RpeFlag02 = HPStrToVBStr(New String(sHPInt.RpeFlag02))
                        ret.RpeFlag03 = HPStrToVBStr(New String(sHPInt.RpeFlag03))
                        ret.RpeFlag04 = HPStrToVBStr(New String(sHPInt.RpeFlag04))
                        ret.RpeFlag05 = HPStrToVBStr(New String(sHPInt.RpeFlag05))
                        ret.RpeFlagsRfu = HPStrToVBStr(New String(sHPInt.RpeFlagsRfu))
                        ret.RpeRfu = HPStrToVBStr(New String(sHPInt.RpeRfu))
                        ret.RpeAuditId = HPStrToVBStr(New String(sHPInt.RpeAuditId))
                        ' The 4-byte audit date at offset 128 and the audit time at 132 use COMP
                        ' decoders, unlike the service dates, which are 8-character unsigned
                        ' numbers.
                        ret.RpeAuditDate = COMPToVBDate(New String(sHPInt.RpeAuditDate))
                        ret.RpeAuditTime = COMPToVar(New String(sHPInt.RpeAuditTime), 0)
                End Select
                Return ret
            Catch ex As System.Exception
                ' Any conversion helper that throws ends here. No partially filled record is
                ' returned.
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and structure>D_PERS_EXTRA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try


        End Function


        ''' <summary>
        ''' The obj argument is not read; the text always comes from this instance's own values
        ''' through AsString in the given format.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

            Return AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Builds and returns a new, boxed D_PERS_EXTRA. This instance's fields are left unchanged,
        ''' but the shared layout instance for the chosen format is overwritten.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject

            Return FromString(str, DataFormatString)

        End Function
    End Structure
    Partial Public Structure D_STRS_ID_XREF
        Implements IMasterfileRetriever

        Public Tag As Object
        ''' <summary>
        ''' Structure fields cannot have initializers, so this dictionary is Nothing until assigned,
        ''' and a default D_STRS_ID_XREF has none.
        ''' </summary>
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public SxrfSsn0 As String
        Public SxrfSsn As String
        Public SxrfStrsId As String
        Public SxrfAuditId As String
        ''' <summary>
        ''' Defaults to DateTime.MinValue in a default structure, and SxrfAuditTime defaults to 0.
        ''' </summary>
        Public SxrfAuditDate As DateTime
        Public SxrfAuditTime As Integer

        ''' <summary>
        ''' Shared fields are not part of each structure value. This single instance is common to
        ''' all D_STRS_ID_XREF values and is not copied with them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct

        ''' <summary>
        ''' Likewise one QDBIStruct shared across every D_STRS_ID_XREF value. Its char arrays stay
        ''' Nothing until it is filled.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

    End Structure
#End Region

End Class
