#Region "Imports statements"
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text
#End Region

Partial Public Class GLDSYS
#Region "Global System Database"


   ' M_ODOMETER.MPE
   ' Master file structure for odometer master.
   Partial Public Structure M_ODOMETER
      Implements IMasterfileRetriever

      Public DiNo As String
      Public YrNo As String
      Public Kind As String
      Public NextNo As String
      Public AuditDate As DateTime
      Public AuditTime As Integer
      Public AuditId As String
      Private Shared sHPInt As HPStruct
      Private Shared sQDBIInt As QDBIStruct

      '--------------------------------------------------------------------------------------
      '                         Structures used for conversion between HP and .NET          '
      '--------------------------------------------------------------------------------------
      <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1, Size:=0)>
      Private Structure HPStruct

         ''' <summary>
         ''' The HP record is 2+2+6+6+4+4+4 = 28 characters. Changing any SizeConst changes the
         ''' record length and shifts every field after it.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend DiNo() As Char


         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
         Friend YrNo() As Char


         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
         Friend Kind() As Char


         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
         Friend NextNo() As Char


         ''' <summary>
         ''' These 4 characters hold the value produced by VBDateToCOMP, not a readable date, so the
         ''' field must not be padded or trimmed as text.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend AuditDate() As Char


         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend AuditTime() As Char


         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend AuditId() As Char

         '  Converts structure to string for output       
         '
         '    Returns   > String representing HPStruct
         '
         '    Notes > Used for producing printable output for data displays
         '
         Friend Function AsString() As String
            Try
               Dim Size As Integer = Marshal.SizeOf(Me)
               Dim arr(Marshal.SizeOf(Me) - 1) As Byte
               Dim ptr As IntPtr = Marshal.AllocHGlobal(Size)

               Try
                  Marshal.StructureToPtr(Me, ptr, True)
                  Marshal.Copy(ptr, arr, 0, Size)
               Finally
                  Marshal.FreeHGlobal(ptr)
               End Try
               Return ByteArrayToString(arr)
            Catch e As Exception
               ' The dialog blocks the caller until it is dismissed. The wrapped exception then
               ' carries the original message and stack trace as text only, with no
               ' InnerException.
               MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_ODOMETER.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
               Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_ODOMETER.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
            End Try
         End Function

         ' Create structure to holds characters read from or written to a disk file 
         '
         '   Parameters:
         '              str       -  characters read from or written to a disk file 
         '
         '    Notes:
         '           Used by application level code. 
         '
         Friend Function FromString(ByVal str As String) As HPStruct
            Try
               Dim Size As Integer = Marshal.SizeOf(Me)
               ' StringToHGlobalAnsi copies the string into unmanaged memory. PtrToStructure then
               ' reads the full marshalled size (28 here) from that buffer, so a shorter input is
               ' first padded with spaces to that many characters.
               Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
               Dim result As HPStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
               ' Freeing is only possible here because PtrToStructure has already copied the
               ' arrays into managed Char arrays.
               Marshal.FreeHGlobal(ptr)
               Return result
            Catch e As Exception
               MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_ODOMETER.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
               Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_ODOMETER.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
            End Try
         End Function
         '  Converts byte array to String
         '
         '    Parameters
         '              byteArray  - A byte[] array to convert to a String
         '    Returns
         '              a string has been converted from a byte[] array
         '
         '    Notes     
         '            It is mainly used in AsString method.
         '
         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
               ' Size is only needed for the Nothing case, which returns a blank record of the
               ' full 28 characters.
               Dim Size As Integer = Marshal.SizeOf(sHPInt)

               If byteArray Is Nothing Then
                  Return New [String](CChar(Space(1)), Size)
               End If

               Dim sbStr As New StringBuilder()
               Dim bytes As Byte() = byteArray


               For Each b As Byte In bytes
                  ' Chr maps each byte through the current ANSI code page, one character per byte,
                  ' so the result has exactly as many characters as the structure has bytes.
                  sbStr.Append(Chr(b))
               Next

               Return sbStr.ToString()
            Catch e As Exception
               MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_ODOMETER.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
               Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_ODOMETER.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
            End Try
         End Function


         '  Converts String to byte array 
         '
         '    Parameters
         '              str  - The String to be converted
         '
         '    Returns
         '              string converted to byte array
         '
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
               Dim enc As UnicodeEncoding = New UnicodeEncoding()
               ' UnicodeEncoding writes two bytes per character, little-endian, with no byte-order
               ' mark. A 28-character record becomes 56 bytes, unlike the one-byte-per-character
               ' layout above.
               Return enc.GetBytes(str)
            Catch e As Exception
               MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_ODOMETER.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
               Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_ODOMETER.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
            End Try
         End Function

      End Structure

