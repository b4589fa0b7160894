' Converts a user-security record between its fields and fixed-width text in one of two layouts.
' The format name "QDBI" (trimmed, any case) picks QDBIStruct, and any other name picks HPStruct.
' Public AsString pads or converts each field into a shared layout instance, marshals that
' instance to unmanaged memory and reads it back one character per byte. Public FromString runs
' the same path in reverse. The IMasterfileRetriever members only delegate to these two, and
' M_CLASS holds the shared layout instances and a constructor that allocates its reference fields.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text
Partial Public Class SYSCTL

  ''' <summary>
  ''' tracks user access to tables and views in the data bases (Has SYSCTL key
  '''            allows read only access to SEC key)
  ''' </summary>
  Partial Public Structure D_USER_SEC
    Implements IMasterfileRetriever

#Region " structs to marshal to and from HP strings "
    ''' <summary>
    ''' Pack 1 with ANSI chars makes every Char one byte with no gaps, so the record is
    ''' 30+30+2+10+10+4+4+4+20+50 = 164 bytes in declared order. Resizing or reordering a field
    ''' shifts every later field in the text.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)>
    Private Structure HPStruct
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend UserId2() As Char

      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend UserId() As Char

      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UrRecType() As Char

      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FromVal() As Char

      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend ToVal() As Char

      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char

      ''' <summary>
      ''' AuditDate and AuditTime are only 4 bytes here. Public AsString fills them with the COMP
      ''' conversions rather than the 8-byte unsigned-number form used by QDBIStruct.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char

      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend MiscFlag20() As Char

      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Rfu50() As Char


      ''' <summary>
      ''' Copies the marshalled image of this value into a byte array, then turns each byte into one
      ''' character. The returned string is therefore exactly Marshal.SizeOf long, 164 characters
      ''' for this layout.
      ''' </summary>
      Friend Function AsString() As String
        Dim retval As String
        Try
          ' get record length 

          Dim len As Integer = Marshal.SizeOf(Me)

          ' put the in rec in a byte array
          Dim recordBytes(len - 1) As Byte

          ' create an IntPtr and allocate memory for the structure
          Dim pstruct As IntPtr = Marshal.AllocHGlobal(len)

          ' Copy the struct to unmanaged memory.
          Try
            Marshal.StructureToPtr(Me, pstruct, True)
            Marshal.Copy(pstruct, recordBytes, 0, len)

          Finally
            ' Runs in Finally, so the unmanaged block is released even when StructureToPtr or Copy
            ' throws.
            Marshal.FreeHGlobal(pstruct)
          End Try

          retval = ByteArrayToString(recordBytes)
        Catch ex As Exception
          ' Every Catch in this file first shows a modal message box and then throws an
          ' ApplicationException. That exception carries the message and stack trace as text but
          ' not the original exception as InnerException.
          MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

        Return retval

      End Function

      ''' <summary>
      ''' Does not read this value's fields, only its type and size; the caller must assign the
      ''' returned structure. PadRight only lengthens, so short input is filled with spaces and
      ''' longer input is kept, with anything past the record size ignored. Example: 100 characters
      ''' become 164, so MiscFlag20 (positions 94–113) gets six input characters then spaces, and
      ''' Rfu50 (114–163) is all spaces.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As HPStruct
        Try
          ' get record length
          Dim len As Integer = Marshal.SizeOf(Me)
          ' convert the string to a pointer
          Dim pstruct As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
          ' create a structure
          Dim result As HPStruct = CType(Marshal.PtrToStructure(pstruct, Me.GetType), HPStruct)
          ' free the pointer
          Marshal.FreeHGlobal(pstruct)

          ' The unmanaged copy is freed before this return only on the success path.
          Return result

        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End Function

      ''' <summary>
      ''' A Nothing array yields a blank string as long as the HP record (164 spaces). Otherwise
      ''' each byte becomes one character through Chr, so bytes 0–127 map directly and higher values
      ''' follow Chr's code-page handling.
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
        Try
          ' get the length of the structure
          Dim len As Integer = Marshal.SizeOf(sHPInt)

          If byteArray Is Nothing Then
            Dim retVal As New String(Space(1), len)
            Return retVal
          Else

            ' Try using a StringBuilder
            Dim sb As New StringBuilder()
            For Each b As Byte In byteArray
              sb.Append(Chr(b))
            Next
            Return sb.ToString()
          End If

        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End Function

      ''' <summary>
      ''' UnicodeEncoding yields UTF-16 little-endian, two bytes per character, which is not the
      ''' one-byte-per-character form the layouts marshal.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          Dim encoding As New System.Text.UnicodeEncoding
          Return encoding.GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function
    End Structure
    ''' <summary>
    ''' The QDBI layout has no UserId2 or Rfu50 and widens AuditId, AuditDate and AuditTime to 8
    ''' bytes each. Its total size is 30+2+10+10+8+8+8+20 = 96 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)>
    Private Structure QDBIStruct
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend UserId() As Char

      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UrRecType() As Char

      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FromVal() As Char

      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend ToVal() As Char

      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char

      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char

      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend MiscFlag20() As Char


      Friend Function AsString() As String
        Dim retval As String
        Try
          ' get record length 

          Dim len As Integer = Marshal.SizeOf(Me)

          ' put the in rec in a byte array
          Dim recordBytes(len - 1) As Byte

          ' create an IntPtr and allocate memory for the structure
          Dim pstruct As IntPtr = Marshal.AllocHGlobal(len)

          ' Copy the struct to unmanaged memory.
          Try
            Marshal.StructureToPtr(Me, pstruct, True)
            Marshal.Copy(pstruct, recordBytes, 0, len)

          Finally
            Marshal.FreeHGlobal(pstruct)
          End Try

          retval = ByteArrayToString(recordBytes)
        Catch ex As Exception
          MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

        Return retval

      End Function

      ''' <summary>
      ''' Same padding rule as the HP version, but against 96 bytes: a 40-character input fills
      ''' UserId, UrRecType and FromVal, and everything from ToVal on is spaces.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As QDBIStruct
        Try
          ' get record length
          Dim len As Integer = Marshal.SizeOf(Me)
          ' convert the string to a pointer
          Dim pstruct As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
          ' create a structure
          Dim result As QDBIStruct = CType(Marshal.PtrToStructure(pstruct, Me.GetType), QDBIStruct)
          ' free the pointer
          Marshal.FreeHGlobal(pstruct)

          Return result

        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End Function

      Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
        Try
          ' get the length of the structure
          Dim len As Integer = Marshal.SizeOf(sQDBIInt)

          ' A Nothing array gives 96 spaces, the size of this layout.
          If byteArray Is Nothing Then
            Dim retVal As New String(Space(1), len)
            Return retVal
          Else

            ' Try using a StringBuilder
            Dim sb As New StringBuilder()
            For Each b As Byte In byteArray
              sb.Append(Chr(b))
            Next
            Return sb.ToString()
          End If

        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End Function

      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          Dim encoding As New System.Text.UnicodeEncoding
          Return encoding.GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End Function

    End Structure
#End Region


    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
      Dim retval As String

      ' Trimming and upper-casing let " qdbi " select the QDBI layout. Any other text, including
      ' an empty string, falls to the HP layout.
      Dim DataFormat As String = Trim(UCase(DataFormatString))

      If DataFormat = "QDBI" Then
        Try
          With sQDBIInt
            ' A field that is Nothing becomes spaces of its width, so every char array handed to
            ' marshalling has a value.
            If Me.UserId IsNot Nothing Then
              .UserId = VBStrToHPStr(Me.UserId.PadRight(30), 30)
            Else
              .UserId = VBStrToHPStr(Space(30), 30)
            End If

            If Me.UrRecType IsNot Nothing Then
              .UrRecType = VBStrToHPStr(Me.UrRecType.PadRight(2), 2)
            Else
              .UrRecType = VBStrToHPStr(Space(2), 2)
            End If

            If Me.FromVal IsNot Nothing Then
              .FromVal = VBStrToHPStr(Me.FromVal.PadRight(10), 10)
            Else
              .FromVal = VBStrToHPStr(Space(10), 10)
            End If

            If Me.ToVal IsNot Nothing Then
              .ToVal = VBStrToHPStr(Me.ToVal.PadRight(10), 10)
            Else
              .ToVal = VBStrToHPStr(Space(10), 10)
            End If

            If Me.AuditId IsNot Nothing Then
              .AuditId = VBStrToHPStr(Me.AuditId.PadRight(8), 8)
            Else
              .AuditId = VBStrToHPStr(Space(8), 8)
            End If

            ' Date and time go through numeric conversions rather than padding; AuditTime is
            ' passed with 8 and 0 to VarToHPUnsignedNum.
            .AuditDate = VBDateToHPUnsignedNum(Me.AuditDate)

            .AuditTime = VarToHPUnsignedNum(Me.AuditTime, 8, 0)

            If Me.MiscFlag20 IsNot Nothing Then
              .MiscFlag20 = VBStrToHPStr(Me.MiscFlag20.PadRight(20), 20)
            Else
              .MiscFlag20 = VBStrToHPStr(Space(20), 20)
            End If
          End With

          ' Reads the shared instance just filled, so the result reflects only the assignments
          ' made above in this call.
          retval = sQDBIInt.AsString

        Catch ex As Exception
          MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      Else

        Try
          ' The HP branch additionally writes UserId2 and Rfu50, and pads AuditId to 4 rather than
          ' 8.
          With sHPInt
            If Me.UserId2 IsNot Nothing Then
              .UserId2 = VBStrToHPStr(Me.UserId2.PadRight(30), 30)
            Else
              .UserId2 = VBStrToHPStr(Space(30), 30)
            End If

            If Me.UserId IsNot Nothing Then
              .UserId = VBStrToHPStr(Me.UserId.PadRight(30), 30)
            Else
              .UserId = VBStrToHPStr(Space(30), 30)
            End If

            If Me.UrRecType IsNot Nothing Then
              .UrRecType = VBStrToHPStr(Me.UrRecType.PadRight(2), 2)
            Else
              .UrRecType = VBStrToHPStr(Space(2), 2)
            End If

            ' FromVal without Me resolves to the same instance field as Me.FromVal.
            If FromVal IsNot Nothing Then
              .FromVal = VBStrToHPStr(FromVal.PadRight(10), 10)
            Else
              .FromVal = VBStrToHPStr(Space(10), 10)
            End If

            If Me.ToVal IsNot Nothing Then
              .ToVal = VBStrToHPStr(Me.ToVal.PadRight(10), 10)
            Else
              .ToVal = VBStrToHPStr(Space(10), 10)
            End If

            If Me.AuditId IsNot Nothing Then
              .AuditId = VBStrToHPStr(Me.AuditId.PadRight(4), 4)
            Else
              .AuditId = VBStrToHPStr(Space(4), 4)
            End If

            ' Date and time use the COMP conversions to fit the 4-byte HP fields.
            .AuditDate = VBDateToCOMP(Me.AuditDate)

            .AuditTime = VarToCOMP(Me.AuditTime, 8, 0)

            If Me.MiscFlag20 IsNot Nothing Then
              .MiscFlag20 = VBStrToHPStr(Me.MiscFlag20.PadRight(20), 20)
            Else
              .MiscFlag20 = VBStrToHPStr(Space(20), 20)
            End If

            If Me.Rfu50 IsNot Nothing Then
              .Rfu50 = VBStrToHPStr(Me.Rfu50.PadRight(50), 50)
            Else
              .Rfu50 = VBStrToHPStr(Space(50), 50)
            End If
          End With

          retval = sHPInt.AsString

        Catch ex As Exception
          MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
      End If

      Return retval

    End Function

    ''' <summary>
    ''' Builds and returns a new value from the text and does not change Me's fields. It does
    ''' overwrite the shared layout instance for the chosen format.
    ''' </summary>
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_USER_SEC
      Try


        Dim D_UserSecRet As New D_USER_SEC(Nothing)
        Dim DataFormat As String = Trim(UCase(DataFormatString))


        If DataFormat = "QDBI" Then
          ' The parsed layout is stored back into the shared instance before its fields are read.
          sQDBIInt = sQDBIInt.FromString(str)

          ' QDBI text has no UserId2, so UserId2 is filled from the UserId bytes, and Rfu50 is not
          ' set by this branch.
          D_UserSecRet.UserId2 = HPStrToVBStr(New String(sQDBIInt.UserId))
          D_UserSecRet.UserId = HPStrToVBStr(New String(sQDBIInt.UserId))
          D_UserSecRet.UrRecType = HPStrToVBStr(New String(sQDBIInt.UrRecType))
          D_UserSecRet.FromVal = HPStrToVBStr(New String(sQDBIInt.FromVal))
          D_UserSecRet.ToVal = HPStrToVBStr(New String(sQDBIInt.ToVal))
          D_UserSecRet.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
          D_UserSecRet.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
          ' CInt raises OverflowException if the converted time is outside Integer range. The
          ' Catch below then wraps it like any other failure.
          D_UserSecRet.AuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
          D_UserSecRet.MiscFlag20 = HPStrToVBStr(New String(sQDBIInt.MiscFlag20))
        Else
          sHPInt = sHPInt.FromString(str)

          D_UserSecRet.UserId2 = HPStrToVBStr(New String(sHPInt.UserId2))
          D_UserSecRet.UserId = HPStrToVBStr(New String(sHPInt.UserId))
          D_UserSecRet.UrRecType = HPStrToVBStr(New String(sHPInt.UrRecType))
          D_UserSecRet.FromVal = HPStrToVBStr(New String(sHPInt.FromVal))
          D_UserSecRet.ToVal = HPStrToVBStr(New String(sHPInt.ToVal))
          D_UserSecRet.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
          ' HP records decode date and time from COMP text, the inverse of the conversions in the
          ' HP branch of AsString.
          D_UserSecRet.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
          D_UserSecRet.AuditTime = CInt(COMPToVar(New String(sHPInt.AuditTime), 0))
          D_UserSecRet.MiscFlag20 = HPStrToVBStr(New String(sHPInt.MiscFlag20))
          D_UserSecRet.Rfu50 = HPStrToVBStr(New String(sHPInt.Rfu50))
        End If

        Return D_UserSecRet

      Catch ex As Exception
        MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_USER_SEC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try

    End Function

    ''' <summary>
    ''' The obj argument is not used; the text always comes from this value.
    ''' </summary>
    Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
      Return AsString(DataFormatString)
    End Function

    ''' <summary>
    ''' The new structure is boxed as IMasterfileRetriever, and this value is left unchanged.
    ''' </summary>
    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
      Return FromString(str, DataFormatString)
    End Function

  End Structure

  <CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1815:OverrideEqualsAndOperatorEqualsOnValueTypes")>
  Partial Public Structure M_CLASS
    Implements IMasterfileRetriever
    Public Tag As Object
    Public ExtraData As Dictionary(Of String, Object)
    Public IsDirty As Boolean
    Public ClassId As String
    Public AuditId As String
    Public AuditDate As Date
    Public AuditTime As Integer
    Public Desc As String
    Public Abbr As String
    Public Priority As Integer
    Public EnabledFlag As String
    Public AccessFlag As String
    Public Pic As String
    ''' <summary>
    ''' VBFixedArray(5) gives an upper bound of 5, so six elements indexed 0–5, matching the ReDim
    ''' in the constructor.
    ''' </summary>
    <ArraySize(5), VBFixedArray(5)> Public SecYr() As String
    <ArraySize(5), VBFixedArray(5)> Public SecYrFlag() As String
    ''' <summary>
    ''' Shared fields mean one layout instance for all values of the type. Each conversion
    ''' overwrites it before reading it, so the result of one call does not carry into the next.
    ''' </summary>
    Private Shared sHPInt As New HPStruct
    Private Shared sQDBIInt As New QDBIStruct
    ''' <summary>
    ''' The parameter is never read. A default structure value leaves Tag, ExtraData, SecYr and
    ''' SecYrFlag as Nothing, so code that indexes the arrays or adds to ExtraData needs a value
    ''' built with this constructor.
    ''' </summary>
    Sub New(dummy As String)
      Tag = New Object
      ExtraData = New Dictionary(Of String, Object)
      ' ReDim with 5 allocates indexes 0–5, six slots, each starting as Nothing.
      ReDim SecYr(5)
      ReDim SecYrFlag(5)
    End Sub
  End Structure

End Class
