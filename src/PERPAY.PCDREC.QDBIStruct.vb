' Lays out one fixed-width text record as a structure of fixed-size character arrays and converts
' it to and from a plain string. The record has a short header followed by three groups of fields
' with identical layout, suffixed _1, _2 and _3. AsString copies the structure into unmanaged
' memory, copies those bytes back, and turns each byte into one character through
' ByteArrayToString. FromString goes the other way: it copies ANSI text into unmanaged memory and
' reads a new structure from it. Both directions depend on the field order and SizeConst values,
' and every method shows a message box on error before rethrowing it as an ApplicationException.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
   Partial Public Structure PCDREC : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
      ''' <summary>
      ''' No layout attribute is given, so fields are marshaled in declaration order, and Char
      ''' arrays use the default ANSI form of one byte per character. Each field therefore takes
      ''' exactly SizeConst bytes. The header is 26 bytes and each group is 162 bytes, so the whole
      ''' record is 26 + 3 × 162 = 512 bytes.
      ''' </summary>
      Private Structure QDBIStruct
         ''' <summary>
         ''' Header offsets follow from the sizes: PcdDiNo covers bytes 0-2, PcdSsn 3-11,
         ''' PcdRecNumber 12-20, PcdRecType 21-22, PcdVdCount 23-24 and PcdVersion 25. Resizing or
         ''' reordering any field shifts every later offset.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
         Friend PcdDiNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend PcdSsn() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend PcdRecNumber() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend PcdRecType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend PcdVdCount() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend PcdVersion() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend PcdFreq_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend PcdVdNo_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdEmpeAmount_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdEmprAmount_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend PcdIdentNo_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend PcdSubjectivity_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdLimitAmount_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend PcdType_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend PcdFlag_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdBalAmount_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdEmpePct_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdEmprPct_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend PcdRule_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend PcdDecBal_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend PcdFlagRfu_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdMinAmount_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdMaxAmount_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend PcdPlan_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdDateStart_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdDateEnd_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
         Friend PcdEmpeCompBasis_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
         Friend PcdEmprCompBasis_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend PcdAuditValidFlag_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdAuditId_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdAuditDate_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=23)>
         Friend PcdRfu_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend PcdFreq_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend PcdVdNo_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdEmpeAmount_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdEmprAmount_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend PcdIdentNo_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend PcdSubjectivity_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdLimitAmount_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend PcdType_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend PcdFlag_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdBalAmount_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdEmpePct_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdEmprPct_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend PcdRule_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend PcdDecBal_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend PcdFlagRfu_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdMinAmount_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdMaxAmount_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend PcdPlan_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdDateStart_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdDateEnd_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
         Friend PcdEmpeCompBasis_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
         Friend PcdEmprCompBasis_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend PcdAuditValidFlag_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdAuditId_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdAuditDate_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=23)>
         Friend PcdRfu_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend PcdFreq_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend PcdVdNo_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdEmpeAmount_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdEmprAmount_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend PcdIdentNo_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend PcdSubjectivity_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdLimitAmount_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend PcdType_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend PcdFlag_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdBalAmount_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdEmpePct_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdEmprPct_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend PcdRule_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend PcdDecBal_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend PcdFlagRfu_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdMinAmount_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdMaxAmount_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend PcdPlan_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdDateStart_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdDateEnd_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
         Friend PcdEmpeCompBasis_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
         Friend PcdEmprCompBasis_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend PcdAuditValidFlag_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdAuditId_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend PcdAuditDate_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=23)>
         Friend PcdRfu_3() As Char

         ''' <summary>
         ''' Produces the record as text with one character per marshaled byte, so the result length
         ''' equals Marshal.SizeOf of the structure. With the layout above, that is 512 characters.
         ''' </summary>
         Friend Function AsString() As String
            ' Create a fixed length String from a PCDREC instance
            Try
               Dim strSize As Integer
               Dim bArr() As Byte
               Dim bPtr As IntPtr

               ' The unmanaged block and the managed array are both sized from Marshal.SizeOf.
               ' Because of that, the Copy below fills the array exactly, with no missing or extra
               ' bytes.
               strSize = Marshal.SizeOf(Of QDBIStruct)(Me)
               ReDim bArr(Marshal.SizeOf(Of QDBIStruct)(Me) - 1)
               bPtr = Marshal.AllocHGlobal(strSize)
               Try
                  Marshal.StructureToPtr(Of QDBIStruct)(Me, bPtr, True)
                  Marshal.Copy(bPtr, bArr, 0, strSize)
               Finally
                  Marshal.FreeHGlobal(bPtr)
               End Try
               ' At this point bArr holds the ANSI bytes of every field in declaration order.
               ' ByteArrayToString maps each of those bytes to one character.
               AsString = ByteArrayToString(bArr)
            Catch ex As Exception
               ' The same text, including the original message and stack trace, is first shown to
               ' the user and then thrown to the caller.
               MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PCDREC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PCDREC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
         End Function
         ''' <summary>
         ''' Returns a new QDBIStruct parsed from the text and leaves Me unchanged. A shorter
         ''' string is first padded with spaces to the full record length, because
         ''' PtrToStructure reads that many bytes from the buffer.
         ''' </summary>
         Friend Function FromString(str As String) As QDBIStruct
            Try
               Dim ptr As IntPtr

               Dim sizeStruct As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
               ' The text is padded with spaces to the record length, so a 100-character string
               ' becomes 512 characters before conversion. StringToHGlobalAnsi then writes one
               ' byte per character in the system ANSI code page. A longer string is passed whole,
               ' and only its first 512 bytes are read into fields. A Nothing string is passed
               ' through without padding.
               ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
               ' PtrToStructure reads the bytes at ptr in field order and builds new character
               ' arrays for each field. This is why the result is a fresh instance and not Me.
               Dim rec As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
               Marshal.FreeHGlobal(ptr)
               FromString = rec
            Catch ex As Exception
               MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PCDREC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PCDREC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
         End Function
         'Converts a byte array into a string
         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Dim lenString As Integer
            Try
               ' The record size is needed only for the Nothing case below, where it sets the
               ' length of the blank string.
               lenString = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)

               If byteArray Is Nothing Then
                  ' A missing array yields a string of spaces with the full record length, for
                  ' example 512 spaces, instead of an empty string.
                  ByteArrayToString = New String(CChar(Space(1)), lenString)
               Else
                  Dim str As String = ""

                  For Each element As Byte In byteArray
                     ' Chr converts through the current ANSI code page. Bytes 0-127 come back as
                     ' the same ASCII characters, while higher values depend on the code page in
                     ' use.
                     str += Chr(element).ToString
                  Next element
                  ByteArrayToString = str
               End If
            Catch ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PCDREC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PCDREC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
         End Function
         ''' <summary>
         ''' UnicodeEncoding writes UTF-16 little-endian with two bytes per character. A
         ''' 512-character record string therefore becomes 1024 bytes here, not the 512 bytes that
         ''' AsString reads from the structure.
         ''' </summary>
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Dim enc As Text.UnicodeEncoding
            ' Returns a byte array to the original fixed length data format
            Try
               enc = New Text.UnicodeEncoding()
               ' A Nothing string makes GetBytes throw an ArgumentNullException. The Catch below
               ' reports it and rethrows it as an ApplicationException.
               StringToByteArray = enc.GetBytes(str)
            Catch ex As Exception
               MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PCDREC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PCDREC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
         End Function
      End Structure
   End Structure
End Class