#Region "QDBI ONLY"
      ''' <summary>
      ''' Pack:=1 with CharSet.Ansi means each Char marshals as one byte with no padding between
      ''' arrays, so the record size is the plain sum of the SizeConst values.
      ''' </summary>
      <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1, Size:=0)>
      Private Structure QDBIStruct

         ''' <summary>
         ''' The QDBI record is 3+4+6+6+8+8+8 = 43 characters. DiNo, YrNo and AuditId are wider here
         ''' than in the HP layout (2, 2 and 4), and the two audit numbers take 8 each.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
         Friend DiNo() As Char


         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
         Friend YrNo() As Char


         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
         Friend Kind() As Char


         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
         Friend NextNo() As Char

         ' << MASTER FILE VALUES  >>***WARNING***
         ' Marked as date value***************

         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend AuditDate() As Char


         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend AuditTime() As Char


         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
         Friend AuditId() As Char

         '  Converts structure to string for output       
         '
         '    Returns   > String representing QDBIStruct
         '
         '    Notes > Used for producing printable output for data displays
         '
         Friend Function AsString() As String
            Try
               Dim Size As Integer = Marshal.SizeOf(Me)
               Dim arr(Marshal.SizeOf(Me) - 1) As Byte
               Dim ptr As IntPtr = Marshal.AllocHGlobal(Size)

               Try
                  Marshal.StructureToPtr(Me, ptr, True)
                  Marshal.Copy(ptr, arr, 0, Size)
               Finally
                  Marshal.FreeHGlobal(ptr)
               End Try
               Return ByteArrayToString(arr)
            Catch e As Exception
               MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_ODOMETER.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
               Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_ODOMETER.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
            End Try
         End Function

         ' Create structure to holds characters read from or written to a QDBI Master file 
         '
         '   Parameters:
         '              str       -  characters read from or written to a QDBI Master file 
         '
         '    Notes:
         '           Used by application level code. 
         '
         Friend Function FromString(ByVal str As String) As QDBIStruct
            Try
               Dim Size As Integer = Marshal.SizeOf(Me)
               Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
               Dim result As QDBIStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
               Marshal.FreeHGlobal(ptr)
               Return result
            Catch e As Exception
               MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_ODOMETER.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
               Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_ODOMETER.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
            End Try
         End Function
         '  Converts byte array to String
         '
         '    Parameters
         '              byteArray  - A byte[] array to convert to a String
         '    Returns
         '              a string has been converted from a byte[] array
         '
         '    Notes     
         '            It is mainly used in AsString method.
         '
         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
               ' Only used when byteArray is Nothing: the result is 43 spaces, the QDBI record
               ' width.
               Dim Size As Integer = Marshal.SizeOf(sQDBIInt)

               If byteArray Is Nothing Then
                  Return New [String](CChar(Space(1)), Size)
               End If

               Dim sbStr As New StringBuilder()
               Dim bytes As Byte() = byteArray


               For Each b As Byte In bytes
                  sbStr.Append(Chr(b))
               Next

               Return sbStr.ToString()
            Catch e As Exception
               MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_ODOMETER.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
               Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_ODOMETER.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
            End Try
         End Function


         '  Converts String to byte array 
         '
         '    Parameters
         '              str  - The String to be converted
         '
         '    Returns
         '              string converted to byte array
         '
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
               Dim enc As UnicodeEncoding = New UnicodeEncoding()
               Return enc.GetBytes(str)
            Catch e As Exception
               MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_ODOMETER.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
               Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_ODOMETER.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
            End Try
         End Function

      End Structure
#End Region

      '  converts this structure to a String for file I/O
      '
      '     Parameters:
      '   DataFormatString  - string representing the format used "MPE" or "QDBI".
      '
      '    Attributes    - application level code
      '
      '
      Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
         Dim s As String
         ' The comparison ignores case and surrounding spaces, so " qdbi " selects QDBI. Every
         ' other value, including "MPE" or empty, takes the HP layout.
         Dim lsDFS As String = Trim(UCase(DataFormatString))
         If lsDFS = "QDBI" Then
            Try

               ' sQDBIInt is Shared, so this buffer is common to every M_ODOMETER. Each field is
               ' reassigned below before serializing, so nothing from a previous record is carried
               ' into the output.
               With sQDBIInt

                  '<<NOTES>>
                  If (Not Me.DiNo Is Nothing) Then
                     '<DlmAfter>
                     ' << MASTER FILE VALUES  >>
                     .DiNo = (QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False))
                  Else 'string is null so use spaces
                     ' A Nothing DiNo is replaced by spaces of the field width, so the record
                     ' keeps its length. The same rule applies to every string field below.
                     .DiNo = (QSSHPNET.InflateString(Space(3), 3, "0", False))
                  End If
                  '<Dt>
                  If (Not Me.YrNo Is Nothing) Then
                     '<DlmAfter>
                     ' << MASTER FILE VALUES  >>
                     .YrNo = (QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX"))
                  Else 'string is null so use spaces
                     .YrNo = (QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"))
                  End If
                  '<HS>
                  If (Not Me.Kind Is Nothing) Then
                     '<DlmAfter>
                     ' << MASTER FILE VALUES  >>
                     .Kind = (QSSHPNET.VBStrToHPStr(Kind.PadRight(6), 6))
                  Else 'string is null so use spaces
                     .Kind = (QSSHPNET.VBStrToHPStr(Space(6), 6))
                  End If
                  '<HS>
                  If (Not Me.NextNo Is Nothing) Then
                     '<DlmAfter>
                     ' << MASTER FILE VALUES  >>
                     .NextNo = (QSSHPNET.VBStrToHPStr(NextNo.PadRight(6), 6))
                  Else 'string is null so use spaces
                     .NextNo = (QSSHPNET.VBStrToHPStr(Space(6), 6))
                  End If
                  '<HU>
                  .AuditDate = (QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate))

                  '<HU>
                  .AuditTime = (QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8, 0))
                  '<HS>
                  If (Not Me.AuditId Is Nothing) Then
                     '<DlmAfter>
                     ' << MASTER FILE VALUES  >>
                     .AuditId = (QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8))
                  Else 'string is null so use spaces
                     ' AuditId is 8 characters in the QDBI layout and 4 in the HP layout (407). A
                     ' value longer than 4 that fits the QDBI field is not in the same position in
                     ' both formats.
                     .AuditId = (QSSHPNET.VBStrToHPStr(Space(8), 8))
                  End If

                  ' Serializes the whole 43-character record from the shared buffer just filled.
                  s = sQDBIInt.AsString()
               End With

            Catch ex As Exception
               MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_ODOMETER.  message>" & ex.Message.ToString + "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_ODOMETER.  message>" & ex.Message.ToString + "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         Else
            Try
               ' sHPInt is likewise shared by every M_ODOMETER, and every field is reassigned
               ' before serializing.
               With sHPInt
                  '<NOTES>
                  If (Not Me.DiNo Is Nothing) Then
                     '<DlmAfter>
                     ' << MASTER FILE VALUES  >>
                     .DiNo = (QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2))
                  Else 'string is null so use spaces
                     .DiNo = (QSSHPNET.VBStrToHPStr(Space(2), 2))
                  End If
                  '<Dt>
                  If (Not Me.YrNo Is Nothing) Then
                     '<DlmAfter>
                     ' << MASTER FILE VALUES  >>
                     .YrNo = (QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2))
                  Else 'string is null so use spaces
                     .YrNo = (QSSHPNET.VBStrToHPStr(Space(2), 2))
                  End If
                  '<HS>
                  If (Not Me.Kind Is Nothing) Then
                     '<DlmAfter>
                     ' << MASTER FILE VALUES  >>
                     .Kind = (QSSHPNET.VBStrToHPStr(Kind.PadRight(6), 6))
                  Else 'string is null so use spaces
                     .Kind = (QSSHPNET.VBStrToHPStr(Space(6), 6))
                  End If
                  '<HS>
                  If (Not Me.NextNo Is Nothing) Then
                     '<DlmAfter>
                     ' << MASTER FILE VALUES  >>
                     .NextNo = (QSSHPNET.VBStrToHPStr(NextNo.PadRight(6), 6))
                  Else 'string is null so use spaces
                     .NextNo = (QSSHPNET.VBStrToHPStr(Space(6), 6))
                  End If
                  '<HU>
                  .AuditDate = (QSSHPNET.VBDateToCOMP(Me.AuditDate))

                  '<HU>
                  .AuditTime = (QSSHPNET.VarToCOMP(Me.AuditTime, 8, 0))
                  '<HS>
                  If (Not Me.AuditId Is Nothing) Then
                     '<DlmAfter>
                     ' << MASTER FILE VALUES  >>
                     .AuditId = (QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4))
                  Else 'string is null so use spaces
                     .AuditId = (QSSHPNET.VBStrToHPStr(Space(4), 4))
                  End If

                  ' Produces the 28-character HP record.
                  s = sHPInt.AsString()
               End With

            Catch ex As Exception
               MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_ODOMETER.  message>" & ex.Message.ToString + "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_ODOMETER.  message>" & ex.Message.ToString + "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End If
         ' s is always assigned on return, because every failure path above rethrows.
         Return s
      End Function
      ' converts this structure from a master file string
      '
      '   Parameters:
      '   str               - Drawn from Master file  
      '   DataFormatString  - string representing the format used "MPE" or "QDBI".
      '
      Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_ODOMETER

         Try
            Dim retStruct As New M_ODOMETER(Nothing)
            Dim lsDFS As String = Trim(UCase(DataFormatString))

            If lsDFS = "QDBI" Then

               ' Parsing overwrites the shared buffer, including whatever the last AsString call
               ' left in it.
               sQDBIInt = sQDBIInt.FromString(str)
               With sQDBIInt
                  ' Reads the 3-character QDBI field with a target width of 2, the HP width of
                  ' DiNo that callers see.
                  retStruct.DiNo = (QSSHPNET.DeflateString(New String(.DiNo), 2, "0", True))
                  retStruct.YrNo = (QSSHPNET.QDBIYearToVBStr(New String(.YrNo), "XX"))
                  retStruct.Kind = (QSSHPNET.HPStrToVBStr(New String(.Kind)))
                  retStruct.NextNo = (QSSHPNET.HPStrToVBStr(New String(.NextNo)))
                  retStruct.AuditDate = (QSSHPNET.HPUnsignedNumToVBDate(New String(.AuditDate)))
                  ' CInt raises OverflowException for values outside the Int32 range, and the
                  ' Catch below rewraps that as an ApplicationException.
                  retStruct.AuditTime = (CInt(QSSHPNET.HPUnsignedNumToVar(New String(.AuditTime), 0)))
                  retStruct.AuditId = (QSSHPNET.HPStrToVBStr(New String(.AuditId)))

               End With
            Else
               sHPInt = sHPInt.FromString(str)
               With sHPInt
                  retStruct.DiNo = (QSSHPNET.HPStrToVBStr(New String(.DiNo)))
                  retStruct.YrNo = (QSSHPNET.HPStrToVBStr(New String(.YrNo)))
                  retStruct.Kind = (QSSHPNET.HPStrToVBStr(New String(.Kind)))
                  retStruct.NextNo = (QSSHPNET.HPStrToVBStr(New String(.NextNo)))
                  retStruct.AuditDate = (QSSHPNET.COMPToVBDate(New String(.AuditDate)))
                  retStruct.AuditTime = (CInt(QSSHPNET.COMPToVar(New String(.AuditTime), 0)))
                  retStruct.AuditId = (QSSHPNET.HPStrToVBStr(New String(.AuditId)))

               End With
            End If
            Return retStruct
         Catch ex As Exception
            MsgBox("Error in Public FromString.  Class>GLDSYS and structure>M_ODOMETER.  message>" & ex.Message.ToString + "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>M_ODOMETER.  message>" & ex.Message.ToString + "<stacktrace>" & ex.StackTrace.ToString)
         End Try
      End Function
      '
      ' Implementation of required interface method
      ' calls the AsString routine
      '
      ' Parameters
      '     obj               - not used (just to conform to interface)
      '  DataFormatString     - string representing the format used "MPE" or "QDBI".
      '
      Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

         ' obj is ignored, and the value this method is called on is serialized.
         Return AsString(DataFormatString)

      End Function
      '
      ' Implementation of required interface method
      ' calls the FromString routine
      '
      ' Parameters
      '     str               - input text (HP or QDBI)
      '  DataFormatString     - string representing the format used "MPE" or "QDBI".
      '
      Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
         ' The M_ODOMETER is returned boxed as the interface, so changes made through the result
         ' do not reach the original.
         Return FromString(str, DataFormatString)
      End Function

   End Structure

   ' M_PO_TYPE.MPE
   ' Master file structure for po type.
   '
   Partial Public Structure M_PO_TYPE
      Implements IMasterfileRetriever
      ''' <summary>
      ''' Shared, so one instance serves every M_PO_TYPE. Marshal.SizeOf in GetSize reads only its
      ''' layout.
      ''' </summary>
      Private Shared sHPInt As New HPStruct
      Private Shared sQDBIInt As New QDBIStruct
      'default constructor
      Public Sub New(ByVal dummy As String)
         ' Visual Basic structures cannot declare a parameterless Sub New, hence the unused
         ' parameter. Every other field starts at its default.
         Tag = New Object()
         ' Only this constructor gives Tag and ExtraData non-null values. A plain New M_PO_TYPE
         ' leaves both as Nothing.
         ExtraData = New Dictionary(Of String, Object)
      End Sub

      ''' <summary>
      ''' Returns the record length for the chosen layout, without needing an instance.
      ''' </summary>
      Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
         Dim lAns As Integer

         ' As in AsString and FromString, this comparison trims and upper-cases. "qdbi" or " QDBI"
         ' returns the QDBI size.
         If Trim(UCase(DataFormatString)) = "QDBI" Then
            Try
               lAns = Marshal.SizeOf(sQDBIInt)
            Catch e As Exception
               MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_PO_TYPE.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
               Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_PO_TYPE.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
            End Try
         Else
            Try
               lAns = Marshal.SizeOf(sHPInt)
            Catch e As Exception
               MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>M_PO_TYPE.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
               Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>M_PO_TYPE.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
            End Try
         End If
         Return lAns
      End Function
