' Converts the SYSCTL D_METADATA_XREF record to and from fixed-width strings in one of two
' layouts, and declares the fields of the D_MODULE record. The public AsString pads each field to
' its width and copies it into a shared private layout structure: QDBIStruct when the format name
' is QDBI, and HPStruct for any other name. It then marshals that structure to unmanaged memory
' and reads the bytes back as one character per byte. FromString takes the reverse path,
' marshaling the string into the shared layout structure and converting each fixed-width field
' into a new D_METADATA_XREF. ObjectToString and StringToObject expose the same pair through
' IMasterfileRetriever, and every failure is shown in a message box and then rethrown as an
' ApplicationException.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports LorroZo.TELTANORNetBase
Imports System
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal

Partial Public Class SYSCTL

    Partial Public Structure D_METADATA_XREF
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ' Magic12 = 1A, MT_MAGIC12_MIN = 5, MT_MAGIC12_DEF = 5 
        ' Magic12 = 1A, MT_MAGIC12_MIN = 5, MT_MAGIC12_DEF = 5 
        ' Magic12 = 1A, MT_MAGIC12_MIN = 5, MT_MAGIC12_DEF = 5 
        ' Magic12 = 1A, MT_MAGIC12_MIN = 5, MT_MAGIC12_DEF = 5 
        ' Magic12 = 09, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        ' Magic12 = 01, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        ' Magic12 = 02, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        ' Magic12 = 01, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        ' Magic12 = uk, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        ''' <summary>
        ''' Serializes this record into the fixed-width string of the layout named by
        ''' DataFormatString.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' fstr receives the record string from whichever branch runs. It is only returned when
            ' no exception escaped, because both branches rethrow on failure.
            Dim fstr As String
            Dim oStr As String
            ' The format name is trimmed and upper-cased before the comparison, so " qdbi "
            ' selects the QDBI layout. Any other text, an empty string included, falls through to
            ' the HP layout.
            oStr = Trim(UCase(DataFormatString))
            If (oStr = "QDBI") Then
                Try
                    ' Every field of the shared QDBI structure is overwritten below before it is
                    ' serialized, so nothing from an earlier call reaches this record.
                    With sQDBIInt
                        ' Each text field is padded with PadRight to at least its layout width
                        ' before conversion. A Nothing field is written as that many spaces, so a
                        ' record with unset strings still fills its full width. Category is 16
                        ' wide, which makes it the first 16 characters of the record.
                        If (Category IsNot Nothing) Then .Category = QSSHPNET.VBStrToHPStr(Category.PadRight(16), 16) Else .Category = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        If (MaskRef IsNot Nothing) Then .MaskRef = QSSHPNET.VBStrToHPStr(MaskRef.PadRight(16), 16) Else .MaskRef = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        If (Key IsNot Nothing) Then .Key = QSSHPNET.VBStrToHPStr(Key.PadRight(78), 78) Else .Key = QSSHPNET.VBStrToHPStr(Space(78), 78)
                        If (Desc IsNot Nothing) Then .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(60), 60) Else .Desc = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        ' The QDBI layout gives AuditId 8 characters, while the HP layout below
                        ' gives it only 4.
                        If (AuditId IsNot Nothing) Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' This layout writes dates and times with the unsigned-number conversions,
                        ' and the HP layout uses the COMP conversions. A string written with one
                        ' format name must therefore be read back with the same name.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                        If (MiscFlag20 IsNot Nothing) Then .MiscFlag20 = QSSHPNET.VBStrToHPStr(MiscFlag20.PadRight(20), 20) Else .MiscFlag20 = QSSHPNET.VBStrToHPStr(Space(20), 20)
                        ' The layout's own AsString marshals the filled structure into a string of
                        ' 214 characters, the sum of the QDBIStruct widths.
                        fstr = sQDBIInt.AsString()
                    End With
                Catch ex As Exception
                    ' The user sees the message and stack trace first. The rethrown
                    ' ApplicationException carries them only as text, with no inner exception
                    ' attached. A failure inside the layout's AsString has already shown its own
                    ' box there, so the user sees two.
                    MsgBox("Error in public AsString.  " + _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " + _
                        "message>" + ex.Message.ToString() + "<" + _
                        "stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  " + _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " + _
                        "message>" + ex.Message.ToString() + "<" + _
                        "stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                ' The HP branch fills the same fields as the QDBI branch, plus Rfu50, which has no
                ' QDBI counterpart.
                Try
                    With sHPInt
                        If (Category IsNot Nothing) Then .Category = QSSHPNET.VBStrToHPStr(Category.PadRight(16), 16) Else .Category = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        If (MaskRef IsNot Nothing) Then .MaskRef = QSSHPNET.VBStrToHPStr(MaskRef.PadRight(16), 16) Else .MaskRef = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        If (Key IsNot Nothing) Then .Key = QSSHPNET.VBStrToHPStr(Key.PadRight(78), 78) Else .Key = QSSHPNET.VBStrToHPStr(Space(78), 78)
                        If (Desc IsNot Nothing) Then .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(60), 60) Else .Desc = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        ' In the HP layout AuditId is 4 characters wide. An AuditId longer than 4
                        ' cannot fit its slot here, although the QDBI layout has room for 8.
                        If (AuditId IsNot Nothing) Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' AuditDate and AuditTime use the COMP conversions, each into a
                        ' 4-character slot. FromString reverses them with COMPToVBDate and
                        ' COMPToVar.
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                        If (MiscFlag20 IsNot Nothing) Then .MiscFlag20 = QSSHPNET.VBStrToHPStr(MiscFlag20.PadRight(20), 20) Else .MiscFlag20 = QSSHPNET.VBStrToHPStr(Space(20), 20)
                        ' Rfu50 takes the last 50 characters of the HP record, from offset 202 to
                        ' 252.
                        If (Rfu50 IsNot Nothing) Then .Rfu50 = QSSHPNET.VBStrToHPStr(Rfu50.PadRight(50), 50) Else .Rfu50 = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        ' The HP layout serializes to 252 characters, matching the length given in
                        ' the comment inside HPStruct.FromString.
                        fstr = sHPInt.AsString()
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  " + _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " + _
                        "message>" + ex.Message.ToString() + "<" + _
                        "stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  " + _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " + _
                        "message>" + ex.Message.ToString() + "<" + _
                        "stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
            Return (fstr)
        End Function
        ''' <summary>
        ''' Builds and returns a new D_METADATA_XREF instead of changing Me, so the caller must keep
        ''' the returned value. The format name is matched the same way as in AsString.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_METADATA_XREF
            Try
                Dim oResult As New D_METADATA_XREF
                Dim oStr As String

                oStr = Trim(UCase(DataFormatString))
                If (oStr = "QDBI") Then
                    ' The string is first parsed into the shared QDBI structure. Each fixed-width
                    ' char array is then turned into a string with New String and converted field
                    ' by field into oResult.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With oResult
                        .Category = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Category))
                        .MaskRef = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MaskRef))
                        .Key = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Key))
                        .Desc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Desc))
                        .AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        .AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                        ' The QDBI layout has no Rfu50 field, so for QDBI input oResult.Rfu50
                        ' keeps its default of Nothing.
                        .MiscFlag20 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiscFlag20))
                    End With
                Else
                    ' Any format name other than QDBI parses the string with the 252-character HP
                    ' layout. A QDBI-formatted string read this way lands its fields at the wrong
                    ' offsets from AuditId onward.
                    sHPInt = sHPInt.FromString(str)
                    With oResult
                        .Category = QSSHPNET.HPStrToVBStr(New String(sHPInt.Category))
                        .MaskRef = QSSHPNET.HPStrToVBStr(New String(sHPInt.MaskRef))
                        .Key = QSSHPNET.HPStrToVBStr(New String(sHPInt.Key))
                        .Desc = QSSHPNET.HPStrToVBStr(New String(sHPInt.Desc))
                        .AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        ' AuditDate and AuditTime are read with the COMP conversions, which match
                        ' VBDateToCOMP and VarToCOMP in AsString.
                        .AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        .AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                        .MiscFlag20 = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiscFlag20))
                        .Rfu50 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu50))
                    End With
                End If
                Return (oResult)

            Catch ex As Exception
                MsgBox("Error in Public FromString.  " & _
                    "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                    "message>" & ex.Message.ToString() & "<" & _
                    "stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  " & _
                    "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                    "message>" & ex.Message.ToString() & "<" & _
                    "stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Serializes Me and never reads obj, so the result is the string of the instance the call
        ''' is made on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns the copy built by FromString, boxed as the interface. The instance the call is
        ''' made on is not modified.
        ''' </summary>
        Public Function StringToObject(str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
        ''' <summary>
        ''' Fields are marshaled in declaration order as ANSI char arrays of their SizeConst width,
        ''' which gives these offsets: Category 0, MaskRef 16, Key 32, Desc 110, AuditId 170,
        ''' AuditDate 174, AuditTime 178, MiscFlag20 182 and Rfu50 202, ending at 252. Reordering or
        ''' resizing a field moves every field after it.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Category() As Char
            ' Magic12 = 1A, MT_MAGIC12_MIN = 5, MT_MAGIC12_DEF = 5 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend MaskRef() As Char
            ' Magic12 = 1A, MT_MAGIC12_MIN = 5, MT_MAGIC12_DEF = 5 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=78)> Friend Key() As Char
            ' Magic12 = 1A, MT_MAGIC12_MIN = 5, MT_MAGIC12_DEF = 5 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc() As Char
            ' Magic12 = 1A, MT_MAGIC12_MIN = 5, MT_MAGIC12_DEF = 5 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            ' Magic12 = 09, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            ' Magic12 = 01, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            ' Magic12 = 02, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend MiscFlag20() As Char
            ' Magic12 = 01, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Rfu50() As Char
            ' Magic12 = uk, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
            Friend Function AsString() As String
                Try
                    Dim arrSize As Integer
                    ' SizeOf returns the unmanaged size of the layout, 252 bytes here. That value
                    ' sizes both the unmanaged buffer and the managed byte array.
                    arrSize = SizeOf(Me)
                    Dim ByteArr(SizeOf(Me) - 1) As Byte
                    ' The unmanaged buffer is released in the Finally block below, even when
                    ' marshaling or copying throws.
                    Dim ptr As IntPtr = AllocHGlobal(arrSize)
                    Try
                        ' StructureToPtr writes each char array into the buffer as its fixed run
                        ' of ANSI bytes, in declaration order.
                        StructureToPtr(Me, ptr, True)
                        ' Copy moves all arrSize bytes into managed memory, so the buffer can be
                        ' freed before the bytes are converted.
                        Copy(ptr, ByteArr, 0, arrSize)
                    Finally
                        FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the returned string is exactly as long
                    ' as the layout, 252 characters.
                    Return ByteArrayToString(ByteArr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  " & _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                        "message>" & ex.Message.ToString() & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  " & _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                        "message>" & ex.Message.ToString() & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim arrSize As Integer = SizeOf(Me)
                    ' StringToHGlobalAnsi copies str into unmanaged memory as ANSI bytes plus a
                    ' terminator. PtrToStructure then reads SizeOf(Me) bytes from it, so a shorter
                    ' str is first padded with spaces to the full record length, which is 252
                    ' characters for this layout.
                    Dim ptr As IntPtr = StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(arrSize)))
                    ' PtrToStructure reads only SizeOf(Me) bytes and splits them into the
                    ' fixed-width arrays in declaration order. Characters of str beyond the record
                    ' length are therefore ignored.
                    Dim oResult As HPStruct = PtrToStructure(ptr, Me.GetType())
                    ' The ANSI copy made by StringToHGlobalAnsi is freed here, once PtrToStructure
                    ' has copied its contents into managed arrays.
                    FreeHGlobal(ptr)
                    Return oResult
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  " & _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                        "message>" & ex.Message.ToString() & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  " & _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                        "message>" & ex.Message.ToString() & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Chr turns each marshaled byte into one character, so bytes above 127 are mapped
            ''' through the system ANSI code page. This matches the ANSI bytes StructureToPtr wrote.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The size of the shared HP structure, 252, is only used when the array is
                    ' Nothing.
                    Dim arrSize As Integer = SizeOf(sHPInt)
                    If ((byteArray Is Nothing)) Then
                        ' A Nothing array produces a string of arrSize spaces, the same length as
                        ' a serialized record.
                        Return (New String(Space(1), arrSize))
                    Else
                        Dim result As New StringBuilder()
                        Dim b As Byte
                        For Each b In byteArray
                            result.Append(Chr(b))
                        Next
                        Return (result.ToString())
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " & _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                        "message>" & ex.Message.ToString() & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  " & _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                        "message>" & ex.Message.ToString() & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' this will convert a passed string into a byte array
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces two bytes per character, so this is not the inverse
                    ' of ByteArrayToString, which maps one byte to one character.
                    Dim enc As New UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " & _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                        "message>" & ex.Message.ToString() & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  " & _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                        "message>" & ex.Message.ToString() & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Matches HPStruct up to Desc, but gives AuditId, AuditDate and AuditTime 8 characters
        ''' each and has no Rfu50. The offsets are 0, 16, 32, 110, 170, 178, 186 and 194, for 214
        ''' characters in all.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Category() As Char
            ' Magic12 = 1A, MT_MAGIC12_MIN = 5, MT_MAGIC12_DEF = 5 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend MaskRef() As Char
            ' Magic12 = 1A, MT_MAGIC12_MIN = 5, MT_MAGIC12_DEF = 5 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=78)> Friend Key() As Char
            ' Magic12 = 1A, MT_MAGIC12_MIN = 5, MT_MAGIC12_DEF = 5 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc() As Char
            ' Magic12 = 1A, MT_MAGIC12_MIN = 5, MT_MAGIC12_DEF = 5 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            ' Magic12 = 09, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            ' Magic12 = 01, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            ' Magic12 = 02, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend MiscFlag20() As Char
            ' Magic12 = 01, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
            Friend Function AsString() As String
                Try
                    Dim arrSize As Integer
                    ' SizeOf is 214 for this layout, so the buffer, the byte array and the
                    ' resulting string are all 214 long.
                    arrSize = SizeOf(Me)
                    Dim ByteArr(SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = AllocHGlobal(arrSize)
                    Try
                        ' As in the HP layout, the char arrays are written in declaration order as
                        ' ANSI bytes, so the 8-wide audit fields sit back to back from offset 170.
                        StructureToPtr(Me, ptr, True)
                        Copy(ptr, ByteArr, 0, arrSize)
                    Finally
                        FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(ByteArr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  " & _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                        "message>" & ex.Message.ToString() & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  " & _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                        "message>" & ex.Message.ToString() & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim arrSize As Integer = SizeOf(Me)
                    ' A short input string is padded with spaces to 214 characters here, the QDBI
                    ' record length, before PtrToStructure reads it.
                    Dim ptr As IntPtr = StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(arrSize)))
                    Dim oResult As QDBIStruct = PtrToStructure(ptr, Me.GetType())
                    FreeHGlobal(ptr)
                    Return oResult
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  " & _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                        "message>" & ex.Message.ToString() & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  " & _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                        "message>" & ex.Message.ToString() & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' Uses the size of the shared QDBI structure, 214, so a Nothing array produces
                    ' 214 spaces.
                    Dim arrSize As Integer = SizeOf(sQDBIInt)
                    If ((byteArray Is Nothing)) Then
                        Return (New String(Space(1), arrSize))
                    Else
                        Dim result As New StringBuilder()
                        Dim b As Byte
                        For Each b In byteArray
                            result.Append(Chr(b))
                        Next
                        Return (result.ToString())
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " & _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                        "message>" & ex.Message.ToString() & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  " & _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                        "message>" & ex.Message.ToString() & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ' this will convert a passed string into a byte array
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " & _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                        "message>" & ex.Message.ToString() & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  " & _
                        "Class>SYSCTL and structure>D_METADATA_XREF.  " & _
                        "message>" & ex.Message.ToString() & "<" & _
                        "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure D_MODULE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ' since we want to make the assignment at the time of 
        ' declaration, we need to create our own Public New
        ' method that assigns the object of the built-in type
        ' at Public New time
        Public Sub New(ByVal dummy As String)
            ' The string argument is never read. It only lets the structure have a constructor
            ' that runs code. A D_MODULE made with New D_MODULE() or left at its default has Tag,
            ' ExtraData and DowFlag all Nothing.
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
            ' ReDim with an upper bound of 7 creates the array, but each of its string entries
            ' stays Nothing until it is assigned.
            ReDim Me.DowFlag(7)
        End Sub
        Public Tag As Object
        ''' <summary>
        ''' Maps string keys to values of any type. It starts empty only when the string constructor
        ''' has run.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public MiAppId As String
        Public MiModId As String
        Public AppId As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 3, MT_MAGIC12_DEF = 3 
        Public AuditId As String
        ' Magic12 = 09, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        Public AuditDate As System.DateTime
        ' Magic12 = 01, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        Public AuditTime As Integer
        ' Magic12 = 02, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        Public Desc As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 12, MT_MAGIC12_DEF = 12 
        Public Abbr As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 4, MT_MAGIC12_DEF = 4 
        Public Kind As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 2, MT_MAGIC12_DEF = 2 
        Public Target As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 128, MT_MAGIC12_DEF = 128 
        Public Command As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 20, MT_MAGIC12_DEF = 20 
        Public Caption As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 20, MT_MAGIC12_DEF = 20 
        Public PictureFile As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 20, MT_MAGIC12_DEF = 20 
        Public ServerId As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 4, MT_MAGIC12_DEF = 4 
        Public Port As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 22, MT_MAGIC12_DEF = 22 
        Public AppServerId As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 5, MT_MAGIC12_DEF = 5 
        Public BaseModId As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 3, MT_MAGIC12_DEF = 3 
        Public ModOption As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        Public EnabledFlag As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        Public AccessFlag As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        Public LaunchType As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        Public MaxRunning As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 2, MT_MAGIC12_DEF = 2 
        Public MiscRfu As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 8, MT_MAGIC12_DEF = 64 
        Public Rfu50 As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 9, MT_MAGIC12_DEF = 64 
        Public RunCount As Integer
        ' Magic12 = 02, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        Public LastRunDate As System.DateTime
        ' Magic12 = 01, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        Public LastRunTime As Integer
        ' Magic12 = 02, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        ''' <summary>
        ''' The upper bound is 7, so there are eight entries, 0 to 7. Entry 0 holds DowFlag_1 and
        ''' entry 7 holds DowFlag_8 in both record layouts.
        ''' </summary>
        <ArraySize(7), VBFixedArrayAttribute(7)> Public DowFlag() As String
        ' Magic12 = 1A, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        Public StartTime As Integer
        ' Magic12 = 02, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        Public EndTime As Integer
        ' Magic12 = 02, MT_MAGIC12_MIN = 1, MT_MAGIC12_DEF = 1 
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
    End Structure

End Class
