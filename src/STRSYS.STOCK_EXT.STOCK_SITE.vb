' Converts fixed-length ANSI records to and from strings for the extended stock data, and declares
' the stock-site record along with a lookup of record length by format name. AsString marshals a
' private QDBIStruct into unmanaged memory, copies out the bytes and turns each byte into one
' character. FromString pads the string, copies it into unmanaged memory and reads a new
' QDBIStruct from it. The stock-site structure keeps shared default instances, and here their only
' use is to have their marshalled size measured in GetSize. Every method reports a failure in a
' message box and then throws an ApplicationException with the same text.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.Databases.Utility
Imports LorroZo.TELTANORNetBase.Utilities
Imports LorroZo.Databases.TELTANORNetDataExchange

Partial Public Class STRSYS

#Region "Variable Length Structures within STRSYS Database - STOCK - continued"

   ' THIS STRUCTURE IS NOT CONTAINED WITHIN ANOTHER STRUCTURE.


#Region "STOCK_EXT Structure"
   ''' <summary>
   ''' This collection STOCK_EXT contains all stock data structures.  It includes all EXTENDED fields for the STOCK record.
   ''' </summary>
   ''' <remarks></remarks>
   Partial Public Structure STOCK_EXT
      Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "QDBI Structure"

      ''' <summary>
      ''' Sequential layout with Pack 1 places the fields back to back with no padding, and the Ansi
      ''' charset marshals each Char as one byte. The record length is therefore the sum of the
      ''' SizeConst values: 19 bytes of leading fields, 30 entries of 8 for 240, and three 8-byte
      ''' fields for 24, giving 283. Field order is byte order, so moving, adding or resizing a
      ''' field shifts every later offset and changes the record length.
      ''' </summary>
      <StructLayout(LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=1, Size:=0)> _
      Private Structure QDBIStruct

         ' QDBI Fields
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
         ''' <summary>
         ''' DiNo fills bytes 0 to 2, so WhNo starts at byte 3, YrNo at byte 5, SkNo at byte 9 and
         ''' SeqNo at byte 15.
         ''' </summary>
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend WhNo() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend SkNo() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend SeqNo() As Char
         ''' <summary>
         ''' The thirty 8-byte entries start at byte 19, and entry n begins at 19 + (n - 1) * 8, so
         ''' AddWlNo_30 covers bytes 251 to 258.
         ''' </summary>
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_1() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_2() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_3() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_4() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_5() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_6() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_7() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_8() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_9() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_10() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_11() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_12() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_13() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_14() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_15() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_16() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_17() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_18() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_19() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_20() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_21() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_22() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_23() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_24() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_25() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_26() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_27() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_28() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_29() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_30() As Char
         ''' <summary>
         ''' The last three fields begin at bytes 259, 267 and 275, so TimeStamp ends at byte 282,
         ''' the last of the 283.
         ''' </summary>
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChged() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend OprIdChg() As Char
         <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend TimeStamp() As Char

         ''' <summary>
         ''' Returns one character per record byte, so the string is as long as the marshalled
         ''' record and is in the form that FromString reads back.
         ''' </summary>
         Friend Function AsString() As String
            Try
               Dim ASize As Integer = Marshal.SizeOf(Me)
               ' b has exactly the record length, so Marshal.Copy fills it completely and no
               ' trailing bytes are left over.
               Dim b(Marshal.SizeOf(Me) - 1) As Byte
               Dim HoldBuffer As IntPtr = Marshal.AllocHGlobal(ASize)
               Try
                  ' Each char array is written as ANSI bytes at its fixed offset within the
                  ' buffer.
                  Marshal.StructureToPtr(Me, HoldBuffer, True)
                  Marshal.Copy(HoldBuffer, b, 0, ASize)
                  ' The buffer is freed after Marshal.Copy, because b holds the only copy of the
                  ' bytes, and also when either call throws.
               Finally
                  Marshal.FreeHGlobal(HoldBuffer)
               End Try
               Return ByteArrayToString(b)
            Catch except As Exception
               ' The error is first shown in a modal message box, which waits until the user
               ' dismisses it. It is then rethrown as an ApplicationException that carries only
               ' the text, so callers lose the original exception type.
               MsgBox("Error in Internal AsString.  Class>STRSYS and structure>STOCK_EXT." + _
               "  message>" + except.Message.ToString + "<stacktrace>" + except.StackTrace.ToString)
               Throw New System.ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>STOCK_EXT." + _
               "  message>" + except.Message.ToString + "<stacktrace>" + except.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Me is used only to supply the size and the type. The parsed record is returned as a new
         ''' value, and Me itself is left unchanged.
         ''' </summary>
         Friend Function FromString(ByVal str As String) As QDBIStruct
            Try
               Dim ASize As Integer = Marshal.SizeOf(Me)
               ' A shorter str is first padded with spaces to 283 characters, each mapping to one
               ' ANSI byte, because PtrToStructure reads the full record length from this buffer.
               Dim HoldBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(ASize)))
               Dim r As Object = Marshal.PtrToStructure(HoldBuffer, Me.GetType)
               Dim l As QDBIStruct = If(r Is Nothing, New QDBIStruct, CType(r, QDBIStruct))
               ' When str was Nothing the pointer is zero, and FreeHGlobal then does nothing.
               Marshal.FreeHGlobal(HoldBuffer)
               Return l
            Catch except As Exception
               MsgBox("Error in Internal FromString.  Class>STRSYS and structure>STOCK_EXT." + _
               "  message>" + except.Message.ToString + "<stacktrace>" + except.StackTrace.ToString)
               Throw New System.ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>STOCK_EXT." + _
               "  message>" + except.Message.ToString + "<stacktrace>" + except.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Turns each byte into one character with Chr, so the string length equals the byte
         ''' count. A Nothing array instead yields a string of spaces whose length is the marshalled
         ''' size of the shared sQDBIInt instance.
         ''' </summary>
         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
               Dim ASize As Integer = Marshal.SizeOf(sQDBIInt)

               If byteArray Is Nothing Then
                  Return New String(CChar(Space(1)), ASize)
               End If

               Dim AStringBuilder As New System.Text.StringBuilder()
               For Each AByte As Byte In byteArray
                  AStringBuilder.Append(Chr(AByte))
               Next

               Return AStringBuilder.ToString
            Catch except As Exception
               MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>STOCK_EXT." + _
               "  message>" + except.Message.ToString + "<stacktrace>" + except.StackTrace.ToString)
               Throw New System.ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>STOCK_EXT." + _
               "  message>" + except.Message.ToString + "<stacktrace>" + except.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' UnicodeEncoding writes two bytes per character, low byte first, so the result is twice
         ''' the string's length. That differs from the one-byte-per-character form that
         ''' ByteArrayToString reads. A Nothing str makes GetBytes throw, and that failure is
         ''' reported like the other errors.
         ''' </summary>
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
               Dim encoding As New System.Text.UnicodeEncoding()
               Return encoding.GetBytes(str)
            Catch except As Exception
               MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>STOCK_EXT." + _
               "  message>" + except.Message.ToString + "<stacktrace>" + except.StackTrace.ToString)
               Throw New System.ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>STOCK_EXT." + _
               "  message>" + except.Message.ToString + "<stacktrace>" + except.StackTrace.ToString)
            End Try
         End Function

      End Structure

