' Converts fixed-layout records between their marshalled bytes and strings, and reports record
' sizes for two layouts picked by a format name. Each nested record struct copies itself into
' unmanaged memory with StructureToPtr, copies the bytes back out, and turns each byte into one
' character with Chr, so AsString returns exactly Marshal.SizeOf characters. FromString reverses
' this: it pads the text to that size, writes it to unmanaged memory as ANSI, and reads a new
' struct back with PtrToStructure. D_BEN_ROW_AMT holds one row's fields in managed form and keeps
' a shared default instance of each layout, which GetSize measures. Every error is shown in a
' message box and then rethrown as an ApplicationException carrying the message and stack trace.
Partial Public Class BDEVOL
   Partial Public Structure D_BEN_COL_MAP
       Implements TELTANORNetBase.IMasterfileRetriever
       Partial Private Structure HPStruct
           ''' <summary>
           ''' The unmanaged block and the byte buffer are both Marshal.SizeOf(Me) bytes long, so
           ''' the copy takes the whole marshalled record. The Finally frees the block even when
           ''' StructureToPtr or Copy throws.
           ''' </summary>
           Friend Function AsString() As String
               Try
                   Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                   Dim buffer(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                   Dim pt As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iSize)
                   Try
                       Runtime.InteropServices.Marshal.StructureToPtr(Me, pt, True)
                       System.Runtime.InteropServices.Marshal.Copy(pt, buffer, 0, iSize)
                   Finally
                       System.Runtime.InteropServices.Marshal.FreeHGlobal(pt)
                   End Try
                   ' Each byte becomes exactly one character, so the string length matches the
                   ' record size.
                   Return ByteArrayToString(buffer)
               Catch e As Exception
                   ' The user sees the dialog first, and the caller still receives an
                   ' ApplicationException with the same text. The original exception is not kept
                   ' as InnerException.
                   MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                   Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
               End Try
           End Function
           ''' <summary>
           ''' Returns a new struct built from the text and leaves Me unchanged. PadRight only
           ''' lengthens: for a 10-byte record, "AB" becomes "AB" followed by 8 spaces, while a
           ''' longer string keeps its extra characters. A Nothing argument is passed on without
           ''' padding.
           ''' </summary>
           Friend Function FromString(ByVal str As String) As HPStruct
               Try
                   Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                   ' StringToHGlobalAnsi converts the text with the system ANSI code page into a
                   ' newly allocated unmanaged block, which is freed once the struct has been
                   ' read.
                   Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                   ' Reads Marshal.SizeOf(Me) bytes from the start of the converted text, which
                   ' holds at least one full record because a shorter str was padded with spaces
                   ' above.
                   Dim hpret As HPStruct = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                   Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                   Return hpret
               Catch e As Exception
                   MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                   Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
               End Try
           End Function
           ''' <summary>
           ''' A Nothing array yields a string of spaces as long as the shared sHPInt record, so
           ''' callers still get a full-length blank record. Otherwise the result has one character
           ''' per byte.
           ''' </summary>
           Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
               Try
                   Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                   If byteArray Is Nothing Then Return New String(CChar(Space(1)), iSize)
                   Dim stringBuild As New Text.StringBuilder()
                   For Each value As Byte In byteArray
                       stringBuild.Append(Chr(value))
                   Next
                   Return stringBuild.ToString()
               Catch e As Exception
                   MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                   Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
               End Try
           End Function
           ''' <summary>
           ''' UnicodeEncoding produces UTF-16 little-endian, two bytes per character, so "AB" gives
           ''' 4 bytes. That is twice the length of the string ByteArrayToString would build from
           ''' those bytes, so the two methods are not inverses.
           ''' </summary>
           Private Shared Function StringToByteArray(ByVal str As String) As Byte()
               Try
                   Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                   Return enc.GetBytes(str)
               Catch e As Exception
                   MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                   Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
               End Try
           End Function
       End Structure
       ''' <summary>
       ''' The seven ByValArray fields are laid out in declaration order: DiNo takes 3 characters,
       ''' YrNo 4, Col 2, Acctclass 50, then AuditId, AuditDate and AuditTime take 8 each. With one
       ''' byte per character that totals 83 bytes, which is the length of the string AsString
       ''' returns.
       ''' </summary>
       Private Structure QDBIStruct
           ''' <summary>
           ''' SizeConst fixes each array's marshalled length no matter how long the managed array
           ''' is, which keeps every field at a fixed offset in the record string.
           ''' </summary>
           <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> _
           Friend DiNo() As Char
           <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
           Friend YrNo() As Char
           <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
           Friend Col() As Char
           <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)> _
           Friend Acctclass() As Char
           <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
           Friend AuditId() As Char
           <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
           Friend AuditDate() As Char
           <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
           Friend AuditTime() As Char
           ''' <summary>
           ''' Follows the same steps as HPStruct.AsString but marshals this layout, so the result
           ''' is as long as Marshal.SizeOf of this struct.
           ''' </summary>
           Friend Function AsString() As String
               Try
                   Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                   Dim buffer(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                   Dim pt As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iSize)
                   Try
                       Runtime.InteropServices.Marshal.StructureToPtr(Me, pt, True)
                       System.Runtime.InteropServices.Marshal.Copy(pt, buffer, 0, iSize)
                   Finally
                       System.Runtime.InteropServices.Marshal.FreeHGlobal(pt)
                   End Try
                   Return ByteArrayToString(buffer)
               Catch e As Exception
                   MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                   Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
               End Try
           End Function
           Friend Function FromString(ByVal str As String) As QDBIStruct
               Try
                   Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                   Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                   ' With one byte per character, text positions 0-2 fill DiNo, 3-6 YrNo, 7-8 Col,
                   ' 9-58 Acctclass, 59-66 AuditId, 67-74 AuditDate and 75-82 AuditTime.
                   Dim hpret As QDBIStruct = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                   Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                   Return hpret
               Catch e As Exception
                   MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                   Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
               End Try
           End Function
           ''' <summary>
           ''' Measures sQDBIInt rather than the byte array, so a Nothing array still gives a blank
           ''' string of full record length.
           ''' </summary>
           Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
               Try
                   Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                   If byteArray Is Nothing Then Return New String(CChar(Space(1)), iSize)
                   Dim stringBuild As New Text.StringBuilder()
                   For Each value As Byte In byteArray
                       stringBuild.Append(Chr(value))
                   Next
                   Return stringBuild.ToString()
               Catch e As Exception
                   MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                   Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
               End Try
           End Function
           ''' <summary>
           ''' Like HPStruct's version, this returns UTF-16 bytes, two per character, rather than
           ''' the one-byte-per-character form AsString produces.
           ''' </summary>
           Private Shared Function StringToByteArray(ByVal str As String) As Byte()
               Try
                   Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                   Return enc.GetBytes(str)
               Catch e As Exception
                   MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                   Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_BEN_COL_MAP.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
               End Try
           End Function
       End Structure
   End Structure
   Partial Public Structure D_BEN_ROW_AMT
       Implements TELTANORNetBase.IMasterfileRetriever
       Public Tag As Object
       Public ExtraData As Collections.Generic.Dictionary(Of String, Object)
       Public IsDirty As Boolean
       Public DiNo As String
       Public YrNo As String
       Public DiNo2 As String
       Public YrNo2 As String
       Public Row As String
       ''' <summary>
       ''' These four arrays are Nothing until the String constructor runs ReDim. ReDim(19) gives 20
       ''' elements, indexes 0 through 19, so code using these fields must create the struct with
       ''' New D_BEN_ROW_AMT(...) first.
       ''' </summary>
       <ArraySize(19)> Public OldFlag() As String
       <ArraySize(19)> Public OldDollar() As Double
       <ArraySize(19)> Public NewFlag() As String
       <ArraySize(19)> Public NewDollar() As Double
       Public AuditId As String
       Public AuditDate As Date
       Public AuditTime As Int32

       ''' <summary>
       ''' Only the types of these two shared instances matter here: GetSize passes them to
       ''' Marshal.SizeOf, and they are left at their default values.
       ''' </summary>
       Private Shared sHPInt As HPStruct
       Private Shared sQDBIInt As QDBIStruct
       ''' <summary>
       ''' A VB structure cannot declare a parameterless Sub New, so the unused dummy argument is
       ''' what gives callers an initializing constructor. A struct created without it has Tag,
       ''' ExtraData and the arrays all set to Nothing.
       ''' </summary>
       Public Sub New(ByVal dummy As String)
           Tag = New Object
           ExtraData = New Collections.Generic.Dictionary(Of String, Object)
           ReDim OldFlag(19)
           ReDim OldDollar(19)
           ReDim NewFlag(19)
           ReDim NewDollar(19)
       End Sub
       ''' <summary>
       ''' Returns the number of bytes one record of the selected layout occupies when marshalled,
       ''' computed from the shared default instance rather than from any row's data.
       ''' </summary>
       Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
           ' The name is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects that
           ' layout; any other value, including Nothing or an empty string, gets the HP size.
           If Trim(UCase(DataFormatString)) = "QDBI" Then
               Try
                   Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
               Catch e As Exception
                   MsgBox("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                   Throw New ApplicationException("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
               End Try
           Else
               Try
                   ' This fallback branch also handles unrecognised format names, so a mistyped
                   ' name silently returns the HP size instead of raising an error.
                   Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
               Catch e As Exception
                   MsgBox("Error in GetSizeMPE.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                   Throw New ApplicationException("Error in GetSizeMPE.  Class>BDEVOL and structure>D_BEN_ROW_AMT.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
               End Try
           End If
       End Function
   End Structure
End Class
