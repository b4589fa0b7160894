' Converts fixed-width text records to and from marshaled record structures, and reports a payroll
' record's byte size for a given data format. Text becomes a structure by copying it as ANSI bytes
' into unmanaged memory and reading it back with PtrToStructure. A structure becomes text by
' writing it to unmanaged memory and turning each byte into one character. HPStruct and QDBIStruct
' are the two layouts, each with its own conversion helpers, and XPI_D_PAYROLL_DEF holds the
' payroll fields and picks a layout size from a format string. Each helper shows a failure in a
' message box and then throws an ApplicationException.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

   Partial Public Structure XPI_D_BELRERA_RET_PCB
      Implements IMasterfileRetriever
      Partial Private Structure HPStruct
         ''' <summary>
         ''' Returns a new HPStruct built from the text. Me is used only for its type and marshaled
         ''' size and is not changed.
         ''' </summary>
         Friend Function FromString(ByVal str As String) As HPStruct
            Try
               Dim size As Integer = Marshal.SizeOf(Me)
               ' The string is copied to unmanaged memory as ANSI, one byte per character.
               ' PtrToStructure then reads the record's full marshaled size from that memory, so
               ' a shorter string is first padded with spaces to that length.
               Dim myObjectIntPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
               Dim retval As Object = Marshal.PtrToStructure(myObjectIntPtr, Me.GetType())
               ' When PtrToStructure gives back Nothing, a default HPStruct is returned instead.
               ' This can happen when str was Nothing and no unmanaged memory was allocated.
               Dim ret As HPStruct = If(retval Is Nothing, New HPStruct, CType(retval, HPStruct))
               ' The block is freed only after ret holds the copied values, because the structure
               ' is read directly from it.
               Marshal.FreeHGlobal(myObjectIntPtr)
               Return ret
            Catch ex As Exception
               ' The failure is shown to the user and then rethrown. The new ApplicationException
               ' carries the message and stack trace as text, not the original exception object.
               MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Turns each byte into one character, so the result has exactly as many characters as the
         ''' array has bytes. For example, bytes 65, 66, 67 give "ABC".
         ''' </summary>
         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
               Dim size As Integer = Marshal.SizeOf(sHPInt)
               If byteArray Is Nothing Then
                  ' A missing array yields a blank record instead: spaces as long as the marshaled
                  ' size of sHPInt.
                  Return New String(CChar(Space(1)), size)
               Else
                  Dim strToString As String = ""
                  For Each c As Byte In byteArray
                     strToString &= Chr(c).ToString
                  Next
                  Return strToString
               End If
            Catch ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
               ' Encodes as UTF-16 little-endian, two bytes per character, so "AB" gives four
               ' bytes. This is not the one-byte-per-character ANSI form that FromString reads.
               Return New System.Text.UnicodeEncoding().GetBytes(str)
            Catch ex As Exception
               MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

      End Structure

      ''' <summary>
      ''' The QDBI record layout. It has the same text conversions as HPStruct, plus AsString, which
      ''' goes the other way.
      ''' </summary>
      Private Structure QDBIStruct
         Private Dummy As String
         Friend Function AsString() As String
            Try
               ' The marshaled size fixes both the byte array length and the unmanaged block size,
               ' so the text produced has exactly that many characters.
               Dim size As Integer = Marshal.SizeOf(Me)
               Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
               Dim NewIntPtr As IntPtr = Marshal.AllocHGlobal(size)
               Try
                  ' The structure is marshaled into the block and then copied into managed bytes.
                  ' The Finally frees the block even if either step throws.
                  Marshal.StructureToPtr(Me, NewIntPtr, True)
                  Marshal.Copy(NewIntPtr, byteArray, 0, size)
               Finally
                  Marshal.FreeHGlobal(NewIntPtr)
               End Try
               Return ByteArrayToString(byteArray)
            Catch ex As Exception
               MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         Friend Function FromString(ByVal str As String) As QDBIStruct
            Try
               Dim size As Integer = Marshal.SizeOf(Me)
               ' Mirrors HPStruct.FromString. Text from AsString is already exactly size
               ' characters long, so PadRight leaves it unchanged and it converts straight back.
               Dim myObjectIntPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
               Dim retval As Object = Marshal.PtrToStructure(myObjectIntPtr, Me.GetType())
               Dim ret As QDBIStruct = If(retval Is Nothing, New QDBIStruct, CType(retval, QDBIStruct))
               Marshal.FreeHGlobal(myObjectIntPtr)
               Return ret
            Catch ex As Exception
               MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
               ' As in HPStruct, a Nothing array gives a string of spaces, sized here from
               ' sQDBIInt.
               Dim size As Integer = Marshal.SizeOf(sQDBIInt)
               If byteArray Is Nothing Then
                  Return New String(CChar(Space(1)), size)
               Else
                  Dim strToString As String = ""
                  For Each c As Byte In byteArray
                     strToString &= Chr(c).ToString
                  Next
                  Return strToString
               End If
            Catch ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
               ' UTF-16 again, two bytes per character, unlike the ANSI bytes read by FromString.
               Return New System.Text.UnicodeEncoding().GetBytes(str)
            Catch ex As Exception
               MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCB.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

      End Structure


   End Structure

   Partial Public Structure XPI_D_PAYROLL_DEF
      Implements IMasterfileRetriever
      ''' <summary>
      ''' In the code shown, these shared instances are only passed to Marshal.SizeOf, so just their
      ''' layout matters, not their values.
      ''' </summary>
      Private Shared sHPInt As HPStruct = Nothing
      Private Shared sQDBIInt As QDBIStruct = Nothing
      Public Tag As Object
      Public ExtraData As Dictionary(Of String, Object)
      Public IsDirty As Boolean
      Public PipdDiNo As String
      Public PipdYrNo As String
      Public PipdDiNo2 As String
      Public PipdYrNo2 As String
      Public PipdId As String
      Public PipdMonth As String
      <ArraySize(19)>
      Public PipdMiscFlag() As String
      Public PipdDatePaid As Date
      Public PipdDateLoaded As Date
      Public PipdDateLastProof As Date
      Public PipdProofCount As Int32
      Public PipdAuditDate As Date
      Public PipdAuditTime As Int32
      Public PipdAuditId As String


      ''' <summary>
      ''' The argument is never read. Calling this constructor is what creates Tag, ExtraData and
      ''' the flag array, which stay Nothing in a default instance.
      ''' </summary>
      Public Sub New(ByVal dummy As String)
         Me.Tag = New Object()
         Me.ExtraData = New Dictionary(Of String, Object)()
         ' In Visual Basic, 19 is the upper bound, so the array holds 20 elements, indexes 0
         ' through 19.
         PipdMiscFlag = New String(19) {}
      End Sub

      ''' <summary>
      ''' After trimming and upper-casing, only "QDBI" selects the QDBI layout. Any other value,
      ''' including Nothing, returns the HP layout size.
      ''' </summary>
      Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
         ' For example, " qdbi " becomes "QDBI" and selects the QDBI size, while "HP" or an empty
         ' string falls through to the HP size.
         If Trim(UCase(DataFormatString)) = "QDBI" Then
            Try
               Return Marshal.SizeOf(sQDBIInt)
            Catch ex As Exception
               MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         Else
            Try
               ' Each branch has its own handler, so the message names the layout whose size could
               ' not be measured.
               Return Marshal.SizeOf(sHPInt)
            Catch ex As Exception
               MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_PAYROLL_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End If
      End Function

   End Structure


End Class
