' Converts a program-option record between three public string fields and a fixed-width character
' string, in one of two layouts chosen by a format name: "QDBI" gives 59 characters with a
' 3-character division field, and any other name gives 58 characters with a 2-character one. The
' public AsString fills one of two shared static layout structures from the fields, and that
' structure marshals itself to unmanaged memory and reads the bytes back out, one character per
' byte. FromString does the reverse: it decodes through the same static and copies the converted
' text into a fresh instance. Because both statics are shared, each encode or decode overwrites
' the layout last used by any instance. ObjectToString and StringToObject route the
' IMasterfileRetriever calls to these two methods.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class STRSYS
    Partial Public Structure PROGRAM_OPTION
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag, ExtraData and IsDirty are never written to or read from a record. The constructor
        ''' that takes an argument creates the first two, while a default-constructed instance
        ''' leaves them Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' These three strings are the only data the record carries. Nothing is encoded as spaces
        ''' of the field width, and FromString always fills all three from the decoded text.
        ''' </summary>
        Public DiNo As String 'character  2   ASCII Required Division Number
        Public PgName As String 'character  6   ASCII *Job Description
        Public Parms As String 'character 50   ASCII Pl. Cntrl. Message
        ''' <summary>
        ''' Fixed layout for any format name other than QDBI: 2, 6 and 50 characters in sequence,
        ''' each marshalled as one byte. The record is therefore 58 bytes, and Parms starts at
        ''' offset 8.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char 'character  2   ASCII Required Division Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PgName() As Char 'character  6   ASCII *Job Description
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Parms() As Char 'character 50   ASCII Pl. Cntrl. Message

            ''' <summary>
            ''' Gets the record by copying the structure into a temporary unmanaged block of exactly
            ''' its marshalled size, then turning each byte back into one character. The block is
            ''' freed in Finally even when marshalling throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim BufferLen As Integer
                    BufferLen = Marshal.SizeOf(Me)
                    Dim ByteArray(0 To Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(BufferLen)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, ByteArray, 0, BufferLen)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Chr maps each byte to one character, so the string is as long as the record,
                    ' 58 here.
                    AsString = STRSYS.PROGRAM_OPTION.HPStruct.ByteArrayToString(ByteArray)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure. A shorter input is first padded with spaces to 58
            ''' characters, because the full record is read from its ANSI copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PROGRAM_OPTION.HPStruct
                Try
                    Dim BufferLen As Integer
                    BufferLen = Marshal.SizeOf(Me)
                    Dim uptr As IntPtr
                    ' For example, "0123" becomes "0123" followed by 54 spaces. Longer input is
                    ' copied whole, but only its first 58 bytes are read into the layout, so the
                    ' rest is dropped.
                    uptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(BufferLen)))
                    Dim retValObj As Object
                    ' Reads Marshal.SizeOf bytes laid out as this structure into new arrays. A
                    ' null result is replaced by a default structure whose arrays are unset.
                    retValObj = Marshal.PtrToStructure(uptr, Me.GetType())
                    Dim retValSt As PROGRAM_OPTION.HPStruct = If(retValObj Is Nothing, New PROGRAM_OPTION.HPStruct(), CType(retValObj, PROGRAM_OPTION.HPStruct)) : Marshal.FreeHGlobal(uptr)
                    FromString = retValSt
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Builds the string with one Chr per byte; for bytes above 127, Chr uses the current
            ''' ANSI code page. A null array yields spaces as long as the shared HP layout, not as
            ''' long as the array.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iLen As Integer
                    iLen = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CType(Space(1), Char), iLen)
                        Exit Function
                    End If
                    Dim str As New System.Text.StringBuilder()
                    For Each ub As Byte In byteArray
                        str.Append(Chr(ub))
                    Next
                    ByteArrayToString = str.ToString()
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Returns the UTF-16 bytes of the string, two per character. Its output is therefore
            ''' twice the record length and is not the inverse of ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    StringToByteArray = enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' In the QDBI layout the division field is one character wider than in HPStruct. This
            ''' record is 59 bytes, each later field sits one position further on, and Parms starts
            ''' at offset 9.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char 'character  2   ASCII Required Division Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PgName() As Char 'character  6   ASCII *Job Description
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Parms() As Char 'character 50   ASCII Pl. Cntrl. Message

            ''' <summary>
            ''' Same marshal-and-copy as HPStruct.AsString, yielding 59 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim BufferLen As Integer
                    BufferLen = Marshal.SizeOf(Me)
                    Dim ByteArray(0 To Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(BufferLen)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, ByteArray, 0, BufferLen)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = STRSYS.PROGRAM_OPTION.QDBIStruct.ByteArrayToString(ByteArray)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Same padding and decoding as HPStruct.FromString, but to 59 characters, so input
            ''' beyond that length is ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PROGRAM_OPTION.QDBIStruct
                Try
                    Dim BufferLen As Integer
                    BufferLen = Marshal.SizeOf(Me)
                    Dim uptr As IntPtr
                    uptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(BufferLen)))
                    Dim retValObj As Object
                    retValObj = Marshal.PtrToStructure(uptr, Me.GetType())
                    Dim retValSt As PROGRAM_OPTION.QDBIStruct = If(retValObj Is Nothing, New PROGRAM_OPTION.QDBIStruct(), CType(retValObj, PROGRAM_OPTION.QDBIStruct)) : Marshal.FreeHGlobal(uptr)
                    FromString = retValSt
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iLen As Integer
                    ' iLen comes from the shared QDBI instance, so a null array gives 59 spaces.
                    iLen = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CType(Space(1), Char), iLen)
                        Exit Function
                    End If
                    Dim str As New System.Text.StringBuilder()
                    For Each ub As Byte In byteArray
                        str.Append(Chr(ub))
                    Next
                    ByteArrayToString = str.ToString()
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Shared scratch layouts. Public AsString writes the fields into one of them before
        ''' encoding, and public FromString replaces it with the decoded record. After either call,
        ''' the static holds the last record handled in that format by any instance.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' The argument is never read. It only gives the structure a constructor that creates Tag
        ''' and ExtraData, which is how the instances returned by FromString get them.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshalled byte length of the chosen layout: 59 for "QDBI" and 58 for every
        ''' other name. This matches the length of the strings AsString returns for the same name.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Like AsString and FromString, this match trims and upper-cases first, so "qdbi"
            ' gets the QDBI layout and size here too.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
                Exit Function
            End If
            Try
                ' Any name other than QDBI, the empty string included, falls through to the HP
                ' layout.
                GetSize = Marshal.SizeOf(sHPInt)
            Catch e As Exception
                MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                Throw New ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' Encodes this instance's three fields into the record string. Only "QDBI", after trimming
        ''' and upper-casing, picks the 59-character layout; every other value passes the Select
        ''' without a match and reaches the 58-character one. Each field is padded to its width
        ''' before conversion, and a Nothing field is replaced by spaces of that width.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            If DiNo IsNot Nothing Then
                                ' The QDBI division is padded to 3 and sent through InflateString
                                ' with "0". On decoding, the 3 record characters instead go
                                ' through DeflateString with width 2.
                                .DiNo = CType(InflateString(DiNo.PadRight(3), 3, "0", False), Char())
                            Else
                                .DiNo = CType(InflateString(Space(3), 3, "0", False), Char())
                            End If
                            If PgName IsNot Nothing Then
                                .PgName = CType(VBStrToHPStr(PgName.PadRight(6), 6), Char())
                            Else
                                .PgName = CType(VBStrToHPStr(Space(6), 6), Char())
                            End If
                            If Parms IsNot Nothing Then
                                .Parms = CType(VBStrToHPStr(Parms.PadRight(50), 50), Char())
                            Else
                                .Parms = CType(VBStrToHPStr(Space(50), 50), Char())
                            End If
                        End With
                        ' Encodes the shared static that was just filled, so the result reflects
                        ' the values set above.
                        AsString = sQDBIInt.AsString()
                    Catch e As Exception
                        ' Each failure is shown in a message box and then rethrown as an
                        ' ApplicationException whose text carries the original message and stack
                        ' trace. Callers therefore see the wrapped type, not the original.
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                        Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    End Try
                    Exit Function
            End Select
            Try
                With sHPInt
                    If DiNo IsNot Nothing Then
                        ' The HP division is padded to 2, so "7" becomes "7 " before VBStrToHPStr.
                        .DiNo = CType(VBStrToHPStr(DiNo.PadRight(2), 2), Char())
                    Else
                        .DiNo = CType(VBStrToHPStr(Space(2), 2), Char())
                    End If
                    If PgName IsNot Nothing Then
                        .PgName = CType(VBStrToHPStr(PgName.PadRight(6), 6), Char())
                    Else
                        .PgName = CType(VBStrToHPStr(Space(6), 6), Char())
                    End If
                    If Parms IsNot Nothing Then
                        .Parms = CType(VBStrToHPStr(Parms.PadRight(50), 50), Char())
                    Else
                        .Parms = CType(VBStrToHPStr(Space(50), 50), Char())
                    End If
                End With
                AsString = sHPInt.AsString()
            Catch e As Exception
                MsgBox("Error in public AsString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' Decodes a record string into a new PROGRAM_OPTION. This instance's fields are untouched,
        ''' but the shared layout for the chosen format is replaced. The result has IsDirty False
        ''' and fresh Tag and ExtraData, and Case Else keeps the format choice the same as in
        ''' AsString.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PROGRAM_OPTION
            Try
                Dim RetVal As New PROGRAM_OPTION("")
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The layout's FromString returns a new structure, which is stored back
                        ' into the shared field so the arrays read below belong to this record.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Unlike the HP path, the division does not go through HPStrToVBStr; the 3
                        ' record characters go to DeflateString with width 2 and "0".
                        RetVal.DiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                        RetVal.PgName = HPStrToVBStr(New String(sQDBIInt.PgName))
                        RetVal.Parms = HPStrToVBStr(New String(sQDBIInt.Parms))
                        Exit Select
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        RetVal.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
                        RetVal.PgName = HPStrToVBStr(New String(sHPInt.PgName))
                        RetVal.Parms = HPStrToVBStr(New String(sHPInt.Parms))
                End Select
                FromString = RetVal
            Catch e As Exception
                MsgBox("Error in Public FromString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not read; the record always comes from this instance's own fields through
        ''' AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new boxed PROGRAM_OPTION decoded from str; the instance this is called on only
        ''' supplies the method.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

End Class
