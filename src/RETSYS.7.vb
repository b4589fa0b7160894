' Converts fixed-width text records to and from the D_MR87_TRANS structure in one of two layouts,
' chosen by a format string: "QDBI" selects a 131-character layout, and any other value selects a
' 104-character layout. Incoming text is padded, copied into unmanaged memory and marshalled onto
' a private nested structure of fixed-size Char arrays. That image is kept in a shared field, and
' each of its fields is then converted by QSSHPNET helpers into the public fields of a fresh
' record. The nested structures can also marshal themselves back into text, and the interface
' members route through AsString and FromString. D_PERS_APPT declares its record fields, its
' shared parse images and a constructor that allocates per-record objects.
Option Strict On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class RETSYS
    Partial Public Structure D_MR87_TRANS
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' The format string is trimmed and upper-cased before comparison, so " qdbi " selects the
        ''' QDBI layout. A value such as "QDB" or "HP" falls to the Else branch, and so does any
        ''' other value.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_MR87_TRANS
            Try
                ' The result starts from the blank record built by New(Nothing), so any field a
                ' branch does not assign keeps that record's initial value. The QDBI branch never
                ' assigns DmrSsn0 or DmrRfu.
                Dim tmp As New D_MR87_TRANS(Nothing)
                Dim cleanDFS = Trim(UCase(DataFormatString))
                If cleanDFS = "QDBI" Then
                    ' The parsed image is stored in the shared sQDBIInt, so it is replaced on
                    ' every QDBI call and holds the last record parsed. The instance is used only
                    ' for its type and size, and the returned record is built from tmp.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Unlike every other text field, the QDBI DmrDiSsn (characters 0 to 2) goes
                    ' through CStr and DeflateString with 2, "0", True instead of HPStrToVBStr. In
                    ' the HP layout the same three positions are split into DmrDiSsn (two
                    ' characters) and DmrSsn0 (one character).
                    tmp.DmrDiSsn = QSSHPNET.DeflateString(CStr(sQDBIInt.DmrDiSsn), 2, "0", True)
                    tmp.DmrSsn = QSSHPNET.HPStrToVBStr(sQDBIInt.DmrSsn)
                    tmp.DmrLastName = QSSHPNET.HPStrToVBStr(sQDBIInt.DmrLastName)
                    tmp.DmrFirstName = QSSHPNET.HPStrToVBStr(sQDBIInt.DmrFirstName)
                    tmp.DmrMidInit = QSSHPNET.HPStrToVBStr(sQDBIInt.DmrMidInit)
                    tmp.DmrTransCode = QSSHPNET.HPStrToVBStr(sQDBIInt.DmrTransCode)
                    tmp.DmrSex = QSSHPNET.HPStrToVBStr(sQDBIInt.DmrSex)
                    tmp.DmrAssignmentFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.DmrAssignmentFlag)
                    ' In the QDBI layout each date and time field is 8 characters wide and is read
                    ' with the HPUnsignedNum helpers. The HP branch reads the same fields from
                    ' 4-character fields with the COMP helpers.
                    tmp.DmrBirthDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DmrBirthDate)
                    tmp.DmrEmplDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DmrEmplDate)
                    tmp.DmrStatus = QSSHPNET.HPStrToVBStr(sQDBIInt.DmrStatus)
                    tmp.DmrSourceId = QSSHPNET.HPStrToVBStr(sQDBIInt.DmrSourceId)
                    tmp.DmrDateCreated = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DmrDateCreated)
                    ' If a helper result cannot be converted by CInt, the exception is caught
                    ' below and rethrown as an ApplicationException.
                    tmp.DmrTimeCreated = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.DmrTimeCreated, Nothing))
                    tmp.DmrDateReported = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DmrDateReported)
                    tmp.DmrTimeReported = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.DmrTimeReported, Nothing))
                    tmp.DmrAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.DmrAuditId)
                    tmp.DmrAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DmrAuditDate)
                    tmp.DmrAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.DmrAuditTime, Nothing))
                    tmp.DmrRfuFlag1 = QSSHPNET.HPStrToVBStr(sQDBIInt.DmrRfuFlag1)
                    tmp.DmrRfuFlag2 = QSSHPNET.HPStrToVBStr(sQDBIInt.DmrRfuFlag2)
                    tmp.DmrBatchNo = QSSHPNET.HPStrToVBStr(sQDBIInt.DmrBatchNo)
                    tmp.DmrStrsResolved = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.DmrStrsResolved, Nothing))
                Else
                    ' The HP layout is used for every format string except QDBI. As in the QDBI
                    ' branch, the shared sHPInt is overwritten with the latest parsed image.
                    sHPInt = sHPInt.FromString(str)
                    tmp.DmrDiSsn = QSSHPNET.HPStrToVBStr(sHPInt.DmrDiSsn)
                    tmp.DmrSsn0 = QSSHPNET.HPStrToVBStr(sHPInt.DmrSsn0)
                    tmp.DmrSsn = QSSHPNET.HPStrToVBStr(sHPInt.DmrSsn)
                    tmp.DmrLastName = QSSHPNET.HPStrToVBStr(sHPInt.DmrLastName)
                    tmp.DmrFirstName = QSSHPNET.HPStrToVBStr(sHPInt.DmrFirstName)
                    tmp.DmrMidInit = QSSHPNET.HPStrToVBStr(sHPInt.DmrMidInit)
                    tmp.DmrTransCode = QSSHPNET.HPStrToVBStr(sHPInt.DmrTransCode)
                    tmp.DmrSex = QSSHPNET.HPStrToVBStr(sHPInt.DmrSex)
                    tmp.DmrAssignmentFlag = QSSHPNET.HPStrToVBStr(sHPInt.DmrAssignmentFlag)
                    tmp.DmrBirthDate = QSSHPNET.COMPToVBDate(sHPInt.DmrBirthDate)
                    tmp.DmrEmplDate = QSSHPNET.COMPToVBDate(sHPInt.DmrEmplDate)
                    tmp.DmrStatus = QSSHPNET.HPStrToVBStr(sHPInt.DmrStatus)
                    tmp.DmrSourceId = QSSHPNET.HPStrToVBStr(sHPInt.DmrSourceId)
                    tmp.DmrDateCreated = QSSHPNET.COMPToVBDate(sHPInt.DmrDateCreated)
                    tmp.DmrTimeCreated = CInt(QSSHPNET.COMPToVar(sHPInt.DmrTimeCreated, Nothing))
                    tmp.DmrDateReported = QSSHPNET.COMPToVBDate(sHPInt.DmrDateReported)
                    tmp.DmrTimeReported = CInt(QSSHPNET.COMPToVar(sHPInt.DmrTimeReported, Nothing))
                    tmp.DmrAuditId = QSSHPNET.HPStrToVBStr(sHPInt.DmrAuditId)
                    tmp.DmrAuditDate = QSSHPNET.COMPToVBDate(sHPInt.DmrAuditDate)
                    tmp.DmrAuditTime = CInt(QSSHPNET.COMPToVar(sHPInt.DmrAuditTime, Nothing))
                    tmp.DmrRfuFlag1 = QSSHPNET.HPStrToVBStr(sHPInt.DmrRfuFlag1)
                    tmp.DmrRfuFlag2 = QSSHPNET.HPStrToVBStr(sHPInt.DmrRfuFlag2)
                    tmp.DmrBatchNo = QSSHPNET.HPStrToVBStr(sHPInt.DmrBatchNo)
                    ' This is the only numeric field in the HP branch read with HPUnsignedNumToVar
                    ' rather than a COMP helper. It is the 8-character field at positions 87 to
                    ' 94, matching how the QDBI branch reads it.
                    tmp.DmrStrsResolved = CInt(QSSHPNET.HPUnsignedNumToVar(sHPInt.DmrStrsResolved, Nothing))
                    ' DmrRfu exists only in the HP layout, where it is the last 9 characters (95
                    ' to 103).
                    tmp.DmrRfu = QSSHPNET.HPStrToVBStr(sHPInt.DmrRfu)
                End If
                Return tmp
            Catch ex As Exception
                ' A message box is shown before the exception is rethrown. The new
                ' ApplicationException carries only the original message and stack-trace text, not
                ' the exception object itself. Errors from the nested FromString arrive here
                ' already wrapped, so their text appears nested inside this one.
                MsgBox("Error in Public FromString.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Structures marshal their fields in declaration order, and the default ANSI character set
        ''' makes each Char one byte. The byte offsets are therefore fixed: DmrDiSsn 0–1, DmrSsn0 2,
        ''' DmrSsn 3–11, DmrLastName 12–21 and so on, totalling 104. Resizing or reordering any
        ''' field shifts every later field.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DmrDiSsn As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DmrSsn0 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DmrSsn As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend DmrLastName As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DmrFirstName As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DmrMidInit As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DmrTransCode As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DmrSex As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DmrAssignmentFlag As Char()
            ''' <summary>
            ''' The short MarshalAs form has the same effect as the fully qualified one.
            ''' DmrBirthDate occupies bytes 36–39, and the following 4-byte numeric fields run
            ''' consecutively up to DmrAuditTime at 76–79.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Friend DmrBirthDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Friend DmrEmplDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DmrStatus As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend DmrSourceId As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Friend DmrDateCreated As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Friend DmrTimeCreated As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Friend DmrDateReported As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Friend DmrTimeReported As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Friend DmrAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Friend DmrAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Friend DmrAuditTime As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DmrRfuFlag1 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DmrRfuFlag2 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DmrBatchNo As Char()
            ''' <summary>
            ''' DmrStrsResolved occupies bytes 87–94, leaving DmrRfu at 95–103 as the final field of
            ''' the 104-byte record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Friend DmrStrsResolved As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DmrRfu As Char()
            ''' <summary>
            ''' Return the structure as a string.
            ''' </summary>
            ''' <returns>structure as String</returns>
            ''' <remarks></remarks>
            Friend Function AsString() As String
                Try
                    ' For this layout the size is 104. The unmanaged buffer is released in the
                    ' Finally block even when StructureToPtr or Copy throws, and the error is then
                    ' reported by the outer Catch.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim a(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, a, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes exactly one character, so the returned string is as long
                    ' as the marshalled record, 104 characters here.
                    Return ByteArrayToString(a)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Fill the structure, variables passed by ref, from a string.
            ''' </summary>
            ''' <param name="str">String to read the structure from.</param>
            ''' <returns>structure.</returns>
            ''' <remarks></remarks>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' This returns a new HPStruct and leaves Me unchanged. The caller must assign the
                ' result, as D_MR87_TRANS.FromString does with sHPInt.
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts through the system ANSI code page.
                    ' PtrToStructure then reads Marshal.SizeOf bytes from that buffer, whatever
                    ' the string's length. A shorter input is therefore first padded with spaces
                    ' to the full 104 characters, and anything past that width is ignored.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim o As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    ' If PtrToStructure yields Nothing, a default HPStruct is returned. Every Char
                    ' array in that default is Nothing rather than blank.
                    Dim q As HPStruct = If(o Is Nothing, Nothing, CType(o, HPStruct))
                    ' The buffer is freed only after PtrToStructure has copied its bytes into
                    ' managed arrays, so q no longer refers to unmanaged memory.
                    Marshal.FreeHGlobal(ptr)
                    Return q
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Convert from a byte array to a string.
            ''' </summary>
            ''' <param name="byteArray">Byte array to convert.</param>
            ''' <returns>String.</returns>
            ''' <remarks></remarks>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' lngLen is used only for a Nothing input. It is measured from the outer
                    ' structure's shared HP image, giving a 104-space string the width of a blank
                    ' record.
                    Dim lngLen As Integer = Marshal.SizeOf(D_MR87_TRANS.sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Microsoft.VisualBasic.Space(1)), lngLen)
                    End If
                    Dim str As String = ""
                    ' Each byte is mapped through Chr. For example, bytes 65, 66 and 32 produce
                    ' "AB ".
                    For Each b As Byte In byteArray
                        str += Chr(CInt(b)).ToString
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Convert from a string to a byte array.
            ''' </summary>
            ''' <param name="str">String to convert.</param>
            ''' <returns>Byte array.</returns>
            ''' <remarks></remarks>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding produces two little-endian bytes per character, so "AB"
                    ' becomes 65, 0, 66, 0. ByteArrayToString maps one byte to one character.
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' This layout follows the same sequential, one-byte-per-Char rule, giving 131 bytes.
        ''' DmrDiSsn 0–2, DmrSsn 3–11, DmrLastName 12–21, DmrFirstName 22–29, DmrMidInit 30–31,
        ''' DmrTransCode 32–33, DmrSex 34 and DmrAssignmentFlag 35 match the combined HP positions.
        ''' DmrSsn0 and DmrRfu are absent.
        ''' </summary>
        Private Structure QDBIStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DmrDiSsn As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DmrSsn As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend DmrLastName As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DmrFirstName As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DmrMidInit As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DmrTransCode As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DmrSex As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DmrAssignmentFlag As Char()
            ''' <summary>
            ''' Numeric fields here are 8 characters wide instead of 4. DmrBirthDate occupies 36–43
            ''' and DmrEmplDate 44–51, and the run from DmrDateCreated at 60–67 to DmrAuditTime at
            ''' 108–115 is contiguous. Every later field therefore starts at a different offset from
            ''' the HP layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Friend DmrBirthDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Friend DmrEmplDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DmrStatus As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend DmrSourceId As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Friend DmrDateCreated As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Friend DmrTimeCreated As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Friend DmrDateReported As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Friend DmrTimeReported As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Friend DmrAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Friend DmrAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Friend DmrAuditTime As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DmrRfuFlag1 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DmrRfuFlag2 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DmrBatchNo As Char()
            ''' <summary>
            ''' DmrStrsResolved occupies bytes 123–130 and closes the 131-byte record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Friend DmrStrsResolved As Char()
            ''' <summary>
            ''' Return the structure as a string.
            ''' </summary>
            ''' <returns>structure as String</returns>
            ''' <remarks></remarks>
            Friend Function AsString() As String
                Try
                    ' The size here is 131, so the text produced is 131 characters long. The
                    ' buffer is released in Finally exactly as in the HP version.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim a(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, a, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(a)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Fill the structure, variables passed by ref, from a string.
            ''' </summary>
            ''' <param name="str">String to read the structure from.</param>
            ''' <returns>structure.</returns>
            ''' <remarks></remarks>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads Marshal.SizeOf bytes (131 for this layout) from the
                    ' converted string, so a shorter input is padded with spaces to that length.
                    ' Characters beyond it are ignored.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim o As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    ' A Nothing result from PtrToStructure becomes a default QDBIStruct whose
                    ' arrays are all Nothing.
                    Dim q As QDBIStruct = If(o Is Nothing, Nothing, CType(o, QDBIStruct))
                    ' The buffer is freed only after the data has been copied into managed arrays.
                    Marshal.FreeHGlobal(ptr)
                    Return q
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Convert from a byte array to a string.
            ''' </summary>
            ''' <param name="byteArray">Byte array to convert.</param>
            ''' <returns>String.</returns>
            ''' <remarks></remarks>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' Only a Nothing input uses this width. It returns 131 spaces, measured from
                    ' the outer structure's shared QDBI image.
                    Dim lngLen As Integer = Marshal.SizeOf(D_MR87_TRANS.sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Microsoft.VisualBasic.Space(1)), lngLen)
                    End If
                    Dim str As String = ""
                    For Each b As Byte In byteArray
                        ' Bytes map one-to-one to characters, so a 131-byte array yields a
                        ' 131-character string.
                        str += Chr(CInt(b)).ToString
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Convert from a string to a byte array.
            ''' </summary>
            ''' <param name="str">String to convert.</param>
            ''' <returns>Byte array.</returns>
            ''' <remarks></remarks>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' This produces two bytes per character. A 131-character record would give 262
                    ' bytes, not the 131 that the layout holds.
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(RETSYS).Name & " and structure>" & GetType(D_MR87_TRANS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        'Implementation
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' The obj argument is ignored. The text always comes from this instance's fields,
            ' formatted for DataFormatString.
            Return Me.AsString(DataFormatString)
        End Function
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' The current instance's fields are not read. FromString builds a new record from the
            ' text, and returning that structure through the interface type boxes a copy of it.
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure
    Partial Public Structure D_PERS_APPT
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' A totally empty field used to trick the IDE into allowing me to paste into the "Tag" field in the
        ''' designer.  This declaration should not be regenerated unless the "Tag" property is removed.  In theory
        ''' doing so would not break anything.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' A utility property that VBIisn lacks
        ''' </summary>
        Public ExtraData As Generic.Dictionary(Of String, Object)
        ''' <summary>
        ''' A utility property that VBIisn lacks
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' Unlike D_MR87_TRANS, this structure keeps an Ssn0 field alongside Ssn.
        ''' </summary>
        Public RpaSsn0 As String
        Public RpaSsn As String
        Public RpaDiNo As String
        Public RpaApptEffDate As Date
        Public RpaApptId As String
        ''' <summary>
        ''' RpaRetBase is the only floating-point field. Like every field not assigned in New, it
        ''' starts at its type default: 0 here, Nothing for the strings and #1/1/0001# for the
        ''' dates.
        ''' </summary>
        Public RpaRetBase As Double
        Public RpaCoverageCode As String
        ''' <summary>
        ''' The attribute value 19 matches the bound passed to ReDim in New.
        ''' </summary>
        <ArraySize(19)> Public RpaMiscFlag() As String
        Public RpaEffYyB As String
        Public RpaEffMmB As String
        Public RpaEffYyE As String
        Public RpaEffMmE As String
        Public RpaLastDateOfService As Date
        Public RpaRfu As String
        Public RpaAuditId As String
        Public RpaAuditDate As Date
        Public RpaAuditTime As Integer
        ''' <summary>
        ''' These shared images are each a single instance for the whole D_PERS_APPT type, so every
        ''' record of this type shares them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' Initialize a blank record of the structure.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(dummy As String)
            ' Visual Basic does not allow a parameterless instance constructor on a structure, so
            ' a dummy parameter is needed. Its value is never used. Calling New(Nothing) is what
            ' gives Tag, ExtraData and RpaMiscFlag per-record objects. A structure created with
            ' default initialization leaves all three as Nothing.
            Tag = New Object
            ExtraData = New Generic.Dictionary(Of String, Object)
            ' ReDim with bound 19 creates 20 elements (indices 0 through 19), and each element
            ' starts as Nothing.
            ReDim RpaMiscFlag(19)
        End Sub
    End Structure
End Class
