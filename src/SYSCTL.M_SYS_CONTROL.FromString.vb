' Converts one fixed-width text row into an M_SYS_CONTROL value and back, using one of two column
' layouts chosen by a format name. FromString places the row over HPStruct or QDBIStruct through
' unmanaged marshalling and keeps the parsed layout in sHPInt or sQDBIInt. It then converts each
' fixed-width column into a typed field with QSSHPNET helpers. The two layouts differ in the
' widths of the audit id, date and time columns and in which field their last 80-character column
' fills. StringToObject and ObjectToString expose this conversion through IMasterfileRetriever, so
' a generic caller needs only a row and a format name.
Imports System.Runtime.InteropServices
Imports System.Text

Imports LorroZo.TELTANORNetBase

Partial Public Class SYSCTL
    'Partial cont'd
    Partial Public Structure M_SYS_CONTROL
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds a new value from one row. The format name picks the layout: the QDBI path decodes
        ''' the audit date and time as unsigned numeric text, and every other name decodes them with
        ''' the COMP helpers.
        ''' </summary>
        Public Function FromString(ByVal str As String, DataFormatString As String) As M_SYS_CONTROL
            Try

                ' The branches below write MiscFlags20(0) through MiscFlags20(19). That array must
                ' therefore already exist with at least 20 slots after this constructor, and the
                ' field the chosen branch skips (CtlParmsRfu or CtlParms2) keeps whatever the
                ' constructor gave it.
                Dim result As New M_SYS_CONTROL(Nothing)
                ' Matching ignores case and surrounding blanks, so " qdbi " selects the QDBI
                ' layout and any other value, such as "HP", falls to the else branch.
                Dim DataFormatStringParsed As String = Trim(UCase(DataFormatString))

                ' The QDBI row is 208 chars: RecType 0-3, AuditId 4-11, AuditDate 12-19, AuditTime
                ' 20-27, flags 28-47, CtlParms 48-127, CtlParms2 128-207.
                If DataFormatStringParsed = "QDBI" Then

                    ' The parsed layout is stored back into sQDBIInt, so that member holds this
                    ' row's columns after the call and later reads of it see the latest parse.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ' Each column is a fixed char array. New String turns it into text of exactly
                    ' that width (4 chars here) before the helper converts it.
                    result.RecType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RecType))
                    result.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    ' The 8-char date and time columns are read as unsigned numbers here. The same
                    ' columns in the HP layout are 4 chars wide and use different helpers.
                    result.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    result.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                    ' The twenty one-char columns at offsets 28 to 47 fill MiscFlags20 in order,
                    ' so MiscFlags20_n lands at index n-1; for example, MiscFlags20_20 goes to
                    ' index 19.
                    result.MiscFlags20(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_1))
                    result.MiscFlags20(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_2))
                    result.MiscFlags20(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_3))
                    result.MiscFlags20(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_4))
                    result.MiscFlags20(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_5))
                    result.MiscFlags20(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_6))
                    result.MiscFlags20(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_7))
                    result.MiscFlags20(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_8))
                    result.MiscFlags20(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_9))
                    result.MiscFlags20(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_10))
                    result.MiscFlags20(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_11))
                    result.MiscFlags20(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_12))
                    result.MiscFlags20(12) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_13))
                    result.MiscFlags20(13) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_14))
                    result.MiscFlags20(14) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_15))
                    result.MiscFlags20(15) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_16))
                    result.MiscFlags20(16) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_17))
                    result.MiscFlags20(17) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_18))
                    result.MiscFlags20(18) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_19))
                    result.MiscFlags20(19) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlags20_20))
                    ' These two 80-char blocks close the 208-char row. Only this branch fills
                    ' CtlParms2.
                    result.CtlParms = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CtlParms))
                    result.CtlParms2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CtlParms2))

                Else

                    ' The parsed layout is kept in sHPInt, the same way the QDBI branch keeps
                    ' sQDBIInt, so each layout has its own member holding the last row read.
                    sHPInt = sHPInt.FromString(str)

                    ' The HP row is 196 chars: RecType 0-3, AuditId 4-7, AuditDate 8-11, AuditTime
                    ' 12-15, flags 16-35, CtlParms 36-115, CtlParmsRfu 116-195.
                    result.RecType = QSSHPNET.HPStrToVBStr(New String(sHPInt.RecType))
                    result.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                    ' Both the date and the time here are 4-char columns decoded by the COMP
                    ' helpers rather than the unsigned-number helpers used for QDBI.
                    result.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                    result.AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                    ' The flags sit at offsets 16 to 35 in this layout. They map to MiscFlags20
                    ' indexes 0 to 19 exactly as in the QDBI branch.
                    result.MiscFlags20(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_1))
                    result.MiscFlags20(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_2))
                    result.MiscFlags20(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_3))
                    result.MiscFlags20(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_4))
                    result.MiscFlags20(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_5))
                    result.MiscFlags20(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_6))
                    result.MiscFlags20(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_7))
                    result.MiscFlags20(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_8))
                    result.MiscFlags20(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_9))
                    result.MiscFlags20(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_10))
                    result.MiscFlags20(10) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_11))
                    result.MiscFlags20(11) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_12))
                    result.MiscFlags20(12) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_13))
                    result.MiscFlags20(13) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_14))
                    result.MiscFlags20(14) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_15))
                    result.MiscFlags20(15) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_16))
                    result.MiscFlags20(16) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_17))
                    result.MiscFlags20(17) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_18))
                    result.MiscFlags20(18) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_19))
                    result.MiscFlags20(19) = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlags20_20))
                    ' Only this branch fills CtlParmsRfu, from chars 116-195, which end the row.
                    result.CtlParms = QSSHPNET.HPStrToVBStr(New String(sHPInt.CtlParms))
                    result.CtlParmsRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.CtlParmsRfu))

                End If

                ' M_SYS_CONTROL is a structure, so the caller receives its own copy of the filled
                ' value.
                Return result

            Catch ex As System.Exception
                ' A failure in a nested FromString has already shown its own box and raised an
                ' ApplicationException. This catch then shows a second modal box around it, so one
                ' bad row can block the thread twice before the exception reaches the caller.
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                ' The caller gets the original message and stack trace as text inside this
                ' message. The original exception object is not attached as the inner exception.
                Throw New System.ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function 'FromString

        ''' <summary>
        ''' Writes out the value this call is made on, using AsString with the same format name, so
        ''' both interface directions select the layout by that name.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function 'ObjectToString

        ''' <summary>
        ''' The parsed structure is boxed into the interface type. Casting it back to M_SYS_CONTROL
        ''' yields a copy, so changes to that copy do not reach the boxed value.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function 'StringToObject

        ''' <summary>
        ''' Column layout of the 196-char row: four 4-char columns, twenty 1-char flags and two
        ''' 80-char blocks (16 + 20 + 160). The field order fixes every offset, so reordering fields
        ''' shifts all later columns.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' The structure gives no CharSet, so marshalling uses ANSI and each Char takes one
            ''' byte. SizeConst is therefore both the char count and the byte width of a column.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RecType() As Char   '4 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId() As Char   '4 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate() As Char   '4 byte column value inited by QSSHPNET.HInitDate
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime() As Char   '4 byte column value inited by QSSHPNET.HInitNum
            ''' <summary>
            ''' A SizeConst of 1 makes each of these twenty fields a single char. Together they span
            ''' only 20 chars, offsets 16 to 35.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_1() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_2() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_3() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_4() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_5() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_6() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_7() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_8() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_9() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_10() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_11() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_12() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_13() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_14() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_15() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_16() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_17() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_18() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_19() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_20() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            ''' <summary>
            ''' Two 80-char blocks follow the flags. CtlParms occupies 36-115 and CtlParmsRfu
            ''' occupies 116-195.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)>
            Friend CtlParms() As Char   '80 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)>
            Friend CtlParmsRfu() As Char   '80 byte column value inited by QSSHPNET.HInitStr

            ''' <summary>
            ''' Marshals the current columns into an unmanaged block of SizeOf bytes (196) and
            ''' copies that block into a managed byte array. It then turns the array into a 196-char
            ''' string with one char per byte.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim a(Marshal.SizeOf(Me) - 1) As Byte
                    ' The block is freed in Finally, so it is released even when StructureToPtr or
                    ' Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, a, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' ByteArrayToString maps each byte to one char, so the returned row has the
                    ' same length as the marshalled layout.
                    Return ByteArrayToString(a)

                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function 'AsString

            ''' <summary>
            ''' Lays a row over this structure. A shorter str is first padded with spaces to one
            ''' full row. Only the first row-length characters are used, and anything after them is
            ''' ignored.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try

                    ' Padding to SizeOf (196) makes StringToHGlobalAnsi write at least 196 bytes
                    ' plus a terminator. PtrToStructure then reads within the block; for example,
                    ' a 150-char row gets 46 trailing spaces.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure copies the bytes into new char arrays, so the result no
                    ' longer depends on the unmanaged block freed on the next line.
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.[GetType]()), HPStruct)
                    Marshal.FreeHGlobal(ptr)

                    Return result

                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function 'FromString

            ''' <summary>
            ''' Turns marshalled bytes back into text, one char per byte. A Nothing array yields a
            ''' blank row of full width instead of an empty string.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try

                    ' Size is used only for the Nothing case, where the result is SizeOf(sHPInt)
                    ' spaces: 196 for this layout.
                    Dim Size As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        Return New String(Space(1), Size)
                    End If

                    Dim sb As StringBuilder = New StringBuilder()

                    For Each b As Byte In byteArray
                        ' Chr maps bytes 0 to 127 to the same code and higher bytes through the
                        ' current ANSI code page. It always yields one char per byte, so a
                        ' 196-byte array gives a 196-char string.
                        sb.Append(Chr(b))
                    Next

                    Return sb.ToString()

                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function 'ByteArrayToString

            ''' <summary>
            ''' UnicodeEncoding gives two bytes per char, so a 196-char row becomes 392 bytes. This
            ''' is not the one-byte-per-char form that AsString reads from the marshalled block.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function 'StringToByteArray

        End Structure   'HPStruct

        ''' <summary>
        ''' Column layout of the 208-char row: a 4-char RecType, three 8-char audit columns, twenty
        ''' 1-char flags and two 80-char blocks (4 + 24 + 20 + 160).
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RecType() As Char   '4 byte column value inited by QSSHPNET.HInitStr
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime are each 8 chars here, twice their HP widths. This
            ''' moves every later column 12 chars to the right of its HP offset.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId() As Char   '8 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate() As Char   '8 byte column value inited by QSSHPNET.HInitDate
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime() As Char   '8 byte column value inited by QSSHPNET.HInitNum
            ''' <summary>
            ''' Each flag is again a single char, because SizeConst is 1. The twenty flags span
            ''' offsets 28 to 47.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_1() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_2() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_3() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_4() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_5() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_6() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_7() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_8() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_9() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_10() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_11() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_12() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_13() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_14() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_15() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_16() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_17() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_18() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_19() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MiscFlags20_20() As Char   '20 byte column value inited by QSSHPNET.HInitStr
            ''' <summary>
            ''' CtlParms occupies 48-127 and CtlParms2 occupies 128-207, so the last block carries a
            ''' different field than in HPStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)>
            Friend CtlParms() As Char   '80 byte column value inited by QSSHPNET.HInitStr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)>
            Friend CtlParms2() As Char   '80 byte column value inited by QSSHPNET.HInitStr

            ''' <summary>
            ''' Same round trip as in HPStruct, but SizeOf is 208, so the returned row is 208 chars
            ''' long.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim a(Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged block is freed in Finally, so a throw from StructureToPtr or
                    ' Copy still releases it.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, a, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(a)

                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function 'AsString

            Friend Function FromString(str As String) As QDBIStruct
                Try

                    ' Rows shorter than 208 chars are padded with spaces to that width. Characters
                    ' beyond 208 are not read into any column.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' The structure receives its own copies of the column arrays, so freeing the
                    ' block afterwards does not affect the result.
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.[GetType]()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)

                    Return result

                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function 'FromString

            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try

                    ' Size sets only the width of the blank row returned for a Nothing array,
                    ' which is 208 spaces for this layout.
                    Dim Size As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(Space(1), Size)
                    End If

                    Dim sb As StringBuilder = New StringBuilder()

                    For Each b As Byte In byteArray
                        ' Each byte becomes exactly one char, so the output length always equals
                        ' the array length, here 208.
                        sb.Append(Chr(b))
                    Next

                    Return sb.ToString()

                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function 'ByteArrayToString

            ''' <summary>
            ''' The result is UTF-16 with two bytes per char, so a 208-char row gives 416 bytes
            ''' rather than the 208-byte marshalled layout.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function 'StringToByteArray

        End Structure   'QDBIStruct

    End Structure 'M_SYS_CONTROL

End Class 'SYSCTL
