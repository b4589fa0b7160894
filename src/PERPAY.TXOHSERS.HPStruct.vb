' Defines HPStruct, a fixed-width record of character fields nested in TXOHSERS, and converts it
' to and from a string. AsString marshals the structure into unmanaged memory and copies the bytes
' out. ByteArrayToString then turns each byte into one character. FromString goes the other way:
' it writes the string as ANSI bytes and marshals them into a new HPStruct. Field order and
' SizeConst values fix every offset, so both directions rely on the declarations matching the
' record text. Every method shows failures in a message box and then rethrows them as
' ApplicationException.
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

  Partial Public Structure TXOHSERS
    Implements IMasterfileRetriever

    ''' <summary>
    ''' HPStruct has no StructLayout attribute, so the marshaler uses sequential layout with the
    ''' ANSI character set. Each Char takes one byte, and fields follow declaration order with no
    ''' gaps because all of them are byte arrays. Summing the SizeConst values gives 4+4+4+30+4 +
    ''' 12×2 + 12×1 + 12×1 + 12×4 + 12×4 = 190, the record length FromString pads to.
    ''' </summary>
    Private Structure HPStruct
      ''' <summary>
      ''' The first three fields are 4 characters each, at offsets 0-3, 4-7 and 8-11 of the record.
      ''' </summary>
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEffDate() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersAuditDate() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersAuditId() As Char
      ''' <summary>
      ''' Comment covers offsets 12-41, and ErRate below covers offsets 42-45.
      ''' </summary>
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
      Friend TxohsersComment() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersErRate() As Char
      ''' <summary>
      ''' Twelve 2-character Ac fields follow, Ac_1 at offsets 46-47 through Ac_12 at 68-69. The _1
      ''' to _12 suffix numbering repeats for the Ts, Ic, EmpeRate and EmprRate groups below.
      ''' </summary>
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend TxohsersAc_1() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend TxohsersAc_2() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend TxohsersAc_3() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend TxohsersAc_4() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend TxohsersAc_5() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend TxohsersAc_6() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend TxohsersAc_7() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend TxohsersAc_8() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend TxohsersAc_9() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend TxohsersAc_10() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend TxohsersAc_11() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
      Friend TxohsersAc_12() As Char
      ''' <summary>
      ''' Ts_1 to Ts_12 are one character each, at offsets 70 through 81.
      ''' </summary>
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersTs_1() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersTs_2() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersTs_3() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersTs_4() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersTs_5() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersTs_6() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersTs_7() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersTs_8() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersTs_9() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersTs_10() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersTs_11() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersTs_12() As Char
      ''' <summary>
      ''' Ic_1 to Ic_12 are one character each, at offsets 82 through 93.
      ''' </summary>
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersIc_1() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersIc_2() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersIc_3() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersIc_4() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersIc_5() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersIc_6() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersIc_7() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersIc_8() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersIc_9() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersIc_10() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersIc_11() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
      Friend TxohsersIc_12() As Char
      ''' <summary>
      ''' EmpeRate_1 to EmpeRate_12 take 4 characters each, at offsets 94-141. EmpeRate_n starts at
      ''' 94 + 4×(n-1), so EmpeRate_3 starts at 102.
      ''' </summary>
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmpeRate_1() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmpeRate_2() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmpeRate_3() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmpeRate_4() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmpeRate_5() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmpeRate_6() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmpeRate_7() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmpeRate_8() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmpeRate_9() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmpeRate_10() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmpeRate_11() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmpeRate_12() As Char
      ''' <summary>
      ''' EmprRate_1 to EmprRate_12 take 4 characters each, at offsets 142-189, which ends the
      ''' 190-byte record.
      ''' </summary>
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmprRate_1() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmprRate_2() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmprRate_3() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmprRate_4() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmprRate_5() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmprRate_6() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmprRate_7() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmprRate_8() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmprRate_9() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmprRate_10() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmprRate_11() As Char
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
      Friend TxohsersEmprRate_12() As Char

      ''' <summary>
      ''' Not intended to be called by client programs.  This is INTERNAL to AsString
      ''' </summary>
      ''' <returns>Converts structure to a string.  This is the primary method to write to file.</returns>
      Friend Function AsString() As String
        Dim str As String
        Try
          ' Marshal.SizeOf on Me boxes the structure and returns its unmanaged size, 190 bytes.
          ' That number sizes both the byte array and the unmanaged buffer.
          Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
          Dim arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
          ' The buffer from AllocHGlobal is freed in the Finally below, so it is released even
          ' when StructureToPtr or Copy throws.
          Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)
          Try
            ' StructureToPtr writes each Char array as ANSI bytes at its fixed offset, and Copy
            ' then lifts all 190 bytes into arr.
            Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
            Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
          Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
          End Try
          ' ByteArrayToString maps each byte to one character, so the result is 190 characters
          ' long. Each field keeps the same offset it had in the byte layout.
          str = ByteArrayToString(arr)
        Catch ex As Exception
          ' The message box shows the error before it is rethrown. The new ApplicationException
          ' carries the original message and stack trace only as text, not as InnerException.
          MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
          Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
        End Try
        Return str
      End Function

      ''' <summary>
      ''' Not intended to be called directly from client programs. This is INTERNAL to FromString
      ''' </summary>
      Friend Function FromString(ByVal str As String) As HPStruct
        Dim structVar As HPStruct
        Try
          ' size is 190 here, the number of bytes PtrToStructure reads from ptr.
          Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
          ' StringToHGlobalAnsi copies the string through the system ANSI code page and adds a
          ' terminating null. PtrToStructure then reads a full record's bytes from that buffer, so
          ' a shorter str is first padded with spaces to one whole record of 190 characters.
          Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
          ' PtrToStructure builds a new HPStruct from the buffer and slices each field out by its
          ' offset. Characters past position 190 in a longer str are not read.
          structVar = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
          ' The buffer is freed only after PtrToStructure has copied every field into managed
          ' arrays.
          Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
        Catch ex As Exception
          ' Failures follow the same show-then-rethrow pattern as AsString, again keeping only the
          ' text of the original exception.
          MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
          Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
        End Try
        Return structVar
      End Function

      ''' <summary>
      ''' Internal.  Not intended to be called by client programs.  This is INTERNAL to AsString.
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
        Dim str As String
        Try
          ' size, taken from sHPInt, is used only when byteArray is Nothing.
          Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
          If IsNothing(byteArray) Then
            ' Space(1) returns a one-space string, which is converted to a Char for the String
            ' constructor. The result is a string of size spaces.
            str = New String(Space(1), size)
          Else
            Dim sb As New System.Text.StringBuilder()
            ' Chr maps bytes 0-127 to the matching ASCII characters and higher bytes through the
            ' current ANSI code page, giving one character per byte. A zero byte becomes Chr(0),
            ' not a space.
            For Each b As Byte In byteArray
              sb.Append(Chr(b))
            Next b
            str = sb.ToString()
          End If
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
          Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
        End Try
        Return str
      End Function

      ''' <summary>
      ''' Not intended to be called by client programs.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          ' UnicodeEncoding defaults to UTF-16 little-endian, and GetBytes adds no byte order
          ' mark, so each character yields two bytes. A 190-character record becomes 380 bytes,
          ' not the one-byte-per-character layout AsString produces.
          Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
          Return enc.GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
          Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
        End Try
      End Function


    End Structure

  End Structure


End Class
