' Builds fixed-width text records from the VOL_DEDS fields and reads QDBI structures back from
' text. AsString picks one of two layouts by format name: "QDBI" uses the shared sQDBIInt, and any
' other value uses the shared sHPInt. It pads each string field to its width, converts the audit
' date and time, and returns that structure's own AsString. GetSize reports the unmanaged byte
' size of the same layout choice. The layout buffers are Shared, so every VOL_DEDS value writes
' into the same two instances. Each method shows a message box on failure and then rethrows an
' ApplicationException whose text carries the original message and stack trace.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

Partial Public Structure VOLDED_FREQ
Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

Partial Private Structure QDBIStruct
  ''' <summary>
  ''' A shorter str is first padded with spaces to as many characters as the structure has
  ''' bytes, because the structure is read straight from the ANSI copy of the string.
  ''' PtrToStructure copies the data into a new value, so the buffer can be freed right after.
  ''' </summary>
  Friend Function FromString(ByVal str As String) As VOLDED_FREQ.QDBIStruct
    Try
      ' Marshal.SizeOf(Me) is the unmanaged byte size of the structure and is used as the pad
      ' width. If the size were 300, "ABC" would become "ABC" followed by 297 spaces. Nothing is
      ' passed on without padding.
      Dim structSize As Integer = Marshal.SizeOf(Me)
      ' The ANSI copy has one byte per character, so the padded length equals the byte count that
      ' PtrToStructure reads. A string longer than the structure is not shortened, and only its
      ' first structSize bytes are read.
      Dim allocStrPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
      Dim result = CType(Marshal.PtrToStructure(allocStrPtr, Me.GetType), VOLDED_FREQ.QDBIStruct)
      Marshal.FreeHGlobal(allocStrPtr)
      Return result
    Catch e As Exception
      ' The wrapped exception keeps only the original message and stack trace as text. The
      ' original exception is not attached as InnerException.
      MsgBox("Error in Internal FromString.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
      Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
    End Try
  End Function

  ''' <summary>
  ''' Maps each byte to one character through Chr, so the result has exactly as many characters as
  ''' the array has bytes. Bytes above 127 follow Chr's code-page mapping.
  ''' </summary>
  Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
    Dim blockSize As Integer
    Try
      blockSize = Marshal.SizeOf(sQDBIInt)
      ' With Option Strict Off, Space(1) converts to the space Char, so a Nothing array yields
      ' blockSize spaces. A size of 300 gives a 300-space string.
      If (byteArray Is Nothing) Then Return New [String](Space(1), blockSize)

      Dim sb As New System.Text.StringBuilder
      For Each b As Byte In byteArray
        sb.Append(Chr(b))
      Next

      Return sb.ToString()
    Catch e As Exception
      MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
      Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
    End Try
  End Function

  Private Shared Function StringToByteArray(ByVal str As String) As Byte()
    Try
      ' UnicodeEncoding writes UTF-16 little-endian, two bytes per character, so this is not the
      ' reverse of ByteArrayToString. "AB" gives 65,0,66,0, and passing that back through
      ' ByteArrayToString gives four characters. A Nothing str makes GetBytes throw, which ends in
      ' the ApplicationException below.
      Return (New UnicodeEncoding()).GetBytes(str)
    Catch e As Exception
      MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
      Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>VOLDED_FREQ.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
    End Try
  End Function
End Structure

End Structure

Partial Public Structure VOL_DEDS
Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

''' <summary>
''' Tag, ExtraData and IsDirty are never written by AsString. Only the fields from No through Rfu go
''' into the record text.
''' </summary>
Public Tag As Object
Public ExtraData As Dictionary(Of String, Object)
Public IsDirty As Boolean
Public No As String
Public Name As String
Public NameAbbr As String
Public PayName As String
Public PayAddr1 As String
Public PayAddr2 As String
Public PayAddr3 As String
Public PayCity As String
Public PayState As String
Public PayZip As String
Public Kind As String
Public PaymentVdNo As String
Public Ident As String
Public PaymentCycle As String
Public AuditId As String
Public AuditDate As DateTime
''' <summary>
''' AuditTime is written as an 8-digit number with no decimals in both layouts.
''' </summary>
Public AuditTime As Integer
Public Group As String
Public Rfu As String

''' <summary>
''' These two buffers are shared by every VOL_DEDS value. Filling one buffer and reading it back in
''' AsString must happen as one sequence, or another call's values can end up in the output.
''' </summary>
Private Shared sHPInt As New HPStruct
Private Shared sQDBIInt As New QDBIStruct

''' <summary>
''' The argument is never used. A default VOL_DEDS leaves Tag and ExtraData as Nothing, and calling
''' this constructor gives them a new Object and an empty Dictionary.
''' </summary>
Public Sub New(ByVal dummy As String)
  Tag = New Object()
  ExtraData = New Dictionary(Of String, Object)
