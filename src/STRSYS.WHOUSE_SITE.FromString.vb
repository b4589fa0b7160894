' Converts a fixed-width text record into a WHOUSE_SITE value, choosing between two record layouts
' by a format name. "QDBI" selects a 133-character layout, and any other name selects a
' 156-character layout. Each layout is a private nested structure whose Char-array fields are
' marshalled byte for byte from an ANSI copy of the string. FromString then converts each raw
' field through QSSHPNET helpers into the outer structure's members. The parsed record is stored
' in the shared sQDBIInt or sHPInt member before its fields are copied, so each call replaces the
' previous parse. Each Catch shows a message box and throws an ApplicationException.
Option Strict On
Option Explicit On
 
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS
    Partial Public Structure WHOUSE_SITE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Builds a new WHOUSE_SITE from str and leaves this value unchanged. The format name is
        ''' trimmed and upper-cased before the comparison, so " qdbi " selects the QDBI layout. Any
        ''' other value, including a blank one, selects the HP layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As STRSYS.WHOUSE_SITE
            Try
                ' Any member that the chosen branch does not assign keeps whatever this
                ' constructor gives it. In the QDBI branch that member is Rfu, because that layout
                ' has no such field.
                Dim rslt As New STRSYS.WHOUSE_SITE(Nothing)
                Dim fmt As String = Trim(UCase(DataFormatString))
                If fmt = "QDBI" Then
                    ' The nested FromString uses its instance only for its type and size. The
                    ' parsed copy is written back into the shared member, and the following lines
                    ' read the fields from there.
                    sQDBIInt = sQDBIInt.FromString(str)
                    rslt.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                    rslt.WhNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.WhNo))
                    ' YrNo is four characters in this layout and two in the HP layout. That is why
                    ' it goes through QDBIYearToVBStr rather than HPStrToVBStr.
                    rslt.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                    rslt.SiNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SiNo))
                    ' The QDBI layout has no DistNo, WhouseNo or YearNo fields, so these three
                    ' members are filled from the DiNo, WhNo and YrNo characters already read.
                    ' DistNo reads the three DiNo characters as an unsigned number and then turns
                    ' it into a string.
                    rslt.DistNo = CStr(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DiNo), 0))
                    rslt.WhouseNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.WhNo))
                    rslt.YearNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                    rslt.RoutingCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RoutingCode))
                    rslt.StopNumber = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StopNumber))
                    rslt.Level1Flag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Level1Flag))
                    rslt.Level2Flag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Level2Flag))
                    rslt.Level3Flag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Level3Flag))
                    rslt.FrObject(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FrObject_1))
                    rslt.FrObject(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FrObject_2))
                    rslt.FrObject(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FrObject_3))
                    rslt.FrObject(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FrObject_4))
                    rslt.ToObject(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ToObject_1))
                    rslt.ToObject(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ToObject_2))
                    rslt.ToObject(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ToObject_3))
                    rslt.ToObject(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ToObject_4))
                    rslt.GlMode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.GlMode))
                    ' The date fields here are eight characters wide and are read with
                    ' HPUnsignedNumToVBDate. The HP branch uses four-character fields and
                    ' COMPToVBDate, so each layout has its own date converter.
                    rslt.DateAdded = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateAdded))
                    rslt.DateChged = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateChged))
                    rslt.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OprIdAdd))
                    rslt.OprIdChg = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OprIdChg))
                    ' CInt throws if the converted value is not a number in Integer range. The
                    ' Catch below then reports that exception like any other parse failure.
                    rslt.TimeStamp = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TimeStamp), 0))
                Else
                    ' In this layout every WHOUSE_SITE member has its own slot, including DistNo,
                    ' WhouseNo, YearNo and Rfu. All of them except the dates and TimeStamp are
                    ' read with HPStrToVBStr.
                    sHPInt = sHPInt.FromString(str)
                    rslt.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                    rslt.WhNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.WhNo))
                    rslt.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
                    rslt.SiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SiNo))
                    rslt.DistNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DistNo))
                    rslt.WhouseNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.WhouseNo))
                    rslt.YearNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YearNo))
                    rslt.RoutingCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.RoutingCode))
                    rslt.StopNumber = QSSHPNET.HPStrToVBStr(New String(sHPInt.StopNumber))
                    rslt.Level1Flag = QSSHPNET.HPStrToVBStr(New String(sHPInt.Level1Flag))
                    rslt.Level2Flag = QSSHPNET.HPStrToVBStr(New String(sHPInt.Level2Flag))
                    rslt.Level3Flag = QSSHPNET.HPStrToVBStr(New String(sHPInt.Level3Flag))
                    rslt.FrObject(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FrObject_1))
                    rslt.FrObject(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FrObject_2))
                    rslt.FrObject(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FrObject_3))
                    rslt.FrObject(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.FrObject_4))
                    rslt.ToObject(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ToObject_1))
                    rslt.ToObject(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ToObject_2))
                    rslt.ToObject(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ToObject_3))
                    rslt.ToObject(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.ToObject_4))
                    rslt.GlMode = QSSHPNET.HPStrToVBStr(New String(sHPInt.GlMode))
                    rslt.DateAdded = QSSHPNET.COMPToVBDate(New String(sHPInt.DateAdded))
                    rslt.DateChged = QSSHPNET.COMPToVBDate(New String(sHPInt.DateChged))
                    rslt.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(sHPInt.OprIdAdd))
                    rslt.OprIdChg = QSSHPNET.HPStrToVBStr(New String(sHPInt.OprIdChg))
                    rslt.TimeStamp = CInt(QSSHPNET.COMPToVar(New String(sHPInt.TimeStamp), 0))
                    ' Rfu holds the trailing 40 characters of the HP record and is set only in
                    ' this branch.
                    rslt.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                End If
                Return rslt
            Catch exp As Exception
                ' A failure inside a nested FromString has already shown its own message box and
                ' thrown an ApplicationException. It is then shown and wrapped a second time here,
                ' so the final message contains both texts.
                MsgBox("Error in Public FromString.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
                ' Only the message and stack-trace text of the caught exception are carried over.
                ' It is not attached as the inner exception, so callers see just this
                ' ApplicationException.
                Throw New ApplicationException("Error in Public FromString.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read. The string is built from this value through AsString with
        ''' the same format name, so the caller must call this on the instance it wants turned into
        ''' text.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Delegates to FromString. The resulting WHOUSE_SITE is boxed into the interface type, and
        ''' this instance is left unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Holds the 156-character HP layout. No StructLayout attribute is given, so the Visual
        ''' Basic default of sequential layout with ANSI characters applies, and that default is
        ''' what makes each Char one byte.
        ''' </summary>
        Private Structure HPStruct

            Friend Function AsString() As String
                Dim szLen As Integer
                Dim Buf() As Byte
                Dim ptr As IntPtr
                Dim str As String = Nothing
                Try
                    ' Marshal.SizeOf boxes a copy of Me and returns its unmanaged size, here 156.
                    ' That size is used for both the managed buffer and the unmanaged block.
                    szLen = Marshal.SizeOf(Me)
                    ReDim Buf(Marshal.SizeOf(Me) - 1)
                    ptr = Marshal.AllocHGlobal(szLen)
                    Try
                        ' Each Char array is written as ANSI bytes at its field offset. The
                        ' Finally frees the unmanaged block even if the copy throws.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, Buf, 0, szLen)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The bytes become characters one per byte, so the returned string is as long
                    ' as the record, 156 characters.
                    Return ByteArrayToString(Buf)
                Catch exp As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As HPStruct
                Dim szLen As Integer
                Dim Buf() As Byte
                Dim ptr As IntPtr
                Dim t As Type
                Dim rslt As HPStruct
                Try
                    ' recordSize comes from the declared field sizes. Changing any SizeConst
                    ' therefore changes both the padding width and the number of bytes read.
                    Dim recordSize As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads a fixed 156 bytes from this buffer, one byte per field
                    ' character in declaration order. A shorter input is first padded with spaces to
                    ' that length; a short record leaves the later fields without their own text.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(recordSize)))
                    ' Only the type of Me matters here. The current field values of this instance
                    ' play no part in the result.
                    t = Me.GetType()
                    ' Characters past recordSize are copied into the unmanaged buffer but never
                    ' read. For example, a 160-character input keeps only its first 156
                    ' characters.
                    Dim o As Object = Marshal.PtrToStructure(ptr, t)
                    rslt = CType(o, HPStruct)
                    ' Freeing the buffer at this point is sound because PtrToStructure has already
                    ' copied the bytes into new managed Char arrays.
                    Marshal.FreeHGlobal(ptr)
                    Return rslt
                Catch exp As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Fields follow each other in declaration order with no gaps, so each offset is a
            ''' running sum. DiNo starts at 0, WhNo at 2, YrNo at 4, SiNo at 6, DistNo at 10,
            ''' WhouseNo at 12, YearNo at 14, RoutingCode at 16 and StopNumber at 20, and the three
            ''' level flags start at 24, 26 and 28.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WhNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend YrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend SiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DistNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WhouseNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend YearNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RoutingCode As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend StopNumber As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Level1Flag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Level2Flag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Level3Flag As Char()
            ''' <summary>
            ''' FrObject_1 to FrObject_4 start at 30, 38, 46 and 54, and ToObject_1 to ToObject_4
            ''' start at 62, 70, 78 and 86. FromString copies these into indexes 0 to 3 of the
            ''' FrObject and ToObject arrays.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend FrObject_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend FrObject_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend FrObject_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend FrObject_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ToObject_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ToObject_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ToObject_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ToObject_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend GlMode As Char()
            ''' <summary>
            ''' DateAdded starts at 96 and DateChged at 100. After them come OprIdAdd at 104,
            ''' OprIdChg at 108 and TimeStamp at 112, each four characters wide.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateAdded As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateChged As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend OprIdAdd As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend OprIdChg As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TimeStamp As Char()
            ''' <summary>
            ''' Rfu fills offsets 116 to 155 and ends the 156-character record. Only this layout has
            ''' it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend Rfu As Char()

            ''' <summary>
            ''' This is a Shared method of a nested structure that reads sHPInt, so sHPInt must be a
            ''' shared member of WHOUSE_SITE. A Nothing array yields a string of 156 spaces, but
            ''' AsString always passes an allocated buffer.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Dim SzLen As Integer
                Try
                    SzLen = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), SzLen)
                    End If

                    Dim builder As New StringBuilder
                    For Each b As Byte In byteArray
                        ' Appending one character per byte keeps the string length equal to the
                        ' byte count.
                        builder.Append(Chr(b))
                    Next b
                    Return builder.ToString()
                Catch exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 with two bytes per character, so a
                    ' 156-character record gives 312 bytes rather than the one-byte-per-character
                    ' layout. A Nothing string makes GetBytes throw, and the Catch reports it.
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Holds the 133-character QDBI layout. Compared with the HP layout, DiNo is three
        ''' characters and YrNo is four. There are no DistNo, WhouseNo, YearNo or Rfu fields, and
        ''' the dates, operator ids and TimeStamp are eight characters each.
        ''' </summary>
        Private Structure QDBIStruct
            Friend Function AsString() As String
                Dim szLen As Integer
                Dim Buf() As Byte
                Dim ptr As IntPtr
                Dim str As String = Nothing
                Try
                    ' For this layout the size is 133, so the buffer and the returned string are
                    ' both 133 long.
                    szLen = Marshal.SizeOf(Me)
                    ReDim Buf(Marshal.SizeOf(Me) - 1)
                    ptr = Marshal.AllocHGlobal(szLen)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, Buf, 0, szLen)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(Buf)
                Catch exp As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim szLen As Integer
                Dim Buf() As Byte
                Dim ptr As IntPtr
                Dim t As Type
                Dim rslt As QDBIStruct
                Try
                    ' recordSize is 133 here. An input such as a 100-character string gets 33
                    ' spaces added before it is read.
                    Dim recordSize As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads a fixed 133 bytes from this buffer, one byte per field
                    ' character. A shorter input is first padded with spaces to that length.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(recordSize)))
                    t = Me.GetType()
                    ' As in the HP layout, the layout is taken from the type alone, and only the
                    ' first 133 bytes are read.
                    Dim o As Object = Marshal.PtrToStructure(ptr, t)
                    rslt = CType(o, QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return rslt
                Catch exp As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' The running offsets are DiNo 0, WhNo 3, YrNo 5, SiNo 9, RoutingCode 13, StopNumber
            ''' 17, and the level flags 21, 23 and 25. FrObject_1 starts at 27 and ToObject_1 at 59,
            ''' each group in steps of 8.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend DiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WhNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend YrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend SiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RoutingCode As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend StopNumber As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Level1Flag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Level2Flag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Level3Flag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend FrObject_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend FrObject_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend FrObject_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend FrObject_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ToObject_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ToObject_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ToObject_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ToObject_4 As Char()
            ''' <summary>
            ''' GlMode sits at 91. The eight-character fields that follow start at 93, 101, 109, 117
            ''' and 125, so TimeStamp ends the record at byte 132.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend GlMode As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateAdded As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateChged As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OprIdAdd As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OprIdChg As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TimeStamp As Char()

            ''' <summary>
            ''' This method reads sQDBIInt from a Shared context, so that member is shared as well.
            ''' A Nothing array gives 133 spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Dim SzLen As Integer
                Try
                    SzLen = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), SzLen)
                    End If

                    Dim builder As New StringBuilder
                    For Each b As Byte In byteArray
                        builder.Append(Chr(b))
                    Next b
                    Return builder.ToString()
                Catch exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    ' As in the HP layout, this produces two UTF-16 bytes per character, so a
                    ' 133-character record gives 266 bytes.
                    Return encoding.GetBytes(str)
                Catch exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>WHOUSE_SITE.  message>" + exp.Message.ToString + "<stacktrace>" + exp.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
 End Class
