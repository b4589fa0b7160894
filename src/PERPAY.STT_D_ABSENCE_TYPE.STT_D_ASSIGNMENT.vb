Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.Databases.SECURE
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY


   Partial Public Structure STT_D_ABSENCE_TYPE
      Implements IMasterfileRetriever    'Replaces the IOStruct used to do the  AsString and FromString manually

                                                 '                                                                                                            Decimal Positions 2

      'Used to convert to string
      <StructLayout(LayoutKind.Sequential, Charset:=CharSet.Ansi, Pack:=1)>
      Private Structure HPStruct   'Used to represent the file with no extra data.  This is to be  used in the FromString and AsString functions only.
         ''' <summary>
         ''' Sequential layout with Pack 1 and Ansi chars makes each Char one byte. This record is
         ''' 2+2+2+2+24+4+4+4+4 = 48 bytes, at offsets 0,2,4,6,8,32,36,40,44. Reordering or resizing
         ''' any field moves every field after it.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StatSttDiNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StatSttType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StatTeltanorDiNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StatTeltanorType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend StatAbsSttDesc() As Char
         ''' <summary>
         ''' The 5 digit rate is packed into 4 bytes in this layout.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StatAbsTypeRate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StatAuditId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StatAuditDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StatAuditTime() As Char

         Friend Function AsString() As String
            Try
               ' This is the unmanaged size of the record (48), not the managed size of the
               ' structure.
               Dim ByteLen As Integer = Marshal.SizeOf(Me)
               Dim bytearr(Marshal.SizeOf(Me) - 1) As Byte
               Dim ptr As IntPtr
               ptr = Marshal.AllocHGlobal(ByteLen)
               Try
                  Marshal.StructureToPtr(Me, ptr, True)
                  Marshal.Copy(ptr, bytearr, 0, ByteLen)
               Finally
                  Marshal.FreeHGlobal(ptr)
               End Try
               ' Each byte becomes one char through Chr, so the string length equals the record
               ' length, 48 here. Bytes above 127 map through the ANSI code page, as packed
               ' numeric bytes can.
               AsString = ByteArrayToString(bytearr)
            Catch ex As Exception
               MsgBox("Error in Internal AsString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         Friend Function FromString(ByVal str As String) As STT_D_ABSENCE_TYPE.HPStruct

            Try
               Dim structSize As Integer = Marshal.SizeOf(Me)

               ' StringToHGlobalAnsi copies str as ANSI bytes plus a terminator, and
               ' PtrToStructure then reads a full 48 bytes, so a shorter str is first padded
               ' with spaces to 48 characters.
               Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
               ' A new struct is returned and this one is left as it was, so callers must use the
               ' result.
               Dim retStruct As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()),
                                             HPStruct)
               Marshal.FreeHGlobal(ptr)

               Return retStruct
            Catch ex As Exception
               MsgBox("Error in Internal FromString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
               ' sHPInt is read only for its marshaled size.
               Dim byteArrayLen As Integer = Marshal.SizeOf(sHPInt)
               If byteArray Is Nothing Then
                  ' A Nothing array yields spaces the length of the record, e.g. 48 spaces.
                  Return New String(CChar(Space(1)), byteArrayLen)
               End If
               Dim sb As New Text.StringBuilder
               For Each b As Byte In byteArray
                  sb.Append(Chr(b))
               Next
               Return sb.ToString
            Catch ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function 'ByteArrayToString
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
               Dim enc As New Text.UnicodeEncoding
               Return enc.GetBytes(str)
            Catch ex As Exception
               MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function 'StringToByteArray
      End Structure 'HPstruct

      'Used to convert with no extra data
      <StructLayout(LayoutKind.Sequential, Charset:=CharSet.Ansi, Pack:=1)>
      Private Structure QDBIStruct   'Used to represent the file with no extra data.  This is to be used in the FromQDBIString and AsQDBIString functions only.
         ''' <summary>
         ''' The QDBI record is 3+2+2+24+8+8+8+8 = 63 bytes, at offsets 0,3,5,7,31,39,47,55. It has
         ''' no StatTeltanorDiNo slot, and its district number is 3 wide instead of 2.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend StatSttDiNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StatSttType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StatTeltanorType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend StatAbsSttDesc() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend StatAbsTypeRate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend StatAuditId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend StatAuditDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend StatAuditTime() As Char

         Friend Function AsString() As String
            Try
               Dim ByteLen As Integer = Marshal.SizeOf(Me)
               Dim bytearr(Marshal.SizeOf(Me) - 1) As Byte
               Dim ptr As IntPtr
               ptr = Marshal.AllocHGlobal(ByteLen)
               Try
                  Marshal.StructureToPtr(Me, ptr, True)
                  Marshal.Copy(ptr, bytearr, 0, ByteLen)
               Finally
                  Marshal.FreeHGlobal(ptr)
               End Try
               AsString = ByteArrayToString(bytearr)
            Catch ex As Exception
               MsgBox("Error in Internal AsString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         Friend Function FromString(ByVal str As String) As STT_D_ABSENCE_TYPE.QDBIStruct

            Try
               Dim structSize As Integer = Marshal.SizeOf(Me)

               ' PtrToStructure reads 63 bytes here, so a shorter str is first padded with
               ' spaces to 63 characters.
               Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
               Dim retStruct As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()),
                                                QDBIStruct)
               Marshal.FreeHGlobal(ptr)

               Return retStruct
            Catch ex As Exception
               MsgBox("Error in Internal FromString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
               ' The empty-array fallback is 63 spaces, the QDBI record length.
               Dim byteArrayLen As Integer = Marshal.SizeOf(sQDBIInt)
               If byteArray Is Nothing Then
                  Return New String(CChar(Space(1)), byteArrayLen)
               End If
               Dim sb As New Text.StringBuilder
               For Each b As Byte In byteArray
                  sb.Append(Chr(b))
               Next
               Return sb.ToString
            Catch ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function 'ByteArrayToString
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
               Dim enc As New Text.UnicodeEncoding
               Return enc.GetBytes(str)
            Catch ex As Exception
               MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function 'StringToByteArray
      End Structure   'QDBIStruct

      Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
         ' Any value other than QDBI after trimming and uppercasing, including a blank one,
         ' selects the HP layout.
         Dim DataFormat As String = Trim(UCase((DataFormatString)))
         If DataFormat = "QDBI" Then
            Try
               With sQDBIInt
                  ' A Nothing field is written as spaces of the field width, so the record keeps
                  ' its fixed length either way.
                  If StatSttDiNo IsNot Nothing Then
                     ' The district number is padded to 3 and filled with "0" for QDBI. FromString
                     ' deflates it back to 2, so both sides must keep the same width and fill.
                     .StatSttDiNo = QSSHPNET.InflateString(StatSttDiNo.PadRight(3, " "c), 3, "0", False)
                  Else
                     .StatSttDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                  End If
                  If StatSttType IsNot Nothing Then
                     .StatSttType = QSSHPNET.VBStrToHPStr(StatSttType.PadRight(2, " "c), 2)
                  Else
                     .StatSttType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                  End If
                  If StatTeltanorType IsNot Nothing Then
                     .StatTeltanorType = QSSHPNET.VBStrToHPStr(StatTeltanorType.PadRight(2, " "c), 2)
                  Else
                     .StatTeltanorType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                  End If
                  If StatAbsSttDesc IsNot Nothing Then
                     .StatAbsSttDesc = QSSHPNET.VBStrToHPStr(StatAbsSttDesc.PadRight(24, " "c), 24)
                  Else
                     .StatAbsSttDesc = QSSHPNET.VBStrToHPStr(Space(24), 24)
                  End If
                  ' The rate goes out with 5 digits, 2 of them decimals, into an 8-char field,
                  ' e.g. 123.45.
                  .StatAbsTypeRate = QSSHPNET.VarToQDBISignedNum(StatAbsTypeRate, 5, 2)
                  If StatAuditId IsNot Nothing Then
                     ' AuditId is 8 wide in QDBI but 4 wide in the HP layout. PadRight never
                     ' shortens, so a longer value reaches VBStrToHPStr at full length.
                     .StatAuditId = QSSHPNET.VBStrToHPStr(StatAuditId.PadRight(8, " "c), 8)
                  Else
                     .StatAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                  End If
                  ' The date is written as an unsigned number in QDBI and as COMP in the HP
                  ' layout, and each FromString branch reads it back with the matching converter.
                  .StatAuditDate = QSSHPNET.VBDateToHPUnsignedNum(StatAuditDate)
                  .StatAuditTime = QSSHPNET.VarToHPUnsignedNum(StatAuditTime, 8, 0)
               End With
               ' The shared record is turned into text at once, so later calls that overwrite it
               ' do not change the returned string.
               Return sQDBIInt.AsString
            Catch ex As Exception
               ' Every layer shows its own message box before rethrowing. An inner failure
               ' therefore shows one box there and another here, and the inner text is nested in
               ' this message.
               MsgBox("Error in public AsString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         Else
            Try
               With sHPInt
                  If StatSttDiNo IsNot Nothing Then
                     .StatSttDiNo = QSSHPNET.VBStrToHPStr(StatSttDiNo.PadRight(2, " "c), 2)
                  Else
                     .StatSttDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                  End If
                  If StatSttType IsNot Nothing Then
                     .StatSttType = QSSHPNET.VBStrToHPStr(StatSttType.PadRight(2, " "c), 2)
                  Else
                     .StatSttType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                  End If
                  If StatTeltanorDiNo IsNot Nothing Then
                     .StatTeltanorDiNo = QSSHPNET.VBStrToHPStr(StatTeltanorDiNo.PadRight(2, " "c), 2)
                  Else
                     .StatTeltanorDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                  End If
                  If StatTeltanorType IsNot Nothing Then
                     .StatTeltanorType = QSSHPNET.VBStrToHPStr(StatTeltanorType.PadRight(2, " "c), 2)
                  Else
                     .StatTeltanorType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                  End If
                  If StatAbsSttDesc IsNot Nothing Then
                     .StatAbsSttDesc = QSSHPNET.VBStrToHPStr(StatAbsSttDesc.PadRight(24, " "c), 24)
                  Else
                     .StatAbsSttDesc = QSSHPNET.VBStrToHPStr(Space(24), 24)
                  End If
                  ' The same 5 digit, 2 decimal rate is packed into the 4-char HP field.
                  .StatAbsTypeRate = QSSHPNET.VarToCOMP3(StatAbsTypeRate, 5, 2)
                  If StatAuditId IsNot Nothing Then
                     .StatAuditId = QSSHPNET.VBStrToHPStr(StatAuditId.PadRight(4, " "c), 4)
                  Else
                     .StatAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                  End If
                  .StatAuditDate = QSSHPNET.VBDateToCOMP(StatAuditDate)
                  ' The time uses 8 digits and 0 decimals but lands in a 4-char field.
                  .StatAuditTime = QSSHPNET.VarToCOMP(StatAuditTime, 8, 0)
               End With
               Return sHPInt.AsString
            Catch ex As Exception
               MsgBox("Error in public AsString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End If
      End Function

      Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As STT_D_ABSENCE_TYPE
         Try
            ' Results go into a new value, and the fields of this instance are never changed by a
            ' read.
            Dim retVal As New STT_D_ABSENCE_TYPE(Nothing)
            Dim DataFormat As String = Trim(UCase((DataFormatString)))
            If DataFormat = "QDBI" Then
               ' The result replaces the shared scratch record before its fields are copied out.
               sQDBIInt = sQDBIInt.FromString(str)
               With retVal
                  ' This reverses the InflateString in AsString: the 3-char QDBI value goes back
                  ' to a 2-char district number, using the same "0" fill.
                  .StatSttDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.StatSttDiNo), 2, "0", True)
                  .StatSttType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StatSttType))
                  ' The QDBI record carries no StatTeltanorDiNo, so it takes the 2-char
                  ' StatSttDiNo just read.
                  .StatTeltanorDiNo = .StatSttDiNo
                  .StatTeltanorType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StatTeltanorType))
                  .StatAbsSttDesc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StatAbsSttDesc))
                  ' Only the decimal count is given on read, 2 here, to match the 5,2 used when
                  ' writing.
                  .StatAbsTypeRate = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.StatAbsTypeRate), 2)
                  .StatAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.StatAuditId))
                  .StatAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.StatAuditDate))
                  .StatAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.StatAuditTime), 0)
               End With
            Else
               sHPInt = sHPInt.FromString(str)
               With retVal
                  .StatSttDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.StatSttDiNo))
                  .StatSttType = QSSHPNET.HPStrToVBStr(New String(sHPInt.StatSttType))
                  .StatTeltanorDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.StatTeltanorDiNo))
                  .StatTeltanorType = QSSHPNET.HPStrToVBStr(New String(sHPInt.StatTeltanorType))
                  .StatAbsSttDesc = QSSHPNET.HPStrToVBStr(New String(sHPInt.StatAbsSttDesc))
                  .StatAbsTypeRate = QSSHPNET.COMP3ToVar(New String(sHPInt.StatAbsTypeRate), 5, 2)
                  .StatAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.StatAuditId))
                  .StatAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.StatAuditDate))
                  .StatAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.StatAuditTime), 0)
               End With
            End If
            Return retVal

         Catch ex As Exception
            MsgBox("Error in Public FromString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>STT_D_ABSENCE_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
         End Try
      End Function

      ''' <summary>
      ''' Converts this instance. obj is not read.
      ''' </summary>
      Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
         Return AsString(DataFormatString)
      End Function

      ''' <summary>
      ''' Returns a new STT_D_ABSENCE_TYPE boxed as the interface, and this instance stays
      ''' unchanged.
      ''' </summary>
      Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
         Return FromString(str, DataFormatString)
      End Function
   End Structure 'STT_D_ABSENCE_TYPE
   Partial Public Structure STT_D_ASSIGNMENT
      Implements IMasterfileRetriever

      ''' <summary>
      ''' Tag and ExtraData stay Nothing unless the value is built through New(dummy). A
      ''' default-declared structure has neither.
      ''' </summary>
      Public Tag As Object
      Public ExtraData As Dictionary(Of String, Object)

      Public IsDirty As Boolean

      Public StasSsdDiNo As String                 'HP Field Name=STT-DI-NO,       Type=X,  Size=2,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=1,    ConvType=NONE
      Public StasSsdSsn0 As Integer                'HP Field Name=STT-SSN-0,       Type=9,  Size=1,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=3,    ConvType=NONE
      Public StasSsdSsn As Integer                 'HP Field Name=STT-SSN,         Type=9,  Size=9,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=4,    ConvType=NONE
      Public StasSsdDate As Date
      Public StasSubDiNo As String                 'HP Field Name=STS-DI-NO,       Type=X,  Size=2,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=13,   ConvType=NONE
      Public StasSubSsn0 As Integer                'HP Field Name=STS-SSN-0,       Type=9,  Size=1,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=15,   ConvType=NONE
      Public StasSubSsn As Integer                 'HP Field Name=STS-SSN,         Type=9,  Size=9,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=16,   ConvType=NONE
      Public StasSubFy As String                 'HP Field Name=STS-FY,          Type=X,  Size=2,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=25,   ConvType=NONE
      Public StasTchrDiNo As String                'HP Field Name=STT-DI-NO,       Type=X,  Size=2,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=1,    ConvType=NONE
      Public StasTchrSsn0 As Integer               'HP Field Name=STT-SSN-0,       Type=9,  Size=1,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=3,    ConvType=NONE
      Public StasTchrSsn As Integer                'HP Field Name=STT-SSN,         Type=9,  Size=9,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=4,    ConvType=NONE
      Public StasTchrFy As String                'HP Field Name=STT-FY,          Type=X,  Size=2,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=25,   ConvType=NONE

      Public StasAssignDate As Date                'HP Field Name=ASSIGN-DATE,     Type=S9, Size=5,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=27,   ConvType=DATE8
      Public StasDiNo As String                    'HP Field Name=STAS-DI-NO,      Type=X,  Size=2,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=31,   ConvType=NONE
      Public StasYrNo As String                    'HP Field Name=STAS-YR-NO,      Type=X,  Size=1,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=33,   ConvType=NONE
      Public StasSeq As String                     'HP Field Name=STAS-SEQ,        Type=9,  Size=1,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=34,   ConvType=NONE
      Public StasSchoolCode As String              'HP Field Name=SCHOOL-CODE,     Type=X,  Size=4,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=35,   ConvType=NONE
      Public StasTeacherName As String             'HP Field Name=TEACHER-NAME,    Type=X,  Size=30,  Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=39,   ConvType=NONE
      Public StasSubjectGrade As String            'HP Field Name=SUBJECT-GRADE,   Type=X,  Size=31,  Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=69,   ConvType=NONE
      Public StasPseudo As String                  'HP Field Name=STAS-PSEUDO,     Type=X,  Size=1,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=100,  ConvType=NONE

      Public StasSatDiNo As String                 'HP Field Name=STAT-DI-NO,      Type=X,  Size=2,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=101,  ConvType=NONE
      Public StasSatType As String                 'HP Field Name=STAT-TYPE,       Type=X,  Size=2,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=103,  ConvType=NONE
      ''' <summary>
      ''' 3 digits with 1 decimal, e.g. 12.5.
      ''' </summary>
      Public StasAssignDay As Double               'HP Field Name=ASSIGN-DAY,      Type=9,  Size=3,   Dec=1,  Value="",  Occurs=0,  Prefix="STAS",  Column=105,  ConvType=NONE
      Public StasAssignPeriod As String            'HP Field Name=ASSIGN-PERIOD,   Type=X,  Size=2,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=108,  ConvType=NONE
      ''' <summary>
      ''' 5 digits with 2 decimals, up to 999.99.
      ''' </summary>
      Public StasAssignRate As Double              'HP Field Name=ASSIGN-RATE,     Type=9,  Size=5,   Dec=2,  Value="",  Occurs=0,  Prefix="STAS",  Column=110,  ConvType=NONE
      Public StasActiveFlag As String              'HP Field Name=ACTIVE-FLAG,     Type=X,  Size=1,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=114,  ConvType=NONE
      Public StasOrigLocType As String             'HP Field Name=ORIG-LOC-TYPE,   Type=X,  Size=1,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=115,  ConvType=NONE
      Public StasCurrLocType As String             'HP Field Name=CURR-LOC-TYPE,   Type=X,  Size=1,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=116,  ConvType=NONE
      Public StasRfu As String                     'HP Field Name=RFU,             Type=X,  Size=1,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=117,  ConvType=NONE
      Public StasAuditId As String                 'HP Field Name=AUDIT-ID,        Type=X,  Size=4,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=118,  ConvType=NONE
      Public StasAuditDate As Date                 'HP Field Name=AUDIT-DATE,      Type=S9, Size=5,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=122,  ConvType=DATE8
      Public StasAuditTime As Integer              'HP Field Name=AUDIT-TIME,      Type=9,  Size=4,   Dec=0,  Value="",  Occurs=0,  Prefix="STAS",  Column=126,  ConvType=NONE

      ''' <summary>
      ''' Shared scratch records, reused by every instance.
      ''' </summary>
      Private Shared sHPInt As HPStruct = New HPStruct
      Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

      ''' <summary>
      ''' dummy is never read. It exists because a Structure cannot declare a parameterless Sub New.
      ''' </summary>
      Public Sub New(dummy As String)
         Tag = New Object
         ExtraData = New Dictionary(Of String, Object)
      End Sub 'new


   End Structure 'STT_D_ASSIGNMENT

End Class 'PERPAY