#Region " < Fields > "

      '================================================================================
      '================================================================================
      '================================================================================
      '===                                                                          ===
      '===  Fields Section                                                          ===
      '===                                                                          ===
      '===  >>>> DO NOT DELETE OR MANUALLY MODIFY THESE COMMENTS <<<<               ===
      '===                                                                          ===
      '================================================================================
      '     File Name      Field Name     Data Type  Size  Pos     Key Proc
      ' M_PO_TYPE.MPE  PotDist             CHAR(5)      5   0    1 ASC
      '                PotType             CHAR(1)      1   5    2 ASC
      '                PotDesc             CHAR(18)     
      '                PotBlanket          CHAR(1)      1  24   1,3 ASC 4
      '                PotReqContract      CHAR(1)      1  25   1,3 ASC 5
      '                PotReqReceiving     CHAR(1)      1  26   1,3 ASC 6
      '                PotFlag4Rfu         CHAR(1)      1  27     
      '                PotAuditDate        CHAR(6)      6  28     
      '                PotAuditId          CHAR(3)      3  34     
      '                PotAuditTime        CHAR(4)      4  37     
      '================================================================================
      '================================================================================
      '================================================================================

      '   User may assign data members to use this Tag as check the programming-in-progress
      Public Tag As Object ' do not delete - used by development software

      ' -- User may add area here to use this Dictionary as chech the programming-in-progress
      Public ExtraData As Dictionary(Of String, Object)
      '   Use this dirty flag whenever the data members of the retriever object
      '   has been modified in the user interface during updating, deletion, or inserting.
      '   Set it to false and after you have fetched the data from the database.
      Public IsDirty As Boolean

#End Region

   End Structure

#End Region

End Class
