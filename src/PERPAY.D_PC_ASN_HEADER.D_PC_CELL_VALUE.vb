' Defines two nested structures of PERPAY that hold payroll-style records. D_PC_ASN_HEADER carries
' a private fixed-width layout, QDBIStruct, which turns itself into one flat character string and
' back by copying through unmanaged memory with the Marshal class. D_PC_CELL_VALUE holds string
' keys, one numeric amount and caller bookkeeping fields, and reports the record length for a
' named storage format by measuring shared layout instances. Each conversion and size routine
' catches any failure, shows a message box, and then throws an ApplicationException carrying the
' original message and stack trace, so the user sees a dialog before the caller gets the
' exception.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

   Partial Public Structure D_PC_ASN_HEADER
      Implements IMasterfileRetriever

      ''' <summary>
      ''' Each member is a Char array whose SizeConst fixes its width, and declaration order is the
      ''' order of the fields in the string. The widths add up to 207 characters. Changing a width
      ''' or the order shifts every later field and changes the size that GetSize reports for
      ''' "QDBI".
      ''' </summary>
      Private Structure QDBIStruct
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend EohDiSsn() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EohSsn() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohYear() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EohPositNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EohAuditDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EohAuditTime() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EohAuditId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohSeqNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EohAdvanceDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohSalarySched() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohRangeOrClass() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohStep() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohAdvanceSched() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohAdvanceRange() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohAdvanceStep() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohContractType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohPrimePosFlag() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenefitsFlag() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohSeniorityFlag() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohSchedEditFlag() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohFrozenPlacement() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EohTotSeniorityHrs() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohRateType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohWorkCalendar() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend EohSalYears() As Char
         ''' <summary>
         ''' These 64 one-character flags each take their own position, in numbered order. Adding or
         ''' removing one moves the offsets of all the date and status fields after them.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_5() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_6() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_7() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_8() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_9() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_10() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_11() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_12() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_13() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_14() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_15() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_16() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_17() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_18() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_19() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_20() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_21() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_22() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_23() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_24() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_25() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_26() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_27() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_28() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_29() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_30() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_31() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_32() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_33() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_34() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_35() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_36() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_37() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_38() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_39() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_40() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_41() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_42() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_43() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_44() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_45() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_46() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_47() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_48() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_49() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_50() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_51() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_52() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_53() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_54() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_55() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_56() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_57() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_58() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_59() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_60() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_61() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_62() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_63() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohBenMaskX_64() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EohLongBaseDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EohAnnvBaseDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EohSeniorityDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EohStatus() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EohContractNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohAbtLocation() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EohAbtWorkCalendar() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohWorkCalendarFlag() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EohAbtWorkCalendarFlag() As Char
         ''' <summary>
         ''' Returns the record as a string with one character per marshalled byte. It copies the
         ''' structure into a temporary unmanaged buffer, then reads the buffer back as bytes.
         ''' FromString can read this layout back in.
         ''' </summary>
         Friend Function AsString() As String
            Try
               ' lSize sizes the unmanaged buffer and the copy, and the array gets the same
               ' length, so the byte count always matches the marshalled record.
               Dim lSize As Integer = Marshal.SizeOf(Me)
               Dim arr(Marshal.SizeOf(Me) - 1) As Byte
               Dim ptr As IntPtr = Marshal.AllocHGlobal(lSize)
               Try
                  ' StructureToPtr writes the fields into the buffer in declaration order, each
                  ' padded or cut to its SizeConst width.
                  Marshal.StructureToPtr(Me, ptr, True)
                  Marshal.Copy(ptr, arr, 0, lSize)
               Finally
                  ' This runs in Finally, so the buffer is released even when StructureToPtr or
                  ' Copy throws.
                  Marshal.FreeHGlobal(ptr)
               End Try
               ' ByteArrayToString maps each byte to one character, so a 207-byte buffer gives a
               ' 207-character string.
               AsString = ByteArrayToString(arr)
            Catch ex As Exception
               ' The dialog is shown first, and then the rethrow wraps the original text, so
               ' callers must still handle the exception.
               MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" _
                      & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
               Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" _
                                              & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
         End Function
         ''' <summary>
         ''' Builds a record from a string laid out like the one AsString returns. A string shorter
         ''' than one full record is first padded with spaces, because PtrToStructure reads the
         ''' whole marshalled size from the buffer.
         ''' </summary>
         Friend Function FromString(str As String) As QDBIStruct
            Try
               Dim lSize As Integer = Marshal.SizeOf(Me)
               ' StringToHGlobalAnsi stores one ANSI byte per character plus a terminating zero.
               ' Padding makes a 100-character input take 207 bytes. A longer string is not cut
               ' here, but only the first lSize bytes are read into the record.
               Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lSize)))
               ' Me supplies only the target type. The result is a new QDBIStruct, and the current
               ' instance is left unchanged.
               Dim Retval As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
               ' PtrToStructure has already copied the fields into Retval, so the buffer is no
               ' longer needed.
               Marshal.FreeHGlobal(ptr)
               FromString = Retval
            Catch ex As Exception
               MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" _
                      & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
               Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" _
                                              & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
         End Function
         ''' <summary>
         ''' Converts bytes to characters one for one. For Nothing it returns a string of spaces as
         ''' long as the marshalled size of sQDBIInt, so callers still get a record-length value.
         ''' </summary>
         Private Shared Function ByteArrayToString(byteArray As Byte()) As String
            Try
               ' len is used only for the Nothing case. For a real array, the result length comes
               ' from the array itself.
               Dim len As Integer = Marshal.SizeOf(sQDBIInt)
               If byteArray Is Nothing Then
                  Return New String(CChar(Space(1)), len)
               End If
               Dim result As String = ""
               For Each b As Byte In byteArray
                  ' Chr maps each byte through the current ANSI code page. This keeps the result
                  ' one character per byte, the same width per character that StringToHGlobalAnsi
                  ' uses in FromString.
                  result += Chr(b).ToString()
               Next
               Return result
            Catch ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" _
                      & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
               Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" _
                                              & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
         End Function
         ''' <summary>
         ''' UnicodeEncoding is UTF-16, so each character becomes two bytes ("AB" gives 4 bytes).
         ''' This is not the one-byte-per-character form that ByteArrayToString reads.
         ''' </summary>
         Private Shared Function StringToByteArray(str As String) As Byte()
            Try
               Dim enc As New System.Text.UnicodeEncoding
               Return enc.GetBytes(str)
            Catch ex As Exception
               MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" _
                      & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
               Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_ASN_HEADER.  message>" _
                                              & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
         End Function
      End Structure
   End Structure

   Partial Public Structure D_PC_CELL_VALUE
      Implements IMasterfileRetriever

      ''' <summary>
      ''' Tag, ExtraData and IsDirty are not part of any marshalled layout. Tag and ExtraData are
      ''' created only by the dummy-argument constructor, so a default value of this structure has
      ''' both as Nothing.
      ''' </summary>
      Public Tag As Object
      Public ExtraData As Dictionary(Of String, Object)
      Public IsDirty As Boolean
      ''' <summary>
      ''' The key fields come in three sets: unsuffixed, with an R suffix and with a C suffix. The R
      ''' and C sets add a range field, and the C set also has a step field.
      ''' </summary>
      Public PstDiNo As String
      Public PstYrNo As String
      Public PstSsNo As String
      Public PstModelNo As String
      Public PstIteration As String
      Public PstDiNoR As String
      Public PstYrNoR As String
      Public PstSsNoR As String
      Public PstModelNoR As String
      Public PstIterationR As String
      Public PstRangeR As String
      Public PstDiNoC As String
      Public PstYrNoC As String
      Public PstSsNoC As String
      Public PstModelNoC As String
      Public PstIterationC As String
      Public PstRangeC As String
      Public PstStepC As String
      Public PstDist As String
      Public PstYear As String
      ''' <summary>
      ''' PstAmount is the only numeric field. All the other keys and values are kept as strings.
      ''' </summary>
      Public PstAmount As Double
      Public PstRfu As String
      ''' <summary>
      ''' These shared instances are used in the code shown only as arguments to Marshal.SizeOf. The
      ''' reported sizes depend only on their layouts, not on their contents.
      ''' </summary>
      Private Shared sHPInt As New HPStruct
      Private Shared sQDBIInt As New QDBIStruct

      ''' <summary>
      ''' A Visual Basic structure cannot declare a parameterless constructor. The unused dummy
      ''' argument gives callers a way to get Tag and ExtraData allocated, and IsDirty and the
      ''' string fields keep their defaults of False and Nothing.
      ''' </summary>
      Public Sub New(dummy As String)
         Tag = New Object
         ExtraData = New Dictionary(Of String, Object)
      End Sub

      ''' <summary>
      ''' Returns the record length in the requested storage format. The name is trimmed and
      ''' upper-cased, and then only "QDBI" selects the QDBI layout. Any other value, including
      ''' Nothing or an empty string, returns the HP layout size.
      ''' </summary>
      Public Shared Function GetSize(DataFormatString As String) As Integer
         ' This test trims and upper-cases the name first, so "qdbi" also gets the QDBI size.
         If Trim(UCase(DataFormatString)) = "QDBI" Then
            Try
               ' The result is the marshalled length of the QDBI layout, the same length AsString
               ' produces and FromString pads to.
               GetSize = Marshal.SizeOf(sQDBIInt)
            Catch ex As Exception
               MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" _
                      & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
               Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" _
                                              & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
         Else
            Try
               ' This branch also handles Nothing, an empty string and misspelled format names, so
               ' an unknown format name gets the HP size and no error.
               GetSize = Marshal.SizeOf(sHPInt)
            Catch ex As Exception
               ' The error text labels this branch GetSizeMPE even though it measures the HP
               ' layout, which is worth knowing when searching logs for it.
               MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" _
                      & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
               Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PC_CELL_VALUE.  message>" _
                                              & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
         End If
      End Function
   End Structure
End Class
