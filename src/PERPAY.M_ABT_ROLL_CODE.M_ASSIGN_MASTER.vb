' Converts M_ABT_ROLL_CODE values to and from fixed-width record strings in one of two layouts,
' chosen by a format name: "QDBI" selects the QDBIStruct layout and any other name selects the
' HPStruct layout. AsString copies the public fields into the shared sQDBIInt or sHPInt value,
' converting each one through a QSSHPNET call, then marshals that structure to unmanaged memory
' and turns each byte into one character. FromString takes the reverse path: it marshals the
' string into the shared structure and converts its arrays into a new M_ABT_ROLL_CODE. GetSize
' reports the marshaled record length for a layout, and ObjectToString and StringToObject expose
' AsString and FromString through IMasterfileRetriever. Every caught failure is shown in a message
' box and then rethrown as an ApplicationException.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY
   Partial Public Structure M_ABT_ROLL_CODE
      Implements IMasterfileRetriever

      ''' <summary>
      ''' The declared widths add up to 69 for QDBIStruct and 56 for HPStruct. The size is taken
      ''' from the marshaler rather than summed by hand, so it always follows the SizeConst
      ''' attributes below.
      ''' </summary>
      Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
         Dim lintSize As Integer
         ' The format name is trimmed and uppercased here, as AsString and FromString do. So
         ' "qdbi" gives the QDBI size here and the QDBI layout there, and any other value
         ' returns the HP size.
         If Trim(UCase(DataFormatString)) = "QDBI" Then
            Try
               lintSize = Marshal.SizeOf(sQDBIInt)
            Catch ex As Exception
               ' A failure is reported twice: first in a message box, then as an
               ' ApplicationException whose text carries the original message and stack trace, so
               ' callers see one exception type whatever went wrong.
               MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         Else
            Try
               lintSize = Marshal.SizeOf(sHPInt)
            Catch ex As Exception
               MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End If
         Return lintSize
      End Function

      ''' <summary>
      ''' Fills the shared layout value for the chosen format from this instance's fields and then
      ''' serializes it. Each string field is padded to its declared width first, and a Nothing
      ''' field is replaced by that many spaces; for example, a Nothing RocName becomes 30 spaces
      ''' before VBStrToHPStr.
      ''' </summary>
      Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
         Dim lstrReturn As String
         ' The format is normalized once, so " qdbi" and "QDBI" both pick the QDBI branch, while
         ' "HP" or any other name picks the HP branch.
         Dim lstrFormat As String = Trim(UCase(DataFormatString))
         If lstrFormat = "QDBI" Then
            Try
               With sQDBIInt
                  If RocDiNo IsNot Nothing Then
                     ' Only this layout widens RocDiNo to three characters, and it does so through
                     ' InflateString with "0" rather than VBStrToHPStr. FromString reads the value
                     ' back with DeflateString at width 2, the width the HP layout stores.
                     .RocDiNo = CType(QSSHPNET.InflateString(RocDiNo.PadRight(3), 3, "0", False), Char())
                  Else
                     .RocDiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                  End If
                  If RocCode IsNot Nothing Then
                     .RocCode = CType(QSSHPNET.VBStrToHPStr(RocCode.PadRight(2), 2), Char())
                  Else
                     .RocCode = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                  End If
                  If RocName IsNot Nothing Then
                     .RocName = CType(QSSHPNET.VBStrToHPStr(RocName.PadRight(30), 30), Char())
                  Else
                     .RocName = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                  End If
                  If RocAbbrName IsNot Nothing Then
                     .RocAbbrName = CType(QSSHPNET.VBStrToHPStr(RocAbbrName.PadRight(8), 8), Char())
                  Else
                     .RocAbbrName = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                  End If
                  If RocAccrPerYr IsNot Nothing Then
                     .RocAccrPerYr = CType(QSSHPNET.VBStrToHPStr(RocAccrPerYr.PadRight(2), 2), Char())
                  Else
                     .RocAccrPerYr = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                  End If
                  If RocAuditId IsNot Nothing Then
                     ' The audit id is eight characters wide here but four in the HP branch below,
                     ' matching the SizeConst of each structure.
                     .RocAuditId = CType(QSSHPNET.VBStrToHPStr(RocAuditId.PadRight(8), 8), Char())
                  Else
                     .RocAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                  End If
                  ' Date and time go through the HPUnsignedNum converters and land in 8-character
                  ' fields; the time is passed with 8 and 0 alongside the value.
                  .RocAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(RocAuditDate), Char())
                  .RocAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(RocAuditTime, 8, 0), Char())
               End With
               ' All eight fields were assigned above, so the record holds nothing left over from
               ' an earlier call that used the same shared value.
               lstrReturn = sQDBIInt.AsString()
            Catch ex As Exception
               MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         Else
            Try
               With sHPInt
                  If RocDiNo IsNot Nothing Then
                     ' In this layout RocDiNo is a plain two-character string with no zero
                     ' inflation.
                     .RocDiNo = CType(QSSHPNET.VBStrToHPStr(RocDiNo.PadRight(2), 2), Char())
                  Else
                     .RocDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                  End If
                  If RocCode IsNot Nothing Then
                     .RocCode = CType(QSSHPNET.VBStrToHPStr(RocCode.PadRight(2), 2), Char())
                  Else
                     .RocCode = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                  End If
                  If RocName IsNot Nothing Then
                     .RocName = CType(QSSHPNET.VBStrToHPStr(RocName.PadRight(30), 30), Char())
                  Else
                     .RocName = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                  End If
                  If RocAbbrName IsNot Nothing Then
                     .RocAbbrName = CType(QSSHPNET.VBStrToHPStr(RocAbbrName.PadRight(8), 8), Char())
                  Else
                     .RocAbbrName = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                  End If
                  If RocAccrPerYr IsNot Nothing Then
                     .RocAccrPerYr = CType(QSSHPNET.VBStrToHPStr(RocAccrPerYr.PadRight(2), 2), Char())
                  Else
                     .RocAccrPerYr = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                  End If
                  If RocAuditId IsNot Nothing Then
                     .RocAuditId = CType(QSSHPNET.VBStrToHPStr(RocAuditId.PadRight(4), 4), Char())
                  Else
                     .RocAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                  End If
                  ' Here date and time use the COMP converters and fit 4-character fields, half
                  ' the QDBI width. FromString reads them back with COMPToVBDate and COMPToVar.
                  .RocAuditDate = CType(QSSHPNET.VBDateToCOMP(RocAuditDate), Char())
                  .RocAuditTime = CType(QSSHPNET.VarToCOMP(RocAuditTime, 8, 0), Char())
               End With
               ' Serializes sHPInt, whose eight fields were all just set, into a string whose
               ' length is the marshaled record size.
               lstrReturn = sHPInt.AsString()
            Catch ex As Exception
               MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End If
         Return lstrReturn
      End Function

      ''' <summary>
      ''' Builds a new M_ABT_ROLL_CODE from a record string without changing this instance's public
      ''' fields. Only the shared layout value is overwritten, and it keeps the last parsed record
      ''' afterwards.
      ''' </summary>
      Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.M_ABT_ROLL_CODE
         Dim lobjResult As PERPAY.M_ABT_ROLL_CODE
         Try
            ' Starts from a fresh value so that every field of the result comes from str; all
            ' eight fields are assigned in whichever branch runs.
            Dim lobjReturn As New PERPAY.M_ABT_ROLL_CODE(Nothing)
            Dim lstrFormat As String = Trim(UCase(DataFormatString))
            If lstrFormat = "QDBI" Then
               ' The shared value is replaced by the parsed one before its arrays are read, so the
               ' lines that follow depend on this assignment coming first.
               sQDBIInt = sQDBIInt.FromString(str)
               ' Reverses the three-character inflation done by AsString and gives back a
               ' two-character RocDiNo.
               lobjReturn.RocDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RocDiNo), 2, "0", True)
               lobjReturn.RocCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RocCode))
               lobjReturn.RocName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RocName))
               lobjReturn.RocAbbrName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RocAbbrName))
               lobjReturn.RocAccrPerYr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RocAccrPerYr))
               lobjReturn.RocAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RocAuditId))
               lobjReturn.RocAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.RocAuditDate))
               ' CInt throws when the converted value lies outside the Integer range, and that
               ' failure goes through the Catch below like any other.
               lobjReturn.RocAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.RocAuditTime), 0))
            Else
               sHPInt = sHPInt.FromString(str)
               lobjReturn.RocDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.RocDiNo))
               lobjReturn.RocCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.RocCode))
               lobjReturn.RocName = QSSHPNET.HPStrToVBStr(New String(sHPInt.RocName))
               lobjReturn.RocAbbrName = QSSHPNET.HPStrToVBStr(New String(sHPInt.RocAbbrName))
               lobjReturn.RocAccrPerYr = QSSHPNET.HPStrToVBStr(New String(sHPInt.RocAccrPerYr))
               lobjReturn.RocAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.RocAuditId))
               lobjReturn.RocAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.RocAuditDate))
               lobjReturn.RocAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.RocAuditTime), 0))
            End If
            ' Assigned only when a branch finishes. On any failure the Catch throws, so the Return
            ' below never sees an unassigned result.
            lobjResult = lobjReturn
         Catch ex As Exception
            MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
         End Try
         Return lobjResult
      End Function

      ''' <summary>
      ''' Serializes this instance through AsString in the given format, so the result comes from Me
      ''' and not from obj.
      ''' </summary>
      Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
         Return AsString(DataFormatString)
      End Function

      ''' <summary>
      ''' Returns a new value parsed from str, typed as IMasterfileRetriever; the instance it is
      ''' called on keeps its own fields.
      ''' </summary>
      Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
         Return FromString(str, DataFormatString)
      End Function

      ''' <summary>
      ''' Fixed-width layout for every format other than QDBI. It holds eight Char arrays in
      ''' declaration order, and their SizeConst values set each width: 2+2+30+8+2+4+4+4 = 56 in
      ''' total. A field's position is the sum of the widths before it, so RocName starts after 4
      ''' characters, and changing any width or the order moves every later field.
      ''' </summary>
      Private Structure HPStruct
         <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend RocDiNo() As Char
         <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend RocCode() As Char
         <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> _
         Friend RocName() As Char
         <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend RocAbbrName() As Char
         <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend RocAccrPerYr() As Char
         <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend RocAuditId() As Char
         <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend RocAuditDate() As Char
         <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend RocAuditTime() As Char

         ''' <summary>
         ''' Retrieves the contents of this structure as a string.  This function is used
         ''' by the AsString() public function to pass back the derived string representing the 
         ''' record, however it conforms to the format of the file.
         ''' </summary>
         Friend Function AsString() As String
            Try
               Dim lobjBuf As Byte()
               Dim lintSize As Integer

               ' The record length comes from the marshaler, so the buffer below matches the
               ' SizeConst layout.
               lintSize = Marshal.SizeOf(Me)

               ReDim lobjBuf(Marshal.SizeOf(Me) - 1)
               Dim myptr As IntPtr = Marshal.AllocHGlobal(lintSize)

               Try
                  ' StructureToPtr copies each Char array into its fixed slot of the unmanaged
                  ' block, and Marshal.Copy then moves exactly lintSize bytes into the managed
                  ' buffer.
                  Marshal.StructureToPtr(Me, myptr, True)
                  Marshal.Copy(myptr, lobjBuf, 0, lintSize)
               Finally
                  ' Runs whether or not the copy succeeded, so the unmanaged block is released on
                  ' both paths.
                  Marshal.FreeHGlobal(myptr)
               End Try

               Return ByteArrayToString(lobjBuf)

            Catch ex As Exception
               MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Derives a structure based on the incoming contents representing the record.  
         ''' This function is used by the FromString() public function to pass back 
         ''' the structure of the record, I.E. properly filled with the appropriate values 
         ''' given the content of the incoming string.
         ''' </summary>
         Friend Function FromString(ByVal str As String) As PERPAY.M_ABT_ROLL_CODE.HPStruct
            Try
               Dim lintRecSize As Integer = Marshal.SizeOf(Me)
               ' The string is converted to ANSI bytes and read back field by field, so it is
               ' expected to hold a record as produced by AsString; a shorter one is first padded
               ' with spaces to the full record size.
               Dim myptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lintRecSize)))
               ' PtrToStructure reads only the record size from the block, so any characters
               ' beyond it are copied to unmanaged memory but ignored. Me serves only to supply
               ' the type.
               Dim lobjReturnStruct As PERPAY.M_ABT_ROLL_CODE.HPStruct = CType(Marshal.PtrToStructure(myptr, Me.GetType), PERPAY.M_ABT_ROLL_CODE.HPStruct)
               ' The new structure already holds its own copy of the data, so the block can be
               ' released here.
               Marshal.FreeHGlobal(myptr)
               Return lobjReturnStruct
            Catch ex As Exception
               MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Maps each byte to one character with Chr, so the string has exactly as many characters
         ''' as the buffer has bytes. A Nothing buffer instead yields a string of spaces as long as
         ''' the marshaled HP record.
         ''' </summary>
         Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
            Try
               Dim lintRecSize As Integer = Marshal.SizeOf(sHPInt)
               If byteArray Is Nothing Then
                  Return New String(Space(1), lintRecSize)
               End If
               Dim sb As New System.Text.StringBuilder()
               For Each lbytChar As Byte In byteArray
                  sb.Append(Chr(lbytChar))
               Next
               Return sb.ToString()
            Catch ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Encodes with UnicodeEncoding at two bytes per character, so "AB" gives four bytes. This
         ''' differs from the one-byte-per-character mapping in ByteArrayToString.
         ''' </summary>
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
               Return New UnicodeEncoding().GetBytes(str)
            Catch ex As Exception
               MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

      End Structure

      ''' <summary>
      ''' Fixed-width layout selected by the "QDBI" format. It keeps the same field order as
      ''' HPStruct, but RocDiNo is 3 wide and the audit id, date and time are 8 each, giving
      ''' 3+2+30+8+2+8+8+8 = 69 in total. As a result, RocName starts after 5 characters instead of
      ''' 4.
      ''' </summary>
      Private Structure QDBIStruct
         <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> _
         Friend RocDiNo() As Char
         <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend RocCode() As Char
         <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> _
         Friend RocName() As Char
         <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend RocAbbrName() As Char
         <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend RocAccrPerYr() As Char
         <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend RocAuditId() As Char
         <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend RocAuditDate() As Char
         <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend RocAuditTime() As Char

         ''' <summary>
         ''' Retrieves the contents of this structure as a string.  This function is used
         ''' by the AsString() public function to pass back the derived string representing the 
         ''' record, however it conforms to the format of the file.
         ''' </summary>
         Friend Function AsString() As String
            Try
               Dim lobjBuf As Byte()
               Dim lintSize As Integer

               ' As in HPStruct, the length comes from this structure's own SizeConst widths, so
               ' the buffer follows the QDBI layout declared above.
               lintSize = Marshal.SizeOf(Me)

               ReDim lobjBuf(Marshal.SizeOf(Me) - 1)
               Dim myptr As IntPtr = Marshal.AllocHGlobal(lintSize)

               Try
                  Marshal.StructureToPtr(Me, myptr, True)
                  Marshal.Copy(myptr, lobjBuf, 0, lintSize)
               Finally
                  Marshal.FreeHGlobal(myptr)
               End Try

               Return ByteArrayToString(lobjBuf)

            Catch ex As Exception
               MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Derives a structure based on the incoming contents representing the record.  
         ''' This function is used by the FromString() public function to pass back 
         ''' the structure of the record, I.E. properly filled with the appropriate values 
         ''' given the content of the incoming string.
         ''' </summary>
         Friend Function FromString(ByVal str As String) As PERPAY.M_ABT_ROLL_CODE.QDBIStruct
            Try
               Dim lintRecSize As Integer = Marshal.SizeOf(Me)
               ' Short input is padded to this layout's size, not the HP one, before the ANSI
               ' copy. A string shaped for the HP layout would therefore be read at the QDBI
               ' offsets, e.g. RocName from position 5 instead of 4.
               Dim myptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lintRecSize)))
               ' Only the first record-size bytes of the block are read into the new QDBIStruct.
               Dim lobjReturnStruct As PERPAY.M_ABT_ROLL_CODE.QDBIStruct = CType(Marshal.PtrToStructure(myptr, Me.GetType), PERPAY.M_ABT_ROLL_CODE.QDBIStruct)
               Marshal.FreeHGlobal(myptr)
               Return lobjReturnStruct
            Catch ex As Exception
               MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Uses the same byte-to-character mapping as the HPStruct version. For a Nothing buffer,
         ''' the space-filled result takes its length from the QDBI record size.
         ''' </summary>
         Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
            Try
               Dim lintRecSize As Integer = Marshal.SizeOf(sQDBIInt)
               If byteArray Is Nothing Then
                  Return New String(Space(1), lintRecSize)
               End If
               Dim sb As New System.Text.StringBuilder()
               For Each lbytChar As Byte In byteArray
                  sb.Append(Chr(lbytChar))
               Next
               Return sb.ToString()
            Catch ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
               ' Uses the same UTF-16 encoding as the HPStruct version, two bytes per character.
               Return New UnicodeEncoding().GetBytes(str)
            Catch ex As Exception
               MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_ROLL_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

      End Structure

   End Structure

   Partial Public Structure M_ASSIGN_MASTER
      Implements IMasterfileRetriever

      ''' <summary>
      ''' Tag and ExtraData are set only by the constructor below, so a value created with the
      ''' default parameterless form leaves both as Nothing.
      ''' </summary>
      Public Tag As Object
      Public ExtraData As Dictionary(Of String, Object)
      Public IsDirty As Boolean

      ''' <summary>
      ''' The record values are held in .NET types. The string fields stay Nothing, and the date and
      ''' time fields keep their type defaults, until something assigns them.
      ''' </summary>
      Public PatAmDist As String
      Public PatAmCode As String
      Public PatAmName As String
      Public PatAmAbbr As String
      Public PatAmAuditId As String
      Public PatAmAuditDate As DateTime
      Public PatAmAuditTime As Integer

      ''' <summary>
      ''' Shared by every M_ASSIGN_MASTER value, so all instances use a single working record per
      ''' layout. New HPStruct() and New QDBIStruct() leave every Char array Nothing until fields
      ''' are assigned.
      ''' </summary>
      Private Shared sHPInt As HPStruct = New HPStruct()
      Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

      ''' <summary>
      ''' The dummy argument is never read. It is there because a Visual Basic structure cannot
      ''' declare a parameterless Sub New, so callers can pass Nothing to get Tag and ExtraData
      ''' initialized.
      ''' </summary>
      Public Sub New(ByVal dummy As String)
         Tag = New Object
         ExtraData = New Dictionary(Of String, Object)
      End Sub

   End Structure

End Class
