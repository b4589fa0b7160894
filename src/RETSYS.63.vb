' Converts the fixed-width layout of a transaction control record between structures and strings.
' QDBIStruct declares ten fixed-length character fields. AsString marshals the structure into
' unmanaged memory, copies out its bytes and turns each byte into one character. FromString pads a
' string, copies it into unmanaged memory as ANSI bytes and reads a new structure back from that
' memory. HPStruct and QDBIStruct each carry their own byte/string helpers, and every failure is
' shown in a message box before being rethrown as ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

' Purpose   : Data access class for all table related to ReturnsApplication

Partial Public Class RETSYS

   Partial Public Structure M_TRANS_CTL
      Implements IMasterfileRetriever


#Region " STRUCTURES: M_TRANS_CTL.QDBIStruct, M_TRANS_CTL.HPStruct "

      Partial Private Structure HPStruct

#Region " IMPLEMENTS: CBaseStruct "


         ''' <summary>
         ''' A Nothing array yields a string of spaces whose length is the marshalled size of
         ''' sHPInt. Otherwise each byte becomes one character through Chr, so bytes 65 and 66 give
         ''' "AB" and the result has one character per byte.
         ''' </summary>
         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

            Dim sRet As String

            Try
               Dim iStructSize As Integer
               Dim s As String
               Dim b As Byte

               iStructSize = Marshal.SizeOf(sHPInt)

               If byteArray Is Nothing Then
                  sRet = New String(CChar(Space(1)), iStructSize)
                  Return sRet
               End If

               s = ""
               For Each b In byteArray
                  s &= Chr(b).ToString
               Next

               sRet = s

            Catch ex As Exception
               ' The user sees the message box first, and the rethrown ApplicationException still
               ' carries the original message and stack trace, so the caller also sees the
               ' failure.
               MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_TRANS_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_TRANS_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

            Return sRet
         End Function


         ''' <summary>
         ''' UnicodeEncoding writes UTF-16 little-endian, two bytes per character, so "AB" becomes
         ''' 65, 0, 66, 0.
         ''' </summary>
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Dim ASCII As New System.Text.UnicodeEncoding

            Try
               Return ASCII.GetBytes(str)
            Catch ex As Exception
               MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_TRANS_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_TRANS_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

         End Function

#End Region

      End Structure

#End Region

#Region " STRUCTURES: M_TRANS_CTL.QDBIStruct "

      ' Structure : M_TRANS_CTL.QDBIStruct
      ' Purpose   : Defines the structure of the DBISAM M_TRANS_CTL table (Transaction DB)
      Private Structure QDBIStruct
         ''' <summary>
         ''' The fields follow declaration order, so each has a fixed character position: system
         ''' 0-1, year 2-5, month 6-7, status 8-9, then six 8-character fields from position 10, for
         ''' 58 characters in all.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend MtcRetSystem() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend MtcRepYear() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend MtcRepMonth() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend MtcStatus() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend MtcDateOpened() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend MtcDateClosed() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend MtcDateReopened() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend MtcAuditId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend MtcAuditDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend MtcAuditTime() As Char

         ''' <summary>
         ''' The returned string holds one character per marshalled byte, in field order, which is
         ''' the layout FromString reads back.
         ''' </summary>
         Friend Function AsString() As String

            ' Purpose   : Retrieves the current structure as string for storing in the DB.
            Dim sRet As String
            Try
               Dim iStructSize As Integer
               Dim structArray() As Byte

               ' The size is read from the marshaller rather than from the field lengths, so the
               ' buffer, the byte array and the copy always agree.
               iStructSize = Marshal.SizeOf(Me)
               ReDim structArray(Marshal.SizeOf(Me) - 1)
               Dim structIntPtr As IntPtr = Marshal.AllocHGlobal(iStructSize)
               Try
                  Marshal.StructureToPtr(Me, structIntPtr, True)
                  Marshal.Copy(structIntPtr, structArray, 0, iStructSize)
               Finally
                  ' The unmanaged buffer is freed in Finally, so it is released even when
                  ' marshalling or copying throws.
                  Marshal.FreeHGlobal(structIntPtr)
               End Try

               sRet = ByteArrayToString(structArray)

            Catch ex As Exception
               MsgBox("Error in Internal AsString.  Class>RETSYS and structure>M_TRANS_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>M_TRANS_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

            Return sRet

         End Function

         ''' <summary>
         ''' The parsed record is returned as a new value and Me is left unchanged, so callers must
         ''' use the return value.
         ''' </summary>
         Friend Function FromString(str As String) As QDBIStruct

            ' Purpose   : Updates the current structure using the string passed in.
            Dim oRet As QDBIStruct
            Try
               Dim iStructSize As Integer
               Dim ptrIn As IntPtr

               iStructSize = Marshal.SizeOf(Me)
               ' The string is copied to unmanaged memory as single-byte ANSI text, so a
               ' shorter str is first padded with spaces to the structure's marshalled
               ' length to fill every field.
               ptrIn = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iStructSize)))
               ' PtrToStructure reads the full marshalled size from the buffer; characters past
               ' that length are ignored, so a longer input is cut off.
               Dim v As Object = Marshal.PtrToStructure(ptrIn, Me.GetType)
               ' If PtrToStructure returns Nothing, a default QDBIStruct is used in its place.
               Dim t As QDBIStruct = If(v Is Nothing, New QDBIStruct, DirectCast(v, QDBIStruct))
               Marshal.FreeHGlobal(ptrIn)

               oRet = t

            Catch ex As Exception
               MsgBox("Error in Internal FromString.  Class>RETSYS and structure>M_TRANS_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>M_TRANS_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

            Return oRet
         End Function


         ''' <summary>
         ''' Works the same as the HPStruct helper but sizes its blank result from sQDBIInt, so a
         ''' Nothing array yields a string of spaces of that marshalled length.
         ''' </summary>
         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

            Dim sRet As String

            Try
               Dim iStructSize As Integer
               Dim s As String
               Dim b As Byte

               iStructSize = Marshal.SizeOf(sQDBIInt)

               If byteArray Is Nothing Then
                  sRet = New String(CChar(Space(1)), iStructSize)
                  Return sRet
               End If

               s = ""
               For Each b In byteArray
                  s &= Chr(b).ToString
               Next

               sRet = s

            Catch ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>M_TRANS_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>M_TRANS_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

            Return sRet
         End Function


         ''' <summary>
         ''' Returns two bytes per character, so its output is twice as long as the string passed
         ''' in.
         ''' </summary>
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Dim ASCII As New System.Text.UnicodeEncoding

            Try
               Return ASCII.GetBytes(str)
            Catch ex As Exception
               MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>M_TRANS_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>M_TRANS_CTL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

         End Function

      End Structure

#End Region

   End Structure

End Class
