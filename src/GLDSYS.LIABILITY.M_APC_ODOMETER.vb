' Converts M_APC_ODOMETER records between their public .NET fields and fixed-width character
' records in one of two layouts. The layout is chosen by a format name: "QDBI", or the HP layout
' for any other name. AsString converts each field with QSSHPNET helpers into a Shared scratch
' structure (sQDBIInt or sHPInt), marshals that structure into unmanaged memory and turns each
' byte into one character. FromString runs the same path in reverse, and the IMasterfileRetriever
' members forward to these two methods. Because the scratch structures are Shared, every
' conversion overwrites the previous one, and a LIABILITY QDBIStruct gets the same marshalling
' helpers only when TARGET_DB is not "INFORMIX".
Imports System.Data.SqlTypes
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text
#If TARGET_DB <> "INFORMIX" Then
Partial Public Class GLDSYS
    Partial Public Structure LIABILITY

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Builds the raw record text. StructureToPtr writes the structure into a buffer of
            ''' Marshal.SizeOf bytes, the bytes are copied out, and ByteArrayToString maps each byte
            ''' to one character, so the string length equals the marshalled size.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    '
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' b is sized from the same SizeOf as the allocation, so Copy fills it exactly
                    ' with no leftover bytes.
                    Dim b(Marshal.SizeOf(Me) - 1) As Byte
                    Dim p As IntPtr = Marshal.AllocHGlobal(size)
                    ' Copy to allocated memory
                    Try
                        Marshal.StructureToPtr(Me, p, True)
                        Marshal.Copy(p, b, 0, size)
                    Finally
                        ' The Finally frees the unmanaged buffer even when StructureToPtr or Copy
                        ' throws, for example when an embedded Char array does not match its
                        ' declared SizeConst length.
                        Marshal.FreeHGlobal(p)
                    End Try
                    AsString = ByteArrayToString(b)
                    '
                Catch ex As Exception
                    ' The error is shown in a message box and then rethrown as
                    ' ApplicationException with the original message and stack trace in its text,
                    ' so callers still see the failure; the original exception is not attached as
                    ' InnerException.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>LIABILITY.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>LIABILITY.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns a new structure parsed from str; Me only supplies the size and type, and its
            ''' own fields are left unchanged. A Nothing str gives a zero pointer, PtrToStructure
            ''' then returns Nothing, and a default structure comes back; characters beyond the
            ''' structure size are ignored because only size bytes are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As LIABILITY.QDBIStruct

                Try
                    '
                    ' Copy to allocated memory, padding if necessary
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads Marshal.SizeOf of this structure from the ANSI copy, so
                    ' a shorter str is first padded with spaces to that length.
                    Dim p As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Copy from allocated memory
                    Dim res As Object = Marshal.PtrToStructure(p, Me.GetType)
                    FromString = If(res Is Nothing, CType(New QDBIStruct, LIABILITY.QDBIStruct), CType(res, LIABILITY.QDBIStruct))
                    ' The ANSI copy is released only after PtrToStructure has read it; FreeHGlobal
                    ' accepts the zero pointer produced for a Nothing str.
                    Marshal.FreeHGlobal(p)
                    '
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>LIABILITY.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>LIABILITY.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Chr maps bytes 0 to 127 to the same ASCII code and higher bytes through the system
            ''' ANSI code page, giving one character per byte. A Nothing array instead yields a run
            ''' of spaces as long as sQDBIInt marshals.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    '
                    ' Get size of structure to add padding, if necessary
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)

                    ' AsString always passes an allocated array, so the blank branch is reached
                    ' only by a direct call with Nothing.
                    If byteArray Is Nothing Then
                        ' Return blank string
                        Return New String(Space(1), size)
                    Else
                        ' Convert byte array to string
                        Dim str As String = ""
                        For Each b As Byte In byteArray
                            str = str & Chr(b).ToString
                        Next
                        Return str
                    End If
                    '
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>LIABILITY.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>LIABILITY.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Unicode is the shared Encoding property reached through the UTF8Encoding name, so
            ''' the result is UTF-16 little-endian with two bytes per character: "AB" gives 4 bytes,
            ''' not 2. A Nothing str raises ArgumentNullException, which is reported like the other
            ''' errors.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    '
                    Return System.Text.UTF8Encoding.Unicode.GetBytes(str)
                    '
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>LIABILITY.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>LIABILITY.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure


    End Structure
