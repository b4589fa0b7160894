' Converts one fixed-width ANSI record between its text form and the nested QDBIStruct layout of
' M_BFTE_SYS_PARMS. AsString marshals the structure into unmanaged memory, copies the bytes out
' and hands them to ByteArrayToString, which turns each byte into one character. FromString goes
' the other way: it pads the text to the marshaled size, copies it into unmanaged ANSI memory and
' reads the structure back. Both directions depend on the declared field order and SizeConst
' values, so each field's position in the text is fixed by the layout. Each method shows a message
' box and then rethrows any failure as an ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text

Imports LorroZo.TELTANORNetBase
#If _MYTYPE <> "Web" Then
Imports LorroZo.TELTANORBase
#End If
Imports LorroZo.TELTANORWinSys

Partial Public Class PERPAY

#Region " BFTE_SYS_PARMS "
   Partial Public Structure M_BFTE_SYS_PARMS : Implements IMasterfileRetriever

#Region " QDB INTERFACE "
      ''' <summary>
      ''' Sequential layout with an ANSI character set makes each Char one byte with no padding, so
      ''' the fields sit back to back in declaration order and the whole record is 213 bytes;
      ''' changing any SizeConst or the field order shifts every later field's position in the text.
      ''' </summary>
      <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
      Private Structure QDBIStruct
         ''' <summary>
         ''' BfspDist takes the first three characters of the record, bytes 0 to 2, and BfspYear the
         ''' next four, bytes 3 to 6.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend BfspDist() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfspYear() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcField_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcField_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcField_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcField_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcField_5() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcField_6() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcField_7() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcField_8() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend BfspAcHeading() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend BfspAcPrompt() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfspLastSynchId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfspLastPp0020Id() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfspLastPp02poId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfspLastRfuId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfspLastSynchDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfspLastPp0020Date() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfspLastPp02poDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfspLastRfuDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfspLastSynchTime() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfspLastPp0020Time() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfspLastPp02poTime() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfspLastRfuTime() As Char
         ''' <summary>
         ''' The eight one-character fields from here through BfspRequireDesc occupy bytes 151 to
         ''' 158 of the record.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfspCtlReqSchedule() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfspCtlReqRange() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfspUseFteAdj() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfspManufactureFte() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfspLockPos() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfspQuestionPreset() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfspEnforceBfte() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfspRequireDesc() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend BfspFlagRfu() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfspNextId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfspAuditId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfspAuditDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfspAuditTime() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcDisp_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcDisp_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcDisp_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcDisp_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfspAcDisp_5() As Char
         ''' <summary>
         ''' returns the string representation of the structure
         ''' </summary>
         Friend Function AsString() As String
            Dim rtnString As String
            Try
               ' The marshaled size sets both the byte buffer and the unmanaged block, so the copy
               ' takes exactly one record's worth of bytes, 213.
               Dim p_iSize As Integer = Marshal.SizeOf(Me)
               Dim arr(Marshal.SizeOf(Me) - 1) As Byte

               Dim ptr As IntPtr = Marshal.AllocHGlobal(p_iSize)
               Try
                  Marshal.StructureToPtr(Me, ptr, True)
                  Marshal.Copy(ptr, arr, 0, p_iSize)
               Finally
                  ' Freeing in Finally releases the unmanaged block even when StructureToPtr or
                  ' Copy throws.
                  Marshal.FreeHGlobal(ptr)
               End Try

               ' Each marshaled byte becomes one character, so the returned string has one
               ' character per byte of the layout.
               rtnString = PERPAY.M_BFTE_SYS_PARMS.QDBIStruct.ByteArrayToString(arr)

            Catch ex As Exception
               ' The error is shown to the user first and then rethrown as an ApplicationException
               ' that carries the original message and stack trace text, so callers catch a
               ' different exception type than the one raised.
               MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & _
               ex.Message.ToString & _
               "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & _
               ex.Message.ToString & _
               "<stacktrace>" & ex.StackTrace.ToString)
            End Try

            Return rtnString

         End Function
         ''' <summary>
         ''' Returns a structure from the string representation
         ''' </summary>
         Friend Function FromString(ByVal str As String) As PERPAY.M_BFTE_SYS_PARMS.QDBIStruct
            Dim retStruct As PERPAY.M_BFTE_SYS_PARMS.QDBIStruct
            Try
               ' Me supplies only the marshaled size and the type to build; the field values of
               ' the instance this is called on are not read.
               Dim p_iSize As Integer = Marshal.SizeOf(Me)
               ' Padding with spaces to the record size means a short string fills the trailing
               ' fields with blanks; for example "ABC" becomes "ABC" plus 210 spaces, giving
               ' BfspDist "ABC" and every later field all spaces, while characters past the record
               ' size are never read.
               Dim ptr1 As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(p_iSize)))
               ' PtrToStructure reads the record back field by field from the ANSI copy and
               ' creates a new array for each ByValArray field.
               retStruct = CType(Marshal.PtrToStructure(ptr1, Me.GetType), PERPAY.M_BFTE_SYS_PARMS.QDBIStruct)
               Marshal.FreeHGlobal(ptr1)

            Catch ex As Exception
               MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & _
               ex.Message.ToString & _
               "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & _
               ex.Message.ToString & _
               "<stacktrace>" & ex.StackTrace.ToString)
            End Try

            Return retStruct

         End Function
         ''' <summary>
         ''' Returns a string from a byte array
         ''' </summary>
         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Dim rtnString As String
            Dim iLen As Integer
            Try
               iLen = Marshal.SizeOf(sQDBIInt)

               If byteArray Is Nothing Then
                  ' A Nothing array yields a record-length string of spaces instead of an error,
                  ' which FromString turns back into an all-blank structure.
                  rtnString = New String(CChar(Space(1)), iLen)
               Else
                  Dim i As Byte
                  rtnString = ""
                  ' Each byte maps to one character through Chr, so byte 65 becomes "A"; the
                  ' result is built by concatenation, one character per byte.
                  For Each i In byteArray
                     rtnString &= Chr(i).ToString
                  Next

               End If

            Catch ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & _
               ex.Message.ToString & _
               "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & _
               ex.Message.ToString & _
               "<stacktrace>" & ex.StackTrace.ToString)
            End Try

            Return rtnString

         End Function
         ''' <summary>
         ''' returns an array of bytes from a string
         ''' </summary>
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
               ' UnicodeEncoding produces two little-endian bytes per character, so "AB" gives
               ' four bytes: 65, 0, 66, 0.
               Return New UnicodeEncoding().GetBytes(str)

            Catch ex As Exception
               MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & _
               ex.Message.ToString & _
               "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_BFTE_SYS_PARMS.  message>" & _
               ex.Message.ToString & _
               "<stacktrace>" & ex.StackTrace.ToString)
            End Try

         End Function
      End Structure
#End Region  ' QDB interface

   End Structure
#End Region   ' BFTE_SYS_PARMS

End Class
