' Maps fixed-width record layouts onto VB structures: PAYROLL declares payroll-liability fields
' and reports record sizes, while ODOMETER converts its fields to and from a flat character record
' in one of two layouts. A format string of "QDBI", after trimming and upper-casing, selects the
' 37-position layout in QDBIStruct, and any other value selects the 24-position layout in
' HPStruct. Going out, AsString copies each field into a shared scratch instance of the chosen
' layout, and that layout's own AsString marshals it to unmanaged memory and back into a string of
' one character per byte. FromString runs the same path in reverse and builds a new ODOMETER. The
' scratch values sHPInt and sQDBIInt are Shared, so every call reads and overwrites the same two
' values; each method that catches an error shows a message box and then throws an
' ApplicationException carrying the original message and stack trace as text.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORForm.TELTANORShared
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class GLDSYS
    Partial Public Structure PAYROLL
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData get fresh instances only from the New(dummy) constructor; a PAYROLL
        ''' created as a plain default value, such as by Dim without New, has both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean
        'FileName:GLDSYSPAY
        'Detail-1-field variables for externally indexed set PAYTYPIX
        Public RefDist As String '(X14)
        'Detail-2-field variables for internally indexed master set GLSHXREF
        Public No As String '(X6)
        'Detail-3-field variables for detail set OPUB-ARRL
        Public DiNo As String '(X2)
        Public YrNo As String '(X2)
        'Detail-5-field variables for detail set PAY-LIABILITY
        Public DatePaid As Date '(9(8))
        Public Desc As String '(X20)
        Public Acctclass As String '(X28)
        Public Amount As Double '(S9(8)V99)
        Public LiabFlag As String '(X1)
        Public RecType As String '(X1)
        Public PostingCtl As String '(X1)
        Public ActualDatePaid As Date '(9(8))
        'Detail-20-field variables for automatic set PAY-ACTUAL
        'Detail-21-field variables for manual set COMPLETION
        Public AuditDate As Date '(9(8))
        Public AuditId As String '(X4)
        Public AuditTime As Integer '(9(8))

        ''' <summary>
        ''' One scratch instance of each layout, shared by every PAYROLL. GetSize measures these
        ''' values, and Marshal.SizeOf on a boxed structure returns the unmanaged size of its type,
        ''' so their field contents do not affect the result.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' dummy is never read, so any string, including Nothing, gives the same result.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Shared and reads only the two scratch layouts, so it needs no PAYROLL instance.
        ''' </summary>
        Public Overloads Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The argument is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects
            ' the interface size, and any other value gets the minicomputer size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The dialog blocks until dismissed before the ApplicationException is thrown,
                    ' and the original exception travels only as text in the message, not as
                    ' InnerException.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>PAYROLL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>PAYROLL.  message>" & _
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>PAYROLL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>PAYROLL.  message>" & _
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure '(PAYROLL)

    Partial Public Structure ODOMETER
        Implements TELTANORNetBase.IMasterfileRetriever

        'FileName:GLDSYSODOM
        'Detail-1-field variables for detail set TAX-RATE-YEAR
        'Detail-5-field variables for externally indexed set GLODOMIX
        'Detail-6-field variables for manual set COMPLETION

        Public Sub New(ByVal dummy As String)
            ' dummy is not read; FromString calls this with Nothing so each parsed record starts
            ' with its own Tag object and an empty ExtraData dictionary.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Shared, so a caller can size a buffer for either layout before any ODOMETER exists.
        ''' </summary>
        Public Overloads Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' As in AsString and FromString, the argument is trimmed and upper-cased here, so
            ' "qdbi" or " QDBI" also selects the 37-position size. Any other value gets the
            ' 24-position size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>ODOMETER.  message>" & _
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>ODOMETER.  message>" & _
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Serializes this instance's fields into one record string whose length equals GetSize for
        ''' the same format string: 37 characters for QDBI and 24 otherwise, one character per
        ''' marshalled byte.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim formatString As String = Trim(UCase(DataFormatString))
            If formatString = "QDBI" Then
                Try
                    ' Every field of the shared scratch record is assigned below before
                    ' marshalling, so nothing from an earlier call or an earlier FromString
                    ' reaches the output. Each char array assigned must hold exactly the SizeConst
                    ' count declared in QDBIStruct, or marshalling throws ArgumentException.
                    With sQDBIInt
                        ' DiNo takes 3 positions in this layout against 2 in HPStruct. It is
                        ' padded to 3 and then passed through InflateString with "0", and
                        ' FromString reads it back with DeflateString at width 2.
                        If DiNo IsNot Nothing Then
                            .DiNo = InflateString(DiNo.PadRight(3), 3, "0", False)
                        Else
                            .DiNo = InflateString(Space(3), 3, "0", False)
                        End If
                        ' A Nothing field is written as blanks of the field width; for example
                        ' YrNo = "7" becomes "7 " and Nothing becomes two spaces. PadRight only
                        ' lengthens, so a longer value reaches VBStrToHPStr at its full length.
                        If YrNo IsNot Nothing Then
                            .YrNo = VBStrToHPStr(YrNo.PadRight(2), 2)
                        Else
                            .YrNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Kind IsNot Nothing Then
                            .Kind = VBStrToHPStr(Kind.PadRight(2), 2)
                        Else
                            .Kind = VBStrToHPStr(Space(2), 2)
                        End If
                        If NextNo IsNot Nothing Then
                            .NextNo = VBStrToHPStr(NextNo.PadRight(6), 6)
                        Else
                            .NextNo = VBStrToHPStr(Space(6), 6)
                        End If
                        ' This layout gives AuditDate and AuditTime 8 positions each, written as
                        ' unsigned numbers, while HPStruct packs each into 4 positions through the
                        ' COMP converters; AuditTime is written with 8 digits and 0 decimals.
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                        ' AuditId is padded to 8 here but to 4 in the other layout, matching each
                        ' layout's AuditId width.
                        If AuditId IsNot Nothing Then
                            .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = VBStrToHPStr(Space(8), 8)
                        End If
                    End With
                    ' Marshals the filled shared instance into a 37-character string, zero-based:
                    ' DiNo 0-2, YrNo 3-4, Kind 5-6, NextNo 7-12, AuditDate 13-20, AuditTime 21-28
                    ' and AuditId 29-36.
                    AsString = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>ODOMETER.  message>" & _
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Same assignments as the QDBI branch, except that DiNo goes in at width 2
                    ' without InflateString, the audit date and time use the COMP converters, and
                    ' AuditId is 4 wide.
                    With sHPInt
                        If DiNo IsNot Nothing Then
                            .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If YrNo IsNot Nothing Then
                            .YrNo = VBStrToHPStr(YrNo.PadRight(2), 2)
                        Else
                            .YrNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Kind IsNot Nothing Then
                            .Kind = VBStrToHPStr(Kind.PadRight(2), 2)
                        Else
                            .Kind = VBStrToHPStr(Space(2), 2)
                        End If
                        If NextNo IsNot Nothing Then
                            .NextNo = VBStrToHPStr(NextNo.PadRight(6), 6)
                        Else
                            .NextNo = VBStrToHPStr(Space(6), 6)
                        End If
                        ' VBDateToCOMP and VarToCOMP must each yield exactly 4 characters, the
                        ' SizeConst of AuditDate and AuditTime in HPStruct.
                        .AuditDate = VBDateToCOMP(AuditDate)
                        .AuditTime = VarToCOMP(AuditTime, 8, 0)
                        If AuditId IsNot Nothing Then
                            .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = VBStrToHPStr(Space(4), 4)
                        End If
                    End With
                    ' Gives a 24-character record, zero-based: DiNo 0-1, YrNo 2-3, Kind 4-5,
                    ' NextNo 6-11, AuditDate 12-15, AuditTime 16-19 and AuditId 20-23.
                    AsString = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>ODOMETER.  message>" & _
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Reads no field of this instance. It parses str in the chosen layout and returns a new
        ''' ODOMETER, which StringToObject exposes through the interface. The parsed layout replaces
        ''' the shared scratch value and stays there until the next call.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As ODOMETER
            Try
                ' Built through the constructor so the result gets its own Tag and ExtraData
                ' rather than Nothing.
                Dim result As ODOMETER = New ODOMETER(Nothing)
                Dim formatString As String = Trim(UCase(DataFormatString))
                If formatString = "QDBI" Then
                    ' Characters past position 36 of str are ignored, because only the 37-position
                    ' record is read into the layout.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' DiNo comes from 3 positions and is narrowed with DeflateString to width 2,
                    ' the reverse direction of the InflateString call in AsString.
                    result.DiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                    result.YrNo = HPStrToVBStr(New String(sQDBIInt.YrNo))
                    result.Kind = HPStrToVBStr(New String(sQDBIInt.Kind))
                    result.NextNo = HPStrToVBStr(New String(sQDBIInt.NextNo))
                    result.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    ' CInt throws OverflowException when the converted value lies outside the
                    ' Integer range, and it rounds a fractional value to the nearest even integer.
                    result.AuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                    result.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                Else
                    ' Same steps for the 24-position layout, reading DiNo directly at width 2 and
                    ' the audit date and time back through the COMP converters.
                    sHPInt = sHPInt.FromString(str)
                    result.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
                    result.YrNo = HPStrToVBStr(New String(sHPInt.YrNo))
                    result.Kind = HPStrToVBStr(New String(sHPInt.Kind))
                    result.NextNo = HPStrToVBStr(New String(sHPInt.NextNo))
                    result.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                    result.AuditTime = CInt(COMPToVar(New String(sHPInt.AuditTime), 0))
                    result.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                End If
                FromString = result
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>ODOMETER.  message>" & _
                    ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Returns this instance's record through AsString, so the output depends only on this
        ''' instance and DataFormatString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' FromString returns a value type, so the ODOMETER comes back boxed as the interface;
        ''' changes made through the boxed copy reach no other ODOMETER.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' The 24-position layout. Under the default sequential layout and ANSI character
        ''' marshalling, field order here is byte order in the record and each Char takes one byte,
        ''' so reordering or resizing a field changes the record format and GetSize.
        ''' </summary>
        Private Structure HPStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Kind() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend NextNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char

            ''' <summary>
            ''' Copies the structure into a temporary unmanaged block of exactly SizeOf(Me) bytes,
            ''' copies those bytes into a managed array, and turns them into a string with one
            ''' character per byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim bytes(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        ' Each char array must hold exactly its SizeConst elements; any other
                        ' length makes StructureToPtr throw ArgumentException, which the Catch
                        ' below reports.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        ' Freed in Finally so the unmanaged block is released even when
                        ' marshalling throws.
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>ODOMETER.  message>" & _
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct parsed from str; Me supplies only its type and size, and its
            ''' field values are not read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies str as ANSI bytes plus a terminating zero.
                    ' PtrToStructure then reads SizeOf(Me) bytes, 24 here, from that copy, so a
                    ' shorter str is first padded with spaces to a full record.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure fills each char array with exactly its SizeConst characters,
                    ' taken in field order from the first 24 bytes.
                    Dim result As HPStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>ODOMETER.  message>" & _
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte through Chr, so the string has one character per byte; for example 24
            ''' bytes give 24 characters. Chr maps values of 128 and above through the current ANSI
            ''' code page. A Nothing array gives 24 spaces, the record size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), size)
                        Exit Function
                    End If
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    ByteArrayToString = sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>ODOMETER.  message>" & _
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian with no byte-order mark, two bytes per character, so
            ''' a 24-character record gives 48 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>ODOMETER.  message>" & _
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure '(HPStruct)

        ''' <summary>
        ''' The 37-position layout used for format QDBI. Marshalling follows the same rules as
        ''' HPStruct, with DiNo one position wider and the audit date, time and id 8 positions each.
        ''' </summary>
        Private Structure QDBIStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Kind() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend NextNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char

            ''' <summary>
            ''' Same marshalling path as HPStruct.AsString, producing a 37-character string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim bytes(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>ODOMETER.  message>" & _
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PtrToStructure reads SizeOf(Me) bytes, 37 here, from the ANSI copy of str,
                    ' so a shorter str is first padded with spaces to a full interface record.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Me supplies only the type; the result is a fresh value whose arrays each
                    ' hold their SizeConst characters.
                    Dim result As QDBIStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>ODOMETER.  message>" & _
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Sized from the shared QDBI scratch value, so a Nothing array yields 37 spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), size)
                        Exit Function
                    End If
                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    ByteArrayToString = sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>ODOMETER.  message>" & _
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same UTF-16 encoding as in HPStruct, so a 37-character record gives 74 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>ODOMETER.  message>" & _
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure '(QDBIStruct)

    End Structure 'ODOMETER

End Class
