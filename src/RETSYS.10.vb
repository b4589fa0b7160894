' Converts record text into a D_PERS_APPT value and back, using one of two source layouts chosen
' by a format string. FromString first parses the text into a layout structure: sQDBIInt when the
' format is "QDBI", and the nested HPStruct otherwise. It then converts each raw field into the
' matching public member with a type-specific helper. StringToObject and ObjectToString expose
' this conversion through IMasterfileRetriever, and HPStruct maps its 100-byte record through
' interop marshalling. Parsed layout values are kept in the fields sQDBIInt and sHPInt, so each
' parse overwrites the previous one.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class RETSYS
   Partial Public Structure D_PERS_APPT
      Implements IMasterfileRetriever

      ''' <summary>
      ''' Builds a new value from record text; the caller's instance is not changed. Each branch
      ''' fills RpaMiscFlag(0) to (19) from the twenty single flag fields, in order.
      ''' </summary>
      Public Function FromString(str As String, DataFormatString As String) As D_PERS_APPT
         Try
            ' Members a branch does not assign keep whatever this constructor gives them; for
            ' example, the QDBI branch never sets RpaSsn0.
            Dim strct As New D_PERS_APPT(Nothing)
            ' Trimming and upper-casing let " qdbi " select the QDBI layout. Every other value,
            ' including an empty format string, falls through to the HP layout.
            Select Case Trim(UCase(DataFormatString))
               Case "QDBI"
                  ' The parsed layout is stored back into the field, so the field holds the last
                  ' record read through this path.
                  sQDBIInt = sQDBIInt.FromString(str)
                  strct.RpaSsn = HPStrToVBStr(sQDBIInt.RpaSsn)
                  ' The QDBI path passes the division number through DeflateString with width 2,
                  ' whereas the HP path copies the 2-character field unchanged.
                  strct.RpaDiNo = DeflateString(sQDBIInt.RpaDiNo, 2, "0", True)
                  strct.RpaApptEffDate = HPUnsignedNumToVBDate(sQDBIInt.RpaApptEffDate)
                  strct.RpaApptId = HPStrToVBStr(sQDBIInt.RpaApptId)
                  ' The QDBI layout holds the base as a signed number read with 2 decimals, while
                  ' the HP layout uses COMP3ToVar.
                  strct.RpaRetBase = QDBISignedNumToVar(sQDBIInt.RpaRetBase, 2)
                  strct.RpaCoverageCode = HPStrToVBStr(sQDBIInt.RpaCoverageCode)
                  strct.RpaMiscFlag(0) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_1)
                  strct.RpaMiscFlag(1) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_2)
                  strct.RpaMiscFlag(2) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_3)
                  strct.RpaMiscFlag(3) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_4)
                  strct.RpaMiscFlag(4) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_5)
                  strct.RpaMiscFlag(5) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_6)
                  strct.RpaMiscFlag(6) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_7)
                  strct.RpaMiscFlag(7) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_8)
                  strct.RpaMiscFlag(8) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_9)
                  strct.RpaMiscFlag(9) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_10)
                  strct.RpaMiscFlag(10) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_11)
                  strct.RpaMiscFlag(11) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_12)
                  strct.RpaMiscFlag(12) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_13)
                  strct.RpaMiscFlag(13) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_14)
                  strct.RpaMiscFlag(14) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_15)
                  strct.RpaMiscFlag(15) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_16)
                  strct.RpaMiscFlag(16) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_17)
                  strct.RpaMiscFlag(17) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_18)
                  strct.RpaMiscFlag(18) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_19)
                  strct.RpaMiscFlag(19) = HPStrToVBStr(sQDBIInt.RpaMiscFlag_20)
                  ' Years here go through QDBIYearToVBStr with "XX", but the HP branch copies its
                  ' 2-character year text unchanged. Code reading RpaEffYyB must therefore allow
                  ' for both forms.
                  strct.RpaEffYyB = QDBIYearToVBStr(sQDBIInt.RpaEffYyB, "XX")
                  strct.RpaEffMmB = HPStrToVBStr(sQDBIInt.RpaEffMmB)
                  strct.RpaEffYyE = QDBIYearToVBStr(sQDBIInt.RpaEffYyE, "XX")
                  strct.RpaEffMmE = HPStrToVBStr(sQDBIInt.RpaEffMmE)
                  strct.RpaLastDateOfService = HPUnsignedNumToVBDate(sQDBIInt.RpaLastDateOfService)
                  strct.RpaRfu = HPStrToVBStr(sQDBIInt.RpaRfu)
                  strct.RpaAuditId = HPStrToVBStr(sQDBIInt.RpaAuditId)
                  strct.RpaAuditDate = HPUnsignedNumToVBDate(sQDBIInt.RpaAuditDate)
                  ' The converted time is cast to Integer. A value outside Integer range throws
                  ' OverflowException, which the handler below reports.
                  strct.RpaAuditTime = CType(HPUnsignedNumToVar(sQDBIInt.RpaAuditTime, 0), Integer)
               Case Else
                  ' HPStruct.FromString returns a new struct rather than filling sHPInt, so the
                  ' result must be assigned back before the fields are read.
                  sHPInt = sHPInt.FromString(str)
                  strct.RpaSsn0 = HPStrToVBStr(sHPInt.RpaSsn0)
                  strct.RpaSsn = HPStrToVBStr(sHPInt.RpaSsn)
                  strct.RpaDiNo = HPStrToVBStr(sHPInt.RpaDiNo)
                  ' The 4-byte field at offset 12 is read as a binary date, unlike the 8-character
                  ' text date at offset 66 read by HPStrToVBDate.
                  strct.RpaApptEffDate = COMPToVBDate(sHPInt.RpaApptEffDate)
                  strct.RpaApptId = HPStrToVBStr(sHPInt.RpaApptId)
                  ' RpaRetBase is the 6-byte field at offsets 26 to 31, passed to COMP3ToVar
                  ' together with 9 and 2.
                  strct.RpaRetBase = COMP3ToVar(sHPInt.RpaRetBase, 9, 2)
                  strct.RpaCoverageCode = HPStrToVBStr(sHPInt.RpaCoverageCode)
                  strct.RpaMiscFlag(0) = HPStrToVBStr(sHPInt.RpaMiscFlag_1)
                  strct.RpaMiscFlag(1) = HPStrToVBStr(sHPInt.RpaMiscFlag_2)
                  strct.RpaMiscFlag(2) = HPStrToVBStr(sHPInt.RpaMiscFlag_3)
                  strct.RpaMiscFlag(3) = HPStrToVBStr(sHPInt.RpaMiscFlag_4)
                  strct.RpaMiscFlag(4) = HPStrToVBStr(sHPInt.RpaMiscFlag_5)
                  strct.RpaMiscFlag(5) = HPStrToVBStr(sHPInt.RpaMiscFlag_6)
                  strct.RpaMiscFlag(6) = HPStrToVBStr(sHPInt.RpaMiscFlag_7)
                  strct.RpaMiscFlag(7) = HPStrToVBStr(sHPInt.RpaMiscFlag_8)
                  strct.RpaMiscFlag(8) = HPStrToVBStr(sHPInt.RpaMiscFlag_9)
                  strct.RpaMiscFlag(9) = HPStrToVBStr(sHPInt.RpaMiscFlag_10)
                  strct.RpaMiscFlag(10) = HPStrToVBStr(sHPInt.RpaMiscFlag_11)
                  strct.RpaMiscFlag(11) = HPStrToVBStr(sHPInt.RpaMiscFlag_12)
                  strct.RpaMiscFlag(12) = HPStrToVBStr(sHPInt.RpaMiscFlag_13)
                  strct.RpaMiscFlag(13) = HPStrToVBStr(sHPInt.RpaMiscFlag_14)
                  strct.RpaMiscFlag(14) = HPStrToVBStr(sHPInt.RpaMiscFlag_15)
                  strct.RpaMiscFlag(15) = HPStrToVBStr(sHPInt.RpaMiscFlag_16)
                  strct.RpaMiscFlag(16) = HPStrToVBStr(sHPInt.RpaMiscFlag_17)
                  strct.RpaMiscFlag(17) = HPStrToVBStr(sHPInt.RpaMiscFlag_18)
                  strct.RpaMiscFlag(18) = HPStrToVBStr(sHPInt.RpaMiscFlag_19)
                  strct.RpaMiscFlag(19) = HPStrToVBStr(sHPInt.RpaMiscFlag_20)
                  strct.RpaEffYyB = HPStrToVBStr(sHPInt.RpaEffYyB)
                  strct.RpaEffMmB = HPStrToVBStr(sHPInt.RpaEffMmB)
                  strct.RpaEffYyE = HPStrToVBStr(sHPInt.RpaEffYyE)
                  strct.RpaEffMmE = HPStrToVBStr(sHPInt.RpaEffMmE)
                  strct.RpaLastDateOfService = HPStrToVBDate(sHPInt.RpaLastDateOfService)
                  strct.RpaRfu = HPStrToVBStr(sHPInt.RpaRfu)
                  strct.RpaAuditId = HPStrToVBStr(sHPInt.RpaAuditId)
                  strct.RpaAuditDate = COMPToVBDate(sHPInt.RpaAuditDate)
                  strct.RpaAuditTime = CType(COMPToVar(sHPInt.RpaAuditTime, 0), Integer)
            End Select
            ' Returning a structure hands the caller a copy of strct.
            Return strct
         Catch e As Exception
            ' MsgBox blocks until the user closes it, so any failure pauses the caller before the
            ' exception is raised.
            MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            ' Callers receive an ApplicationException whose text carries the original message and
            ' stack trace. The original exception object is not attached to it.
            Throw New System.ApplicationException("Error in Public FromString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
         End Try
      End Function
      ''' <summary>
      ''' Returns the text form of the value this method is called on, via AsString.
      ''' </summary>
      Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
         Return AsString(DataFormatString)
      End Function
      ''' <summary>
      ''' The parsed structure is returned boxed as an IMasterfileRetriever, so callers need to cast
      ''' it back to D_PERS_APPT.
      ''' </summary>
      Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
         Return FromString(str, DataFormatString)
      End Function

#Region "Internal Methods and Structure"
      ''' <summary>
      ''' Pack 1 and the Ansi charset store each Char as one byte with no padding, so the fields sit
      ''' back to back and total 100 bytes. Reordering or resizing any field shifts every field
      ''' after it.
      ''' </summary>
      <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)>
      Private Structure HPStruct
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaSsn0() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
         Friend RpaSsn() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend RpaDiNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend RpaApptEffDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
         Friend RpaApptId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
         Friend RpaRetBase() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
         Friend RpaCoverageCode() As Char
         ''' <summary>
         ''' The twenty one-byte flags occupy offsets 38 to 57.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_5() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_6() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_7() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_8() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_9() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_10() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_11() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_12() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_13() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_14() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_15() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_16() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_17() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_18() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_19() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
         Friend RpaMiscFlag_20() As Char
         ''' <summary>
         ''' The four 2-byte year and month fields occupy offsets 58 to 65.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend RpaEffYyB() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend RpaEffMmB() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend RpaEffYyE() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend RpaEffMmE() As Char
         ''' <summary>
         ''' The 8-byte text date starts at offset 66, and RpaRfu follows at offsets 74 to 87.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend RpaLastDateOfService() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)>
         Friend RpaRfu() As Char
         ''' <summary>
         ''' The three 4-byte audit fields start at offsets 88, 92 and 96, ending the record at byte
         ''' 100.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend RpaAuditId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend RpaAuditDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend RpaAuditTime() As Char

         ''' <summary>
         ''' Copies the struct into unmanaged memory as its 100 ANSI bytes, then turns those bytes
         ''' into a string of one character per byte.
         ''' </summary>
         Friend Function AsString() As String
            Try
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
            Catch e As Exception
               MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
               Throw New System.ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
         End Function
         ''' <summary>
         ''' PtrToStructure reads Marshal.SizeOf bytes, 100, from the Ansi copy of str. Shorter
         ''' record text is therefore first padded with spaces to the whole record. Characters
         ''' outside the ANSI code page are changed by the Ansi conversion before parsing.
         ''' </summary>
         Friend Function FromString(str As String) As HPStruct
            Try
               Dim size As Integer = Marshal.SizeOf(Me)
               ' Nothing is passed through without padding. StringToHGlobalAnsi then returns
               ' IntPtr.Zero, and PtrToStructure returns Nothing for a zero pointer. Text longer
               ' than 100 characters is copied in full, but only its first 100 bytes are read.
               Dim s As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
               Dim obj As Object = Marshal.PtrToStructure(s, Me.GetType)
               Dim strct As HPStruct
               ' This branch covers a null input and yields a default HPStruct whose char arrays
               ' are Nothing.
               If obj Is Nothing Then
                  strct = New HPStruct
               Else
                  strct = CType(obj, HPStruct)
               End If

               ' FreeHGlobal does nothing when given IntPtr.Zero, so the null-input path also ends
               ' here without error.
               Marshal.FreeHGlobal(s)
               Return strct
            Catch e As Exception
               MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
               Throw New System.ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
         End Function
         ''' <summary>
         ''' Builds a string with exactly one character per byte, so the 100-byte record becomes 100
         ''' characters and offsets stay aligned with the layout.
         ''' </summary>
         Private Shared Function ByteArrayToString(byteArray() As Byte) As String
            Try
               ' The size, read from the shared sHPInt, is used only for a null array, which
               ' yields 100 spaces.
               Dim iSize As Integer = Marshal.SizeOf(sHPInt)
               If byteArray Is Nothing Then
                  Return New String(CType(Space(1), Char), iSize)
               End If
               Dim text As String = ""
               For Each aByte As Byte In byteArray
                  ' Chr maps bytes 0 to 127 to the same character codes. Bytes above 127 depend on
                  ' Chr's code-page handling.
                  text &= Chr(aByte).ToString
               Next
               Return text
            Catch e As Exception
               MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
               Throw New System.ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_APPT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
         End Function
         ''' <summary>
         ''' UnicodeEncoding writes UTF-16 little-endian with two bytes per character. A
         ''' 100-character record therefore gives 200 bytes, not the one-byte-per-character form
         ''' that AsString and ByteArrayToString use.
         ''' </summary>
         Private Shared Function StringToByteArray(str As String) As Byte()
            Try
               Dim encoding As New System.Text.UnicodeEncoding
               Return encoding.GetBytes(str)
            Catch e As Exception
               MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_APPT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
               Throw New System.ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_APPT.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
         End Function
      End Structure
#End Region

   End Structure
End Class
