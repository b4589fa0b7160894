' Converts employee benefit detail records between fixed-width text and a typed .NET record, and
' declares the fields of the benefit header record. FromString picks one of two byte layouts by
' format name. It copies the text through unmanaged memory into the matching private layout
' structure, then converts each fixed-width field into a typed value on a new record using the
' QSSHPNET helpers. Each layout structure can also marshal its fields back into one character per
' byte. StringToObject and ObjectToString expose this through IMasterfileRetriever, and parsing
' goes through a layout instance held in a field that every call overwrites.
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars


Imports LorroZo.TELTANORNetBase

Partial Public Class BENMGT

    Partial Public Structure D_EMP_BEN_DTL
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds a fresh record rather than filling Me's fields. The format name is trimmed and
        ''' upper-cased, so " qdbi " selects the QDBI layout and any other text selects the HP
        ''' layout.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_EMP_BEN_DTL

            Try

                ' Fields that the chosen layout does not carry stay as this constructor leaves
                ' them. The QDBI branch never assigns BedSsn0 or BedRfu.
                Dim oRec As New D_EMP_BEN_DTL(Nothing)

                Dim sFormat As String = Trim(UCase(DataFormatString))

                If sFormat = "QDBI" Then

                    ' The parsed layout is stored back into the field before any value is read
                    ' from it. Afterwards the field holds the most recently parsed QDBI record,
                    ' whoever the caller was.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ' BedDi is three characters in the QDBI layout but two in the HP layout. Here
                    ' it goes through DeflateString with 2 and "0" rather than HPStrToVBStr.
                    oRec.BedDi = QSSHPNET.DeflateString(New String(sQDBIInt.BedDi), 2, "0", True)
                    oRec.BedSsn = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BedSsn))
                    oRec.BedHdrSeq = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BedHdrSeq))
                    ' QDBI dates and times are eight-character fields read by the HPUnsignedNum
                    ' helpers. The HP layout keeps the same values in four-byte fields read by the
                    ' COMP helpers.
                    oRec.BedAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BedAuditDate))
                    oRec.BedAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BedAuditTime), 0))
                    oRec.BedAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BedAuditId))
                    oRec.BedLineNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BedLineNo))
                    oRec.BedPlan = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BedPlan))
                    oRec.BedLevel = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BedLevel))
                    oRec.BedOverLevel = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BedOverLevel))
                    ' The trailing argument here equals the last COMP3ToVar argument for the same
                    ' field in the HP branch: 2 for both amounts and BedBenUnits, 4 for BedBenRate
                    ' and 0 for BedIncrement.
                    oRec.BedEmpeAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BedEmpeAmount), 2))
                    oRec.BedEmpeRule = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BedEmpeRule))
                    oRec.BedEmprAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BedEmprAmount), 2))
                    oRec.BedEmprRule = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BedEmprRule))
                    oRec.BedEmpeAmtFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BedEmpeAmtFlag))
                    oRec.BedEmprAmtFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BedEmprAmtFlag))
                    oRec.BedFlag1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BedFlag1))
                    oRec.BedDatePost = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BedDatePost))
                    oRec.BedBenRate = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BedBenRate), 4))
                    ' BedIncrement is the only seven-character QDBI field. Seven digits top out at
                    ' 9999999, which fits the Integer that CInt produces.
                    oRec.BedIncrement = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BedIncrement), 0))
                    oRec.BedBenUnits = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BedBenUnits), 2))
                    oRec.BedOverUnits = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BedOverUnits))

                Else

                    ' Every format name other than QDBI ends up here, and the 112-character HP
                    ' layout is parsed into sHPInt the same way.
                    sHPInt = sHPInt.FromString(str)

                    oRec.BedDi = QSSHPNET.HPStrToVBStr(New String(sHPInt.BedDi))
                    oRec.BedSsn0 = QSSHPNET.HPStrToVBStr(New String(sHPInt.BedSsn0))
                    oRec.BedSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.BedSsn))
                    oRec.BedHdrSeq = QSSHPNET.HPStrToVBStr(New String(sHPInt.BedHdrSeq))
                    ' COMP fields are four raw bytes carried as characters, so the ANSI copy in
                    ' the layout's FromString has to keep each byte value intact for COMPToVBDate
                    ' and COMPToVar.
                    oRec.BedAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.BedAuditDate))
                    oRec.BedAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.BedAuditTime), 0))
                    oRec.BedAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.BedAuditId))
                    oRec.BedLineNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BedLineNo))
                    oRec.BedPlan = QSSHPNET.HPStrToVBStr(New String(sHPInt.BedPlan))
                    oRec.BedLevel = QSSHPNET.HPStrToVBStr(New String(sHPInt.BedLevel))
                    oRec.BedOverLevel = QSSHPNET.HPStrToVBStr(New String(sHPInt.BedOverLevel))
                    ' Each packed field is four bytes wide, but the middle COMP3ToVar argument
                    ' differs by field: 5 for both amounts and BedBenUnits, 3 for BedBenRate and 7
                    ' for BedIncrement.
                    oRec.BedEmpeAmount = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.BedEmpeAmount), 5, 2))
                    oRec.BedEmpeRule = QSSHPNET.HPStrToVBStr(New String(sHPInt.BedEmpeRule))
                    oRec.BedEmprAmount = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.BedEmprAmount), 5, 2))
                    oRec.BedEmprRule = QSSHPNET.HPStrToVBStr(New String(sHPInt.BedEmprRule))
                    oRec.BedEmpeAmtFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.BedEmpeAmtFlag))
                    oRec.BedEmprAmtFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.BedEmprAmtFlag))
                    oRec.BedFlag1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.BedFlag1))
                    oRec.BedDatePost = QSSHPNET.COMPToVBDate(New String(sHPInt.BedDatePost))
                    oRec.BedBenRate = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.BedBenRate), 3, 4))
                    oRec.BedIncrement = CInt(QSSHPNET.COMP3ToVar(New String(sHPInt.BedIncrement), 7, 0))
                    oRec.BedBenUnits = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.BedBenUnits), 5, 2))
                    oRec.BedOverUnits = QSSHPNET.HPStrToVBStr(New String(sHPInt.BedOverUnits))
                    ' BedRfu exists only in the HP layout, so only this branch fills it.
                    oRec.BedRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.BedRfu))

                End If

                Return oRec

            Catch ex As Exception

                ' Any failure, including one raised inside a helper, first shows a modal MsgBox
                ' that waits for the user. It then throws an ApplicationException that carries the
                ' original message and stack trace only as text.
                MsgBox("Error in Public FromString.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

            End Try

        End Function


        ''' <summary>
        ''' Satisfies the interface by serializing this record through its own AsString for the same
        ''' format name.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

            Return AsString(DataFormatString)

        End Function


        ''' <summary>
        ''' The parsed structure comes back boxed as IMasterfileRetriever, so callers cast back to
        ''' D_EMP_BEN_DTL to reach its fields. Changing the boxed copy does not change any other
        ''' copy.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject

            Return FromString(str, DataFormatString)

        End Function

        ''' <summary>
        ''' The HP byte layout has 24 character arrays, each marshalled as one byte per element in
        ''' declaration order with no gaps, for 112 bytes in all. Resizing or reordering a field
        ''' shifts every later offset.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BedDi() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BedSsn0() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend BedSsn() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BedHdrSeq() As Char

            ''' <summary>
            ''' Offsets 16 to 19 hold the raw four-byte value that COMPToVBDate decodes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BedAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BedAuditTime() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BedAuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BedLineNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BedPlan() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BedLevel() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BedOverLevel() As Char

            ''' <summary>
            ''' Offsets 42 to 45 hold the four-byte packed value that COMP3ToVar decodes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BedEmpeAmount() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BedEmpeRule() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BedEmprAmount() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BedEmprRule() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BedEmpeAmtFlag() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BedEmprAmtFlag() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BedFlag1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BedDatePost() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BedBenRate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BedIncrement() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BedBenUnits() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BedOverUnits() As Char

            ''' <summary>
            ''' Offsets 76 to 111 close the layout at 112 bytes. Only the HP branch reads this
            ''' field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend BedRfu() As Char

            ''' <summary>
            ''' Marshals the fields into an unmanaged buffer, copies that buffer into a byte array
            ''' and turns each byte into one character. The result therefore has exactly
            ''' Marshal.SizeOf characters, 112 here.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim iSize As Integer

                    iSize = Marshal.SizeOf([GetType]())

                    Dim arr(Marshal.SizeOf([GetType]()) - 1) As Byte

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)

                    Try
                        Marshal.StructureToPtr(Me, ptr, True)

                        Marshal.Copy(ptr, arr, 0, iSize)

                    Finally
                        ' Runs even when StructureToPtr or Copy throws, so the buffer is released
                        ' on every path through the inner Try.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(arr)

                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function


            ''' <summary>
            ''' Makes an ANSI copy of str in unmanaged memory and reads Marshal.SizeOf bytes from it
            ''' into a new layout value. Characters beyond the layout size are never read.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct

                Try

                    Dim iSize As Integer

                    iSize = Marshal.SizeOf([GetType]())

                    ' A shorter string is first padded with spaces to the full 112-byte HP
                    ' layout, because PtrToStructure copies Marshal.SizeOf bytes from this buffer
                    ' and StringToHGlobalAnsi allocates only the string length plus a terminator.
                    ' Fields read with COMP3ToVar and COMPToVar arrive here as characters, so
                    ' each character must map to one byte in the ANSI code page.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))

                    ' PtrToStructure copies the bytes into new managed char arrays, so output does
                    ' not refer to the buffer that is freed next.
                    Dim output As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)

                    Marshal.FreeHGlobal(ptr)

                    Return output

                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function


            ''' <summary>
            ''' Maps each byte through Chr, which uses the current ANSI code page. Byte 65 gives
            ''' "A", and a 112-byte array gives 112 characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String

                Try
                    Dim iSize As Integer

                    iSize = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then

                        ' The one-character string converts to the space Char, so a Nothing array
                        ' yields as many spaces as the HP layout is wide, 112.
                        Return New String(Space(1), iSize)

                    Else

                        Dim oSB As New System.Text.StringBuilder()

                        For Each zbyte As Byte In byteArray

                            oSB.Append(Chr(zbyte))

                        Next zbyte

                        Return oSB.ToString()

                    End If

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function


            ''' <summary>
            ''' Encodes as UTF-16 with two bytes per character, so "AB" becomes 41 00 42 00. That is
            ''' twice the length of the one-byte-per-character form the layouts marshal.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()

                Try

                    Dim oEncoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding

                    Return oEncoding.GetBytes(str)

                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

        End Structure

        ''' <summary>
        ''' The QDBI byte layout has 22 fields totalling 111 bytes. Dates, times, amounts, the rate
        ''' and the units are eight characters wide and BedIncrement is seven. The layout has no
        ''' BedSsn0 and no BedRfu.
        ''' </summary>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend BedDi() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend BedSsn() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BedHdrSeq() As Char

            ''' <summary>
            ''' Offsets 16 to 23, twice the width of the same field in the HP layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BedAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BedAuditTime() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BedAuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BedLineNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BedPlan() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BedLevel() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BedOverLevel() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BedEmpeAmount() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BedEmpeRule() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BedEmprAmount() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BedEmprRule() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BedEmpeAmtFlag() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BedEmprAmtFlag() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BedFlag1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BedDatePost() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BedBenRate() As Char

            ''' <summary>
            ''' Offsets 94 to 100. Only this field is seven characters wide.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend BedIncrement() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BedBenUnits() As Char

            ''' <summary>
            ''' Offsets 109 to 110 end the layout at 111 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BedOverUnits() As Char

            ''' <summary>
            ''' Same marshal-and-copy steps as the HP layout, yielding exactly 111 characters.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim iSize As Integer

                    iSize = Marshal.SizeOf([GetType]())

                    Dim arr(Marshal.SizeOf([GetType]()) - 1) As Byte

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)

                    Try
                        Marshal.StructureToPtr(Me, ptr, True)

                        Marshal.Copy(ptr, arr, 0, iSize)

                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(arr)

                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function


            ''' <summary>
            ''' Reads 111 bytes from the ANSI copy into a new QDBI layout value.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct

                Try

                    Dim iSize As Integer

                    iSize = Marshal.SizeOf([GetType]())

                    ' Same rule as the HP layout: a shorter string is padded with spaces to 111
                    ' characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))

                    ' The char arrays are copied out before the buffer is freed on the next step.
                    Dim output As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)

                    Marshal.FreeHGlobal(ptr)

                    Return output

                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function


            ''' <summary>
            ''' Same byte-to-character mapping as the HP version. A Nothing array yields 111 spaces,
            ''' sized from sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String

                Try
                    Dim iSize As Integer

                    iSize = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then

                        Return New String(Space(1), iSize)

                    Else

                        Dim oSB As New System.Text.StringBuilder()

                        For Each zbyte As Byte In byteArray

                            oSB.Append(Chr(zbyte))

                        Next zbyte

                        Return oSB.ToString()

                    End If

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function


            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, exactly as the HP version does.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()

                Try

                    Dim oEncoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding

                    Return oEncoding.GetBytes(str)

                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>D_EMP_BEN_DTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())

                End Try

            End Function

        End Structure


    End Structure

    Partial Public Structure D_EMP_BEN_HDR
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are created only by New(dummy). A header declared without that
        ''' constructor leaves both set to Nothing.
        ''' </summary>
        Public Tag As Object

        ''' <summary>
        ''' The structure is a value type, so copying a header copies this reference, and every copy
        ''' shares the same dictionary.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        Public BehDist As String

        Public BehPlSsn0 As String

        Public BehPlSsn As String

        Public BehPkg As String

        Public BehLvl As String

        Public BehDiSsn As String

        Public BehSsn0 As String

        Public BehSsn As String

        Public BehDiNo As String

        Public BehDiPkg As String

        Public BehPackage As String

        ''' <summary>
        ''' Dates are held as Date values and the audit time as an Integer, matching how the detail
        ''' record stores its audit fields.
        ''' </summary>
        Public BehAuditDate As Date

        Public BehAuditTime As Integer

        Public BehAuditId As String

        Public BehSeq As String

        Public BehDftLevel As String

        Public BehDateEligible As Date

        Public BehDateStart As Date

        Public BehDateEnd As Date

        Public BehStatus As String

        Public BehFteCalc As String

        Public BehFteLock As String

        Public BehFte As Double

        Public BehBuNo As String

        Public BehAllocOpt As String

        Public BehEmpePercent As Double

        Public BehEmprPercent As Double

        Public BehWsDi As String

        Public BehWsSsn0 As String

        Public BehWsSsn As String

        Public BehSection125 As String

        Public BehPrimary As String

        Public BehCobra As String

        Public BehUserFieldM As String

        Public BehUserFieldD As String

        Public BehDateEligibleEnd As Date

        Public BehSalaryCalc As String

        Public BehSalaryLock As String

        Public BehBaseSalary As Integer

        Public BehRecalcNeeded As String

        Public BehVbas As String

        Public BehRfu As String

        ''' <summary>
        ''' One layout instance per format, held at type level and shared by every header value
        ''' rather than kept per record.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()

        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' Visual Basic structures always have a parameterless constructor that cannot be
        ''' customized, so this overload is how a header gets Tag and ExtraData created. All other
        ''' fields keep their defaults: Nothing for strings, 0 for numbers and the earliest Date for
        ''' dates.
        ''' </summary>
        Public Sub New(dummy As String)

            Tag = New Object()

            ExtraData = New Dictionary(Of String, Object)()

        End Sub

    End Structure

End Class
