' Converts absence-reason records between their field values and fixed-width character records, in
' either a "QDBI" layout or, for any other format string, an HP layout. To write a record,
' M_ABS_REASON copies its fields through QSSHPNET helpers into a shared nested layout structure,
' which marshals itself into unmanaged memory and reads the bytes back as one character per byte.
' To read a record, a padded string is copied as ANSI bytes into unmanaged memory and marshalled
' into a new layout structure, whose character arrays are then converted back into fields. The
' shared instances sHPInt and sQDBIInt are overwritten by every conversion. M_ABS_BATCH_HDR's
' nested structures use the same marshalling pattern and helpers.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic

Partial Public Class PERPAY

    Partial Public Structure M_ABS_BATCH_HDR

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Turns marshalled bytes back into text by appending one character per byte through
            ''' Chr, so the string is exactly as long as the byte array. A Nothing array instead
            ''' yields a blank string as long as the record size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iStructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        ' With Option Strict Off, the one-space string Space(1) converts to the
                        ' Char " ", so this builds iStructSize spaces, which is an all-blank
                        ' record.
                        ByteArrayToString = New String(Space(1), iStructSize)
                        Exit Function
                    End If
                    Dim sb As New System.Text.StringBuilder
                    Dim o As Byte
                    For Each o In byteArray
                        sb.Append(Chr(o))
                    Next
                    ByteArrayToString = sb.ToString
                Catch ex As Exception
                    ' Each Catch in this file shows the failure in a message box and then throws a
                    ' new ApplicationException. That exception carries only the message and stack
                    ' trace as text, with no InnerException, so callers cannot catch by the
                    ' original exception type.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian, two bytes per character, so "AB"
            ''' becomes the four bytes 41 00 42 00. This is therefore not the inverse of
            ''' ByteArrayToString, which reads one byte per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' A fixed-width layout of 18 character-array fields whose declared widths add up to 119
        ''' characters. Field order and each SizeConst set every offset, so changing one width moves
        ''' every field after it.
        ''' </summary>
        Private Structure QDBIStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> Friend DiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend Batch() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend TotalHours() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend Status() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend InUse() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend RfuFlag2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend AddAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend ChangeAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend CloseAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PostAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend AddAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend ChangeAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend CloseAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PostAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend AddAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend ChangeAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend CloseAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PostAuditTime() As Char

            ''' <summary>
            ''' Allocates an unmanaged buffer of exactly the marshalled size, writes Me into it, and
            ''' copies the same number of bytes into a managed array. The buffer is freed in
            ''' Finally, so it is released even when marshalling throws. The bytes are then mapped
            ''' to one character each.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iStructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray((System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)) As Byte

                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iStructSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        ' The buffer and byteArray are both iStructSize long, so the copy covers
                        ' the whole record and nothing beyond it.
                        System.Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, iStructSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try

                    Return (ByteArrayToString(byteArray))
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Returns a new QDBIStruct and leaves Me unchanged, so the result must be assigned.
            ''' A shorter str is padded with spaces to the record size in characters and copied
            ''' as ANSI bytes, since a full record is read from the copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim iStructsize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PadRight only lengthens the string, so a longer str is passed whole and only
                    ' its first record-size characters are read. Nothing is passed through
                    ' unpadded.
                    Dim pt1 As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iStructsize)))
                    Dim o As Object = Nothing
                    Dim outQDBIStruct As QDBIStruct
                    ' PtrToStructure reads exactly SizeOf(Me) bytes from pt1 and fills each array
                    ' from its offset. Me contributes only its type here.
                    o = System.Runtime.InteropServices.Marshal.PtrToStructure(pt1, Me.GetType())
                    outQDBIStruct = DirectCast(o, QDBIStruct)
                    ' The parsed values now live in managed arrays, so the unmanaged copy can be
                    ' freed before the result is returned.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pt1)
                    FromString = outQDBIStruct

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Same mapping as the HP helper above, but its blank fallback is sized from sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iStructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        ByteArrayToString = New String(Space(1), iStructSize)
                        Exit Function
                    End If
                    Dim sb As New System.Text.StringBuilder
                    Dim o As Byte
                    For Each o In byteArray
                        sb.Append(Chr(o))
                    Next
                    ByteArrayToString = sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Same UTF-16 encoding as the HP helper, two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure M_ABS_REASON
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are caller-owned slots that no conversion reads. Parsed results get
        ''' fresh ones from the dummy constructor, so values stored on Me are not carried into
        ''' FromString results.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' Neither AsString nor FromString reads or sets this flag.
        ''' </summary>
        Public IsDirty As Boolean

        ''' <summary>
        ''' Written widths by layout: Dist 3 (QDBI) or 2 (HP), Code 2, Name 30, NameAbbr 8, AuditId
        ''' 8 (QDBI) or 4 (HP).
        ''' </summary>
        Public Dist As String
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public AuditId As String
        ''' <summary>
        ''' AuditDate and AuditTime are value types, so an unset record still converts them from
        ''' their defaults (the zero Date and 0) rather than writing blanks.
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer

        ''' <summary>
        ''' These are shared scratch records used by every M_ABS_REASON value. Each AsString fills
        ''' and serializes one of them, and each FromString replaces one with the parsed record, so
        ''' afterwards they hold only the most recent conversion's data.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A VB structure cannot declare its own parameterless constructor, so this ignored
        ''' parameter gives callers a way to get Tag and ExtraData allocated. A default-initialized
        ''' value, such as Dim r As M_ABS_REASON, leaves both as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' As in AsString and FromString, the name is trimmed and upper-cased here, so "qdbi" or
        ''' " QDBI" also selects the QDBI size. Any other value, including Nothing, returns the HP
        ''' size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf depends only on the layout type, not on what the shared instance
                    ' currently holds, so it is valid before any conversion.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ABS_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ABS_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_ABS_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_ABS_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Normalizing the format lets "qdbi " select QDBI. Every other value, including an
            ' empty one, takes the HP branch.
            Dim sFormat As String = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    ' sQDBIInt is a structure field, so With writes into the shared instance
                    ' itself rather than into a copy. The AsString call below therefore sees these
                    ' values.
                    With sQDBIInt
                        ' For each text field, Nothing becomes spaces of the field width, and a
                        ' value is padded to that width with PadRight. For example, Name "AB"
                        ' becomes "AB" plus 28 spaces. PadRight never shortens, so a longer value
                        ' reaches the helper unshortened.
                        If Dist IsNot Nothing Then
                            ' Dist is padded to 3 here, and InflateString is given width 3. The
                            ' read path pairs this with DeflateString at width 2.
                            .Dist = QSSHPNET.InflateString(Dist.PadRight(3), 3, "0", False)
                        Else
                            .Dist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If Code IsNot Nothing Then
                            .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2)
                        Else
                            .Code = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Name IsNot Nothing Then
                            .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                        Else
                            .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If AuditId IsNot Nothing Then
                            ' AuditId is 8 characters in the QDBI layout but 4 in the HP layout.
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' The QDBI layout stores the date and time through the HPUnsignedNum
                        ' helpers. The HP branch uses the COMP helpers instead.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                    End With
                    ' A failure inside sQDBIInt.AsString shows its own message box and throws.
                    ' This Catch then shows a second box and wraps the exception again.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' The same per-field rules as the QDBI branch apply here, but Dist is 2 wide
                    ' and AuditId is 4 wide, matching HPStruct.
                    With sHPInt
                        If Dist IsNot Nothing Then
                            .Dist = QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2)
                        Else
                            .Dist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Code IsNot Nothing Then
                            .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2)
                        Else
                            .Code = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Name IsNot Nothing Then
                            .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                        Else
                            .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If AuditId IsNot Nothing Then
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' In HPStruct, AuditDate and AuditTime are 4-character fields, filled here
                        ' through the COMP helpers.
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                    End With
                    ' Serializes the shared instance just filled. Its size is the 54 characters
                    ' declared in HPStruct.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function

        ''' <summary>
        ''' Although this is an instance method, it reads nothing from Me. It first replaces the
        ''' shared layout record with the parsed one, then converts each character array into a
        ''' field of a freshly constructed result.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_ABS_REASON
            Try
                Dim result As New M_ABS_REASON(Nothing)
                Dim sFormat As String = Trim(UCase(DataFormatString))
                If sFormat = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The QDBI Dist field is 3 characters wide, and it is read back with width 2,
                    ' the counterpart of the InflateString call on write.
                    result.Dist = QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                    ' New String over a fixed array yields a string of the full field width,
                    ' trailing padding included, before HPStrToVBStr converts it.
                    result.Code = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
                    result.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                    result.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                    result.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    result.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    ' CInt rounds a fractional value to the nearest even integer and throws
                    ' OverflowException outside the Integer range. The Catch then rewraps that
                    ' exception.
                    result.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                Else
                    ' The shared HP record is replaced by the parsed one. The reads below use its
                    ' fields at their HP widths.
                    sHPInt = sHPInt.FromString(str)
                    result.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                    result.Code = QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
                    result.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                    result.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                    result.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                    result.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                    result.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                End If
                Return result
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored. The record written is always built from Me's fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The result is a new M_ABS_REASON boxed as the interface, so it is a copy that shares
        ''' nothing with Me except the shared layout records.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Widths 2+2+30+8+4+4+4 give a 54-character record. Zero-based, Code starts at 2, Name
            ''' at 4, NameAbbr at 34, AuditId at 42, AuditDate at 46 and AuditTime at 50.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend Dist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend Code() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> Friend Name() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend NameAbbr() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' Same marshalling as QDBIStruct.AsString, producing 54 characters. The buffer is
            ''' freed in Finally.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iStructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray((System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)) As Byte

                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iStructSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, iStructSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try

                    Return (ByteArrayToString(byteArray))
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Parses a fixed-width record into a new HPStruct. Me supplies only the type, so the
            ''' caller must keep the returned value, as FromString in M_ABS_REASON does. The string
            ''' is copied as ANSI bytes, one byte per character, and PtrToStructure reads a full
            ''' record from that copy, so a shorter str is first padded with spaces to GetSize
            ''' characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim iStructsize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim pt1 As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iStructsize)))
                    Dim o As Object = Nothing
                    Dim outHPStruct As HPStruct
                    ' For example, a 10-character str has been padded to 54, so the 54 bytes read
                    ' here are the 10 given characters followed by 44 spaces.
                    o = System.Runtime.InteropServices.Marshal.PtrToStructure(pt1, Me.GetType())
                    outHPStruct = DirectCast(o, HPStruct)
                    ' The fields now hold managed copies, so the unmanaged string can be freed
                    ' before the parsed record is returned.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pt1)
                    FromString = outHPStruct

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure

    End Structure

End Class
