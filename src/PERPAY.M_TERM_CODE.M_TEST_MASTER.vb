' Converts a master record between its public fields and a fixed-width character string in one of
' two layouts. A format text of "QDBI" picks the QDBI layout; any other text picks the HP layout.
' AsString pads and converts each field into a shared scratch structure (sQDBIInt or sHPInt),
' marshals that structure to unmanaged memory and turns each byte into one character. FromString
' goes the other way: it pads the string, copies it as ANSI bytes to unmanaged memory, reads it
' back with PtrToStructure and converts each field into a new M_TEST_MASTER. Every failure shows a
' message box and is rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Partial Public Class PERPAY

#Region "Declarations"
#End Region

    Partial Public Structure M_TERM_CODE
        Implements IMasterfileRetriever
        Partial Private Structure HPStruct

            ''' <summary>
            ''' Maps each byte to exactly one character with Chr, so the string length equals the
            ''' byte count; Chr resolves bytes above 127 through the current ANSI code page. A
            ''' Nothing array yields spaces, as many as the marshaled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim StringArray As String
                Try
                    Dim SizeHPStruct As Integer = Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then Return New String(CChar(Space(1)), SizeHPStruct)
                    Dim sb As New Text.StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    StringArray = sb.ToString()
                    Return StringArray
                Catch ex As Exception
                    ' The dialog is shown first; callers then receive an ApplicationException
                    ' whose text carries the method, class and structure names plus the original
                    ' message and stack trace.
                    MsgBox("Error in " & "ByteArrayToString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TERM_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in " & "ByteArrayToString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TERM_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 through UnicodeEncoding, two bytes per character. A 5-character
            ''' string gives 10 bytes, so this is not the inverse of ByteArrayToString's
            ''' one-byte-per-character mapping.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim _objUnicodeEncoding As New Text.UnicodeEncoding
                    Return _objUnicodeEncoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in " & "StringToByteArray" & ".  Class>" & "PERPAY" & " and structure>" & "M_TERM_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in " & "StringToByteArray" & ".  Class>" & "PERPAY" & " and structure>" & "M_TERM_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Field order fixes each field's position in the record: 3+2+30+8+8+8+8 gives 67
        ''' characters. Dist takes positions 1-3, Code 4-5 and Name 6-35, so reordering or resizing
        ''' a field shifts every later offset.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Serializes the current field arrays by marshaling the structure into an unmanaged
            ''' block and copying that block into a managed byte array.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    ' The marshaled size sets both the unmanaged block and the byte array, so the
                    ' copy below moves exactly one record.
                    Dim size As Integer = Marshal.SizeOf(Me)

                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte


                    ' The Finally below frees this block whether or not the marshal or copy
                    ' succeeds.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        Marshal.StructureToPtr(Me, ptr, True)

                        ' Copies all size bytes, so the resulting string has one character per
                        ' marshaled byte.
                        Marshal.Copy(ptr, arr, 0, size)

                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)

                Catch ex As Exception
                    MsgBox("Error in Internal " & "AsString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TERM_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal " & "AsString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TERM_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure parsed from str and leaves Me unchanged, so the caller must
            ''' assign the result.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)

                    ' Short input is padded with spaces to the record size so PtrToStructure never
                    ' reads past the allocation; a 10-character string becomes 67 characters.
                    ' Longer input is copied whole, but only the first size bytes are read into
                    ' the fields.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    ' Copy from the unmanaged memory into the struct.
                    Dim [structure] As QDBIStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    ' No use for ptr from here on.
                    Marshal.FreeHGlobal(ptr)
                    ' ptr has already been released above, so only the managed copy is returned.
                    Return [structure]

                Catch ex As Exception
                    MsgBox("Error in Internal " & "FromString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TERM_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal " & "FromString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TERM_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same byte-to-character mapping as the HPStruct version, but a Nothing array yields
            ''' spaces as many as the marshaled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim StringArray As String
                Try
                    Dim SizeHPStruct As Integer = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then Return New String(CChar(Space(1)), SizeHPStruct)
                    Dim sb As New Text.StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    StringArray = sb.ToString()
                    Return StringArray
                Catch ex As Exception
                    MsgBox("Error in " & "ByteArrayToString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TERM_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in " & "ByteArrayToString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TERM_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim _objUnicodeEncoding As New Text.UnicodeEncoding
                    Return _objUnicodeEncoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in " & "StringToByteArray" & ".  Class>" & "PERPAY" & " and structure>" & "M_TERM_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in " & "StringToByteArray" & ".  Class>" & "PERPAY" & " and structure>" & "M_TERM_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure


    Partial Public Structure M_TEST_MASTER
        Implements IMasterfileRetriever
#Region "Declarations"
        ''' <summary>
        ''' Declared with Dim inside a Structure, so these fields are public. Only the constructor
        ''' below sets Tag and ExtraData.
        ''' </summary>
        Dim Tag As Object
        Dim ExtraData As Dictionary(Of String, Object)
        Dim IsDirty As Boolean
        ''' <summary>
        ''' The public text fields are stored unpadded; AsString pads them to each layout's width
        ''' and FromString fills them back from the record.
        ''' </summary>
        Dim Dist As String
        Dim Code As String
        Dim Name As String
        Dim NameAbbr As String
        Dim AuditId As String
        ''' <summary>
        ''' Converted to and from the AuditDate slot by a different helper in each layout.
        ''' </summary>
        Dim AuditDate As DateTime
        Dim AuditTime As Integer
        ''' <summary>
        ''' Shared scratch records used by every instance; each AsString or FromString call
        ''' overwrites them, so their contents reflect only the most recent call.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
#End Region
        ''' <summary>
        ''' The HP layout is 2+4+30+8+4+4+4 = 56 characters. Dist takes positions 1-2, Code 3-6 and
        ''' Name 7-36, and GetSize reports this structure's marshaled size for every format other
        ''' than QDBI.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' Works the same way as the QDBI AsString: marshal to unmanaged memory, copy the bytes
            ''' out, then map each byte to a character.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)

                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte

                    ' Both managed and unmanaged buffers required.

                    ' First allocate a suitable managed array.
                    ' Next, allocate off managed heap
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

                    ' Copy from the struct to the unmanaged memory block.
                    Try
                        ' StructureToPtr must run before the copy, because the unmanaged block
                        ' holds nothing until it does.
                        Marshal.StructureToPtr(Me, ptr, True)

                        ' Copy from the unmanaged memory to the byte array.
                        Marshal.Copy(ptr, arr, 0, size)

                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The returned string has exactly Marshal.SizeOf(Me) characters.
                    Return ByteArrayToString(arr)

                Catch ex As Exception
                    MsgBox("Error in Internal " & "AsString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal " & "AsString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses an HP-layout string into a new HPStruct; Me is not modified.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)

                    ' Pads short input with spaces to the record size so PtrToStructure always
                    ' finds a full record; extra characters beyond the size are ignored.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    ' Copy from the unmanaged memory into the struct.
                    Dim [structure] As HPStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' No use for ptr from here on.
                    Marshal.FreeHGlobal(ptr)
                    Return [structure]

                Catch ex As Exception
                    MsgBox("Error in Internal " & "FromString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal " & "FromString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' One character per byte via Chr; a Nothing array returns as many spaces as the
            ''' marshaled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim StringArray As String
                Try
                    Dim SizeHPStruct As Integer = Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then Return New String(CChar(Space(1)), SizeHPStruct)
                    Dim sb As New Text.StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    StringArray = sb.ToString()
                    Return StringArray
                Catch ex As Exception
                    MsgBox("Error in " & "ByteArrayToString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in " & "ByteArrayToString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Produces UTF-16 bytes, two per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim _objUnicodeEncoding As New Text.UnicodeEncoding
                    Return _objUnicodeEncoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in " & "StringToByteArray" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in " & "StringToByteArray" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure


        ''' <summary>
        ''' The text is trimmed and upper-cased first, as in AsString and FromString, so "QDBI",
        ''' "qdbi" or " QDBI" selects the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Any text other than QDBI, including an empty one, falls through to the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try

                    ' Measures the shared instance, so the result is the marshaled size of the
                    ' QDBI record.
                    Return Marshal.SizeOf(sQDBIInt)

                Catch ex As Exception
                    MsgBox("Error in " & "GetSizeQDBI" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in " & "GetSizeQDBI" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try

                    Return Marshal.SizeOf(sHPInt)

                Catch ex As Exception
                    MsgBox("Error in " & "GetSizeMPE" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in " & "GetSizeMPE" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function



        ''' <summary>
        ''' Builds the record in the chosen layout from the current field values; a Nothing field
        ''' becomes spaces of that field's width, so the output length never depends on the data.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Normalizes once so " qdbi" and "QDBI" pick the same layout; anything else, including
            ' Nothing, takes the HP branch.
            Dim TrimAndUpperDataFormatString As String = Trim(UCase(DataFormatString))
            If TrimAndUpperDataFormatString = "QDBI" Then
                Try

                    ' Writes straight into the shared sQDBIInt, replacing whatever an earlier call
                    ' left there.
                    With sQDBIInt
                        If Dist IsNot Nothing Then
                            ' Dist is padded to 3 and passed through InflateString with "0" and
                            ' False; FromString narrows it back to 2 with DeflateString.
                            .Dist = CType(QSSNETBase.QSSHPNET.InflateString(Dist.PadRight(3), 3, "0", False), Char())
                        Else
                            .Dist = CType(QSSNETBase.QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If Code IsNot Nothing Then
                            ' Each text field is padded to its width before VBStrToHPStr, so Name
                            ' "SMITH" goes in as "SMITH" followed by 25 spaces.
                            .Code = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Code.PadRight(4), 4), Char())
                        Else
                            .Code = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If Name IsNot Nothing Then
                            .Name = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30), Char())
                        Else
                            .Name = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8), Char())
                        Else
                            .NameAbbr = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If AuditId IsNot Nothing Then
                            .AuditId = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                        Else
                            .AuditId = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' AuditDate is a DateTime value and cannot be Nothing, so it needs no null
                        ' branch, unlike the text fields.
                        .AuditDate = CType(QSSNETBase.QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                        .AuditTime = CType(QSSNETBase.QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                    End With
                    ' Marshals the filled scratch record into the final string.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public " & "AsString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public " & "AsString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try

                    ' HP branch: the same field order as above, but with the widths of the HP
                    ' layout, for example 2 for Dist and 4 for AuditId.
                    With sHPInt
                        If Dist IsNot Nothing Then
                            .Dist = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2), Char())
                        Else
                            .Dist = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Code IsNot Nothing Then
                            .Code = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Code.PadRight(4), 4), Char())
                        Else
                            .Code = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If Name IsNot Nothing Then
                            .Name = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30), Char())
                        Else
                            .Name = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8), Char())
                        Else
                            .NameAbbr = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If AuditId IsNot Nothing Then
                            .AuditId = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                        Else
                            .AuditId = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' Date and time use the COMP helpers here instead of the unsigned-number
                        ' helpers used by the QDBI branch.
                        .AuditDate = CType(QSSNETBase.QSSHPNET.VBDateToCOMP(AuditDate), Char())
                        .AuditTime = CType(QSSNETBase.QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
                    End With
                    ' The result has Marshal.SizeOf(sHPInt) characters.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public " & "AsString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public " & "AsString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' Parses a record string into a new M_TEST_MASTER and leaves Me unchanged; the format text
        ''' is normalized exactly as in AsString.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_TEST_MASTER
            Try
                ' Calling the constructor gives the result its own Tag and ExtraData; IsDirty
                ' keeps its default False.
                Dim [structure] As New M_TEST_MASTER(Nothing)
                Dim TrimAndUpperDataFormatString As String = Trim(UCase(DataFormatString))

                If TrimAndUpperDataFormatString = "QDBI" Then

                    ' Overwrites the shared scratch record, then reads each field back out of it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Dist is narrowed from the 3 stored characters to 2 with DeflateString, which
                    ' reverses the InflateString step in AsString.
                    [structure].Dist = QSSNETBase.QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2).ToString()
                    [structure].Code = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
                    [structure].Name = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                    [structure].NameAbbr = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                    [structure].AuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    ' Date and time are decoded with the unsigned-number helpers, matching the
                    ' encoders used by the QDBI branch of AsString.
                    [structure].AuditDate = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    [structure].AuditTime = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime))

                Else

                    ' HP branch: the shared sHPInt is replaced by the parsed record before its
                    ' fields are converted.
                    sHPInt = sHPInt.FromString(str)
                    [structure].Dist = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                    [structure].Code = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
                    [structure].Name = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                    [structure].NameAbbr = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                    [structure].AuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                    ' COMP decoders here pair with the VBDateToCOMP and VarToCOMP encoders in
                    ' AsString.
                    [structure].AuditDate = QSSNETBase.QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                    [structure].AuditTime = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.AuditTime))

                End If
                ' A structure is returned by value, so the caller gets its own copy of the parsed
                ' fields.
                Return [structure]
            Catch ex As Exception
                MsgBox("Error in Public " & "FromString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public " & "FromString" & ".  Class>" & "PERPAY" & " and structure>" & "M_TEST_MASTER" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

            End Try

        End Function

        ''' <summary>
        ''' obj is not read; the record is built from this instance's own fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed record boxed as an IMasterfileRetriever; this instance stays
        ''' unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


        ''' <summary>
        ''' The argument is never read. The constructor creates Tag and ExtraData and leaves every
        ''' other field at its default.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

    End Structure

End Class
