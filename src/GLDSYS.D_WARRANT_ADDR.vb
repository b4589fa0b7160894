' Converts one fixed-width warrant address record between its text form and the public fields
' below, supporting two byte layouts. Each layout is a private nested structure of fixed-length
' character arrays. Its FromString copies padded text into unmanaged ANSI memory and marshals it
' onto the arrays, and its AsString runs the reverse path, one character per byte. The public
' FromString chooses a layout from the trimmed, uppercased format string, parses into the shared
' instance of that layout, then converts each array into a field through QSSHPNET helpers. The
' interface methods route to AsString and FromString, so reading and writing a record both depend
' on the same format string.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Partial Public Class GLDSYS
    Partial Public Structure D_WARRANT_ADDR : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Decoded values of one record; both branches of the public FromString assign every field
        ''' declared here, so none keeps a value from the constructor.
        ''' </summary>
        Public WrNo As String
        Public DiNo As String
        Public YrNo As String
        Public DatePaid As Date 'int value in InternalStruct is converted to date in this class
        Public RecType As String
        Public PostingCtl As String
        Public VeNo As String
        Public VeAddrNo As String
        Public Kind As String
        Public Ssn As String
        Public WrName As String
        Public VeAddr1 As String
        Public VeAddr2 As String
        Public VeAddr3 As String
        Public VeCity As String
        Public VeState As String
        Public VeZip As String
        Public ParmData As String
        Public AuditDate As Date 'int value in InternalStruct is converted to date in this class
        Public AuditId As String
        Public AuditTime As Int32 'int value in InternalStruct is converted to longint in this class

        ''' <summary>
        ''' Native layout: declaration order is byte order, and the SizeConst widths add up to 266
        ''' characters, so field offsets shift if any width or the order changes.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' ByValArray with SizeConst stores the array inline at that fixed width; WrNo takes
            ''' the first 8 characters of the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend WrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend DatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend RecType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend PostingCtl() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend VeNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend VeAddrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend Kind() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
        Friend WrName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Friend VeAddr1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Friend VeAddr2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Friend VeAddr3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> _
        Friend VeCity() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend VeState() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Friend VeZip() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Friend ParmData() As Char
            ''' <summary>
            ''' The three audit fields take 4 characters each, at offsets 254, 258 and 262, ending
            ''' the 266-character record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                        Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                        Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                        Friend AuditTime() As Char

            ''' <summary>
            ''' Produces the record text for this layout: the structure is marshaled into a
            ''' temporary unmanaged block, copied out as bytes, and each byte becomes one character,
            ''' so a full record is 266 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    'create a byte array and copy the structure into it...
                    Dim myBufferSize As Integer = Marshal.SizeOf(Me)
                    ' The managed buffer is sized to the marshaled record, so Marshal.Copy below
                    ' fills it exactly with no trailing bytes.
                    Dim myBuffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrBuf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myBufferSize)
                    Try
                        ' Writes each character array into the block at its declared offset and
                        ' width.
                        Marshal.StructureToPtr(Me, ptrBuf, True)
                        Marshal.Copy(ptrBuf, myBuffer, 0, myBufferSize)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when the copy
                        ' throws.
                        Marshal.FreeHGlobal(ptrBuf)
                    End Try
                    ' The bytes pass through ByteArrayToString, so the text has one character per
                    ' byte rather than two.
                    Return ByteArrayToString(myBuffer)
                Catch ex As Exception
                    ' Every catch in this file follows this pattern: it shows a message box, then
                    ' throws an ApplicationException whose text carries the method name, the
                    ' message and the stack trace, and the caught exception is not attached as the
                    ' inner one.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Reads exactly SizeOf(Me) bytes from the ANSI copy of str, so a shorter str is first
            ''' padded with spaces to one full record; characters past that are ignored. The result
            ''' is a new structure and Me is not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    'copy the byte array into the Structure...
                    Dim myBufferSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A Nothing str is passed through unpadded; StringToHGlobalAnsi then returns a
                    ' zero pointer, and the default-structure branch below handles the resulting
                    ' Nothing.
                    Dim ptrBuf As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myBufferSize)))
                    Dim obj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ptrBuf, Me.GetType)
                    ' When nothing was read, a default HPStruct is returned, so the caller gets a
                    ' value with unset arrays instead of an exception.
                    Dim newStruct As HPStruct = If(obj Is Nothing, New HPStruct, DirectCast(obj, HPStruct))
                    ' The block is freed only after PtrToStructure has copied the bytes into the
                    ' managed arrays, since newStruct no longer points into it.
                    Marshal.FreeHGlobal(ptrBuf)
                    Return newStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Turns marshaled bytes into text, one character per byte through Chr; for bytes below
            ''' 128 this is plain ASCII, so 266 bytes give 266 characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size comes from the shared sHPInt; marshaled size depends only on the
                    ' layout, not on the field contents, so any instance gives 266.
                    Dim length As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a blank record of full width, 266 spaces here,
                        ' instead of an empty string.
                        Return New String(CChar(Space(1)), length)
                    End If
                    Dim myStringBuilder As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        myStringBuilder.Append(Chr(b))
                    Next
                    Return myStringBuilder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character, so "AB" gives 4 bytes; this
                    ' output does not follow the one-byte-per-character record that AsString and
                    ' FromString use.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function


        End Structure

        ''' <summary>
        ''' Relational layout, selected by "QDBI": widths add up to 284 characters, wider than the
        ''' native 266 in DiNo, YrNo, DatePaid and the audit fields and narrower in Ssn.
        ''' </summary>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend WrNo() As Char
            ''' <summary>
            ''' DiNo is 3 characters here against 2 in the native layout, so every later offset
            ''' differs between the two layouts.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend DatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend RecType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend PostingCtl() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend VeNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend VeAddrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend Kind() As Char
            ''' <summary>
            ''' Ssn takes 9 characters in this layout and 10 in the native one.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
        Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
        Friend WrName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Friend VeAddr1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Friend VeAddr2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Friend VeAddr3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> _
        Friend VeCity() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend VeState() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Friend VeZip() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
        Friend ParmData() As Char
            ''' <summary>
            ''' The audit fields take 8 characters each here, ending the 284-character record at
            ''' offsets 260, 268 and 276.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                        Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                        Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                        Friend AuditTime() As Char

            ''' <summary>
            ''' Same unmanaged round trip as in the native layout, sized to this layout, so the text
            ''' is 284 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    'create a byte array and copy the structure into it...
                    Dim myBufferSize As Integer = Marshal.SizeOf(Me)
                    Dim myBuffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrBuf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(myBufferSize)
                    Try
                        Marshal.StructureToPtr(Me, ptrBuf, True)
                        Marshal.Copy(ptrBuf, myBuffer, 0, myBufferSize)
                    Finally
                        Marshal.FreeHGlobal(ptrBuf)
                    End Try
                    Return ByteArrayToString(myBuffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' A shorter str is padded with spaces to 284 characters before the ANSI copy;
            ''' characters past the record width are never read, and Me is left unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    'copy the byte array into the Structure...
                    Dim myBufferSize As Integer = Marshal.SizeOf(Me)
                    Dim ptrBuf As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myBufferSize)))
                    Dim obj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ptrBuf, Me.GetType)
                    Dim newStruct As QDBIStruct = If(obj Is Nothing, New QDBIStruct, DirectCast(obj, QDBIStruct))
                    Marshal.FreeHGlobal(ptrBuf)
                    Return newStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The shared sQDBIInt supplies the record width, so a Nothing array gives 284
                    ' spaces.
                    Dim length As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), length)
                    End If
                    Dim myStringBuilder As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        myStringBuilder.Append(Chr(b))
                    Next
                    Return myStringBuilder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function


        End Structure

        ''' <summary>
        ''' Builds a new value from record text; Me is not read or changed, so calling it on any
        ''' instance gives the same result.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_WARRANT_ADDR
            Try
                Dim retVal As New D_WARRANT_ADDR(Nothing)
                ' The match trims and uppercases first, so "qdbi " selects the relational layout;
                ' any other value, including an empty one, falls through to the native layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record is stored in the shared sQDBIInt, which every instance
                        ' and every call use, so after return it still holds the last QDBI record
                        ' read.
                        sQDBIInt = sQDBIInt.FromString(str)
                        retVal.WrNo = QSSHPNET.HPStrToVBStr(sQDBIInt.WrNo)
                        ' Only in this layout does DiNo go through DeflateString with these
                        ' arguments, since its stored width is 3 characters against 2 in the
                        ' native layout.
                        retVal.DiNo = QSSHPNET.DeflateString(sQDBIInt.DiNo, 2, "0", True)
                        retVal.YrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
                        ' Date fields in this layout are 8-character values decoded by the
                        ' unsigned-number helper, unlike the 4-character COMP helper used by the
                        ' native branch.
                        retVal.DatePaid = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DatePaid)
                        retVal.RecType = QSSHPNET.HPStrToVBStr(sQDBIInt.RecType)
                        retVal.PostingCtl = QSSHPNET.HPStrToVBStr(sQDBIInt.PostingCtl)
                        retVal.VeNo = QSSHPNET.HPStrToVBStr(sQDBIInt.VeNo)
                        retVal.VeAddrNo = QSSHPNET.HPStrToVBStr(sQDBIInt.VeAddrNo)
                        retVal.Kind = QSSHPNET.HPStrToVBStr(sQDBIInt.Kind)
                        retVal.Ssn = QSSHPNET.HPStrToVBStr(sQDBIInt.Ssn)
                        retVal.WrName = QSSHPNET.HPStrToVBStr(sQDBIInt.WrName)
                        retVal.VeAddr1 = QSSHPNET.HPStrToVBStr(sQDBIInt.VeAddr1)
                        retVal.VeAddr2 = QSSHPNET.HPStrToVBStr(sQDBIInt.VeAddr2)
                        retVal.VeAddr3 = QSSHPNET.HPStrToVBStr(sQDBIInt.VeAddr3)
                        retVal.VeCity = QSSHPNET.HPStrToVBStr(sQDBIInt.VeCity)
                        retVal.VeState = QSSHPNET.HPStrToVBStr(sQDBIInt.VeState)
                        retVal.VeZip = QSSHPNET.HPStrToVBStr(sQDBIInt.VeZip)
                        retVal.ParmData = QSSHPNET.HPStrToVBStr(sQDBIInt.ParmData)
                        retVal.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        retVal.AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                        ' The helper's result is assigned to the Int32 AuditTime; with Option
                        ' Strict Off the conversion is implicit and happens at this assignment.
                        retVal.AuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                    Case Else
                        ' As in the QDBI branch, the record is parsed into the shared sHPInt,
                        ' which is overwritten by each native-layout call.
                        sHPInt = sHPInt.FromString(str)
                        retVal.WrNo = QSSHPNET.HPStrToVBStr(sHPInt.WrNo)
                        retVal.DiNo = QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
                        retVal.YrNo = QSSHPNET.HPStrToVBStr(sHPInt.YrNo)
                        ' Native dates are 4-character fields decoded by COMPToVBDate, so the same
                        ' date has a different width and encoding in each layout.
                        retVal.DatePaid = QSSHPNET.COMPToVBDate(sHPInt.DatePaid)
                        retVal.RecType = QSSHPNET.HPStrToVBStr(sHPInt.RecType)
                        retVal.PostingCtl = QSSHPNET.HPStrToVBStr(sHPInt.PostingCtl)
                        retVal.VeNo = QSSHPNET.HPStrToVBStr(sHPInt.VeNo)
                        retVal.VeAddrNo = QSSHPNET.HPStrToVBStr(sHPInt.VeAddrNo)
                        retVal.Kind = QSSHPNET.HPStrToVBStr(sHPInt.Kind)
                        retVal.Ssn = QSSHPNET.HPStrToVBStr(sHPInt.Ssn)
                        retVal.WrName = QSSHPNET.HPStrToVBStr(sHPInt.WrName)
                        retVal.VeAddr1 = QSSHPNET.HPStrToVBStr(sHPInt.VeAddr1)
                        retVal.VeAddr2 = QSSHPNET.HPStrToVBStr(sHPInt.VeAddr2)
                        retVal.VeAddr3 = QSSHPNET.HPStrToVBStr(sHPInt.VeAddr3)
                        retVal.VeCity = QSSHPNET.HPStrToVBStr(sHPInt.VeCity)
                        retVal.VeState = QSSHPNET.HPStrToVBStr(sHPInt.VeState)
                        retVal.VeZip = QSSHPNET.HPStrToVBStr(sHPInt.VeZip)
                        retVal.ParmData = QSSHPNET.HPStrToVBStr(sHPInt.ParmData)
                        retVal.AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                        retVal.AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                        ' AuditTime is decoded by COMPToVar with 0 as the second argument and
                        ' converted implicitly to Int32 at this assignment.
                        retVal.AuditTime = QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
                End Select
                ' Both branches assign the same 21 fields, so the layout changes only how each
                ' value is decoded, not which fields the result carries.
                Return retVal
            Catch ex As Exception
                ' A failure in either layout's internal FromString surfaces here a second time, so
                ' the user sees two message boxes before the outer ApplicationException reaches
                ' the caller.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_WARRANT_ADDR.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' Serializes through this structure's AsString with the same format string, so the layout
        ''' chosen here must match the one later given to StringToObject.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a newly decoded D_WARRANT_ADDR boxed as the interface; the caller must cast it
        ''' back to read the fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure
End Class
