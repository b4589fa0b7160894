' Converts fixed-width language records between flat text and structure fields, in either a QDBI
' layout or a default layout. To read a record, M_LANGUAGE.FromString picks a layout from the
' format string and parses the text into a shared nested layout instance. Each text field is then
' converted through QSSHPNET helpers into the public fields of a new M_LANGUAGE. To write a
' record, a nested structure is marshaled into unmanaged memory, copied out as bytes and turned
' back into one character per byte. M_LIST_MASTER holds list master fields and the shared layout
' instances, and reports a record's byte length using the same format test.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text
Partial Public Class PERPAY

    Partial Public Structure M_LANGUAGE
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Trims and upper-cases the format first, so " qdbi " takes the QDBI branch; any other
        ''' value, including an empty string, takes the default layout. The two branches differ in
        ''' two ways: the QDBI Dist value also goes through DeflateString with 2 and "0", and the
        ''' audit date and time use the HPUnsignedNum converters instead of the COMP converters.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_LANGUAGE
            Try
                Dim result As New M_LANGUAGE

                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The shared layout instance is overwritten on every call and read back at
                        ' once, so the fields below always come from this call's input.
                        sQDBIInt = sQDBIInt.FromString(str)
                        result.Dist = QSSHPNET.DeflateString(QSSHPNET.HPStrToVBStr(sQDBIInt.Dist), 2, "0")
                        result.Code = QSSHPNET.HPStrToVBStr(sQDBIInt.Code)
                        result.Name = QSSHPNET.HPStrToVBStr(sQDBIInt.Name)
                        result.NameAbbr = QSSHPNET.HPStrToVBStr(sQDBIInt.NameAbbr)
                        result.AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                        result.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        result.AuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        result.Dist = QSSHPNET.HPStrToVBStr(sHPInt.Dist)
                        result.Code = QSSHPNET.HPStrToVBStr(sHPInt.Code)
                        result.Name = QSSHPNET.HPStrToVBStr(sHPInt.Name)
                        result.NameAbbr = QSSHPNET.HPStrToVBStr(sHPInt.NameAbbr)
                        result.AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                        result.AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                        result.AuditTime = QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
                End Select

                Return result
            Catch exp As Exception
                ' Every catch in this file follows the same pattern: show a message box, then
                ' throw an ApplicationException. That exception carries the message and stack
                ' trace as text, but not the original exception as its inner exception.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored; the instance this method is called on is serialized, using
        ''' the same format string rule as FromString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new M_LANGUAGE boxed as the interface; apart from the shared layout instance,
        ''' the receiver is left unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


        ''' <summary>
        ''' Default record layout, 54 characters in field order (2+2+30+8+4+4+4). ByValArray stores
        ''' each Char array inline at its SizeConst length, and under the default ANSI marshaling
        ''' each character takes one byte.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime() As Char

            Friend Function AsString() As String
                Try
                    Dim size As Integer
                    Dim Retvalue() As Byte
                    Dim ptr As IntPtr

                    ' SizeOf depends only on the declared layout, not on the array contents, so it
                    ' is the same for every instance.
                    size = Marshal.SizeOf(Me)
                    ReDim Retvalue(Marshal.SizeOf(Me) - 1)


                    ptr = Marshal.AllocHGlobal(size)
                    Try
                        ' Writes each char array as ANSI bytes in declaration order; Marshal.Copy
                        ' then copies exactly size bytes into Retvalue.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, Retvalue, 0, size)
                    Finally
                        ' Finally frees the unmanaged block even when StructureToPtr or Copy
                        ' throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try


                    ' The result has one character per byte, so its length equals the record size.
                    Return ByteArrayToString(Retvalue)
                Catch exp As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses one record from the start of str. Characters beyond the record length are
            ''' ignored. A shorter input is first padded with spaces to the record length (54
            ''' here), so PtrToStructure reads only bytes from the padded string.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer
                    Dim result As HPStruct
                    Dim ptr As IntPtr

                    size = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts the text to the system ANSI code page and
                    ' appends a terminator; PtrToStructure then reads the first size bytes of that
                    ' buffer.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    result = CType(Marshal.PtrToStructure(ptr, Me.[GetType]), HPStruct)

                    ' PtrToStructure has already copied the bytes into managed arrays, so the
                    ' buffer can be released.
                    Marshal.FreeHGlobal(ptr)


                    Return result
                Catch exp As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte through Chr, so bytes 65 and 66 become "AB". A Nothing array returns
            ''' a run of spaces whose length is the marshaled size of the shared HP instance.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim strSize As Integer
                    Dim bytechar As Byte
                    Dim sb As New StringBuilder

                    strSize = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CType(Space(1), Char), strSize)
                        Exit Function
                    End If


                    For Each bytechar In byteArray
                        sb.Append(Chr(bytechar))
                    Next


                    Return sb.ToString
                Catch exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian bytes, two per character, so "AB"
            ''' gives four bytes. This is not the one-byte-per-character mapping that
            ''' ByteArrayToString uses.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI record layout, 67 characters (3+2+30+8+8+8+8). It differs from the default layout
        ''' in its 3-character Dist and its 8-character audit fields.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditTime() As Char

            Friend Function AsString() As String
                Try
                    Dim size As Integer
                    Dim Retvalue() As Byte
                    Dim ptr As IntPtr

                    size = Marshal.SizeOf(Me)
                    ReDim Retvalue(Marshal.SizeOf(Me) - 1)


                    ptr = Marshal.AllocHGlobal(size)
                    Try
                        ' Same marshaling path as the default layout; field order here decides
                        ' byte positions in the output text.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, Retvalue, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try


                    Return ByteArrayToString(Retvalue)
                Catch exp As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer
                    Dim result As QDBIStruct
                    Dim ptr As IntPtr

                    size = Marshal.SizeOf(Me)
                    ' As with the HP layout, a shorter input is padded with spaces to 67
                    ' characters.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' The parsed copy is returned and the receiver is unchanged, so a caller must
                    ' use the return value.
                    result = CType(Marshal.PtrToStructure(ptr, Me.[GetType]), QDBIStruct)

                    Marshal.FreeHGlobal(ptr)


                    Return result
                Catch exp As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim strSize As Integer
                    Dim bytechar As Byte
                    Dim sb As New StringBuilder

                    ' The blank fallback length comes from the shared QDBI instance, which matches
                    ' the length of this layout.
                    strSize = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CType(Space(1), Char), strSize)
                        Exit Function
                    End If


                    For Each bytechar In byteArray
                        sb.Append(Chr(bytechar))
                    Next


                    Return sb.ToString
                Catch exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function


            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    ' Same UTF-16 conversion as the default layout's version, two bytes per
                    ' character.
                    Return encoding.GetBytes(str)
                Catch exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_LANGUAGE.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure M_LIST_MASTER
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are created only by the constructor that takes a string; a
        ''' default-initialized structure leaves both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public PplmDiNo As String
        Public PplmList As String
        Public PplmName As String
        Public PplmNameAbbr As String
        Public PplmMiscFlag1 As String
        Public PplmMiscFlag2 As String
        Public PplmMiscFlag3 As String
        Public PplmMiscFlag4 As String
        Public PplmMiscFlag5 As String
        Public PplmMiscFlag6 As String
        Public PplmMiscFlag7 As String
        Public PplmMiscFlag8 As String
        Public PplmMiscFlag9 As String
        Public PplmMiscFlag10 As String
        ''' <summary>
        ''' The audit ID is text, while the audit date and time below are held as Date and Integer,
        ''' matching how FromString converts its audit fields.
        ''' </summary>
        Public PplmAuditId As String
        Public PplmAuditDate As Date
        Public PplmAuditTime As Integer
        ''' <summary>
        ''' Shared by every instance. These serve as size templates for GetSize and as scratch
        ''' targets for parsing, so each parse replaces their contents.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless instance constructor, so the
        ''' unused string argument gives a constructor that can initialize the reference fields.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshaled byte length of the layout the format selects, which is the record
        ''' length a caller should read or write. Because SizeOf depends only on the layout, the
        ''' contents of the shared instances do not affect the result.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Like FromString, this comparison trims and upper-cases first, so "qdbi" or " QDBI"
            ' returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch exp As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch exp As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_LIST_MASTER.  message>" & exp.Message.ToString & "<stacktrace>" & exp.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
End Class
