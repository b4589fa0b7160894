' Converts one detail record between its in-memory fields and two fixed-width text layouts. The
' 140-character QDBI layout is chosen when the format string, trimmed and upper-cased, is "QDBI";
' any other format string gets the 94-character HP layout. Writing fills the staging structure
' sQDBIInt or sHPInt field by field through the conversion helpers, then that structure's AsString
' marshals it to unmanaged memory and maps each byte to one character. Reading runs the same path
' backwards: StringToHGlobalAnsi, PtrToStructure into the staging structure, then each char slot
' converted into a field of a new D_PF_DETAIL. The staging values are reached through the type
' name, so every instance shares them and overlapping calls work on the same buffers.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.UnicodeEncoding
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class GLDSYS

  'This structure is the 'public face' of the structure that is exposed to programmers overriding functions in base classes
  Partial Public Structure D_PF_DETAIL
    Implements IMasterfileRetriever

    'Supporting Shared variables for converting from programming data types into ascii database or backup strings

    'implements functions of the interface
    Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
      ' Formats this instance rather than obj. The obj argument is ignored, so the result depends
      ' only on Me's fields and DataFormatString.
      Return Me.AsString(DataFormatString)
    End Function

    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
      ' Me's fields are not changed. The parsed values come back in the new D_PF_DETAIL that
      ' FromString builds, returned through the interface type.
      Return FromString(str, DataFormatString)
    End Function

    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
      Dim returnVal As String
      ' Format names are matched after Trim and UCase, so " qdbi " also selects the QDBI layout.
      ' Every other value falls through to the 94-character layout in Case Else.
      Select Case Trim(UCase(DataFormatString))
        Case "QDBI"
          Try
            ' The order of assignments here does not affect the output. Byte order is fixed by the
            ' declaration order in QDBIStruct, where PfdDiNo starts at offset 0 and PfdAuditTime
            ' ends at offset 139.
            With sQDBIInt
              'Convert each regular variable to its HP equivalent
              If Not PfdDiNo Is Nothing Then
                ' The value is padded to 3 before InflateString with fill "0" fills the
                ' 3-character QDBI slot. FromString undoes this with DeflateString to width 2, so
                ' callers see the same two-character width as in the HP layout.
                .PfdDiNo = CType(InflateString(PfdDiNo.PadRight(3), 3, "0", False), Char())
              Else
                ' A Nothing field is written as spaces of the slot width (three here), so every
                ' slot is filled even for an empty record.
                .PfdDiNo = CType(InflateString(Microsoft.VisualBasic.Space(3), 3, "0", False), Char())
              End If
              If Not PfdCode Is Nothing Then
                ' PadRight only lengthens a string. "A" becomes "A " for the 2-character slot,
                ' while a longer value reaches VBStrToHPStr unchanged, with width 2.
                .PfdCode = CType(VBStrToHPStr(PfdCode.PadRight(2), 2), Char())
              Else
                .PfdCode = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2), Char())
              End If
              If Not PfdNo Is Nothing Then
                .PfdNo = CType(VBStrToHPStr(PfdNo.PadRight(6), 6), Char())
              Else
                .PfdNo = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(6), 6), Char())
              End If
              ' RecNum takes 4 characters here, at offsets 11 to 14. In the HP layout it takes
              ' only 2, through VarToCOMP, although both calls pass 4 and 0. FromString reads it
              ' back with scale 0 into an Integer.
              .PfdRecNum = CType(VarToHPUnsignedNum(PfdRecNum, 4, 0), Char())
              If Not PfdDist Is Nothing Then
                .PfdDist = CType(InflateString(PfdDist.PadRight(3), 3, "0", False), Char())
              Else
                .PfdDist = CType(InflateString(Microsoft.VisualBasic.Space(3), 3, "0", False), Char())
              End If
              If Not PfdAcctclass Is Nothing Then
                ' The account class gets 50 characters in this layout against 40 in the HP layout.
                ' The two widths are set independently, here and in the other branch.
                .PfdAcctclass = CType(VBStrToHPStr(PfdAcctclass.PadRight(50), 50), Char())
              Else
                .PfdAcctclass = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(50), 50), Char())
              End If
              If Not PfdDesc Is Nothing Then
                .PfdDesc = CType(VBStrToHPStr(PfdDesc.PadRight(30), 30), Char())
              Else
                .PfdDesc = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(30), 30), Char())
              End If
              ' The 13 and 2 passed here pair with the scale 2 given to QDBISignedNumToVar in
              ' FromString. The result fills the 16-character slot at offsets 98 to 113.
              .PfdAmount = CType(VarToQDBISignedNum(PfdAmount, 13, 2), Char())
              If Not PfdArFlag Is Nothing Then
                .PfdArFlag = CType(VBStrToHPStr(PfdArFlag.PadRight(2), 2), Char())
              Else
                .PfdArFlag = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2), Char())
              End If
              ' The audit date, id and time are written only in this branch. The HP layout has no
              ' slots for them, so they are dropped when writing that form.
              .PfdAuditDate = CType(VBDateToHPUnsignedNum(PfdAuditDate), Char())
              If Not PfdAuditId Is Nothing Then
                .PfdAuditId = CType(VBStrToHPStr(PfdAuditId.PadRight(8), 8), Char())
              Else
                .PfdAuditId = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(8), 8), Char())
              End If
              .PfdAuditTime = CType(VarToHPUnsignedNum(PfdAuditTime, 8, 0), Char())
              ' Serializes the shared staging structure that was just filled, not a copy local to
              ' this call.
              returnVal = sQDBIInt.AsString
            End With
          Catch ex As Exception
            ' The message box blocks until it is dismissed. The rethrown ApplicationException
            ' includes the inner message and stack trace in its text but carries no
            ' InnerException.
            MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
            Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          End Try
        Case Else
          'Copy the elements into my HPStructure
          Try
            ' The 94-character layout, in HPStruct's declaration order: DiNo 0-1, Code 2-3, No
            ' 4-9, RecNum 10-11, Dist 12-13, Acctclass 14-53, Desc 54-83, Amount 84-91, ArFlag
            ' 92-93.
            With sHPInt
              'Convert each regular variable to its HP equivalent
              If Not PfdDiNo Is Nothing Then
                ' In this layout DiNo and Dist are plain 2-character text, with no InflateString
                ' step as in the QDBI branch.
                .PfdDiNo = CType(VBStrToHPStr(PfdDiNo.PadRight(2), 2), Char())
              Else
                .PfdDiNo = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2), Char())
              End If
              If Not PfdCode Is Nothing Then
                .PfdCode = CType(VBStrToHPStr(PfdCode.PadRight(2), 2), Char())
              Else
                .PfdCode = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2), Char())
              End If
              If Not PfdNo Is Nothing Then
                .PfdNo = CType(VBStrToHPStr(PfdNo.PadRight(6), 6), Char())
              Else
                .PfdNo = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(6), 6), Char())
              End If
              ' VarToCOMP packs RecNum into 2 characters using the same 4 and 0 arguments as the
              ' QDBI branch. COMPToVar in FromString reverses it.
              .PfdRecNum = CType(VarToCOMP(PfdRecNum, 4, 0), Char())
              If Not PfdDist Is Nothing Then
                .PfdDist = CType(VBStrToHPStr(PfdDist.PadRight(2), 2), Char())
              Else
                .PfdDist = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2), Char())
              End If
              If Not PfdAcctclass Is Nothing Then
                .PfdAcctclass = CType(VBStrToHPStr(PfdAcctclass.PadRight(40), 40), Char())
              Else
                .PfdAcctclass = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(40), 40), Char())
              End If
              If Not PfdDesc Is Nothing Then
                .PfdDesc = CType(VBStrToHPStr(PfdDesc.PadRight(30), 30), Char())
              Else
                .PfdDesc = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(30), 30), Char())
              End If
              ' VarToCOMP3 fills the 8-character amount slot. FromString passes the same 13 and 2
              ' to COMP3ToVar, so a precision change has to be made in both places.
              .PfdAmount = CType(VarToCOMP3(PfdAmount, 13, 2), Char())
              If Not PfdArFlag Is Nothing Then
                .PfdArFlag = CType(VBStrToHPStr(PfdArFlag.PadRight(2), 2), Char())
              Else
                .PfdArFlag = CType(VBStrToHPStr(Microsoft.VisualBasic.Space(2), 2), Char())
              End If
              returnVal = sHPInt.AsString
            End With
          Catch ex As Exception
            MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
            Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
          End Try
      End Select
      ' Every path that reaches here has set returnVal, because each branch either assigns it or
      ' throws.
      Return returnVal
    End Function

    ' public procedure used to populate this data structure from an ascii string
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PF_DETAIL
      ' A fresh structure is filled and returned, so fields absent from the chosen layout keep
      ' their defaults. For the HP layout, the audit date, id and time are never set.
      Dim returnval As New D_PF_DETAIL
      Try
        Select Case Trim(UCase(DataFormatString))
          Case "QDBI"
            ' The parsed record replaces the shared sQDBIInt, so it becomes the starting contents
            ' for a later AsString until that call refills each slot.
            sQDBIInt = sQDBIInt.FromString(str)
            ' The 3-character stored value is narrowed back to width 2 with fill "0", the reverse
            ' of InflateString in AsString.
            returnval.PfdDiNo = DeflateString(New String(sQDBIInt.PfdDiNo), 2, "0", True)
            returnval.PfdCode = HPStrToVBStr(New String(sQDBIInt.PfdCode))
            returnval.PfdNo = HPStrToVBStr(New String(sQDBIInt.PfdNo))
            ' Scale 0 yields a whole number, which CType narrows to Integer. A value outside
            ' Integer range makes that conversion throw, and the Catch below reports it.
            returnval.PfdRecNum = CType(HPUnsignedNumToVar(New String(sQDBIInt.PfdRecNum), 0), Integer)
            returnval.PfdDist = DeflateString(New String(sQDBIInt.PfdDist), 2, "0", True)
            returnval.PfdAcctclass = HPStrToVBStr(New String(sQDBIInt.PfdAcctclass))
            returnval.PfdDesc = HPStrToVBStr(New String(sQDBIInt.PfdDesc))
            returnval.PfdAmount = System.Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.PfdAmount), 2))
            returnval.PfdArFlag = HPStrToVBStr(New String(sQDBIInt.PfdArFlag))
            ' Only this branch restores the audit fields from offsets 116 to 139.
            returnval.PfdAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.PfdAuditDate))
            returnval.PfdAuditId = HPStrToVBStr(New String(sQDBIInt.PfdAuditId))
            returnval.PfdAuditTime = CType(HPUnsignedNumToVar(New String(sQDBIInt.PfdAuditTime), 0), Integer)
          Case Else
            ' As in the QDBI branch, the parsed record replaces the shared sHPInt.
            sHPInt = sHPInt.FromString(str)
            returnval.PfdDiNo = HPStrToVBStr(New String(sHPInt.PfdDiNo))
            returnval.PfdCode = HPStrToVBStr(New String(sHPInt.PfdCode))
            returnval.PfdNo = HPStrToVBStr(New String(sHPInt.PfdNo))
            returnval.PfdRecNum = CType(COMPToVar(New String(sHPInt.PfdRecNum), 0), Integer)
            returnval.PfdDist = HPStrToVBStr(New String(sHPInt.PfdDist))
            returnval.PfdAcctclass = HPStrToVBStr(New String(sHPInt.PfdAcctclass))
            returnval.PfdDesc = HPStrToVBStr(New String(sHPInt.PfdDesc))
            ' Unlike QDBISignedNumToVar, which takes only the scale, COMP3ToVar is given both the
            ' digit count and the scale to decode the packed amount.
            returnval.PfdAmount = CType(COMP3ToVar(New String(sHPInt.PfdAmount), 13, 2), Double)
            returnval.PfdArFlag = HPStrToVBStr(New String(sHPInt.PfdArFlag))
        End Select
        Return returnval
      Catch ex As Exception
        MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
        Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
      End Try
    End Function

    ''' <summary>
    ''' A sequential 94-byte image in which each Char slot marshals to one byte, so the SizeConst
    ''' values add up to the record length. Changing any of them shifts every later field.
    ''' </summary>
    Private Structure HPStruct
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PfdDiNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PfdCode() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend PfdNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PfdRecNum() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PfdDist() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend PfdAcctclass() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend PfdDesc() As Char
      ''' <summary>
      ''' The 8-character slot that receives the packed amount from VarToCOMP3.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PfdAmount() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PfdArFlag() As Char

      'Converts the ByteArray into a string equivalent with a specific method.  Utilized by all the .AsString methods.
      Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
        Dim returnVal As String
        Try
          ' SizeOf depends only on the type, so reading it from the shared staging value gives 94
          ' whatever that value holds.
          Dim PfdcntHP As Integer = Marshal.SizeOf(GLDSYS.D_PF_DETAIL.sHPInt)
          ' A Nothing array yields a blank record of full length rather than an empty string.
          If (byteArray Is Nothing) Then
            returnVal = New String(CType(Microsoft.VisualBasic.Space(1), Char), PfdcntHP)
            Return returnVal
          End If
          Dim PfdcntHPSB As System.Text.StringBuilder = New System.Text.StringBuilder
          ' Chr turns each byte into exactly one character, so the string length equals the byte
          ' count.
          For Each PfdcntHPByte As Byte In byteArray
            PfdcntHPSB.Append(Microsoft.VisualBasic.Chr(PfdcntHPByte))
          Next
          returnVal = PfdcntHPSB.ToString
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
        Return returnVal
      End Function

      'Converts the String into a ByteArray.
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          ' UnicodeEncoding writes two bytes per character, so this is not the inverse of
          ' ByteArrayToString, which maps one byte to one character.
          Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
          Return encoding.GetBytes(str)
        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
          Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
      End Function

      'Internal procedure used to create an ASCII string from this data structure
      Friend Function AsString() As String
        Dim returnVal As String

        Try

          ' Get the number of bytes in this structure
          Dim PfdcntHP As Integer

          'Create a byteArray of the necessary length
          'Fill it with the structure's data
          PfdcntHP = Marshal.SizeOf(Me)
          ' A VB array declaration gives the last index, not the length, hence size minus one.
          Dim PfdbyteArray(Marshal.SizeOf(Me) - 1) As Byte
          ' StructureToPtr can only write to a pointer, so unmanaged scratch memory is allocated
          ' first. The Finally below frees it even if marshaling or copying throws.
          Dim PfdintPtr As IntPtr = Marshal.AllocHGlobal(PfdcntHP)
          Try
            ' Each Char array is flattened into its fixed slot in declaration order.
            Marshal.StructureToPtr(Me, PfdintPtr, True)
            Marshal.Copy(PfdintPtr, PfdbyteArray, 0, PfdcntHP)
          Finally
            Marshal.FreeHGlobal(PfdintPtr)
          End Try

          'Return the ByteArray interpretted as a string
          returnVal = ByteArrayToString(PfdbyteArray)

        Catch ex As Exception
          MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
          Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
        Return returnVal
      End Function

      'internal procedure used to populate this data structure from an ascii string
      Friend Function FromString(ByVal str As String) As HPStruct
        Dim returnVal As HPStruct
        Try
          ' Get the number of bytes in this structure
          Dim PfdcntHP As Integer
          ' Me supplies only its size and, below, its type; its field values are not read.
          PfdcntHP = Marshal.SizeOf(Me)
          ' StringToHGlobalAnsi converts through the same ANSI code page that Chr uses. On a
          ' single-byte code page, a string made by ByteArrayToString therefore returns to its
          ' original bytes. PtrToStructure then reads SizeOf(Me) bytes, so a shorter str is first
          ' padded with spaces to the full 94-character record.
          Dim PfdintPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(PfdcntHP)))
          ' PtrToStructure reads only the first SizeOf bytes, so any characters beyond the record
          ' length are ignored.
          Dim PfdffIO As HPStruct = CType(Marshal.PtrToStructure(PfdintPtr, Me.GetType), HPStruct)
          Marshal.FreeHGlobal(PfdintPtr)
          returnVal = PfdffIO
        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
          Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
        Return returnVal
      End Function
    End Structure

    ' This structure is used to create the string to marshall the data to/from the database in the QDBI format
    Partial Private Structure QDBIStruct
      ''' <summary>
      ''' A sequential 140-byte image with widths 3, 2, 6, 4, 3, 50, 30, 16, 2, 8, 8, 8. Widening
      ''' any slot moves every later offset and changes the record length.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend PfdDiNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PfdCode() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend PfdNo() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PfdRecNum() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend PfdDist() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend PfdAcctclass() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend PfdDesc() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)> Friend PfdAmount() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PfdArFlag() As Char
      ''' <summary>
      ''' The three audit slots, at offsets 116 to 139, have no counterpart in HPStruct.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PfdAuditDate() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PfdAuditId() As Char
      <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PfdAuditTime() As Char

      'Converts the ByteArray into a string equivalent with a specific method.  Utilized by all the .AsString methods.
      Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
        Dim returnVal As String
        Try
          ' As in HPStruct, the size comes from the type, so the shared value gives 140 whatever
          ' its contents.
          Dim PfdcntQDBI As Integer = Marshal.SizeOf(GLDSYS.D_PF_DETAIL.sQDBIInt)
          If (byteArray Is Nothing) Then
            returnVal = New String(CType(Microsoft.VisualBasic.Space(1), Char), PfdcntQDBI)
            Return returnVal
          End If
          Dim PfdcntQDBISB As System.Text.StringBuilder = New System.Text.StringBuilder
          For Each PfdcntQDBIByte As Byte In byteArray
            ' One character per byte keeps a full record at exactly 140 characters.
            PfdcntQDBISB.Append(Microsoft.VisualBasic.Chr(PfdcntQDBIByte))
          Next
          returnVal = PfdcntQDBISB.ToString
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
        Return returnVal
      End Function

      'Internal procedure used to create an ASCII string from this data structure
      Friend Function AsString() As String
        Dim returnVal As String

        Try

          'Create a byteArray of the necessary length
          'Fill it with the structure's data
          ' Get the number of bytes in this structure
          Dim PfdcntQDBI As Integer = Marshal.SizeOf(Me)
          ' The last index is size minus one, giving a 140-element array.
          Dim PfdbyteArray(Marshal.SizeOf(Me) - 1) As Byte

          Dim PfdintPtr As IntPtr = Marshal.AllocHGlobal(PfdcntQDBI)
          Try
            ' Same sequence as HPStruct.AsString: marshal into scratch memory, copy the bytes out,
            ' free the memory in Finally.
            Marshal.StructureToPtr(Me, PfdintPtr, True)
            Marshal.Copy(PfdintPtr, PfdbyteArray, 0, PfdcntQDBI)
          Finally
            Marshal.FreeHGlobal(PfdintPtr)
          End Try

          'Return the ByteArray interpretted as a string
          returnVal = ByteArrayToString(PfdbyteArray)

        Catch ex As Exception
          MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
          Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
        Return returnVal
      End Function

      'internal procedure used to populate this data structure from an ascii string
      Friend Function FromString(ByVal str As String) As QDBIStruct
        Dim returnVal As QDBIStruct
        Try
          Dim PfdcntQDBI As Integer = Marshal.SizeOf(Me)
          ' A Nothing str is passed on without padding. A str longer than the record is not cut
          ' here; only its first 140 bytes are read.
          Dim PfdintPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(PfdcntQDBI)))
          ' A shorter str is padded with spaces to 140 characters, since PtrToStructure reads the
          ' full structure size from the converted string.
          Dim PfdQDBIIO As QDBIStruct = CType(Marshal.PtrToStructure(PfdintPtr, Me.GetType), QDBIStruct)
          ' The unmanaged copy of the string is released once PtrToStructure has read the
          ' structure out of it.
          Marshal.FreeHGlobal(PfdintPtr)
          returnVal = PfdQDBIIO
        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
          Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
        Return returnVal
      End Function
    End Structure
  End Structure

End Class
