' Converts warehouse records between fixed-width text strings and marshaled structures with fixed
' character-array fields, through a block of unmanaged memory. FromString pads the text to the
' record size, copies it in as ANSI bytes and reads a structure back out of that memory. AsString
' goes the other way: it writes the structure into unmanaged memory, copies the bytes out and
' turns each byte into one character. WHOUSE_SITE holds a record as plain public fields, and
' GetSize reports the byte width of either layout. Every method that catches an error shows it in
' a message box before rethrowing it.
Option Strict On
Option Explicit On
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS

   Partial Public Structure [WHOUSE_LOCATOR] : Implements IMasterfileRetriever
      Partial Private Structure HPStruct

         ''' <summary>
         ''' Returns a new value and leaves Me unchanged; Me only supplies the type for
         ''' PtrToStructure and the size used for padding.
         ''' </summary>
         Friend Function FromString(ByVal str As String) As HPStruct

            Try
               ' A shorter string is first padded with spaces to the record length, because
               ' StringToHGlobalAnsi allocates only the string's length plus a terminator, and
               ' PtrToStructure reads a full record's size from that buffer.
               Dim NewSize As Integer = Marshal.SizeOf(Me)
               Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(NewSize)))
               ' PtrToStructure builds a new managed value with its own arrays copied out of the
               ' buffer, so the buffer can be freed on the next line without affecting the result.
               Dim temp As HPStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
               Marshal.FreeHGlobal(ptr)
               Return temp
            Catch ex As System.Exception
               ' Each catch in this file works the same way: the user sees the message first, then
               ' an ApplicationException is thrown that carries the original message and stack
               ' trace only as text, not as InnerException.
               MsgBox("Error in Internal FromString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

            Try
               Dim NewSize As Integer = Marshal.SizeOf(sHPInt)
               If byteArray Is Nothing Then
                  ' A missing array gives a blank record of the full width rather than an empty
                  ' string, so callers still get a value of fixed length.
                  Return New String(CChar(Space(1)), NewSize)
               Else
                  Dim stringOut As New StringBuilder
                  Dim byNum As Byte
                  For Each byNum In byteArray
                     ' Chr turns each byte into exactly one character, so the string is as long as
                     ' the byte array; values above 127 are mapped through the system ANSI code
                     ' page, the same one StringToHGlobalAnsi uses when encoding.
                     stringOut.Append(Chr(byNum))
                  Next
                  Return stringOut.ToString
               End If
            Catch ex As System.Exception
               MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         Private Shared Function StringToByteArray(ByVal str As String) As Byte()

            Try
               ' UnicodeEncoding writes UTF-16 little-endian with no byte-order mark, two bytes
               ' per character, so "AB" becomes four bytes; a Nothing string makes GetBytes throw,
               ' and the catch below rewraps that error.
               Dim en As New UnicodeEncoding
               Return en.GetBytes(str)
            Catch ex As System.Exception
               MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function
      End Structure 'HPStruct

      ''' <summary>
      ''' Fixed-width QDBI record layout, converted to one string by AsString and back by
      ''' FromString.
      ''' </summary>
      Private Structure QDBIStruct
         ''' <summary>
         ''' Each ByValArray SizeConst fixes a field's width, and the fields follow each other in
         ''' declaration order, so the ten widths add up to 91 characters: DiNo takes characters
         ''' 1-3, WhNo 4-5 and No 6-13.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo As Char()
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WhNo As Char()
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend No As Char()
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name As Char()
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr As Char()
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateAdded As Char()
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChged As Char()
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OprIdAdd As Char()
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OprIdChg As Char()
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TimeStamp As Char()

         Friend Function AsString() As String

            Try
               ' One record's byte size is used to size the managed array, the unmanaged block and
               ' the copy length, so all three match.
               Dim NewSize As Integer = Marshal.SizeOf(Me)
               Dim temp(Marshal.SizeOf(Me) - 1) As Byte
               Dim ptr As IntPtr = Marshal.AllocHGlobal(NewSize)
               Try
                  ' StructureToPtr lays the fields out in memory exactly as FromString expects to
                  ' read them, which makes AsString followed by FromString give back the same
                  ' field contents.
                  Marshal.StructureToPtr(Me, ptr, True)
                  Marshal.Copy(ptr, temp, 0, NewSize)
               Finally
                  ' The block is freed in Finally, so a failed copy does not leave the unmanaged
                  ' memory allocated.
                  Marshal.FreeHGlobal(ptr)
               End Try
               Return ByteArrayToString(temp)
            Catch ex As System.Exception
               MsgBox("Error in Internal AsString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         Friend Function FromString(ByVal str As String) As QDBIStruct

            Try
               ' Example: a 10-character string for a 91-character record is padded with 81
               ' spaces, so the fields it does not reach come back as spaces. A longer string is
               ' not cut down, but only the first record-size bytes are read.
               Dim NewSize As Integer = Marshal.SizeOf(Me)
               ' The same length rule as HPStruct.FromString applies here: a string shorter than
               ' the record is first padded with spaces to the record length.
               Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(NewSize)))
               Dim temp As QDBIStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
               Marshal.FreeHGlobal(ptr)
               Return temp
            Catch ex As System.Exception
               MsgBox("Error in Internal FromString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

            Try
               Dim NewSize As Integer = Marshal.SizeOf(sQDBIInt)
               If byteArray Is Nothing Then
                  Return New String(CChar(Space(1)), NewSize)
               Else
                  Dim stringOut As New StringBuilder
                  Dim byNum As Byte
                  For Each byNum In byteArray
                     stringOut.Append(Chr(byNum))
                  Next
                  Return stringOut.ToString
               End If
            Catch ex As System.Exception
               MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         Private Shared Function StringToByteArray(ByVal str As String) As Byte()

            Try
               Dim en As New UnicodeEncoding
               Return en.GetBytes(str)
            Catch ex As System.Exception
               MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function
      End Structure 'QDBIStruct

   End Structure 'WHOUSE_LOCATOR

   Partial Public Structure [WHOUSE_SITE] : Implements IMasterfileRetriever

      ''' <summary>
      ''' Holds any object the caller chooses; only New(dummy) assigns it, and then only a plain new
      ''' Object.
      ''' </summary>
      Public Tag As Object
      ''' <summary>
      ''' Is Nothing in a default-initialized WHOUSE_SITE; only New(dummy) creates the dictionary,
      ''' so code that adds entries needs a value built that way.
      ''' </summary>
      Public ExtraData As Dictionary(Of String, Object)
      Public IsDirty As Boolean


#Region " Partial Record Structures "

#End Region

      Public DiNo As String
      Public WhNo As String
      Public YrNo As String
      Public SiNo As String
      Public DistNo As String
      Public WhouseNo As String
      Public YearNo As String
      Public RoutingCode As String
      Public StopNumber As String
      Public Level1Flag As String
      Public Level2Flag As String
      Public Level3Flag As String
      ''' <summary>
      ''' VBFixedArray(3) gives an upper bound of 3, which means four elements, 0 to 3, and
      ''' AsString reads indexes 0 to 3. The array must be allocated before AsString is called,
      ''' or indexing it throws inside the Try.
      ''' </summary>
      <ArraySize(3)> <VBFixedArray(3)> Public FrObject() As String
      <ArraySize(3)> <VBFixedArray(3)> Public ToObject() As String
      Public GlMode As String
      Public DateAdded As Date
      Public DateChged As Date
      Public OprIdAdd As String
      Public OprIdChg As String
      Public TimeStamp As Integer
      Public Rfu As String

#Region "Masterfile Interface"

      ''' <summary>
      ''' These shared instances are used so Marshal.SizeOf has a value to measure for each
      ''' format. Both buffers are shared by every WHOUSE_SITE value, so each call overwrites
      ''' what the previous call stored.
      ''' </summary>
      Private Shared sHPInt As New WHOUSE_SITE.HPStruct
      Private Shared sQDBIInt As New WHOUSE_SITE.QDBIStruct
      Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
         ' The name is trimmed and upper-cased first, so "qdbi" also selects the QDBI size. Any
         ' other value, including Nothing, returns the HP size.
         If Trim(UCase(DataFormatString)) = "QDBI" Then
            ' Marshal.SizeOf measures the marshaled layout of the type, not the instance's
            ' contents, so this returns the same width on every call.
            Try
               Return Marshal.SizeOf(sQDBIInt)
            Catch ex As System.Exception
               MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>WHOUSE_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>WHOUSE_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         Else
            Try
               Return Marshal.SizeOf(sHPInt)
            Catch ex As System.Exception
               MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>WHOUSE_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>WHOUSE_SITE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End If
      End Function


#End Region

      ''' <summary>
      ''' A Visual Basic structure cannot declare a parameterless Sub New, so this constructor takes
      ''' an argument it never reads; it is the only code shown that allocates Tag, ExtraData and
      ''' both arrays.
      ''' </summary>
      Public Sub New(ByVal dummy As String)
         Tag = New Object
         ExtraData = New Dictionary(Of String, Object)
         ' ReDim with 3 creates elements 0 to 3, matching the VBFixedArray bound; each element
         ' starts as Nothing until it is assigned.
         ReDim FrObject(3)
         ReDim ToObject(3)
      End Sub

   End Structure 'WHOUSE_SITE 

End Class 'STRSYS
