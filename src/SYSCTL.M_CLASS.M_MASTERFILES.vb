' Turns fixed-width text records into M_CLASS values, choosing between a QDBI layout and a default
' HP layout, and declares the public fields and constructor of M_MASTERFILES. StringToObject calls
' FromString, which marshals the padded text into a layout structure and then converts each
' fixed-width field through QSSHPNET helpers into a new M_CLASS. Each layout structure can also
' marshal itself back into text with one character per byte. The parsed layout is kept in the
' shared sHPInt or sQDBIInt value, so every parse replaces what the previous one left there.
' Failures show a message box and are rethrown as ApplicationException.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase


Partial Public Class SYSCTL

#Region "M_CLASS"

   Partial Structure M_CLASS
      Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Interface Methods"

      ''' <summary>
      ''' Builds a fresh M_CLASS from one record. The format name decides how many characters each
      ''' field takes and which numeric and date converters apply. str is not sliced here: the
      ''' layout structure's own FromString first marshals it into fixed char arrays, and this
      ''' method only reads those arrays.
      ''' </summary>
      Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As SYSCTL.M_CLASS
         Try
            Dim o As New M_CLASS(Nothing)
            ' Matching ignores case and surrounding blanks, so " qdbi " selects the QDBI layout;
            ' any other text, an empty format included, falls through to the HP layout.
            Dim f As String = Trim(UCase(DataFormatString))
            If f = "QDBI" Then
               ' After this call the shared sQDBIInt holds the split 176-character record that
               ' every following line in this branch reads, so this assignment must come first.
               sQDBIInt = sQDBIInt.FromString(str)
               o.ClassId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ClassId))
               o.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
               ' In the QDBI layout the audit date and time are eight characters each and Priority
               ' is four, all read with the HPUnsigned converters; the HP branch reads four, four
               ' and two characters with the COMP converters instead.
               o.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
               ' CInt narrows the converter result; a value that cannot become an Integer throws
               ' here and is handled by the Catch below.
               o.AuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
               o.Desc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Desc))
               o.Abbr = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Abbr))
               o.Priority = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Priority), 0))
               o.EnabledFlag = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EnabledFlag))
               o.AccessFlag = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AccessFlag))
               o.Pic = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Pic))
               ' Record fields _1 to _6 map to indices 0 to 5, so o.SecYr and o.SecYrFlag must
               ' already hold at least six elements when o is created.
               o.SecYr(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYr_1))
               o.SecYr(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYr_2))
               o.SecYr(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYr_3))
               o.SecYr(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYr_4))
               o.SecYr(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYr_5))
               o.SecYr(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYr_6))
               o.SecYrFlag(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYrFlag_1))
               o.SecYrFlag(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYrFlag_2))
               o.SecYrFlag(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYrFlag_3))
               o.SecYrFlag(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYrFlag_4))
               o.SecYrFlag(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYrFlag_5))
               o.SecYrFlag(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SecYrFlag_6))
            Else
               ' Same field mapping as the QDBI branch, but taken from the 162-character HP record
               ' left in the shared sHPInt.
               sHPInt = sHPInt.FromString(str)
               o.ClassId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.ClassId))
               o.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
               ' Here AuditDate, AuditTime and Priority come from 4, 4 and 2 characters at offsets
               ' 34, 38 and 110 of the record.
               o.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
               o.AuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
               o.Desc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Desc))
               o.Abbr = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Abbr))
               o.Priority = CInt(LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.Priority), 0))
               o.EnabledFlag = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.EnabledFlag))
               o.AccessFlag = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AccessFlag))
               o.Pic = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Pic))
               o.SecYr(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYr_1))
               o.SecYr(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYr_2))
               o.SecYr(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYr_3))
               o.SecYr(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYr_4))
               o.SecYr(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYr_5))
               o.SecYr(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYr_6))
               o.SecYrFlag(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYrFlag_1))
               o.SecYrFlag(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYrFlag_2))
               o.SecYrFlag(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYrFlag_3))
               o.SecYrFlag(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYrFlag_4))
               o.SecYrFlag(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYrFlag_5))
               o.SecYrFlag(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.SecYrFlag_6))
            End If
            Return o
         Catch ex As Exception
            ' A failure inside a layout's FromString has already shown its own message box and
            ' been wrapped once, so the user sees two boxes and this text nests the inner message.
            ' The rethrown exception carries the original message and stack trace as text only.
            MsgBox("Error in Public FromString.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
         End Try
      End Function

      ''' <summary>
      ''' The obj argument is not read; the text comes from this value through AsString with the
      ''' same format name.
      ''' </summary>
      Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
         Return AsString(DataFormatString)
      End Function

      ''' <summary>
      ''' The M_CLASS result is boxed to fit the interface return type, so the caller holds a copy
      ''' and changes to it reach no other M_CLASS value.
      ''' </summary>
      Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
         Return FromString(str, DataFormatString)
      End Function

#End Region

      ''' <summary>
      ''' Fixed HP record layout. With one byte per Char the arrays add up to 162, with ClassId at
      ''' 0, Desc at 42, Abbr at 102, Pic at 114, SecYr_1 at 132 and SecYrFlag_1 at 156. Changing
      ''' any SizeConst shifts every later field and changes the record size.
      ''' </summary>
      Private Structure HPStruct
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
         Friend ClassId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend AuditId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend AuditDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend AuditTime() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> _
         Friend Desc() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend Abbr() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
         Friend Priority() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend EnabledFlag() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend AccessFlag() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> _
         Friend Pic() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend SecYr_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend SecYr_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend SecYr_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend SecYr_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend SecYr_5() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend SecYr_6() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend SecYrFlag_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend SecYrFlag_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend SecYrFlag_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend SecYrFlag_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend SecYrFlag_5() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend SecYrFlag_6() As Char

         ''' <summary>
         ''' Writes the field arrays into unmanaged memory in declaration order and reads those
         ''' bytes back, giving a string exactly as long as the record.
         ''' </summary>
         Friend Function AsString() As String
            Try
               ' SizeOf measures the marshaled layout, 162 bytes, not the managed size of the
               ' array references.
               Dim len As Integer = Marshal.SizeOf(Me)
               Dim byteArray(0 To len - 1) As Byte
               ' The block is exactly the record size, so StructureToPtr has room for every field
               ' and Copy reads back len bytes.
               Dim ptrMem As IntPtr = Marshal.AllocHGlobal(len)
               Try
                  Marshal.StructureToPtr(Me, ptrMem, True)
                  Marshal.Copy(ptrMem, byteArray, 0, len)
               Finally
                  ' Freed in Finally so the block is released even when StructureToPtr or Copy
                  ' throws.
                  Marshal.FreeHGlobal(ptrMem)
               End Try
               Return ByteArrayToString(byteArray)
            Catch ex As Exception
               MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Me supplies only the size and type. The parsed record is returned as a new value and Me
         ''' is left unchanged, so callers must assign the result, as M_CLASS.FromString does with
         ''' sHPInt.
         ''' </summary>
         Friend Function FromString(ByVal str As String) As HPStruct
            Try
               Dim len As Integer = Marshal.SizeOf(Me)
               ' Each character is narrowed to one byte and a terminating zero is added.
               ' PtrToStructure then reads the full structure size from this block, so a shorter
               ' str is first padded with spaces to the record size: 162 here, 176 for
               ' QDBIStruct.
               Dim ptrMem As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
               ' PtrToStructure copies exactly len bytes, so a 200-character str keeps only its
               ' first 162 characters. Its Object result is unboxed implicitly because Option
               ' Strict is Off.
               Dim temp As HPStruct = Marshal.PtrToStructure(ptrMem, Me.GetType())
               Marshal.FreeHGlobal(ptrMem)
               Return temp
            Catch ex As Exception
               MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Turns marshaled bytes into text with one character per byte. A Nothing array instead
         ''' yields spaces as long as the record, 162 characters.
         ''' </summary>
         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
               Dim lenin As Integer = Marshal.SizeOf(sHPInt)
               If byteArray Is Nothing Then
                  ' Space(1) returns a String; with Option Strict Off it converts to its single
                  ' Char, which is then repeated lenin times.
                  Return New String(Microsoft.VisualBasic.Space(1), lenin)
               End If
               Dim temp As String = ""
               ' Each byte becomes one character through Chr, so the result length equals the
               ' array length.
               For Each b As Byte In byteArray
                  temp &= Microsoft.VisualBasic.Chr(CInt(b)).ToString
               Next
               Return temp
            Catch ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' UnicodeEncoding yields two bytes per character, low byte first, so this output does not
         ''' match the one-byte-per-character form that AsString and FromString exchange.
         ''' </summary>
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
               Dim ue As New System.Text.UnicodeEncoding
               Return ue.GetBytes(str)
            Catch ex As Exception
               MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function
      End Structure

      ''' <summary>
      ''' QDBI record layout, 176 characters: ClassId at 0, AuditId at 30, AuditDate at 38,
      ''' AuditTime at 46, Desc at 54, Abbr at 114, Priority at 122, the two flags at 126 and 127,
      ''' Pic at 128, SecYr_1 at 146 and SecYrFlag_1 at 170.
      ''' </summary>
      Private Structure QDBIStruct
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
         Friend ClassId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend AuditId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend AuditDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend AuditTime() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> _
         Friend Desc() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
         Friend Abbr() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend Priority() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend EnabledFlag() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend AccessFlag() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> _
         Friend Pic() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend SecYr_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend SecYr_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend SecYr_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend SecYr_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend SecYr_5() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
         Friend SecYr_6() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend SecYrFlag_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend SecYrFlag_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend SecYrFlag_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend SecYrFlag_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend SecYrFlag_5() As Char
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
         Friend SecYrFlag_6() As Char

         ''' <summary>
         ''' Same round trip as HPStruct.AsString, yielding 176 characters for this layout.
         ''' </summary>
         Friend Function AsString() As String
            Try
               Dim len As Integer = Marshal.SizeOf(Me)
               Dim byteArray(0 To len - 1) As Byte
               Dim ptrMem As IntPtr = Marshal.AllocHGlobal(len)
               Try
                  Marshal.StructureToPtr(Me, ptrMem, True)
                  Marshal.Copy(ptrMem, byteArray, 0, len)
               Finally
                  Marshal.FreeHGlobal(ptrMem)
               End Try
               Return ByteArrayToString(byteArray)
            Catch ex As Exception
               MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Pads to 176 rather than 162. A 162-character HP record passed here gains 14 trailing
         ''' spaces, and its fields are then read at the QDBI offsets, so from Desc onward each
         ''' field starts at the wrong position.
         ''' </summary>
         Friend Function FromString(ByVal str As String) As QDBIStruct
            Try
               Dim len As Integer = Marshal.SizeOf(Me)
               ' A null str is handed to StringToHGlobalAnsi unpadded, because PadRight cannot be
               ' called on Nothing.
               Dim ptrMem As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
               Dim temp As QDBIStruct = Marshal.PtrToStructure(ptrMem, Me.GetType())
               ' Freed only after PtrToStructure has copied the bytes into temp's arrays; freeing
               ' earlier would leave it reading released memory.
               Marshal.FreeHGlobal(ptrMem)
               Return temp
            Catch ex As Exception
               MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' A Nothing array gives 176 spaces here, the QDBI record size.
         ''' </summary>
         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
               Dim lenin As Integer = Marshal.SizeOf(sQDBIInt)
               If byteArray Is Nothing Then
                  Return New String(Microsoft.VisualBasic.Space(1), lenin)
               End If
               Dim temp As String = ""
               For Each b As Byte In byteArray
                  temp &= Microsoft.VisualBasic.Chr(CInt(b)).ToString
               Next
               Return temp
            Catch ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function

         ''' <summary>
         ''' Same UTF-16 conversion as in HPStruct.
         ''' </summary>
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
               Dim ue As New System.Text.UnicodeEncoding
               Return ue.GetBytes(str)
            Catch ex As Exception
               MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>M_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function
      End Structure

   End Structure

#End Region

#Region "M_MASTERFILES"

   Partial Structure M_MASTERFILES
      Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

      ''' <summary>
      ''' Tag and ExtraData are set only by the constructor below; an M_MASTERFILES made without it,
      ''' such as a plain Dim, leaves both Nothing.
      ''' </summary>
      Public Tag As Object
      Public ExtraData As Dictionary(Of String, Object)
      Public IsDirty As Boolean
      Public Mfkey As String
      Public Desc As String
      Public DateTime As String
      ''' <summary>
      ''' Seven groups of eight fields follow: Desc, Dist, Site, Year, Tag1, Tag2 and Field. Each
      ''' group has Name, Start, Len, Format, On, Tag, Filler and Seq, with Start, Len and Seq as
      ''' Integers and the rest as Strings.
      ''' </summary>
      Public VbDescName As String
      Public VbDescStart As Integer
      Public VbDescLen As Integer
      Public VbDescFormat As String
      Public VbDescOn As String
      Public VbDescTag As String
      Public VbDescFiller As String
      Public VbDescSeq As Integer
      Public VbDistName As String
      Public VbDistStart As Integer
      Public VbDistLen As Integer
      Public VbDistFormat As String
      Public VbDistOn As String
      Public VbDistTag As String
      Public VbDistFiller As String
      Public VbDistSeq As Integer
      Public VbSiteName As String
      Public VbSiteStart As Integer
      Public VbSiteLen As Integer
      Public VbSiteFormat As String
      Public VbSiteOn As String
      Public VbSiteTag As String
      Public VbSiteFiller As String
      Public VbSiteSeq As Integer
      Public VbYearName As String
      Public VbYearStart As Integer
      Public VbYearLen As Integer
      Public VbYearFormat As String
      Public VbYearOn As String
      Public VbYearTag As String
      Public VbYearFiller As String
      Public VbYearSeq As Integer
      Public VbTagName1 As String
      Public VbTagStart1 As Integer
      Public VbTagLen1 As Integer
      Public VbTagFormat1 As String
      Public VbTagOn1 As String
      Public VbTagTag1 As String
      Public VbTagFiller1 As String
      Public VbTagSeq1 As Integer
      Public VbTagName2 As String
      Public VbTagStart2 As Integer
      Public VbTagLen2 As Integer
      Public VbTagFormat2 As String
      Public VbTagOn2 As String
      Public VbTagTag2 As String
      Public VbTagFiller2 As String
      Public VbTagSeq2 As Integer
      Public VbFieldName As String
      Public VbFieldStart As Integer
      Public VbFieldLen As Integer
      Public VbFieldFormat As String
      Public VbFieldOn As String
      Public VbFieldTag As String
      Public VbFieldFiller As String
      Public VbFieldSeq As Integer
      Public MiscFlag20 As String
      Public CtlParmsRfu As String

      ''' <summary>
      ''' Shared by every M_MASTERFILES value: a single HPStruct and a single QDBIStruct exist for
      ''' the whole type, not one per record.
      ''' </summary>
      Private Shared sHPInt As HPStruct = New HPStruct
      Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

      ''' <summary>
      ''' Visual Basic structures cannot declare a parameterless constructor, so this takes a string
      ''' it never reads; calling New M_MASTERFILES(Nothing) is how Tag and ExtraData get created.
      ''' </summary>
      Public Sub New(ByVal dummy As String)
         Me.Tag = New Object
         Me.ExtraData = New Dictionary(Of String, Object)()
      End Sub

   End Structure

#End Region 'M_MASTERFILES

End Class
