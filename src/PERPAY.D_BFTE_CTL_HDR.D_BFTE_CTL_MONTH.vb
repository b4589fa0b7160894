' Converts the D_BFTE_CTL_HDR record between fixed-width text and a structure of typed fields, and
' declares the fields of the D_BFTE_CTL_MONTH record. A format name picks one of two private
' marshaling layouts: QDBIStruct for "QDBI" and HPStruct for any other name. Each layout's
' FromString copies the text into unmanaged memory and lays it over the layout at one ANSI byte
' per character. The public FromString then turns each fixed-width field into a string, number or
' date. The parsed layout is stored in a shared field, so each call replaces the record left there
' by the one before.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System.Runtime.InteropServices
Imports System

Partial Public Class PERPAY

   ''' <summary>
   ''' D_BFTE_CTL_HDR - PERPAY 
   ''' Structure that represents a record from [Ds].[D_BFTE_CTL_HDR] table
   ''' </summary>   

   ''' .net 2.0 partial Structure D_BFTE_CTL_HDR

   Partial Public Structure D_BFTE_CTL_HDR
      Implements IMasterfileRetriever

      ''' <summary>
      ''' Fixed-width layout of 23 character fields totalling 136 characters. ByValArray with
      ''' SizeConst fixes each field's width, so the order and sizes here define the text record,
      ''' and changing any of them shifts every later field.
      ''' </summary>
      Private Structure HPStruct
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfchDist() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfchYear() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfchDiNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfchYrNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfchIdNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfchDiNo2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfchYrNo2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend BfchField() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfchDiNo3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfchYrNo3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend BfchField3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfchSsNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend BfchAcctclass() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfchRangeBeg() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfchRangeEnd() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfchOverlimit() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfchCtlType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfchStatus() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfchResync() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend BfchMfRfu() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfchAuditId() As Char
         ''' <summary>
         ''' Audit date and time are decoded by the public FromString with COMPToVBDate and
         ''' COMPToVar rather than as text, so these 4-character fields hold encoded numbers.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfchAuditDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfchAuditTime() As Char
         ''' <summary>
         ''' Serializes the layout back to text. StructureToPtr writes the fields into an unmanaged
         ''' buffer of Marshal.SizeOf bytes, Marshal.Copy brings those bytes into arr, and
         ''' ByteArrayToString turns each byte into one character, so the result has one character
         ''' per byte (136 here).
         ''' </summary>
         Friend Function AsString() As String
            Try
               Dim size As Integer
               size = Marshal.SizeOf(Me)
               Dim arr(Marshal.SizeOf(Me) - 1) As Byte
               Dim ptr As IntPtr
               ptr = Marshal.AllocHGlobal(size)
               ' The inner Finally frees the unmanaged buffer even when StructureToPtr or Copy
               ' throws.
               Try
                  ' Each Char array is written as one ANSI byte per character, matching the
                  ' one-byte-per-character read in FromString.
                  Marshal.StructureToPtr(Me, ptr, True)
                  Marshal.Copy(ptr, arr, 0, size)
               Finally
                  Marshal.FreeHGlobal(ptr)
               End Try
               AsString = ByteArrayToString(arr)
            Catch Ex As Exception
               ' A failure first shows a message box and is then rethrown as ApplicationException,
               ' with the original message and stack trace only as text. The original exception
               ' type is not kept, so callers can catch only ApplicationException.
               MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Parses text into a new HPStruct. Me is used only for its type and size, so this
         ''' instance's own field values play no part in the result.
         ''' </summary>
         Friend Function FromString(ByVal str As String) As HPStruct
            Try
               ' ok here we get crazy.  In order to get strings to come out of structure we are
               ' marshaling them as LPStr (byte arrays).  As a result we have to populate 
               ' them as byte arrays.  So we make a byte array with the string then copy
               ' it into the structure (the corresponding byte array of the structure is
               ' turned into chars by the string in the structure).
               Dim size As Integer
               Dim ptr As IntPtr
               size = Marshal.SizeOf(Me)
               ' A shorter input is first padded with spaces to the length of the layout (136
               ' characters for this one, 179 for QDBIStruct), because PtrToStructure reads that
               ' many bytes from a buffer of the padded string's length plus one.
               ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
               Dim obj As Object
               obj = Marshal.PtrToStructure(ptr, Me.GetType) ' obj has this classes structure inside it
               FromString = DirectCast(obj, HPStruct)           ' call it what it really is, a QSSHPType
               ' The buffer may be freed only here, after PtrToStructure has copied its bytes into
               ' the managed arrays of the result.
               Marshal.FreeHGlobal(ptr)
            Catch Ex As Exception
               MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
            End Try
         End Function
         ''' <summary>
         ''' Maps each byte to one character with Chr, so byte 65 becomes "A" and the string has as
         ''' many characters as the array has bytes. Bytes above 127 are mapped through the current
         ''' ANSI code page. A Nothing array gives a blank record of spaces, as long as the shared
         ''' layout instance (136 for this layout).
         ''' </summary>
         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
               ' use the retained instance of this structure so we can find it's length in chars
               Dim LenFlds As Integer 'len(qshpint as string)
               LenFlds = Marshal.SizeOf(sHPInt)
               If byteArray Is Nothing Then
                  ByteArrayToString = New String(CChar(Space(1)), LenFlds)
                  Exit Function
               End If

               Dim strChar As String = ""
               For Each b As Byte In byteArray
                  strChar = strChar & Chr(b).ToString
               Next
               ByteArrayToString = strChar
            Catch Ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
            End Try
         End Function
         ''' <summary>
         ''' Uses UTF-16 little-endian, so each basic character becomes two bytes: "AB" gives 4
         ''' bytes. This is unlike the one-byte-per-character ANSI path used by AsString and
         ''' FromString.
         ''' </summary>
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            ' converts a string to a bytearray.  this interpreted with specific encoding
            ' so 1 char may NOT necessarily == 1 single byte.  Note that strings are unicode
            Try
               Dim enc As New System.Text.UnicodeEncoding()
               StringToByteArray = enc.GetBytes(str)
            Catch Ex As Exception
               MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
            End Try
         End Function
      End Structure
      ''' <summary>
      ''' Layout for the QDBI format: 17 fields totalling 179 characters. It has a single district
      ''' and year, 8-character audit fields and a 50-character description that HPStruct lacks, so
      ''' its offsets differ from HPStruct's from the second field on.
      ''' </summary>
      Private Structure QDBIStruct
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend BfchDist() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfchYear() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfchIdNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend BfchField() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfchSsNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend BfchAcctclass() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfchRangeBeg() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfchRangeEnd() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfchOverlimit() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfchCtlType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfchStatus() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfchResync() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend BfchMfRfu() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfchAuditId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfchAuditDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfchAuditTime() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend BfchDesc() As Char
         ''' <summary>
         ''' Same byte-per-character serialization as HPStruct.AsString, giving 179 characters for
         ''' this layout.
         ''' </summary>
         Friend Function AsString() As String
            Try
               Dim size As Integer
               size = Marshal.SizeOf(Me)
               Dim arr(Marshal.SizeOf(Me) - 1) As Byte
               Dim ptr As IntPtr
               ptr = Marshal.AllocHGlobal(size)
               Try
                  Marshal.StructureToPtr(Me, ptr, True)
                  Marshal.Copy(ptr, arr, 0, size)
               Finally
                  Marshal.FreeHGlobal(ptr)
               End Try
               AsString = ByteArrayToString(arr)
            Catch Ex As Exception
               MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
            End Try
         End Function

         Friend Function FromString(ByVal str As String) As QDBIStruct
            Try
               ' ok here we get crazy.  In order to get strings to come out of structure we are
               ' marshaling them as LPStr (byte arrays).  As a result we have to populate 
               ' them as byte arrays.  So we make a byte array with the string then copy
               ' it into the structure (the corresponding byte array of the structure is
               ' turned into chars by the string in the structure).
               Dim size As Integer
               Dim ptr As IntPtr
               size = Marshal.SizeOf(Me)
               ' A Nothing string is passed through unpadded, since PadRight cannot be called on
               ' it.
               ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
               Dim obj As Object
               obj = Marshal.PtrToStructure(ptr, Me.GetType) ' obj has this classes structure inside it
               FromString = DirectCast(obj, QDBIStruct)           ' call it what it really is, a QSSQDBIType
               Marshal.FreeHGlobal(ptr)
            Catch Ex As Exception
               MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
            End Try
         End Function
         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
               ' use the retained instance of this structure so we can find it's length in chars
               Dim LenFlds As Integer 'len(qshpint as string)
               ' Blank output for a Nothing array is sized from the shared QDBIStruct instance,
               ' giving 179 spaces.
               LenFlds = Marshal.SizeOf(sQDBIInt)
               If byteArray Is Nothing Then
                  ByteArrayToString = New String(CChar(Space(1)), LenFlds)
                  Exit Function
               End If

               Dim strChar As String = ""
               For Each b As Byte In byteArray
                  strChar = strChar & Chr(b).ToString
               Next
               ByteArrayToString = strChar
            Catch Ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
            End Try
         End Function
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            ' converts a string to a bytearray.  this interpreted with specific encoding
            ' so 1 char may NOT necessarily == 1 single byte.  Note that strings are unicode
            Try
               Dim enc As New System.Text.UnicodeEncoding()
               StringToByteArray = enc.GetBytes(str)
            Catch Ex As Exception
               MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
            End Try
         End Function
      End Structure
      ''' <summary>
      ''' Builds a new D_BFTE_CTL_HDR from text and leaves this value unchanged. The format name is
      ''' upper-cased and trimmed, so " qdbi" selects the QDBI layout. Every other name, including
      ''' an empty one or Nothing, falls to the HP layout. Fields the chosen layout does not supply
      ''' keep their default values.
      ''' </summary>
      Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_BFTE_CTL_HDR
         Try
            Dim ret As New D_BFTE_CTL_HDR
            Select Case Trim(UCase(DataFormatString))
               Case "QDBI"
                  ' The parsed layout replaces the shared sQDBIInt, which still holds this record
                  ' after the call returns.
                  sQDBIInt = sQDBIInt.FromString(str)
                  ' QDBI carries one district (3 characters) and one year (4 characters). These
                  ' two source fields fill all four district and number fields and all four year
                  ' fields below, through DeflateString with width 2 and "0", or through
                  ' QDBIYearToVBStr with "XX".
                  ret.BfchDist = DeflateString(New String(sQDBIInt.BfchDist), 2, "0", True)
                  ret.BfchYear = QDBIYearToVBStr(New String(sQDBIInt.BfchYear), "XX")
                  ret.BfchDiNo = DeflateString(New String(sQDBIInt.BfchDist), 2, "0", True)
                  ret.BfchYrNo = QDBIYearToVBStr(New String(sQDBIInt.BfchYear), "XX")
                  ' BfchIdNo is decoded with HPUnsignedNumToVar in both branches, each time from
                  ' an 8-character field.
                  ret.BfchIdNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BfchIdNo), 0)
                  ret.BfchDiNo2 = DeflateString(New String(sQDBIInt.BfchDist), 2, "0", True)
                  ret.BfchYrNo2 = QDBIYearToVBStr(New String(sQDBIInt.BfchYear), "XX")
                  ' BfchField and BfchField3 both come from the single QDBI field.
                  ret.BfchField = HPStrToVBStr(New String(sQDBIInt.BfchField))
                  ret.BfchDiNo3 = DeflateString(New String(sQDBIInt.BfchDist), 2, "0", True)
                  ret.BfchYrNo3 = QDBIYearToVBStr(New String(sQDBIInt.BfchYear), "XX")
                  ret.BfchField3 = HPStrToVBStr(New String(sQDBIInt.BfchField))
                  ret.BfchSsNo = HPStrToVBStr(New String(sQDBIInt.BfchSsNo))
                  ret.BfchAcctclass = HPStrToVBStr(New String(sQDBIInt.BfchAcctclass))
                  ret.BfchRangeBeg = HPStrToVBStr(New String(sQDBIInt.BfchRangeBeg))
                  ret.BfchRangeEnd = HPStrToVBStr(New String(sQDBIInt.BfchRangeEnd))
                  ret.BfchOverlimit = HPStrToVBStr(New String(sQDBIInt.BfchOverlimit))
                  ret.BfchCtlType = HPStrToVBStr(New String(sQDBIInt.BfchCtlType))
                  ret.BfchStatus = HPStrToVBStr(New String(sQDBIInt.BfchStatus))
                  ret.BfchResync = HPStrToVBStr(New String(sQDBIInt.BfchResync))
                  ret.BfchMfRfu = HPStrToVBStr(New String(sQDBIInt.BfchMfRfu))
                  ret.BfchAuditId = HPStrToVBStr(New String(sQDBIInt.BfchAuditId))
                  ' Here audit date and time are 8-character fields decoded with QSSHPNET helpers,
                  ' unlike the COMP converters the HP branch uses on 4-character fields.
                  ret.BfchAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BfchAuditDate))
                  ret.BfchAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BfchAuditTime), 0)
                  ' Only the QDBI layout carries a description, so after the HP branch BfchDesc
                  ' keeps its default.
                  ret.BfchDesc = HPStrToVBStr(New String(sQDBIInt.BfchDesc))
               Case Else
                  ' Each of the 23 HP fields maps one-to-one onto the result, with text fields
                  ' passed through HPStrToVBStr.
                  sHPInt = sHPInt.FromString(str)
                  ret.BfchDist = HPStrToVBStr(New String(sHPInt.BfchDist))
                  ret.BfchYear = HPStrToVBStr(New String(sHPInt.BfchYear))
                  ret.BfchDiNo = HPStrToVBStr(New String(sHPInt.BfchDiNo))
                  ret.BfchYrNo = HPStrToVBStr(New String(sHPInt.BfchYrNo))
                  ret.BfchIdNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.BfchIdNo), 0)
                  ret.BfchDiNo2 = HPStrToVBStr(New String(sHPInt.BfchDiNo2))
                  ret.BfchYrNo2 = HPStrToVBStr(New String(sHPInt.BfchYrNo2))
                  ret.BfchField = HPStrToVBStr(New String(sHPInt.BfchField))
                  ret.BfchDiNo3 = HPStrToVBStr(New String(sHPInt.BfchDiNo3))
                  ret.BfchYrNo3 = HPStrToVBStr(New String(sHPInt.BfchYrNo3))
                  ret.BfchField3 = HPStrToVBStr(New String(sHPInt.BfchField3))
                  ret.BfchSsNo = HPStrToVBStr(New String(sHPInt.BfchSsNo))
                  ret.BfchAcctclass = HPStrToVBStr(New String(sHPInt.BfchAcctclass))
                  ret.BfchRangeBeg = HPStrToVBStr(New String(sHPInt.BfchRangeBeg))
                  ret.BfchRangeEnd = HPStrToVBStr(New String(sHPInt.BfchRangeEnd))
                  ret.BfchOverlimit = HPStrToVBStr(New String(sHPInt.BfchOverlimit))
                  ret.BfchCtlType = HPStrToVBStr(New String(sHPInt.BfchCtlType))
                  ret.BfchStatus = HPStrToVBStr(New String(sHPInt.BfchStatus))
                  ret.BfchResync = HPStrToVBStr(New String(sHPInt.BfchResync))
                  ret.BfchMfRfu = HPStrToVBStr(New String(sHPInt.BfchMfRfu))
                  ret.BfchAuditId = HPStrToVBStr(New String(sHPInt.BfchAuditId))
                  ret.BfchAuditDate = COMPToVBDate(New String(sHPInt.BfchAuditDate))
                  ret.BfchAuditTime = COMPToVar(New String(sHPInt.BfchAuditTime), 0)
            End Select
            FromString = ret
         Catch Ex As Exception
            MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
            Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & Ex.Message.ToString & "<stacktrace>" & Ex.StackTrace.ToString)
         End Try
      End Function

      ''' <summary>
      ''' The obj argument is not read. The text comes from this value through AsString, with the
      ''' same format name.
      ''' </summary>
      Public Function ObjectToString(obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
         Return AsString(DataFormatString)
      End Function

      ''' <summary>
      ''' Returns a new record parsed by FromString, boxed as the interface; this value is left
      ''' unchanged.
      ''' </summary>
      Public Function StringToObject(str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
         Return DirectCast(FromString(str, DataFormatString), IMasterfileRetriever)
      End Function

   End Structure


   ''' <summary>
   ''' D_BFTE_CTL_MONTH - PERPAY 
   ''' Structure that represents a record from [Ds].[D_BFTE_CTL_MONTH] table
   ''' </summary>   

   ''' .net 2.0 partial Structure D_BFTE_CTL_MONTH

   Partial Public Structure D_BFTE_CTL_MONTH
      Implements IMasterfileRetriever

      Public Tag As Object
      Public ExtraData As Dictionary(Of String, Object)
      Public IsDirty As Boolean
      Public BfcmDiNo As String
      Public BfcmYrNo As String
      Public BfcmIdNo As Integer
      Public BfcmMonth As Integer
      Public BfcmDays As Integer
      ''' <summary>
      ''' The constructor below creates each of these six arrays with 31 elements.
      ''' </summary>
      <ArraySize(30)> Public BfcmBfteBudget() As Double
      <ArraySize(30)> Public BfcmBftePos() As Double
      <ArraySize(30)> Public BfcmBftePosAdj() As Double
      <ArraySize(30)> Public BfcmBftePosRel() As Double
      <ArraySize(30)> Public BfcmBfteAssign() As Double
      <ArraySize(30)> Public BfcmBfteAssignAdj() As Double
      Public BfcmAuditId As String
      Public BfcmAuditDate As Date
      Public BfcmAuditTime As Integer
      ''' <summary>
      ''' A structure cannot declare a parameterless Sub New, so this one takes a dummy argument
      ''' that is never read. Me.New() first resets every field to its default. Tag, ExtraData and
      ''' the six arrays are then created; each array has upper bound 30, so 31 elements indexed 0
      ''' to 30. A value made without this constructor has all of these as Nothing.
      ''' </summary>
      Sub New(dummy As String)
         Me.New()
         Tag = New Object
         ExtraData = New Dictionary(Of String, Object)
         BfcmBfteBudget = New Double(30) {}
         BfcmBftePos = New Double(30) {}
         BfcmBftePosAdj = New Double(30) {}
         BfcmBftePosRel = New Double(30) {}
         BfcmBfteAssign = New Double(30) {}
         BfcmBfteAssignAdj = New Double(30) {}
      End Sub
      ''' <summary>
      ''' Shared, so one instance of each layout is held for the whole structure rather than one per
      ''' value.
      ''' </summary>
      Private Shared sHPInt As New HPStruct
      Private Shared sQDBIInt As New QDBIStruct
   End Structure

End Class
