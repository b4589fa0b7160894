Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS


#Region "Structures: GL"

  Partial Public Structure D_GL_DETAIL
    Implements IMasterfileRetriever

    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_GL_DETAIL
      'Used to convert a string from the database into the structure
      Try
        Dim strct As New D_GL_DETAIL(Nothing)
        ' Trimming and uppercasing means " qdbi " also selects the QDBI layout. Any other value,
        ' including an empty string or Nothing, takes the HP branch.
        Dim UsedFormat As String = Trim(UCase(DataFormatString))

        If UsedFormat = "QDBI" Then
          sQDBIInt = sQDBIInt.FromString(str)
          ' The QDBI field is 3 characters wide, but the result is produced at width 2 with "0" as
          ' the pad character.
          strct.RefDist = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
          strct.RefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
          strct.Code = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
          strct.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
          ' Like RefDist, this 3-character QDBI field is reduced to width 2.
          strct.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
          strct.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
          strct.TransCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
          strct.Acctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Acctclass))
          ' The 16-character QDBI amount carries two implied decimals and is converted to Double
          ' to match the HP branch.
          strct.Amount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Amount), 2))
          strct.Desc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Desc))
          strct.TransSeq = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TransSeq), 0))
          strct.ArFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ArFlag))
          strct.MiscFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlag))
          strct.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
          strct.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
          strct.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
        Else
          ' Only the HP layout has Filler, and only the QDBI layout has the audit fields. After
          ' this branch AuditDate stays at DateTime.MinValue, AuditId at Nothing and AuditTime at
          ' 0. After the QDBI branch, Filler stays Nothing.
          sHPInt = sHPInt.FromString(str)
          strct.RefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDist))
          strct.RefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYear))
          strct.Code = QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
          strct.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
          strct.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
          strct.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
          strct.TransCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.TransCode))
          strct.Acctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.Acctclass))
          ' S9(13)V9(02) COMP-3 packs 15 digits plus a sign nibble into 16 half-bytes, which is 8
          ' bytes. The 13 and 2 give the integer and decimal digit counts, so a stored 1234567
          ' reads back as 12345.67.
          strct.Amount = QSSHPNET.COMP3ToVar(New String(sHPInt.Amount), 13, 2)
          strct.Desc = QSSHPNET.HPStrToVBStr(New String(sHPInt.Desc))
          ' COMP S9(04) is a 2-byte binary field, so it is read as raw bytes, not as digit
          ' characters.
          strct.TransSeq = CInt(QSSHPNET.COMPToVar(New String(sHPInt.TransSeq), 0))
          strct.ArFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.ArFlag))
          strct.MiscFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlag))
          strct.Filler = QSSHPNET.HPStrToVBStr(New String(sHPInt.Filler))
        End If


        Return strct
      Catch ex As Exception
        ' MsgBox shows a modal dialog and waits before the throw runs. Callers then receive an
        ' ApplicationException whose message carries the original message and stack trace as text.
        MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
      End Try

    End Function
#Region "IMasterFileRetriever"
    'Implements the interface LorroZo.TELTANORNetBase.IMasterFileRetriever
    Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
      ' obj is not used; the record written out is this instance.
      Return AsString(DataFormatString)
    End Function
    'Implements the interface LorroZo.TELTANORNetBase.IMasterFileRetriever
    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
      ' The structure is returned boxed as IMasterfileRetriever, so callers get a copy.
      Return FromString(str, DataFormatString)
    End Function
