Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Partial Public Class STRSYS


    Partial Public Structure ISSUE
  Implements TELTANORNetBase.IMasterfileRetriever

  'Public structure containing all the fields in the HP comparable issue
  'masterfile along with the VB data type for each.

  ''' <summary>
  ''' Nothing is read from this instance. The result is a new ISSUE built from str, so the call
  ''' works the same on any ISSUE value.
  ''' </summary>
  Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As ISSUE
    '
    'This procedure receives a string which contains the data in the original (Helper)
    'data format. It returns a structure of this type containing the same data.
    'Multiple-occurrence comp variables are returned in a VB structure.
    'Only use for structures in which each field is a multiple of either 4 bytes or 8 bytes

    Dim sKey As String

    Try

      Dim issueRec As New ISSUE(Nothing)
      With issueRec
        ' Case and surrounding spaces are ignored here. Any value other than QDBI selects the HP
        ' layout, and that includes an empty string or Nothing.
        sKey = Trim(UCase(DataFormatString))
        If sKey = "QDBI" Then
          ' The shared helper is overwritten on every call before any field is read from it. Its
          ' contents only belong to this str until the next call.
          sQDBIInt = sQDBIInt.FromString(str)
          ' The compact layout stores RefDiNo in 3 characters, while the HP layout and ISSUE use
          ' 2. That is why it goes through DeflateString and not HPStrToVBStr.
          .RefDiNo = DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
          .RefWhNo = HPStrToVBStr(New String(sQDBIInt.RefWhNo))
          ' The compact layout stores RefYrNo in 4 characters, against 2 in the HP layout, so it
          ' has its own year conversion.
          .RefYrNo = QDBIYearToVBStr(New String(sQDBIInt.RefYrNo))
          .No = HPStrToVBStr(New String(sQDBIInt.No))
          .LineNo = HPStrToVBStr(New String(sQDBIInt.LineNo))
          ' The compact layout has no DiNo, WhNo, YrNo or SiDist fields. These four take the
          ' converted reference district, warehouse and year values.
          .DiNo = DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
          .WhNo = HPStrToVBStr(New String(sQDBIInt.RefWhNo))
          .YrNo = QDBIYearToVBStr(New String(sQDBIInt.RefYrNo))
          .SiDist = DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
          .SiteNo = HPStrToVBStr(New String(sQDBIInt.SiteNo))
          .Desc = HPStrToVBStr(New String(sQDBIInt.Desc))
          .GlMode = HPStrToVBStr(New String(sQDBIInt.GlMode))
          .AcctControl = HPStrToVBStr(New String(sQDBIInt.AcctControl))
          .Version = HPStrToVBStr(New String(sQDBIInt.Version))

          .ApprFlag(0) = HPStrToVBStr(New String(sQDBIInt.ApprFlag_1))
          .ApprFlag(1) = HPStrToVBStr(New String(sQDBIInt.ApprFlag_2))
          .ApprFlag(2) = HPStrToVBStr(New String(sQDBIInt.ApprFlag_3))
          ' In the compact layout, dates and times are 8-character fields read with the
          ' HPUnsignedNum conversions. The HP branch reads 4-character fields with the COMP
          ' conversions, so the two sets are not interchangeable.
          .ApprDate(0) = HPUnsignedNumToVBDate(New String(sQDBIInt.ApprDate_1))
          .ApprDate(1) = HPUnsignedNumToVBDate(New String(sQDBIInt.ApprDate_2))
          .ApprDate(2) = HPUnsignedNumToVBDate(New String(sQDBIInt.ApprDate_3))
          .ApprTime(0) = HPUnsignedNumToVar(New String(sQDBIInt.ApprTime_1), 0)
          .ApprTime(1) = HPUnsignedNumToVar(New String(sQDBIInt.ApprTime_2), 0)
          .ApprTime(2) = HPUnsignedNumToVar(New String(sQDBIInt.ApprTime_3), 0)
          .ApprOprId(0) = HPStrToVBStr(New String(sQDBIInt.ApprOprId_1))
          .ApprOprId(1) = HPStrToVBStr(New String(sQDBIInt.ApprOprId_2))
          .ApprOprId(2) = HPStrToVBStr(New String(sQDBIInt.ApprOprId_3))

          .DateStamp = HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))
          .DateAdded = HPUnsignedNumToVBDate(New String(sQDBIInt.DateAdded))
          .DateChged = HPUnsignedNumToVBDate(New String(sQDBIInt.DateChged))
          .OprIdAdd = HPStrToVBStr(New String(sQDBIInt.OprIdAdd))
          .OprIdChg = HPStrToVBStr(New String(sQDBIInt.OprIdChg))
          .TimeStamp = HPUnsignedNumToVar(New String(sQDBIInt.TimeStamp), 0)

        Else
          ' Every ISSUE field has a field of the same name in this layout, so each one is copied
          ' across directly.
          sHPInt = sHPInt.FromString(str)
          .RefDiNo = HPStrToVBStr(New String(sHPInt.RefDiNo))
          .RefWhNo = HPStrToVBStr(New String(sHPInt.RefWhNo))
          .RefYrNo = HPStrToVBStr(New String(sHPInt.RefYrNo))
          .No = HPStrToVBStr(New String(sHPInt.No))
          .LineNo = HPStrToVBStr(New String(sHPInt.LineNo))
          .DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
          .WhNo = HPStrToVBStr(New String(sHPInt.WhNo))
          .YrNo = HPStrToVBStr(New String(sHPInt.YrNo))
          .SiDist = HPStrToVBStr(New String(sHPInt.SiDist))
          .SiteNo = HPStrToVBStr(New String(sHPInt.SiteNo))
          .Desc = HPStrToVBStr(New String(sHPInt.Desc))
          .GlMode = HPStrToVBStr(New String(sHPInt.GlMode))
          .AcctControl = HPStrToVBStr(New String(sHPInt.AcctControl))
          .Version = HPStrToVBStr(New String(sHPInt.Version))

          .ApprFlag(0) = HPStrToVBStr(New String(sHPInt.ApprFlag_1))
          .ApprFlag(1) = HPStrToVBStr(New String(sHPInt.ApprFlag_2))
          .ApprFlag(2) = HPStrToVBStr(New String(sHPInt.ApprFlag_3))
          .ApprDate(0) = COMPToVBDate(New String(sHPInt.ApprDate_1))
          .ApprDate(1) = COMPToVBDate(New String(sHPInt.ApprDate_2))
          .ApprDate(2) = COMPToVBDate(New String(sHPInt.ApprDate_3))
          .ApprTime(0) = COMPToVar(New String(sHPInt.ApprTime_1), 0)
          .ApprTime(1) = COMPToVar(New String(sHPInt.ApprTime_2), 0)
          .ApprTime(2) = COMPToVar(New String(sHPInt.ApprTime_3), 0)
          .ApprOprId(0) = HPStrToVBStr(New String(sHPInt.ApprOprId_1))
          .ApprOprId(1) = HPStrToVBStr(New String(sHPInt.ApprOprId_2))
          .ApprOprId(2) = HPStrToVBStr(New String(sHPInt.ApprOprId_3))

          .DateStamp = COMPToVBDate(New String(sHPInt.DateStamp))
          .DateAdded = COMPToVBDate(New String(sHPInt.DateAdded))
          .DateChged = COMPToVBDate(New String(sHPInt.DateChged))
          .OprIdAdd = HPStrToVBStr(New String(sHPInt.OprIdAdd))
          .OprIdChg = HPStrToVBStr(New String(sHPInt.OprIdChg))
          .TimeStamp = COMPToVar(New String(sHPInt.TimeStamp), 0)
          ' RfuData is filled only on this path because the compact layout has no such field. On
          ' the QDBI path it keeps whatever the new ISSUE was given.
          .RfuData = HPStrToVBStr(New String(sHPInt.RfuData))

        End If
      End With
      FromString = issueRec
    Catch ex As Exception
      ' A failure inside the helper FromString shows its own box and rethrows, and that exception
      ' lands here. The user then sees a second box wrapping the first message.
      MsgBox("Error in Public FromString.  " &
             "Class>STRSYS and structure>ISSUE.  " &
             "message>" & ex.Message.ToString &
             "<stacktrace>" & ex.StackTrace.ToString)
      ' The new exception carries the original message and stack trace as text only. Callers can
      ' catch ApplicationException but cannot get back the original exception type.
      Throw New ApplicationException("Error in Public FromString.  " &
                                     "Class>STRSYS and structure>ISSUE.  " &
                                     "message>" & ex.Message.ToString &
                                     "<stacktrace>" & ex.StackTrace.ToString)
    End Try
  End Function

  ''' <summary>
  ''' obj is not used; the text always comes from this instance and the given format.
  ''' </summary>
  Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
    Return AsString(DataFormatString)
  End Function

  Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
    ' The ISSUE is returned through the interface as a boxed copy, so later changes to the result
    ' do not reach any other ISSUE value.
    Return FromString(str, DataFormatString)
  End Function


  ''' <summary>
  ''' Character image of one record in the HP layout. The field widths declared below add up to 168
  ''' characters: 62 for the leading fields, 6 for approval flags, 36 for approval dates, times and
  ''' operator ids, 20 for stamps and operator ids, and 40 for RfuData.
  ''' </summary>
  Private Structure HPStruct
    Friend Function AsString() As String

      Dim HPStructSize As Integer
      Dim byteArray() As Byte
      Dim ptrToHPStruct As System.IntPtr

      ' Each Char array field marshals as one byte per character, so the returned string has one
      ' character per byte of the layout, in declaration order.
      Try

        'Get the size of an HP structure
        HPStructSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)

        'Create a byte array with a length equal to the size of the structure
        ReDim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)

        'Create a pointer (an unmanaged memory block of the structure's size)
        ptrToHPStruct = System.Runtime.InteropServices.Marshal.AllocHGlobal(HPStructSize)

        'Copy the structure (Me) into the unmanaged memory block
        Try
          System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrToHPStruct, True)

          'Copy the unmanaged memory block into a managed byteArray
          System.Runtime.InteropServices.Marshal.Copy(ptrToHPStruct, byteArray, 0, HPStructSize)

          'Free the unmanaged memory block allocated to the pointer
        Finally
          System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrToHPStruct)
        End Try

        'Turn the byte array into a string
        AsString = ByteArrayToString(byteArray)

      Catch ex As Exception
        MsgBox("Error in Internal AsString.  " &
               "Class>STRSYS and structure>ISSUE.  " &
               "message>" & ex.Message.ToString &
               "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Internal AsString.  " &
                                       "Class>STRSYS and structure>ISSUE.  " &
                                       "message>" & ex.Message.ToString &
                                       "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function

    ''' <summary>
    ''' Me supplies only the size and type. The structure returned is new, and callers assign it
    ''' back to the shared helper.
    ''' </summary>
    Friend Function FromString(ByVal str As String) As HPStruct
      '
      'This function receives a string from the caller and maps it into an
      'instance of the HP-type structure.
      '
      Dim HPStruct As HPStruct
      Dim HPStructSize As Integer
      Dim ptrToHPStruct As System.IntPtr

      ' A shorter str is first padded with spaces to SizeOf(Me) characters, because
      ' PtrToStructure reads that many bytes from the block. Characters go through the system
      ' ANSI code page, one byte each, so characters outside that page do not come back
      ' unchanged.
      Try
        'Get the size of an HP structure
        HPStructSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
        'Create an unmanaged memory block holding the string.
        ptrToHPStruct = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(HPStructSize)))
        'Copy the unmanaged memory block into a managed HP structure.
        HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptrToHPStruct, Me.GetType), HPStruct)

        'Free the unmanaged memory block allocated to the pointer
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrToHPStruct)
        'Return the structure created (above) with the data from the original HDBS format.
        FromString = HPStruct

      Catch ex As Exception
        MsgBox("Error in Internal FromString.  " &
               "Class>STRSYS and structure>ISSUE.  " &
               "message>" & ex.Message.ToString &
               "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Internal FromString.  " &
                                       "Class>STRSYS and structure>ISSUE.  " &
                                       "message>" & ex.Message.ToString &
                                       "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function

    ''' <summary>
    ''' Turns each byte into one character with Chr, so the string length equals the array length.
    ''' </summary>
    Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String


      Dim HPStructSize As Integer

      Try
        'Get the size of an HP structure
        HPStructSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

        'Verify that the byte array passed to the function is NOT empty
        If byteArray Is Nothing Then
          ' A Nothing array gives a string of spaces as long as the HP layout, 168 characters.
          ByteArrayToString = New String(CChar(Space(1)), HPStructSize)
          Exit Function
        End If

        'Create a string builder (System.Text.StringBuilder object).
        Dim s As New System.Text.StringBuilder()

        'Iterate through the elements of the byte array
        For Each b As Byte In byteArray
          'For each element, retrieve the character value of the element.
          'This is done using the Chr method.
          'Append each character to the string builder. The result will be the
          'contents of the byte array.
          s.Append(Chr(b))
        Next

        'Turn the string builder into a string, and return it.
        ByteArrayToString = s.ToString()
      Catch ex As Exception
        MsgBox("Error in ByteArrayToString.  " &
               "Class>STRSYS and structure>ISSUE.  " &
               "message>" & ex.Message.ToString &
               "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in ByteArrayToString.  " &
                                       "Class>STRSYS and structure>ISSUE.  " &
                                       "message>" & ex.Message.ToString &
                                       "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function

    ''' <summary>
    ''' UnicodeEncoding gives two bytes per character (UTF-16 little-endian). A string of the
    ''' 168-character HP layout becomes 336 bytes here, not the one byte per character that the
    ''' marshalling methods use.
    ''' </summary>
    Private Shared Function StringToByteArray(ByVal str As String) As Byte()
      Try
        Return New System.Text.UnicodeEncoding().GetBytes(str)
      Catch ex As Exception
        MsgBox("Error in StringToByteArray.  " &
               "Class>STRSYS and structure>ISSUE.  " &
               "message>" & ex.Message.ToString &
               "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in StringToByteArray.  " &
                                       "Class>STRSYS and structure>ISSUE.  " &
                                       "message>" & ex.Message.ToString &
                                       "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function

    ''' <summary>
    ''' Field order and SizeConst values fix every offset in the record, because PtrToStructure maps
    ''' the string by position. Reordering a field or changing one width shifts every later field.
    ''' For example, Desc starts at character 28 (counting from 0) and ends before 58.
    ''' </summary>
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend RefDiNo As Char()                '3 byte HP comp. type = QDBI, VB data type = char(2)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend RefWhNo As Char()                '3 byte HP comp. type = QDBI, VB data type = char(2)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend RefYrNo As Char()                '3 byte HP comp. type = QDBI, VB data type = char(2)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=6)> Friend No As Char()                     '3 byte HP comp. type = QDBI, VB data type = char(6)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend LineNo As Char()                 '3 byte HP comp. type = QDBI, VB data type = char(4)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend DiNo As Char()                   '3 byte HP comp. type = QDBI, VB data type = char(2)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend WhNo As Char()                   '3 byte HP comp. type = QDBI, VB data type = char(2)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend YrNo As Char()                   '3 byte HP comp. type = QDBI, VB data type = char(2)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend SiDist As Char()                 '3 byte HP comp. type = QDBI, VB data type = char(2)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend SiteNo As Char()                 '3 byte HP comp. type = QDBI, VB data type = char(4)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=30)> Friend Desc As Char()                 '3 byte HP comp. type = QDBI, VB data type = char(30)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend GlMode As Char()             '3 byte HP comp. type = QDBI, VB data type = char(2)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=1)> Friend AcctControl As Char()        '3 byte HP comp. type = QDBI, VB data type = char(1)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=1)> Friend Version As Char()         '3 byte HP comp. type = QDBI, VB data type = char(1)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend ApprFlag_1 As Char()        '6 byte HP comp. type = QDBI, VB data type = char(2 x 3)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend ApprFlag_2 As Char()        '6 byte HP comp. type = QDBI, VB data type = char(2 x 3)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend ApprFlag_3 As Char()        '6 byte HP comp. type = QDBI, VB data type = char(2 x 3)
    ''' <summary>
    ''' From here on, dates, times and operator ids take 4 characters each in this layout, against 8
    ''' in the QDBI layout.
    ''' </summary>
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend ApprDate_1 As Char()
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend ApprDate_2 As Char()
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend ApprDate_3 As Char()
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend ApprTime_1 As Char()
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend ApprTime_2 As Char()
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend ApprTime_3 As Char()
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend ApprOprId_1 As Char()
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend ApprOprId_2 As Char()
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend ApprOprId_3 As Char()
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend DateStamp As Char()
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend DateAdded As Char()
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend DateChged As Char()
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend OprIdAdd As Char()
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend OprIdChg As Char()
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend TimeStamp As Char()
    ''' <summary>
    ''' The last field in this layout, 40 characters, with no counterpart in the QDBI layout.
    ''' </summary>
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=40)> Friend RfuData As Char()

  End Structure

  Partial Private Structure QDBIStruct
    Friend Function AsString() As String
      '
      'This function loads a string with the values of an instance
      'of the QDBI-format structure and returns that string.
      '
      Dim QDBIStructSize As Integer
      Dim byteArray() As Byte
      Dim ptrToStruct As System.IntPtr

      Try

        'Get the size of a QDBI structure
        QDBIStructSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)

        'Create a byte array with a length equal to the size of the structure
        ReDim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)

        'Create a pointer (an unmanaged memory block of the structure's size)
        ptrToStruct = System.Runtime.InteropServices.Marshal.AllocHGlobal(QDBIStructSize)

        'Copy the structure (Me) into the unmanaged memory block
        Try
          System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrToStruct, True)

          'Copy the unmanaged memory block into a managed byteArray
          System.Runtime.InteropServices.Marshal.Copy(ptrToStruct, byteArray, 0, QDBIStructSize)

          'Free the unmanaged memory block allocated to the pointer
        Finally
          System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrToStruct)
        End Try

        'Turn the byte array into a string
        AsString = ByteArrayToString(byteArray)

      Catch ex As Exception
        MsgBox("Error in Internal AsString.  " &
               "Class>STRSYS and structure>ISSUE.  " &
               "message>" & ex.Message.ToString &
               "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Internal AsString.  " &
                                       "Class>STRSYS and structure>ISSUE.  " &
                                       "message>" & ex.Message.ToString &
                                       "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function

    ''' <summary>
    ''' Me supplies only the size and type; the structure returned is new.
    ''' </summary>
    Friend Function FromString(ByVal str As String) As QDBIStruct
      '
      'This function receives a string from the caller and maps it into an
      'instance of the QDBI-type structure.
      '
      Dim QDBIStruct As QDBIStruct
      Dim QDBIStructSize As Integer
      Dim ptrToStruct As System.IntPtr

      ' A shorter str is first padded with spaces to SizeOf(Me) characters for the same reason as
      ' in the HP layout. It is converted through the ANSI code page one byte per character.
      Try
        'Get the size of a QDBI structure
        QDBIStructSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
        'Create an unmanaged memory block holding the string.
        ptrToStruct = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(QDBIStructSize)))
        'Copy the unmanaged memory block into a managed QDBI structure.
        QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptrToStruct, Me.GetType), QDBIStruct)

        'Free the unmanaged memory block allocated to the pointer
        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrToStruct)
        'Return the structure created (above) with the data from the original HDBS format.
        FromString = QDBIStruct

      Catch ex As Exception
        MsgBox("Error in Internal FromString.  " &
               "Class>STRSYS and structure>ISSUE.  " &
               "message>" & ex.Message.ToString &
               "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Internal FromString.  " &
                                       "Class>STRSYS and structure>ISSUE.  " &
                                       "message>" & ex.Message.ToString &
                                       "<stacktrace>" & ex.StackTrace.ToString)
      End Try
    End Function

    ''' <summary>
    ''' This compact layout differs from the HP one in several ways. RefDiNo is 3 characters and
    ''' RefYrNo is 4. DiNo, WhNo, YrNo, SiDist and RfuData are absent. Dates, times and operator ids
    ''' take 8 characters each. The widths declared here add up to 183 characters: 57 for the
    ''' leading fields, 6 for approval flags, 72 for approval dates, times and operator ids, and 48
    ''' for stamps and operator ids.
    ''' </summary>
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=3)> Friend RefDiNo As Char()              '3 byte HP comp. type = QDBI, VB data type = char(3)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend RefWhNo As Char()              '3 byte HP comp. type = QDBI, VB data type = char(2)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend RefYrNo As Char()              '3 byte HP comp. type = QDBI, VB data type = char(4)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=6)> Friend No As Char()                   '3 byte HP comp. type = QDBI, VB data type = char(6)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend LineNo As Char()               '3 byte HP comp. type = QDBI, VB data type = char(4)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)> Friend SiteNo As Char()               '3 byte HP comp. type = QDBI, VB data type = char(4)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=30)> Friend Desc As Char()               '3 byte HP comp. type = QDBI, VB data type = char(30)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend GlMode As Char()           '3 byte HP comp. type = QDBI, VB data type = char(2)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=1)> Friend AcctControl As Char()        '3 byte HP comp. type = QDBI, VB data type = char(1)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=1)> Friend Version As Char()          '3 byte HP comp. type = QDBI, VB data type = char(1)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend ApprFlag_1 As Char()        '6 byte HP comp. type = QDBI, VB data type = char(2 x 3)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend ApprFlag_2 As Char()        '6 byte HP comp. type = QDBI, VB data type = char(2 x 3)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=2)> Friend ApprFlag_3 As Char()        '6 byte HP comp. type = QDBI, VB data type = char(2 x 3)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend ApprDate_1 As Char()       '24 byte HP comp. type = QDBI, VB data type = char(8 x 3)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend ApprDate_2 As Char()       '24 byte HP comp. type = QDBI, VB data type = char(8 x 3)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend ApprDate_3 As Char()       '24 byte HP comp. type = QDBI, VB data type = char(8 x 3)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend ApprTime_1 As Char()       '24 byte HP comp. type = QDBI, VB data type = char(8 x 3)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend ApprTime_2 As Char()       '24 byte HP comp. type = QDBI, VB data type = char(8 x 3)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend ApprTime_3 As Char()       '24 byte HP comp. type = QDBI, VB data type = char(8 x 3)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend ApprOprId_1 As Char()       '24 byte HP comp. type = QDBI, VB data type = char(8 x 3)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend ApprOprId_2 As Char()       '24 byte HP comp. type = QDBI, VB data type = char(8 x 3)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend ApprOprId_3 As Char()       '24 byte HP comp. type = QDBI, VB data type = char(8 x 3)
    ''' <summary>
    ''' DateStamp, DateAdded and DateChged are 8 characters each here and are read as unsigned
    ''' numbers, not COMP values.
    ''' </summary>
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend DateStamp As Char()          '8 byte HP comp. type = QDBI, VB data type = char(8)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend DateAdded As Char()          '8 byte HP comp. type = QDBI, VB data type = char(8)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend DateChged As Char()          '8 byte HP comp. type = QDBI, VB data type = char(8)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend OprIdAdd As Char()          '8 byte HP comp. type = QDBI, VB data type = char(8)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend OprIdChg As Char()          '8 byte HP comp. type = QDBI, VB data type = char(8)
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=8)> Friend TimeStamp As Char()          '8 byte HP comp. type = QDBI, VB data type = char(8)
  End Structure


End Structure

End Class
