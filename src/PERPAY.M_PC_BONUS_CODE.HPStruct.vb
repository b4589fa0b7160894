Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

#Region ":Structure index M_PC_BONUS_CODE"
  Partial Public Structure M_PC_BONUS_CODE : Implements IMasterfileRetriever

    ''' <summary>
    ''' Sequential layout with the default ANSI marshaling, so every Char takes one byte and the
    ''' record is 414 bytes. Field order and each SizeConst fix the file positions, so resizing or
    ''' moving a field shifts every later one.
    ''' </summary>
    Private Structure HPStruct
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MpbDiNo() As Char         'Division Number (or 99 for all division)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MpbYrNo() As Char          'Year (or 99 for all years)
      'some fields repeated for multiple occurances
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbCode() As Char         'Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAuditDate() As Char        'date of last change YYMD
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAuditTime() As Char        'time of last change HHMM
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAuditId() As Char          'Id of (last) person to change record
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend MpbName() As Char         'Description Literal
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MpbAbbr() As Char          'Short name(Paystub)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbType() As Char           'calculation type
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbRule() As Char
      ''' <summary>
      ''' The twenty amounts occupy offsets 68 to 147 at four bytes each. Entry n starts at 68 +
      ''' 4*(n-1), so amount 3 is at 76.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_1() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_2() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_3() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_4() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_5() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_6() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_7() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_8() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_9() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_10() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_11() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_12() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_13() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_14() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_15() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_16() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_17() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_18() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_19() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbAmount_20() As Char
      ''' <summary>
      ''' Levels follow as a separate block at 148 to 227 and are not interleaved with the amounts,
      ''' so level 3 starts at 156.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_1() As Char          'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_2() As Char          'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_3() As Char          'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_4() As Char          'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_5() As Char          'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_6() As Char          'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_7() As Char          'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_8() As Char          'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_9() As Char          'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_10() As Char         'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_11() As Char         'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_12() As Char         'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_13() As Char         'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_14() As Char         'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_15() As Char         'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_16() As Char         'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_17() As Char         'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_18() As Char         'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_19() As Char         'OC index subscripted
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLevel_20() As Char         'OC index subscripted

      ''' <summary>
      ''' Level bonus codes take six bytes each at 228 to 347, so code 3 starts at 240.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_1() As Char  'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_2() As Char  'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_3() As Char  'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_4() As Char  'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_5() As Char  'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_6() As Char  'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_7() As Char  'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_8() As Char  'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_9() As Char  'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_10() As Char 'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_11() As Char 'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_12() As Char 'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_13() As Char 'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_14() As Char 'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_15() As Char 'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_16() As Char 'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_17() As Char 'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_18() As Char 'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_19() As Char 'level Bonus Pay Code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbLevelBonusCode_20() As Char 'level Bonus Pay Code

      ''' <summary>
      ''' The single-byte flags start at offset 348.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MpbProrateFlag() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MpbUseFteFlag() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MpbPayrollLoadFlag() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MpbDPFlag() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MpbClassFlag() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MpbInclInHistFlag() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbFlagsRfu() As Char   'rfu
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend MpbDefPayBonusCode() As Char  'default pay bonus code
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MpbLoadPayType() As Char     'payroll load pay type
      ''' <summary>
      ''' Trailing reserve from offset 368 to the end of the 414-byte record.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=46)> Friend MpbRfu() As Char

      ''' <summary>
      ''' Serializes this record as one character per marshaled byte, so a full record gives a
      ''' 414-character string.
      ''' </summary>
      Friend Function AsString() As String
        Try
          Dim TmpSize As Integer = Marshal.SizeOf(Me)
          Dim arr(Marshal.SizeOf(Me) - 1) As Byte
          ' The Char arrays only take their fixed one-byte layout when marshaled, so the record
          ' goes through unmanaged memory to get the file image.
          Dim ptr As IntPtr = Marshal.AllocHGlobal(TmpSize)
          Try
            Marshal.StructureToPtr(Me, ptr, True)
            Marshal.Copy(ptr, arr, 0, TmpSize)
          Finally
            Marshal.FreeHGlobal(ptr)
          End Try
          AsString = ByteArrayToString(arr)
        Catch ex As Exception
          ' The modal dialog must be closed before the exception propagates. The new
          ' ApplicationException carries the original message and stack trace as text only, with
          ' no InnerException. The other handlers here do the same.
          MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" & ex.Message.ToString _
                 & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" & ex.Message.ToString _
                                         & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function '(AsString)

      ''' <summary>
      ''' Returns a new record parsed from str and leaves this instance unchanged.
      ''' </summary>
      Friend Function FromString(str As String) As HPStruct
        Try
          Dim TmpStruct As New HPStruct
          Dim TmpSize As Integer = Marshal.SizeOf(Me)
          ' The ANSI copy holds one byte per character of the string plus a terminating null,
          ' while PtrToStructure reads the full record width, so a shorter str is first padded
          ' with spaces to 414 characters.
          Dim ptr2 As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(TmpSize)))
          Dim boxedRecord = Marshal.PtrToStructure(ptr2, Me.GetType)
          ' A Nothing string gives IntPtr.Zero, for which PtrToStructure returns Nothing. The
          ' result is then a default record whose arrays are all Nothing.
          TmpStruct = If(boxedRecord Is Nothing, New HPStruct, DirectCast(boxedRecord, HPStruct))
          Marshal.FreeHGlobal(ptr2)
          FromString = TmpStruct
        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" & ex.Message.ToString _
                 & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" & ex.Message.ToString _
                                         & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function '(FromString)

      Private Shared Function ByteArrayToString(byteArray() As Byte) As String
        Try
          Dim TmpSize As Integer = Marshal.SizeOf(sHPInt)
          ' A Nothing array yields a string of spaces whose length is Marshal.SizeOf(sHPInt), not
          ' an empty string.
          If byteArray Is Nothing Then
            ByteArrayToString = New String(CChar(Space(1)), TmpSize)
          Else
            Dim tmpStringBuilder As New System.Text.StringBuilder()
            For Each MyByte As Byte In byteArray
              ' Chr turns each byte into exactly one Char, which keeps the string length equal to
              ' the byte count.
              tmpStringBuilder.Append(Chr(MyByte))
            Next
            ByteArrayToString = tmpStringBuilder.ToString()
          End If
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" & ex.Message.ToString _
                 & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" & ex.Message.ToString _
                                         & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function '(ByteArrayToString)

      ''' <summary>
      ''' Encodes as UTF-16 at two bytes per character, so a 414-character record becomes 828 bytes,
      ''' unlike the one-byte-per-character mapping in ByteArrayToString. A Nothing string raises an
      ''' error that is reported and rethrown.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Dim encoding As New System.Text.UnicodeEncoding()
        Try
          StringToByteArray = encoding.GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" & ex.Message.ToString _
                 & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PC_BONUS_CODE.  message>" & ex.Message.ToString _
                                         & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function 'StringToByteArray
    End Structure '(structure HPStruct)

  End Structure
#End Region ':Structure index M_PC_BONUS_CODE

End Class