End Class
'
#End If
Partial Public Class GLDSYS

    Partial Public Structure M_APC_ODOMETER
        Implements IMasterfileRetriever

        ' RELATIVE KEYS
        Public Tag As Object
        ''' <summary>
        ''' Tag and ExtraData are allocated only by the String constructor; a default M_APC_ODOMETER
        ''' leaves both Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' No conversion here reads or sets IsDirty, so a record returned by FromString has it
        ''' False.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' ApcoDiNo occupies 2 characters in the HP layout and 3 in QDBI; ApcoKey is 8 and
        ''' ApcoNextNo is 6 in both layouts.
        ''' </summary>
        Public ApcoDiNo As String
        Public ApcoKey As String
        Public ApcoNextNo As String
        ''' <summary>
        ''' ApcoAuditDate is stored as a 4-character COMP value in HP and an 8-character unsigned
        ''' number in QDBI. An unset Date is Date.MinValue and is converted like any other value.
        ''' </summary>
        Public ApcoAuditDate As Date
        ''' <summary>
        ''' ApcoAuditId is 4 characters wide in HP and 8 in QDBI.
        ''' </summary>
        Public ApcoAuditId As String
        ''' <summary>
        ''' ApcoAuditTime is converted as 8 digits with 0 decimals in both layouts, then stored in 4
        ''' characters in HP and 8 in QDBI.
        ''' </summary>
        Public ApcoAuditTime As Integer
        ' Common fields
        Private Shared sHPInt As M_APC_ODOMETER.HPStruct = Nothing
        ''' <summary>
        ''' The scratch structures are shared by every M_APC_ODOMETER value. After any AsString or
        ''' FromString they hold the last record converted in that layout, whichever instance made
        ''' the call; GetSize reads only their marshalled size.
        ''' </summary>
        Private Shared sQDBIInt As M_APC_ODOMETER.QDBIStruct = Nothing

        ''' <summary>
        ''' A VB structure cannot declare a parameterless constructor, so this overload takes an
        ''' argument it never reads just to allocate Tag and ExtraData; FromString calls it with
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)

            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            '
        End Sub

        ''' <summary>
        ''' Returns the record length in characters for a layout. Each Char element marshals as one
        ''' byte, so QDBI is 3+8+6+8+8+8 = 41 and HP is 2+8+6+4+4+4 = 28.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' As in AsString and FromString, the name is trimmed and uppercased first, so
            ' "qdbi" or " QDBI" also returns the QDBI size; anything else returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' Each field is padded to its width and converted by QSSHPNET into a Char array. The
        ''' marshaller then needs every array to match its SizeConst length; otherwise the resulting
        ''' ArgumentException surfaces as the ApplicationException below.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Trimming before uppercasing lets " qdbi " choose QDBI; any other value, blank
            ' included, falls to the HP layout in Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"

                    Try
                        ' Convert relative keys from normal string to QDBI 
                        With sQDBIInt
                            If ApcoDiNo IsNot Nothing Then
                                ' The QDBI key is inflated into 3 characters with a "0" fill, and
                                ' FromString deflates it back to 2 characters.
                                .ApcoDiNo = CType(QSSHPNET.InflateString(ApcoDiNo.PadRight(3), 3, "0", False), Char())
                            Else
                                ' Nothing is written as blanks of the field width instead of
                                ' failing on PadRight; the same pattern applies to every string
                                ' field.
                                .ApcoDiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            End If
                            If ApcoKey IsNot Nothing Then
                                .ApcoKey = CType(QSSHPNET.VBStrToHPStr(ApcoKey.PadRight(8), 8), Char())
                            Else
                                .ApcoKey = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If ApcoNextNo IsNot Nothing Then
                                .ApcoNextNo = CType(QSSHPNET.VBStrToHPStr(ApcoNextNo.PadRight(6), 6), Char())
                            Else
                                .ApcoNextNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If
                            .ApcoAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(ApcoAuditDate), Char())
                            If ApcoAuditId IsNot Nothing Then
                                .ApcoAuditId = CType(QSSHPNET.VBStrToHPStr(ApcoAuditId.PadRight(8), 8), Char())
                            Else
                                .ApcoAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            .ApcoAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(ApcoAuditTime, 8, 0), Char())
                        End With
                        ' The text is read from the shared structure just filled, so it reflects
                        ' this call's values even though the structure is overwritten by the next
                        ' conversion.
                        AsString = sQDBIInt.AsString
                        '
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else

                    Try
                        ' Convert relative keys from normal string to MPE 
                        With sHPInt
                            If ApcoDiNo IsNot Nothing Then
                                ' In HP the key is a plain 2-character string, unlike the inflated
                                ' 3-character QDBI form.
                                .ApcoDiNo = CType(QSSHPNET.VBStrToHPStr(ApcoDiNo.PadRight(2), 2), Char())
                            Else
                                .ApcoDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If ApcoKey IsNot Nothing Then
                                .ApcoKey = CType(QSSHPNET.VBStrToHPStr(ApcoKey.PadRight(8), 8), Char())
                            Else
                                .ApcoKey = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If ApcoNextNo IsNot Nothing Then
                                .ApcoNextNo = CType(QSSHPNET.VBStrToHPStr(ApcoNextNo.PadRight(6), 6), Char())
                            Else
                                .ApcoNextNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                            End If
                            .ApcoAuditDate = CType(QSSHPNET.VBDateToCOMP(ApcoAuditDate), Char())
                            If ApcoAuditId IsNot Nothing Then
                                ' The HP audit ID is padded to 4 characters, where QDBI uses 8.
                                .ApcoAuditId = CType(QSSHPNET.VBStrToHPStr(ApcoAuditId.PadRight(4), 4), Char())
                            Else
                                .ApcoAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            .ApcoAuditTime = CType(QSSHPNET.VarToCOMP(ApcoAuditTime, 8, 0), Char())
                        End With
                        AsString = sHPInt.AsString
                        '
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

            End Select

        End Function

        ''' <summary>
        ''' Returns a new record built from str. Me's fields, Tag and ExtraData are neither read nor
        ''' changed; only the shared scratch structure is overwritten. The scratch FromString
        ''' returns a fresh structure, which is stored back into sQDBIInt or sHPInt before its
        ''' fields are read.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_APC_ODOMETER

            Try
                '
                Dim pt As New M_APC_ODOMETER(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Convert relative keys from QDBI to nornal string
                        With sQDBIInt
                            ' DeflateString reduces the 3-character QDBI value to 2 characters
                            ' with a "0" fill, mirroring InflateString in AsString.
                            pt.ApcoDiNo = QSSHPNET.DeflateString(CStr(.ApcoDiNo), 2, "0", True)
                            pt.ApcoKey = QSSHPNET.HPStrToVBStr(CStr(.ApcoKey))
                            pt.ApcoNextNo = QSSHPNET.HPStrToVBStr(CStr(.ApcoNextNo))
                            pt.ApcoAuditDate = QSSHPNET.HPUnsignedNumToVBDate(CStr(.ApcoAuditDate))
                            pt.ApcoAuditId = QSSHPNET.HPStrToVBStr(CStr(.ApcoAuditId))
                            ' CInt raises OverflowException for a converted value outside the
                            ' Integer range, which is reported by the handler below.
                            pt.ApcoAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(CStr(.ApcoAuditTime), 0))
                        End With
                    Case Else
                        ' Copy from allocated memory
                        sHPInt = sHPInt.FromString(str)
                        ' Convert relative keys from MPE to normal string
                        With sHPInt
                            pt.ApcoDiNo = QSSHPNET.HPStrToVBStr(CStr(.ApcoDiNo))
                            pt.ApcoKey = QSSHPNET.HPStrToVBStr(CStr(.ApcoKey))
                            pt.ApcoNextNo = QSSHPNET.HPStrToVBStr(CStr(.ApcoNextNo))
                            pt.ApcoAuditDate = QSSHPNET.COMPToVBDate(CStr(.ApcoAuditDate))
                            pt.ApcoAuditId = QSSHPNET.HPStrToVBStr(CStr(.ApcoAuditId))
                            ' As in the QDBI branch, a COMP value that converts outside the
                            ' Integer range fails in CInt.
                            pt.ApcoAuditTime = CInt(QSSHPNET.COMPToVar(CStr(.ApcoAuditTime), 0))
                        End With
                End Select
                ' pt came from the String constructor, so the returned record has Tag and
                ' ExtraData allocated but empty.
                FromString = pt
                '
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' obj is not read; the record serialized is this instance's own fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

            Return AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' The parsed record is returned boxed as IMasterfileRetriever, and Me is left unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject

            Return FromString(str, DataFormatString)

        End Function

        ''' <summary>
        ''' Lays out the 28-character HP record in field order with no padding between fields.
        ''' </summary>
        Private Structure HPStruct

            ' Level 0 items
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ApcoDiNo As Char()
            ''' <summary>
            ''' Offsets: ApcoDiNo 0-1, ApcoKey 2-9, ApcoNextNo 10-15, ApcoAuditDate 16-19,
            ''' ApcoAuditId 20-23, ApcoAuditTime 24-27.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ApcoKey As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ApcoNextNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ApcoAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ApcoAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ApcoAuditTime As Char()

            ''' <summary>
            ''' Returns exactly 28 characters, one per marshalled byte, which is the form the outer
            ''' FromString expects back for the HP layout.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    '
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim b(Marshal.SizeOf(Me) - 1) As Byte
                    Dim p As IntPtr = Marshal.AllocHGlobal(size)
                    ' Copy to allocated memory
                    Try
                        Marshal.StructureToPtr(Me, p, True)
                        Marshal.Copy(p, b, 0, size)
                    Finally
                        Marshal.FreeHGlobal(p)
                    End Try
                    AsString = ByteArrayToString(b)
                    '
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' A 20-character str is padded with 8 spaces before marshalling; a 40-character str
            ''' has its last 12 characters ignored, since only 28 bytes are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As M_APC_ODOMETER.HPStruct

                Try
                    '
                    ' Copy to allocated memory, padding if necessary
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The string is converted to ANSI bytes, and PtrToStructure reads the
                    ' structure's full size from them, so a shorter str is first padded with
                    ' spaces to 28 characters.
                    Dim p As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Copy from allocated memory
                    Dim res As Object = Marshal.PtrToStructure(p, Me.GetType)
                    ' A Nothing str reaches this line with res Nothing, so a default HPStruct
                    ' whose arrays are Nothing is returned.
                    FromString = If(res Is Nothing, CType(New HPStruct, M_APC_ODOMETER.HPStruct), CType(res, M_APC_ODOMETER.HPStruct))
                    Marshal.FreeHGlobal(p)
                    '
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Uses the same byte-to-character mapping as the LIABILITY version, built with a
            ''' StringBuilder; a Nothing array yields 28 spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    '
                    ' Get size of structure to add padding, if necessary
                    Dim size As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        Return New String(Space(1), size)
                    Else
                        ' Convert byte array to string
                        Dim strBuild As New StringBuilder
                        For Each b As Byte In byteArray
                            strBuild.Append(Chr(b))
                        Next

                        Return strBuild.ToString
                    End If
                    '
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns UTF-16 bytes through Encoding.Unicode, two per character, in the same way as
            ''' the LIABILITY version.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    '
                    Return System.Text.UTF8Encoding.Unicode.GetBytes(str)
                    '
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        Partial Private Structure QDBIStruct

            ' Level 0 items
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend ApcoDiNo As Char()
            ''' <summary>
            ''' Offsets in the 41-character QDBI record: ApcoDiNo 0-2, ApcoKey 3-10, ApcoNextNo
            ''' 11-16, ApcoAuditDate 17-24, ApcoAuditId 25-32, ApcoAuditTime 33-40.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ApcoKey As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ApcoNextNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ApcoAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ApcoAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ApcoAuditTime As Char()

            ''' <summary>
            ''' Returns exactly 41 characters, one per marshalled byte, for the QDBI branch of the
            ''' outer AsString.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    '
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim b(Marshal.SizeOf(Me) - 1) As Byte
                    Dim p As IntPtr = Marshal.AllocHGlobal(size)
                    ' Copy to allocated memory
                    Try
                        Marshal.StructureToPtr(Me, p, True)
                        Marshal.Copy(p, b, 0, size)
                    Finally
                        Marshal.FreeHGlobal(p)
                    End Try
                    AsString = ByteArrayToString(b)
                    '
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' An empty str becomes 41 spaces, and every field is then read from blanks; a Nothing
            ''' str instead produces a default QDBIStruct.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As M_APC_ODOMETER.QDBIStruct

                Try
                    '
                    ' Copy to allocated memory, padding if necessary
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads the full structure size from the ANSI copy, so a
                    ' shorter str is first padded with spaces to 41 characters.
                    Dim p As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Copy from allocated memory
                    Dim res As Object = Marshal.PtrToStructure(p, Me.GetType)
                    ' The result is stored back into sQDBIInt by the caller, replacing the
                    ' previous scratch contents.
                    FromString = If(res Is Nothing, CType(New QDBIStruct, M_APC_ODOMETER.QDBIStruct), CType(res, M_APC_ODOMETER.QDBIStruct))
                    Marshal.FreeHGlobal(p)
                    '
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_APC_ODOMETER.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


        End Structure

    End Structure
End Class
