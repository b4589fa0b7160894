' Converts fixed-width character records to and from marshaled structures. Inside PCFREC, the
' private QDBIStruct lays out the record as fixed-size character arrays. AsString marshals the
' structure into unmanaged memory and turns each byte into one character. FromString does the
' reverse: it pads a string to the record length, copies it into ANSI unmanaged memory and reads a
' new structure back from it. PC_ASN_ALLOCATION holds its values as typed public fields, and its
' GetSize reports the byte width of either the QDBI or the HP layout. Every method with a Try
' block shows a message box and then rethrows its failure as an ApplicationException.
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
  Partial Public Structure PCFREC
    Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
    ''' <summary>
    ''' Each field's place in the record comes from declaration order, and its width comes from
    ''' SizeConst. A VB Structure uses sequential layout and the ANSI character set by default, so
    ''' each Char takes one byte, and reordering or resizing any field shifts every later field.
    ''' </summary>
    Private Structure QDBIStruct
      ''' <summary>
      ''' Worked offsets from this declaration order: PcfDiNo takes characters 0–2, PcfSsn 3–11,
      ''' PcfRecNumber 12–20, PcfRecType 21–22, PcfVersion 23, PcfSeqNo 24–25, PcfPosSeqNo 26–27 and
      ''' PcfJobCode 28–33.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
      Friend PcfDiNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
      Friend PcfSsn() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
      Friend PcfRecNumber() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
      Friend PcfRecType() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
      Friend PcfVersion() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
      Friend PcfSeqNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
      Friend PcfPosSeqNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
      Friend PcfJobCode() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
      Friend PcfPayBaseOver() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
      Friend PcfRetBaseOver() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfRateHr() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfRateDa() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
      Friend PcfSched() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
      Friend PcfRange() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
      Friend PcfStep() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
      Friend PcfDaysYear() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
      Friend PcfHoursDay() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
      Friend PcfMonthsYear() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
      Friend PcfFte() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
      Friend PcfWorkCalendar() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
      Friend PcfWorkLocation() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
      Friend PcfBuNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
      Friend PcfClass() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
      Friend PcfLinkage() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
      Friend PcfDateStart() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
      Friend PcfDateEnd() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfPayBase() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfRetBase() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfPayBonus() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfRetBonus() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfPayBonusAddtl() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfRetBonusAddtl() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
      Friend PcfPayBonusPercent() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfPayBonusPctAmt() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfRetBonusPctAmt() As Char
      ''' <summary>
      ''' The eight PcfFteCode_n fields are one character each and sit back to back. They are
      ''' followed by ten six-character PcfBonusCode_n fields, then ten ten-character PcfBonusPay_n
      ''' fields, then ten ten-character PcfBonusRet_n fields.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
      Friend PcfFteCode_1() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
      Friend PcfFteCode_2() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
      Friend PcfFteCode_3() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
      Friend PcfFteCode_4() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
      Friend PcfFteCode_5() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
      Friend PcfFteCode_6() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
      Friend PcfFteCode_7() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
      Friend PcfFteCode_8() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
      Friend PcfBonusCode_1() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
      Friend PcfBonusCode_2() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
      Friend PcfBonusCode_3() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
      Friend PcfBonusCode_4() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
      Friend PcfBonusCode_5() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
      Friend PcfBonusCode_6() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
      Friend PcfBonusCode_7() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
      Friend PcfBonusCode_8() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
      Friend PcfBonusCode_9() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
      Friend PcfBonusCode_10() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusPay_1() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusPay_2() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusPay_3() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusPay_4() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusPay_5() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusPay_6() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusPay_7() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusPay_8() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusPay_9() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusPay_10() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusRet_1() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusRet_2() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusRet_3() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusRet_4() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusRet_5() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusRet_6() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusRet_7() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusRet_8() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusRet_9() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
      Friend PcfBonusRet_10() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
      Friend PcfAuditValidFlag() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
      Friend PcfAuditId() As Char
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
      Friend PcfAuditDate() As Char
      ''' <summary>
      ''' PcfRfu is the last field, so its 23 characters end the record. Anything placed here lands
      ''' at the tail of the string that AsString produces.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=23)>
      Friend PcfRfu() As Char
      ''' <summary>
      ''' Produces the record as a string with exactly one character per marshaled byte. The result
      ''' can be passed back to FromString to rebuild the same field contents.
      ''' </summary>
      Friend Function AsString() As String
        Try
          ' The same SizeOf value sizes both the managed byte array and the unmanaged buffer, so
          ' the Copy below fills the array exactly.
          Dim bufferSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
          Dim ByteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
          Dim i As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(bufferSize)
          Try
            ' StructureToPtr lays each Char array into the buffer at its field offset. An array
            ' shorter than its SizeConst makes this call throw, and the Catch below then reports
            ' the error.
            System.Runtime.InteropServices.Marshal.StructureToPtr(Me, i, True)
            System.Runtime.InteropServices.Marshal.Copy(i, ByteArray, 0, bufferSize)
          Finally
            ' The Finally frees the unmanaged buffer even when the marshal or the copy fails.
            System.Runtime.InteropServices.Marshal.FreeHGlobal(i)
          End Try
          AsString = ByteArrayToString(ByteArray)
        Catch ex As Exception
          ' A message box is shown first and blocks until it is dismissed. The caller then gets an
          ' ApplicationException whose text embeds the original message and stack trace; the
          ' original exception is not attached as an inner exception.
          MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Builds a new QDBIStruct from a string laid out as AsString produces it. Characters beyond
      ''' the record size are never read, because PtrToStructure reads only the record's width.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As QDBIStruct
        Try
          Dim bufferSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
          Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(bufferSize)))
          ' PtrToStructure reads the full record size from the ANSI buffer, so str carries the
          ' record at one character per byte; a shorter str was first padded with spaces to the
          ' whole record. Me supplies only the type; the parsed record is returned and Me is left
          ' unchanged.
          Dim obj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType())
          ' When PtrToStructure returns no object, the result falls back to a default QDBIStruct
          ' whose array fields are all Nothing.
          Dim result As QDBIStruct = If(obj Is Nothing, New QDBIStruct(), CType(obj, QDBIStruct))
          System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
          FromString = result
        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

      ''' <summary>
      ''' Turns marshaled bytes into a string, one character per byte, so a 3-byte array gives a
      ''' 3-character string. When given Nothing, it returns a string of spaces as long as the
      ''' sQDBIInt record.
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
        Try
          Dim bufferSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
          ' A blank record of spaces stands in for missing bytes, so callers still get a
          ' full-width string.
          If byteArray Is Nothing Then
            ByteArrayToString = New String(CChar(Space(1)), bufferSize)
            Exit Function
          End If
          Dim str As String = ""
          ' Chr maps each byte value to a single character, which keeps the string length equal to
          ' the byte count.
          For Each byt As Byte In byteArray
            str &= Chr(byt).ToString
          Next
          ByteArrayToString = str
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
      ''' <summary>
      ''' Uses UTF-16, so each character becomes two bytes; "AB" gives 4 bytes. This is not the
      ''' one-byte-per-character form that AsString and FromString work with.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          Dim UE As New UnicodeEncoding()
          StringToByteArray = UE.GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PCFREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
    End Structure
  End Structure
  Partial Public Structure PC_ASN_ALLOCATION
    Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
    ''' <summary>
    ''' Tag and ExtraData are set only by the New(dummy) constructor. A PC_ASN_ALLOCATION made any
    ''' other way starts with both as Nothing.
    ''' </summary>
    Public Tag As Object
    Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
    Public IsDirty As Boolean
    Public PcaaDiNo As String
    Public PcaaSsn As Integer
    Public PcaaYrNo As String
    Public PcaaSeq As String
    Public PcaaDateStart As Date
    Public PcaaDateEnd As Date
    Public PcaaLocation As String
    Public PcaaFunction As String
    Public PcaaPercentage As Double
    Public PcaaFundingClass As String
    Public PcaaComment As String
    ''' <summary>
    ''' The PcaaWork_dayN, PcaaWork_startTimeN and PcaaWork_endTimeN fields repeat as a group for N
    ''' from 1 to 7.
    ''' </summary>
    Public PcaaWork_day1 As String
    Public PcaaWork_startTime1 As Integer
    Public PcaaWork_endTime1 As Integer
    Public PcaaWork_day2 As String
    Public PcaaWork_startTime2 As Integer
    Public PcaaWork_endTime2 As Integer
    Public PcaaWork_day3 As String
    Public PcaaWork_startTime3 As Integer
    Public PcaaWork_endTime3 As Integer
    Public PcaaWork_day4 As String
    Public PcaaWork_startTime4 As Integer
    Public PcaaWork_endTime4 As Integer
    Public PcaaWork_day5 As String
    Public PcaaWork_startTime5 As Integer
    Public PcaaWork_endTime5 As Integer
    Public PcaaWork_day6 As String
    Public PcaaWork_startTime6 As Integer
    Public PcaaWork_endTime6 As Integer
    Public PcaaWork_day7 As String
    Public PcaaWork_startTime7 As Integer
    Public PcaaWork_endTime7 As Integer
    Public PcaaAuditId As String
    Public PcaaAuditDate As Date
    Public PcaaAuditTime As Integer
    ''' <summary>
    ''' These shared instances exist only so GetSize can measure each layout's marshaled width,
    ''' without needing any particular record's data.
    ''' </summary>
    Private Shared sHPInt As New HPStruct
    Private Shared sQDBIInt As New QDBIStruct

    ''' <summary>
    ''' A VB Structure cannot declare a parameterless Sub New. The dummy argument is ignored and
    ''' only serves to select this constructor, which fills in Tag and ExtraData.
    ''' </summary>
    Public Sub New(ByVal dummy As String)
      Me.Tag = New System.Object
      Me.ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
    End Sub

    ''' <summary>
    ''' Returns the marshaled width of one record in the chosen layout. Callers can use it to size
    ''' buffers or to read fixed-length records.
    ''' </summary>
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
      ' The name is trimmed and upper-cased before the match, so "qdbi" also selects the
      ' QDBI layout.
      If Trim(UCase(DataFormatString)) = "QDBI" Then
        Try
          GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
        Catch ex As Exception
          MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      Else
        Try
          ' Any other name, such as "MPE", an empty string or Nothing, falls through to this
          ' branch and gets the HP layout size.
          GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
        Catch ex As Exception
          MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End If
    End Function
  End Structure
End Class