#End Region

   End Structure
#End Region

#End Region

#Region "Variable Length Structures within STRSYS Database - SITES - continued"

   ' THIS STRUCTURE IS NOT CONTAINED WITHIN ANOTHER STRUCTURE.


#Region "STOCK_SITE Structure"
   ''' <summary>
   ''' This collection STOCKSITE contains all stock data structures.  It includes all fields for the STOCKSITE record.
   ''' </summary>
   ''' <remarks></remarks>
   <StructLayout(LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=1, Size:=0)> _
   Partial Public Structure STOCK_SITE
      Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

      ''' <summary>
      ''' Only Sub New assigns Tag and ExtraData. A structure made any other way, such as its
      ''' default value, leaves both as Nothing and IsDirty as False.
      ''' </summary>
      Public Tag As Object
      Public ExtraData As Dictionary(Of String, Object)
      Public IsDirty As Boolean

      ''' <summary>
      ''' The record holds text as String, amounts as Double and dates as DateTime. GetSize does not
      ''' measure this structure; it measures the shared format instances below.
      ''' </summary>
      Public DiNo As String
      Public WhNo As String
      Public YrNo As String
      Public SkNo As String
      Public No As String
      Public SkDist As String
      Public SkWhouse As String
      Public SkYear As String
      Public SkStock As String
      Public Dist As String
      Public Whouse As String
      Public Year As String
      Public LowIssue As Double
      Public HighIssue As Double
      Public MaxIssue As Double
      Public MaxIbissue As Double
      Public OverrideLi As String
      Public OverrideHi As String
      Public OverrideMi As String
      Public OverrideMibi As String
      Public DateAdded As DateTime
      Public DateChged As DateTime
      Public OprIdAdd As String
      Public OprIdChg As String
      Public TimeStamp As Integer
      Public Rfu As String

      ''' <summary>
      ''' These shared default instances are read here only by GetSize, which measures their
      ''' marshalled size, so the values in their fields do not affect the result.
      ''' </summary>
      Private Shared sHPInt As HPStruct = New HPStruct
      Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

#Region "Class Properties - Do not write to database"

#End Region

      ''' <summary>
      ''' A VB structure cannot declare a parameterless Sub New, so a parameter is taken and its
      ''' value ignored. Every field starts at its default before the two reference fields are
      ''' allocated.
      ''' </summary>
      Public Sub New(dummy As String)
         ' After this constructor neither Tag nor ExtraData is Nothing. The dictionary starts
         ' empty and compares keys with the default case-sensitive ordinal comparer.
         Tag = New Object
         ExtraData = New Dictionary(Of String, Object)
      End Sub
      ''' <summary>
      ''' Returns the byte length of one record in the named format by measuring a shared default
      ''' instance, so the result depends on the field layout and not on any data held.
      ''' </summary>
      Shared Function GetSize(ByVal DataFormatString As String) As Integer

         ' The name is trimmed and upper-cased before the match. Any other value, including
         ' Nothing or an empty string, returns the HP size.
         If Trim(UCase(DataFormatString)) = "QDBI" Then
            Try
               Return Marshal.SizeOf(sQDBIInt)
            Catch except As Exception
               ' Failures in this branch are labelled GetSizeQDBI, so the message shows which
               ' branch failed.
               MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>STOCK_SITE." + _
               "  message>" + except.Message.ToString + "<stacktrace>" + except.StackTrace.ToString)
               Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>STOCK_SITE." + _
               "  message>" + except.Message.ToString + "<stacktrace>" + except.StackTrace.ToString)
            End Try
         Else
            Try
               Return Marshal.SizeOf(sHPInt)
            Catch except As Exception
               ' Failures in this branch are labelled GetSizeMPE while it measures sHPInt, which
               ' keeps them apart from the QDBI branch in the message.
               MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>STOCK_SITE." + _
               "  message>" + except.Message.ToString + "<stacktrace>" + except.StackTrace.ToString)
               Throw New System.ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>STOCK_SITE." + _
               "  message>" + except.Message.ToString + "<stacktrace>" + except.StackTrace.ToString)
            End Try
         End If

      End Function
   End Structure

#End Region
#End Region


End Class
