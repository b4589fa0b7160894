Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS

    Partial Public Structure PL_ITEM
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Fixed-width record layout. Fields marshal in declaration order with no gaps, and each
        ''' Char becomes one ANSI byte. Resizing or reordering a field therefore shifts every later
        ''' offset. The record is 239 bytes: 3+2+4+6+6+6+4, four fields of 12, then 4, 50, 12, eight
        ''' fields of 8, and 30.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char 'ASCII Required Division Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WhNo() As Char 'character  2   ASCII Required Warehouse #
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo() As Char 'character  4   ASCII Required Year #
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char 'character  6   ASCII Required Estm #/Aisqde_
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SkNo() As Char 'character  6   ASCII Required Stock #
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend IsIsNo() As Char 'character  6   ASCII Issue Stock #
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LineNo() As Char 'character  4   ASCII Line Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Qty() As Char 'long integer 4   Binary Qty
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend FillAmt() As Char 'long integer 4   Binary Fill Amt
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend CancAmt() As Char 'character  4   ASCII Cancel Amt
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend BissAmt() As Char 'character  4   ASCII Issue Amt
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SiteNo() As Char 'character  4   ASCII Site #
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Cost() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateFilled() As Char 'character  8   ASCII Date Filled
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TimeFilled() As Char 'character  8   ASCII Time Filled
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OprIdFill() As Char 'char       8   ASCII Op Id Fill
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateAdded() As Char 'character  8   ASCII Date Added
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OprIdAdd() As Char 'char       8   ASCII Op Id Add
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TimeStamp() As Char 'character  8   ASCII Time Stamp
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DatePrnPl() As Char 'character  8   ASCII Date Pl. Prtd.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DatePrnDs() As Char 'character  8   ASCII Date Delivery Slip Prnt
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend DsMsg() As Char 'character 30   ASCII Delivery Slip Message

            ''' <summary>
            ''' Encodes the current field values into one string whose length equals the record
            ''' size. Every array must hold exactly its SizeConst elements, or StructureToPtr
            ''' throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim BufferLen As Integer
                    BufferLen = Marshal.SizeOf(Me)
                    Dim ByteArray(0 To Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged block is built in the layout above. Its bytes are copied out
                    ' before the block is freed.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(BufferLen)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, ByteArray, 0, BufferLen)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' One character per byte, so for this layout the string is 239 characters
                    ' long.
                    AsString = STRSYS.PL_ITEM.QDBIStruct.ByteArrayToString(ByteArray)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>PL_ITEM.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>PL_ITEM.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Decodes a record and returns a new structure; this instance is left unchanged.
            ''' Shorter input is first padded with spaces to the full record length, because
            ''' PtrToStructure reads that many bytes from the ANSI copy. Characters that have no
            ''' ANSI form can be altered during that copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PL_ITEM.QDBIStruct
                Try
                    Dim BufferLen As Integer
                    BufferLen = Marshal.SizeOf(Me)
                    Dim uptr As IntPtr
                    uptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(BufferLen)))
                    Dim retValObj As Object
                    retValObj = Marshal.PtrToStructure(uptr, Me.GetType())
                    ' PtrToStructure returns a boxed managed copy with its own arrays, so the
                    ' unmanaged copy can be freed straight away.
                    Dim retValSt As PL_ITEM.QDBIStruct = If(retValObj Is Nothing, New PL_ITEM.QDBIStruct(), CType(retValObj, PL_ITEM.QDBIStruct)) : Marshal.FreeHGlobal(uptr)
                    FromString = retValSt
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>PL_ITEM.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>PL_ITEM.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' When the input is Nothing, the result is a string of spaces as long as the record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iLen As Integer
                    iLen = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CType(Space(1), Char), iLen)
                        Exit Function
                    End If
                    Dim str As New System.Text.StringBuilder()
                    For Each ub As Byte In byteArray
                        ' Chr maps bytes above 127 through the current ANSI code page.
                        str.Append(Chr(ub))
                    Next
                    ByteArrayToString = str.ToString()
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>PL_ITEM.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>PL_ITEM.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding yields two bytes per character, so this output is not in the
            ''' one-byte record format.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    StringToByteArray = enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>PL_ITEM.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>PL_ITEM.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function
        End Structure

    End Structure
End Class
