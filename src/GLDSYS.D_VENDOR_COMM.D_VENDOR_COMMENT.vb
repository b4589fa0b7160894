' Converts vendor comment records between a .NET structure with typed fields and fixed-width,
' one-byte-per-character text records in two layouts. The format string "QDBI" selects one layout,
' and every other format value selects the HP layout. AsString copies each public field into a
' shared marshalable structure, padding strings and converting dates and numbers through the
' QSSHPNET helpers, then marshals that structure and turns each byte into one character.
' FromString goes the other way: the text is copied to unmanaged ANSI memory, read back into the
' shared structure, and each fixed char array is converted into a field of a new record.
' D_VENDOR_COMM carries the same marshaling helpers for its own layouts.
#Region "Imports statements"
Option Strict Off
Option Explicit On
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Runtime.InteropServices
#End Region  'Imports statemnts

Partial Public Class GLDSYS

    Partial Public Structure D_VENDOR_COMM
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Marshals this structure into an unmanaged buffer of Marshal.SizeOf bytes, copies the
            ''' buffer into a managed array and passes it to ByteArrayToString, so the text has
            ''' exactly one character per marshaled byte. The Finally frees the buffer even when
            ''' StructureToPtr or Copy throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim mySize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim myBytes As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim myIntPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mySize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myIntPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(myIntPtr, myBytes, 0, mySize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                    End Try
                    Return ByteArrayToString(myBytes)
                Catch ex As Exception
                    ' Every method in this file reports failure the same way: a message box with
                    ' the error text, then an ApplicationException whose message holds the
                    ' original message and stack trace as text. The original exception is not
                    ' attached as InnerException, so callers see its cause only in that text.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A str shorter than Marshal.SizeOf characters is first padded with spaces, because
            ''' PtrToStructure reads that many bytes from the ANSI copy made by StringToHGlobalAnsi.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A Nothing str skips the padding and goes straight to StringToHGlobalAnsi. A
                    ' str longer than the size is not cut here; PtrToStructure reads only the
                    ' first SizeOf bytes, so the extra characters are ignored.
                    Dim myIntPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(System.Runtime.InteropServices.Marshal.SizeOf(Me))))
                    ' Me.GetType gives the type to build, so a fresh structure comes from the
                    ' unmanaged bytes and the receiver's own fields are never read; the caller
                    ' must keep the returned copy.
                    Dim myHPStruct As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(myIntPtr, Me.GetType), HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                    Return myHPStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, so an array of n bytes yields a string of
            ''' n characters. A Nothing array instead yields spaces as long as the shared HPStruct's
            ''' marshaled size, so the result keeps the record width.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim mySize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is a String, and it converts to the single Char " " for the
                        ' String(Char, Integer) constructor only because Option Strict is Off.
                        Return New [String](Space(1), mySize)
                    End If
                    Dim sb As New StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding gives two bytes per character, unlike the one-byte-per-character
            ''' form that AsString and FromString use. Its output therefore does not match a record
            ''' image.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure 'HPStruct

        ''' <summary>
        ''' Fields marshal in declaration order as fixed arrays of single-byte characters, so this
        ''' record is 3+6+12+8+8+8 = 45 bytes. Each offset is the sum of the widths before it; for
        ''' example, VemCode starts at byte 9. Resizing or reordering a field moves every later one.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend VemDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VemNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend VemCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VemAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VemAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VemAuditTime() As Char

            ''' <summary>
            ''' Same marshal-then-map path as HPStruct.AsString: 45 marshaled bytes come back as 45
            ''' characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim mySize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim myBytes As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim myIntPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mySize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myIntPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(myIntPtr, myBytes, 0, mySize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                    End Try
                    Return ByteArrayToString(myBytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A str shorter than Marshal.SizeOf characters is first padded with spaces, because
            ''' PtrToStructure reads that many bytes from the ANSI copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A 20-character str is padded with 25 spaces to reach the 45-byte size before
                    ' the ANSI copy. A longer str is read only up to byte 45.
                    Dim myIntPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(System.Runtime.InteropServices.Marshal.SizeOf(Me))))
                    Dim myQDBIStruct As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(myIntPtr, Me.GetType), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                    Return myQDBIStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same byte-to-character mapping as HPStruct.ByteArrayToString. A Nothing array gives
            ''' spaces sized from the shared QDBI structure.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim mySize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New [String](Space(1), mySize)
                    End If
                    Dim sb As New StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Two bytes per character, as in the HPStruct version, so its output is not a record
            ''' image.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure 'QDBIStruct

    End Structure

    Partial Public Structure D_VENDOR_COMMENT
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are only allocated by the String constructor. A record created with
        ''' the default structure initializer has both set to Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public VecDist As String
        Public VecNo As String
        Public VecSeq As String
        Public VecComment As String
        ''' <summary>
        ''' The audit date and time stay as .NET values here and are encoded or decoded only inside
        ''' AsString and FromString, with a different converter for each layout.
        ''' </summary>
        Public VecAuditDate As DateTime
        Public VecAuditId As String
        Public VecAuditTime As Integer

        ''' <summary>
        ''' Shared staging structures. AsString fills one of them field by field and marshals it,
        ''' and FromString replaces it with the parsed record. All instances and all calls use these
        ''' same two values, so what they hold reflects only the most recent conversion.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so this one takes a string it does
        ''' not read. FromString passes Nothing to get a record with Tag and ExtraData already
        ''' allocated.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Case and surrounding spaces are ignored, as in AsString and FromString, so " qdbi "
            ' returns the QDBI size here. Any other value, including Nothing or an empty string,
            ' returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP layout declared below is 2+6+4+50+4+4+4 = 74 bytes, which is the text
                    ' length AsString produces for any non-QDBI format.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' The format is trimmed and upper-cased, so "qdbi" and " QDBI " select QDBI, and anything
        ''' else, Nothing included, selects HP. Each string field is padded with PadRight to its
        ''' width before conversion, and a Nothing field becomes all spaces; for example, VecNo
        ''' "123" reaches the converter as "123" followed by three spaces. PadRight never shortens a
        ''' longer value.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim myFormat As String = Trim(UCase(DataFormatString))
            If myFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        If VecDist IsNot Nothing Then
                            ' In QDBI the district is three wide and goes through InflateString
                            ' with fill "0" rather than VBStrToHPStr. FromString reads it back
                            ' with DeflateString at width 2, the HP district width.
                            .VecDist = TELTANORNetBase.QSSHPNET.InflateString(VecDist.PadRight(3), 3, "0", False)
                        Else
                            .VecDist = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If VecNo IsNot Nothing Then
                            .VecNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VecNo.PadRight(6), 6)
                        Else
                            .VecNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If VecSeq IsNot Nothing Then
                            .VecSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VecSeq.PadRight(4), 4)
                        Else
                            .VecSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If VecComment IsNot Nothing Then
                            .VecComment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VecComment.PadRight(50), 50)
                        Else
                            .VecComment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        ' QDBI encodes the date and time with the unsigned-number converters, the
                        ' time at width 8 with 0 decimals. The HP branch uses the COMP converters
                        ' instead.
                        .VecAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(VecAuditDate)
                        If VecAuditId IsNot Nothing Then
                            ' The audit id is padded to 8 here but to 4 in the HP branch, matching
                            ' the wider QDBI field.
                            .VecAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VecAuditId.PadRight(8), 8)
                        Else
                            .VecAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        .VecAuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(VecAuditTime, 8, 0)
                    End With
                    ' The With block wrote into the shared field itself, not into a copy, so this
                    ' marshals the values just set.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If VecDist IsNot Nothing Then
                            ' The widths passed in this branch, 2, 6, 4, 50 and 4, equal the
                            ' SizeConst values of the matching HPStruct fields, so a width here
                            ' and its SizeConst must change together.
                            .VecDist = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VecDist.PadRight(2), 2)
                        Else
                            .VecDist = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If VecNo IsNot Nothing Then
                            .VecNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VecNo.PadRight(6), 6)
                        Else
                            .VecNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If VecSeq IsNot Nothing Then
                            .VecSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VecSeq.PadRight(4), 4)
                        Else
                            .VecSeq = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If VecComment IsNot Nothing Then
                            .VecComment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VecComment.PadRight(50), 50)
                        Else
                            .VecComment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        ' HP stores the date and time through the COMP converters into 4-character
                        ' fields.
                        .VecAuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(VecAuditDate)
                        If VecAuditId IsNot Nothing Then
                            .VecAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(VecAuditId.PadRight(4), 4)
                        Else
                            .VecAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .VecAuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(VecAuditTime, 8, 0)
                    End With
                    ' Yields 74 characters, one for each marshaled byte of sHPInt.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses str in the selected layout into a new record; the instance the method is called
        ''' on is neither read nor changed, so the caller must use the returned value. The shared
        ''' staging structure is replaced by the parsed one first, then each fixed char array
        ''' becomes a String before passing through the converter for its field.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_VENDOR_COMMENT
            Try
                Dim myRecord As New D_VENDOR_COMMENT(Nothing)
                Dim myFormat As String = Trim(UCase(DataFormatString))
                If myFormat = "QDBI" Then
                    ' FromString on the staging structure builds and returns a new structure from
                    ' str, which is then stored back into the shared field so the field reads
                    ' below see the parsed data.
                    sQDBIInt = sQDBIInt.FromString(str)
                    myRecord.VecDist = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.VecDist), 2, "0", True)
                    myRecord.VecNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VecNo))
                    myRecord.VecSeq = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VecSeq))
                    myRecord.VecComment = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VecComment))
                    myRecord.VecAuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.VecAuditDate))
                    myRecord.VecAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VecAuditId))
                    ' CInt turns the converter result into an Integer. A value outside the Integer
                    ' range raises OverflowException, which the Catch rewraps as
                    ' ApplicationException.
                    myRecord.VecAuditTime = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.VecAuditTime), 0))
                Else
                    sHPInt = sHPInt.FromString(str)
                    ' Each HP field is decoded with the counterpart of the converter AsString used
                    ' for it, in the same field order.
                    myRecord.VecDist = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.VecDist))
                    myRecord.VecNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.VecNo))
                    myRecord.VecSeq = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.VecSeq))
                    myRecord.VecComment = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.VecComment))
                    myRecord.VecAuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.VecAuditDate))
                    myRecord.VecAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.VecAuditId))
                    myRecord.VecAuditTime = CInt(TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.VecAuditTime), 0))
                End If
                Return myRecord
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Interface entry point: serializes this record through AsString, using the same trimmed,
        ''' case-insensitive format selection.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Interface entry point: the parsed structure is boxed when returned as the interface
        ''' type, so later changes to that object do not reach any other copy of the record.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Marshaled in declaration order as single-byte characters, giving a 74-byte record:
            ''' VecDist at offset 0, VecNo at 2, VecSeq at 8, VecComment at 12, VecAuditDate at 62,
            ''' VecAuditId at 66 and VecAuditTime at 70.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VecDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VecNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VecSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend VecComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VecAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VecAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VecAuditTime() As Char

            ''' <summary>
            ''' Called by the outer AsString after it fills sHPInt. It takes the same path as the
            ''' other AsString helpers and returns one character per byte through the
            ''' ByteArrayToString of this structure.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim mySize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim myBytes As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim myIntPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mySize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myIntPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(myIntPtr, myBytes, 0, mySize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                    End Try
                    Return ByteArrayToString(myBytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_VENDOR_COMMENT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure 'HPStruct
    End Structure

End Class