End Sub

Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
  ' As in AsString, the name is trimmed and upper-cased before the match, so "qdbi" gets
  ' the QDBI size. Nothing or any other value gives the MPE size.
  If Trim(UCase(DataFormatString)) = "QDBI" Then
    Try
      ' The sizes here come from the same shared buffers that AsString fills for each format.
      GetSize = Marshal.SizeOf(sQDBIInt)
    Catch e As Exception
      MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>VOL_DEDS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
      Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>VOL_DEDS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
    End Try
  Else '"MPE"
    Try
      GetSize = Marshal.SizeOf(sHPInt)
    Catch e As Exception
      MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>VOL_DEDS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
      Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>VOL_DEDS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
    End Try
  End If
End Function

Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
  Dim dataFormat As String

  ' Trimming and upper-casing make " qdbi " select the QDBI layout. Nothing, an empty string or
  ' any other name falls through to the second branch.
  dataFormat = Trim(UCase(DataFormatString))
  If dataFormat = "QDBI" Then
    Try
      With sQDBIInt
        ' Each string field is padded with spaces to its width before VBStrToHPStr gets that
        ' width, and a Nothing field becomes all spaces. For example, Name "SMITH" is sent as
        ' "SMITH" plus 25 spaces for width 30.
        If No IsNot Nothing Then
          .No = VBStrToHPStr(No.PadRight(4), 4)
        Else
          .No = VBStrToHPStr(Space(4), 4)
        End If
        If Name IsNot Nothing Then
          .Name = VBStrToHPStr(Name.PadRight(30), 30)
        Else
          .Name = VBStrToHPStr(Space(30), 30)
        End If
        If NameAbbr IsNot Nothing Then
          .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8)
        Else
          .NameAbbr = VBStrToHPStr(Space(8), 8)
        End If
        If PayName IsNot Nothing Then
          .PayName = VBStrToHPStr(PayName.PadRight(30), 30)
        Else
          .PayName = VBStrToHPStr(Space(30), 30)
        End If
        If PayAddr1 IsNot Nothing Then
          .PayAddr1 = VBStrToHPStr(PayAddr1.PadRight(30), 30)
        Else
          .PayAddr1 = VBStrToHPStr(Space(30), 30)
        End If
        If PayAddr2 IsNot Nothing Then
          .PayAddr2 = VBStrToHPStr(PayAddr2.PadRight(30), 30)
        Else
          .PayAddr2 = VBStrToHPStr(Space(30), 30)
        End If
        If PayAddr3 IsNot Nothing Then
          .PayAddr3 = VBStrToHPStr(PayAddr3.PadRight(30), 30)
        Else
          .PayAddr3 = VBStrToHPStr(Space(30), 30)
        End If
        If PayCity IsNot Nothing Then
          .PayCity = VBStrToHPStr(PayCity.PadRight(18), 18)
        Else
          .PayCity = VBStrToHPStr(Space(18), 18)
        End If
        If PayState IsNot Nothing Then
          .PayState = VBStrToHPStr(PayState.PadRight(2), 2)
        Else
          .PayState = VBStrToHPStr(Space(2), 2)
        End If
        If PayZip IsNot Nothing Then
          .PayZip = VBStrToHPStr(PayZip.PadRight(10), 10)
        Else
          .PayZip = VBStrToHPStr(Space(10), 10)
        End If
        If Kind IsNot Nothing Then
          .Kind = VBStrToHPStr(Kind.PadRight(2), 2)
        Else
          .Kind = VBStrToHPStr(Space(2), 2)
        End If
        If PaymentVdNo IsNot Nothing Then
          .PaymentVdNo = VBStrToHPStr(PaymentVdNo.PadRight(4), 4)
        Else
          .PaymentVdNo = VBStrToHPStr(Space(4), 4)
        End If
        If Ident IsNot Nothing Then
          .Ident = VBStrToHPStr(Ident.PadRight(1), 1)
        Else
          .Ident = VBStrToHPStr(Space(1), 1)
        End If
        If PaymentCycle IsNot Nothing Then
          .PaymentCycle = VBStrToHPStr(PaymentCycle.PadRight(1), 1)
        Else
          .PaymentCycle = VBStrToHPStr(Space(1), 1)
        End If
        If AuditId IsNot Nothing Then
          ' AuditId is 8 characters wide in the QDBI layout, but only 4 in the other layout.
          .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
        Else
          .AuditId = VBStrToHPStr(Space(8), 8)
        End If
        ' The QDBI layout stores the audit date and time with the HP unsigned-number converters,
        ' while the other layout uses the COMP converters.
        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
        If Group IsNot Nothing Then
          .Group = VBStrToHPStr(Group.PadRight(4), 4)
        Else
          .Group = VBStrToHPStr(Space(4), 4)
        End If
        If Rfu IsNot Nothing Then
          .Rfu = VBStrToHPStr(Rfu.PadRight(50), 50)
        Else
          .Rfu = VBStrToHPStr(Space(50), 50)
        End If
      End With
      ' The result is the text of the shared sQDBIInt just after every listed field was assigned,
      ' so the values depend only on this call's fields.
      Return sQDBIInt.AsString
    Catch e As Exception
      MsgBox("Error in public AsString.  Class>PERPAY and structure>VOL_DEDS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
      Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>VOL_DEDS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
    End Try
  Else
    ' This branch covers "MPE" and every name that is not "QDBI" after trimming and upper-casing.
    Try
      With sHPInt
        If No IsNot Nothing Then
          .No = VBStrToHPStr(No.PadRight(4), 4)
        Else
          .No = VBStrToHPStr(Space(4), 4)
        End If
        If Name IsNot Nothing Then
          .Name = VBStrToHPStr(Name.PadRight(30), 30)
        Else
          .Name = VBStrToHPStr(Space(30), 30)
        End If
        If NameAbbr IsNot Nothing Then
          .NameAbbr = VBStrToHPStr(NameAbbr.PadRight(8), 8)
        Else
          .NameAbbr = VBStrToHPStr(Space(8), 8)
        End If
        If PayName IsNot Nothing Then
          .PayName = VBStrToHPStr(PayName.PadRight(30), 30)
        Else
          .PayName = VBStrToHPStr(Space(30), 30)
        End If
        If PayAddr1 IsNot Nothing Then
          .PayAddr1 = VBStrToHPStr(PayAddr1.PadRight(30), 30)
        Else
          .PayAddr1 = VBStrToHPStr(Space(30), 30)
        End If
        If PayAddr2 IsNot Nothing Then
          .PayAddr2 = VBStrToHPStr(PayAddr2.PadRight(30), 30)
        Else
          .PayAddr2 = VBStrToHPStr(Space(30), 30)
        End If
        If PayAddr3 IsNot Nothing Then
          .PayAddr3 = VBStrToHPStr(PayAddr3.PadRight(30), 30)
        Else
          .PayAddr3 = VBStrToHPStr(Space(30), 30)
        End If
        If PayCity IsNot Nothing Then
          .PayCity = VBStrToHPStr(PayCity.PadRight(18), 18)
        Else
          .PayCity = VBStrToHPStr(Space(18), 18)
        End If
        If PayState IsNot Nothing Then
          .PayState = VBStrToHPStr(PayState.PadRight(2), 2)
        Else
          .PayState = VBStrToHPStr(Space(2), 2)
        End If
        If PayZip IsNot Nothing Then
          .PayZip = VBStrToHPStr(PayZip.PadRight(10), 10)
        Else
          .PayZip = VBStrToHPStr(Space(10), 10)
        End If
        If Kind IsNot Nothing Then
          .Kind = VBStrToHPStr(Kind.PadRight(2), 2)
        Else
          .Kind = VBStrToHPStr(Space(2), 2)
        End If
        If PaymentVdNo IsNot Nothing Then
          .PaymentVdNo = VBStrToHPStr(PaymentVdNo.PadRight(4), 4)
        Else
          .PaymentVdNo = VBStrToHPStr(Space(4), 4)
        End If
        If Ident IsNot Nothing Then
          .Ident = VBStrToHPStr(Ident.PadRight(1), 1)
        Else
          .Ident = VBStrToHPStr(Space(1), 1)
        End If
        If PaymentCycle IsNot Nothing Then
          .PaymentCycle = VBStrToHPStr(PaymentCycle.PadRight(1), 1)
        Else
          .PaymentCycle = VBStrToHPStr(Space(1), 1)
        End If
        If AuditId IsNot Nothing Then
          ' The 4-character width differs from the QDBI branch, so an AuditId such as "ADMIN1" is
          ' passed here as six characters with width 4.
          .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
        Else
          .AuditId = VBStrToHPStr(Space(4), 4)
        End If
        ' The date and time go through the COMP converters here, unlike the QDBI branch.
        .AuditDate = VBDateToCOMP(AuditDate)
        .AuditTime = VarToCOMP(AuditTime, 8, 0)
        If Group IsNot Nothing Then
          .Group = VBStrToHPStr(Group.PadRight(4), 4)
        Else
          .Group = VBStrToHPStr(Space(4), 4)
        End If
        If Rfu IsNot Nothing Then
          .Rfu = VBStrToHPStr(Rfu.PadRight(50), 50)
        Else
          .Rfu = VBStrToHPStr(Space(50), 50)
        End If
      End With
      ' The result is the text of the shared sHPInt, filled by the assignments above in the same
      ' call.
      Return sHPInt.AsString
    Catch e As Exception
      MsgBox("Error in public AsString.  Class>PERPAY and structure>VOL_DEDS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
      Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>VOL_DEDS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
    End Try
  End If
End Function

End Structure

End Class