#End Region
    ''' <summary>
    ''' This is the HP layout. Each Char array marshals as one byte per element, so the widths sum
    ''' to a 130-byte record: 2+2+2+6+2+2+2+40+8+30+2+1+1+30.
    ''' </summary>
    Private Structure HPStruct
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDist() As Char 'Display Name = REF-DIST PIC 9(02)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYear() As Char 'Display Name = REF-YEAR PIC 9(02)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char 'Display Name = CODE PIC X(02)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char 'Display Name = NO PIC 9(06)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char 'Display Name = DI-NO PIC 9(02)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char 'Display Name = YR-NO PIC X(02)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TransCode() As Char 'Display Name = TRANS-CODE PIC X(02)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass() As Char 'Display Name = ACCTCLASS PIC X(40)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount() As Char 'Display Name = AMOUNT PIC S9(13)V9(02) COMP-3
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char 'Display Name = DESC PIC X(30)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TransSeq() As Char 'Display Name = TRANS-SEQ PIC S9(04) COMP
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ArFlag() As Char 'Display Name = AR-FLAG PIC X(01)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag() As Char 'Display Name = MISC-FLAG PIC X(01)
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Filler() As Char 'Display Name = FILLER PIC X(30)

      Friend Function AsString() As String
        Try


          ' SizeOf follows the MarshalAs SizeConst values, not the current array lengths, so it is
          ' 130 here whatever the arrays hold.
          Dim tempSize As Integer = Marshal.SizeOf(Me)
          Dim tempBuffer(0 To Marshal.SizeOf(Me) - 1) As Byte
          Dim ptrTemp As IntPtr = Marshal.AllocHGlobal(tempSize)

          Try
            Marshal.StructureToPtr(Me, ptrTemp, True)
            Marshal.Copy(ptrTemp, tempBuffer, 0, tempSize)
            ' The unmanaged block is freed after Copy has moved all bytes into the managed
            ' buffer, or when marshalling throws.
          Finally
            Marshal.FreeHGlobal(ptrTemp)
          End Try
          Return ByteArrayToString(tempBuffer)
        Catch ex As Exception
          MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
          & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
          Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
          & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
        End Try

      End Function
      Friend Function FromString(ByVal str As String) As HPStruct
        Try

          Dim tempSize As Integer = Marshal.SizeOf(Me)
          ' The string goes through the system ANSI code page with a null terminator appended, and
          ' PtrToStructure reads SizeOf bytes from it. Shorter input is therefore first padded
          ' with spaces to 130 characters, one byte each, so every field is filled.
          Dim ptrTemp As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(tempSize)))
          Dim strTemp As HPStruct = CType(Marshal.PtrToStructure(ptrTemp, Me.GetType), HPStruct)
          Marshal.FreeHGlobal(ptrTemp)
          Return strTemp
        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
          & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
          Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
          & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
        End Try

      End Function
      ''' <summary>
      ''' Each byte becomes one character, so 130 bytes give a 130-character string. Chr maps values
      ''' 128 to 255 through the current ANSI code page.
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
        Try
          Dim intSize As Integer = Marshal.SizeOf(sHPInt)
          ' If there is no buffer, the result is a blank record of full structure size made of
          ' spaces.
          If byteArray Is Nothing Then
            Return New String(Space(1), intSize)
          Else

            Dim str As New StringBuilder()

            For Each b As Byte In byteArray
              str.Append(Chr(b))
            Next

            Return str.ToString()
          End If
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
          & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
          & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End Function
      ''' <summary>
      ''' UnicodeEncoding writes two bytes per character, so a 130-character record becomes 260
      ''' bytes. That is not the one-byte-per-character layout used by the marshalling.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          Dim enc As New System.Text.UnicodeEncoding()
          Return enc.GetBytes(str)

        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
          & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
          & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End Function


    End Structure

    ''' <summary>
    ''' This is the QDBI layout. The widths sum to 144 characters, and it has no YrNo, TransCode or
    ''' Filler fields.
    ''' </summary>
    Private Structure QDBIStruct
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist() As Char 'Display Name = REF-DIST
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear() As Char 'Display Name = REF-YEAR
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char 'Display Name = CODE
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char 'Display Name = NO
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char 'Display Name = DI-NO
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass() As Char 'Display Name = ACCTCLASS
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount() As Char 'Display Name = AMOUNT
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char 'Display Name = DESC
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TransSeq() As Char 'Display Name = TRANS-SEQ
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ArFlag() As Char 'Display Name = AR-FLAG
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag() As Char 'Display Name = MISC-FLAG
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char 'Display Name = AUDIT-DATE
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char 'Display Name = AUDIT-ID
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char 'Display Name = AUDIT-TIME

      Friend Function AsString() As String
        Try


          Dim tempSize As Integer = Marshal.SizeOf(Me)
          Dim tempBuffer(0 To Marshal.SizeOf(Me) - 1) As Byte
          Dim ptrTemp As IntPtr = Marshal.AllocHGlobal(tempSize)

          Try
            Marshal.StructureToPtr(Me, ptrTemp, True)
            Marshal.Copy(ptrTemp, tempBuffer, 0, tempSize)
          Finally
            Marshal.FreeHGlobal(ptrTemp)
          End Try
          Return ByteArrayToString(tempBuffer)
        Catch ex As Exception
          MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
          & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
          Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
          & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
        End Try

      End Function
      Friend Function FromString(ByVal str As String) As QDBIStruct
        Try

          Dim tempSize As Integer = Marshal.SizeOf(Me)
          ' The same rule applies as in the HP layout. A shorter string is first padded with
          ' spaces to 144 single-byte characters for PtrToStructure to fill every field.
          Dim ptrTemp As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(tempSize)))
          Dim strTemp As QDBIStruct = CType(Marshal.PtrToStructure(ptrTemp, Me.GetType), QDBIStruct)
          Marshal.FreeHGlobal(ptrTemp)
          Return strTemp
        Catch ex As Exception
          MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
          & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
          Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
          & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
        End Try

      End Function
      Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
        Try
          ' The shared QDBI field is used only for its marshalled size of 144.
          Dim intSize As Integer = Marshal.SizeOf(sQDBIInt)
          If byteArray Is Nothing Then
            Return New String(Space(1), intSize)
          Else

            Dim str As New StringBuilder()

            For Each b As Byte In byteArray
              str.Append(Chr(b))
            Next

            Return str.ToString()
          End If
        Catch ex As Exception
          MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
          & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
          & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End Function
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
        Try
          Dim enc As New System.Text.UnicodeEncoding()
          Return enc.GetBytes(str)

        Catch ex As Exception
          MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
          & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" _
          & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End Function

    End Structure
  End Structure

  Partial Public Structure D_GL_HEADER
    Implements IMasterfileRetriever
    'Used only for virtual field
    Dim Tag As Object
    ''' ExtraData is used only for transient data like results of consolidation
    ''' processing using this code when the data is returned programatically to 
    ''' the controller from a Model object.  This code here only defines ExtraData,
    ''' it does not PUT anything into it. ExtraData is set in the 3GL code in the main 
    ''' class under the _Retrieve and (if Model) _PopulateHostData functions 
    ''' 
    ''' It is built here rather than in IMasterFileRetriever because only the
    ''' procedure/query pattern classes will use it and it would be cumbersome
    ''' to define an extra field in the microflows for every Retrieve procedure 
    ''' that built a Mode object that needed to store transient data.  
    Public ExtraData As Dictionary(Of String, Object)

    Public IsDirty As Boolean
    'This is for the reference leg and log-structured files. RefDist = the current
    '2-digit district number of the workstation
    Dim RefDist As String
    'Ref-Year is last two-digits of the current year of the workstation
    'Note: Year is year of the item, not last two digits
    Dim RefYear As String
    'These are all part of the key
    Dim Code As String 'Display Name = CODE
    Dim No As String 'Display Name = NO
    'These WILL be a part of a key triad if it has a yrno key
    Dim Dist As String 'Display Name = DIST
    Dim Year As String 'Display Name = YEAR
    'This is not created by the data dictionary
    Dim TransCode As String
    'These are not part of any key('s)
    Dim DateStamp As System.DateTime 'Display Name = YYYYMMDD
    Dim Desc As String 'Display Name = DESC
    Dim AppDate As System.DateTime 'Display Name = APP-DATE
    Dim AppOprId As String 'Display Name = APP-OPR-ID
    Dim AppTime As Integer 'Display Name - APP-TIME PIC S9(07)
    Dim AuditDate As System.DateTime 'Used only in databases that have this element
    Dim AuditId As String 'Used only in databases that have this element
    Dim AuditTime As Integer 'Used only in databases that have this element

    Private Shared sHPInt As HPStruct = Nothing
    Private Shared sQDBIInt As QDBIStruct = Nothing
    ''' <summary>
    ''' A VB structure cannot declare a parameterless Sub New, so a dummy argument is needed to run
    ''' this initialisation. A header created with default values keeps Tag and ExtraData as
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal dummy As String)

      'Used only to ensure that Dictionaries and Keyed Collections get isntantiated
      Tag = New Object

      'This dictionary is used for transient data like results of consolidation
      ExtraData = New Dictionary(Of String, Object)

    End Sub
    ''' <summary>
    ''' The name is trimmed and upper-cased before the comparison. "qdbi" or " QDBI" therefore
    ''' returns the QDBI size, which matches how FromString picks its layout.
    ''' </summary>
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
      If Trim(UCase(DataFormatString)) = "QDBI" Then
        Try
          ' This measures the header's own QDBI layout, not the detail one.
          Return Marshal.SizeOf(sQDBIInt)
        Catch ex As Exception
          MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_GL_HEADER.  message>" _
          & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_GL_HEADER.  message>" _
          & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      Else
        Try
          ' This measures the header's own HP layout.
          Return Marshal.SizeOf(sHPInt)
        Catch ex As Exception
          MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_GL_HEADER.  message>" _
          & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_GL_HEADER.  message>" _
          & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try

      End If
    End Function

  End Structure

#End Region


End Class
