' Declares QDBIStruct, a second fixed-width record layout within TXOHSERS, 252 bytes long. It
' holds the same named fields as HPStruct, with wider date, id and rate fields. Its AsString
' marshals the structure into unmanaged memory and copies the bytes out to build the record
' string. Offsets follow declaration order, so reordering or resizing any field shifts every field
' after it.
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

  Partial Public Structure TXOHSERS


    Partial Private Structure QDBIStruct

      ''' <summary>
      ''' As with HPStruct, no StructLayout attribute is given, so fields marshal sequentially with
      ''' one ANSI byte per Char. The total is 8+8+8+30+6 + 12×2 + 12×1 + 12×1 + 12×6 + 12×6 = 252
      ''' bytes. EffDate takes offsets 0-7, twice the 4 characters HPStruct gives it.
      ''' </summary>
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend TxohsersEffDate() As Char

      ''' <summary>
      ''' AuditDate occupies offsets 8-15, double its HPStruct width.
      ''' </summary>
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend TxohsersAuditDate() As Char

      ''' <summary>
      ''' AuditId occupies offsets 16-23, also 8 characters here against 4 in HPStruct.
      ''' </summary>
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
      Friend TxohsersAuditId() As Char

      ''' <summary>
      ''' Comment keeps the same 30-character width as in HPStruct but starts at offset 24 and ends
      ''' at 53. That is 12 positions later than in HPStruct because the three fields before it are
      ''' wider.
      ''' </summary>
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
      Friend TxohsersComment() As Char

      ''' <summary>
      ''' ErRate is 6 characters here against 4 in HPStruct, at offsets 54-59.
      ''' </summary>
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersErRate() As Char

      ''' <summary>
      ''' Ac_1 through Ac_12 are 2 characters each, at offsets 60-83. Ac_n starts at 60 + 2×(n-1),
      ''' so Ac_12 starts at 82.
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
      ''' Ts_1 to Ts_12 hold one character each, at offsets 84-95.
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
      ''' Ic_1 to Ic_12 hold one character each, at offsets 96-107.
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
      ''' EmpeRate_1 to EmpeRate_12 are 6 characters each, at offsets 108-179. EmpeRate_n starts at
      ''' 108 + 6×(n-1), so EmpeRate_4 starts at 126.
      ''' </summary>
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmpeRate_1() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmpeRate_2() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmpeRate_3() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmpeRate_4() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmpeRate_5() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmpeRate_6() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmpeRate_7() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmpeRate_8() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmpeRate_9() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmpeRate_10() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmpeRate_11() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmpeRate_12() As Char

      ''' <summary>
      ''' EmprRate_1 to EmprRate_12 are 6 characters each, at offsets 180-251. EmprRate_n starts at
      ''' 180 + 6×(n-1), and EmprRate_12 closes the 252-byte record at offset 251.
      ''' </summary>
      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmprRate_1() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmprRate_2() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmprRate_3() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmprRate_4() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmprRate_5() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmprRate_6() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmprRate_7() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmprRate_8() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmprRate_9() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmprRate_10() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmprRate_11() As Char

      <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
      Friend TxohsersEmprRate_12() As Char

      ''' <summary>
      ''' Not intended to be called by client programs.  This is INTERNAL to AsString
      ''' </summary>
      ''' <returns>Converts structure to a string.  This is the primary method to write to file.</returns>
      Friend Function AsString() As String
        Dim str As String
        Try
          ' SizeOf on the boxed structure gives 252 bytes, which sizes both the array and the
          ' unmanaged buffer.
          Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
          Dim arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
          ' The Finally below frees this buffer whether or not the marshaling steps succeed.
          Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)
          Try
            ' StructureToPtr lays each Char array into the buffer as ANSI bytes at its offset, and
            ' Copy moves all 252 bytes into arr.
            Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
            Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
          Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
          End Try
          ' ByteArrayToString turns the bytes into the returned record string. Any change to field
          ' order or width changes where each value lands in that string.
          str = ByteArrayToString(arr)
        Catch ex As Exception
          ' The error is shown in a message box, then rethrown as an ApplicationException whose
          ' text holds the original message and stack trace. The original exception itself is not
          ' attached.
          MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
          Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXOHSERS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
        End Try
        Return str
      End Function


    End Structure


  End Structure


End Class
