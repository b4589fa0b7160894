' Converts a vendor employee-conflict record between public .NET fields (strings, a DateTime and
' an Int32) and a fixed-width character record in one of two layouts: a 67-character "QDBI"
' layout, or a 54-character layout used for any other format string. On the way out, AsString
' copies each public field into a Shared scratch structure, marshals that structure into unmanaged
' memory and rebuilds the bytes as a string. On the way in, FromString marshals the string back
' into the scratch structure and copies each field out through the TELTANORNetBase.QSSHPNET
' converters. The scratch structures are Shared, so every instance and every call writes into the
' same buffer. The interface members ObjectToString and StringToObject simply forward to AsString
' and FromString. VENDOR_RELATIONSHIP declares the same public fields and scratch buffers.
Partial Public Class GLDSYS
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
                  Public Structure VENDOR_EMP_CONFLICT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        Public Tag As Object
        ''' <summary>
        ''' Tag and ExtraData are set only by the constructor that takes an argument. A
        ''' default-valued structure, such as one made with Nothing, leaves both of them Nothing.
        ''' </summary>
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public Dist As String
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public AuditId As String
        Public AuditDate As DateTime
        Public AuditTime As Int32
        ''' <summary>
        ''' This is a Shared scratch record for the 54-character layout. AsString overwrites it and
        ''' FromString replaces it, so its contents are always those of whichever instance converted
        ''' last.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        ''' <summary>
        ''' This is the Shared scratch record for the 67-character QDBI layout, with the same
        ''' sharing as sHPInt. GetSize measures it even before it has ever been filled.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = Nothing
        ''' <summary>
        ''' The argument is not read. The constructor exists only so that the two reference fields
        ''' get fresh objects rather than staying Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' Returns the marshaled byte size of the chosen layout, so callers can size or slice raw
        ''' records. Each char array is marshaled one byte per element, so QDBI gives 3+2+30+8+8+8+8
        ''' = 67 and every other format gives 2+2+30+8+4+4+4 = 54.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Int32
            ' This match trims and upper-cases, as AsString and FromString do, so "qdbi" or
            ' " QDBI" also gets the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' On failure, a message box is shown and blocks until it is dismissed; then an
                ' ApplicationException carrying the message and stack trace is thrown. Every Catch
                ' block in this file follows that same pattern.
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' This is reached for any format string other than QDBI, so an unknown or misspelled
            ' format silently gets the 54-character size.
            Try
                Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
            Catch ex As Exception
                MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Serializes this instance into one fixed-width record. It fills the matching Shared
        ''' scratch structure field by field and then calls that structure's AsString. A Nothing
        ''' string field is sent as all spaces of the field's width, so the record length never
        ''' depends on which fields are set.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' This fills the Shared QDBI buffer in place, so two conversions running
                        ' at once would write into the same fields.
                        With sQDBIInt
                            If Me.Dist Is Nothing = False Then
                                ' In the QDBI layout, Dist is three characters wide and goes
                                ' through InflateString with width 3 and fill "0", rather than
                                ' through VBStrToHPStr as in the other layout. For example, "7" is
                                ' first padded to "7  " before that call.
                                .Dist = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Me.Dist.PadRight(3), 3, "0", False)
                            Else
                                .Dist = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If Me.Code Is Nothing = False Then
                                ' PadRight only lengthens the value. A Code of "A" becomes "A "
                                ' before conversion, while a value longer than 2 is passed on at
                                ' full length alongside the width 2.
                                .Code = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Code.PadRight(2), 2)
                            Else
                                .Code = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.Name Is Nothing = False Then
                                .Name = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30)
                            Else
                                .Name = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Me.NameAbbr Is Nothing = False Then
                                .NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Me.AuditId Is Nothing = False Then
                                ' AuditId is eight characters wide here, against four in the
                                ' default layout.
                                .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(8), 8)
                            Else
                                .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' In the QDBI layout, the date and the time go through the
                            ' unsigned-number converters, and each field is eight characters wide.
                            .AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate)
                            ' AuditTime is converted with arguments 8 and 0, the same as the COMP
                            ' path below; only the converter differs between the layouts.
                            .AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8, 0)
                        End With
                        ' The result is built from the Shared buffer just filled, so it reflects
                        ' this instance's fields only as long as nothing else writes that buffer
                        ' in between.
                        Return sQDBIInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Any format string other than QDBI, including an empty one, takes the
                ' 54-character layout.
                Case Else
                    Try
                        With sHPInt
                            If Me.Dist Is Nothing = False Then
                                ' In this layout, Dist is two characters wide and is treated like
                                ' the other text fields, not through InflateString.
                                .Dist = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Dist.PadRight(2), 2)
                            Else
                                .Dist = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.Code Is Nothing = False Then
                                .Code = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Code.PadRight(2), 2)
                            Else
                                .Code = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.Name Is Nothing = False Then
                                .Name = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Name.PadRight(30), 30)
                            Else
                                .Name = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Me.NameAbbr Is Nothing = False Then
                                .NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Me.AuditId Is Nothing = False Then
                                ' AuditId gets only four characters in this layout, so "AB" is
                                ' padded to "AB  ".
                                .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(4), 4)
                            Else
                                .AuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' In this layout, the date and time are converted with the COMP
                            ' converters into four-character fields.
                            .AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(Me.AuditDate)
                            .AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Me.AuditTime, 8, 0)
                        End With
                        Return sHPInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
        ''' <summary>
        ''' Parses one fixed-width record into this instance's fields and returns Me. Because this
        ''' is a structure, the caller's variable is changed in place and the value returned is a
        ''' copy of it. The QDBI and default paths mirror the two AsString layouts field for field.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As VENDOR_EMP_CONFLICT
            Try
                Dim tmpStruct As New VENDOR_EMP_CONFLICT(Nothing)
                ' The layout is chosen with the same trimmed, upper-cased match as AsString, so a
                ' record must be read with the format it was written in, or the fields will shift.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' This replaces the Shared QDBI buffer with the parsed record before the
                        ' fields are read back from it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The three-character QDBI Dist is passed to DeflateString with width 2,
                        ' fill "0" and True, which mirrors the InflateString call used when
                        ' writing.
                        Me.Dist = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                        Me.Code = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
                        Me.Name = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                        Me.NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                        Me.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' The date and time are read back with the unsigned-number converters that
                        ' match the ones AsString uses for QDBI.
                        Me.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        Me.AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                    Case Else
                        ' The same pattern is used for the 54-character layout, reading each char
                        ' array back through HPStrToVBStr or a COMP converter.
                        sHPInt = sHPInt.FromString(str)
                        Me.Dist = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                        Me.Code = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
                        Me.Name = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                        Me.NameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                        Me.AuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        Me.AuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        Me.AuditTime = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                End Select
                ' Because the fields were assigned on Me, returning Me gives the caller the parsed
                ' values.
                Return Me
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Serializes this instance through AsString in the requested format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Parses the string into this instance through FromString, then boxes the resulting
        ''' structure as the interface type.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return CType(Me.FromString(str, DataFormatString), TELTANORNetBase.IMasterfileRetriever)
        End Function
        ''' <summary>
        ''' This is the 54-character record layout. Sequential layout keeps the fields in
        ''' declaration order, and each array is marshaled as a fixed-length run of single bytes.
        ''' </summary>
        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
        Private Structure HPStruct
            ''' <summary>
            ''' Each SizeConst fixes a field's byte width in the record, and the widths here must
            ''' match the padding widths used in AsString.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend Dist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend Code() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime each take four bytes in this layout.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            ''' <summary>
            ''' Produces the raw record text by marshaling the structure itself. Its size comes from
            ''' Marshal.SizeOf, a buffer of that size is allocated, the structure is copied into it,
            ''' and the bytes are read back.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The array bound is size minus 1, because a VB array's bound is its upper
                    ' index; this gives exactly size bytes.
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        ' This writes the fields into unmanaged memory in the sequential layout,
                        ' so the bytes come out in declaration order.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        ' Freeing the memory in Finally releases the unmanaged block even when the
                        ' marshal or the copy throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character through Chr, so the string length equals the
                    ' record size, for example 54.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Rebuilds a structure from record text by putting the string into unmanaged ANSI
            ''' memory and reading the structure back from there. Characters past the structure size
            ''' are not read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim tmpSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Padding a short input with spaces to the structure size means the memory
                    ' block covers every field; for example, a 40-character input gets 14 trailing
                    ' spaces.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(tmpSize)))
                    ' PtrToStructure returns a new boxed structure, so Me is not changed; the
                    ' caller has to use the return value.
                    Dim tmpObj As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return tmpObj
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' When there is no array, this returns a run of spaces as long as the HP record size.
            ''' Otherwise each byte maps to exactly one character.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim tmpSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), tmpSize)
                    End If
                    Dim b As New System.Text.StringBuilder
                    For Each ch As Byte In byteArray
                        b.Append(Chr(ch))
                    Next
                    Return b.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes with UTF-16, which gives two bytes for each character, unlike the
            ''' one-byte-per-character mapping used by ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' This is the 67-character QDBI layout. It differs from the HP layout only in Dist, which
        ''' is three wide, and in the four audit-related fields, which are eight wide each.
        ''' </summary>
        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
        Private Structure QDBIStruct
            ''' <summary>
            ''' This three-byte Dist is the field that AsString fills through InflateString and
            ''' FromString reads back through DeflateString.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> Friend Dist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend Code() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime are each eight bytes wide here, which matches the
            ''' width-8 padding in the QDBI path of AsString.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            ''' <summary>
            ''' This works the same way as the HP AsString, but produces 67 characters because of
            ''' the wider fields.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Works the same way as the HP version. A shorter input is first padded with
            ''' spaces to 67 characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim tmpSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' This pads to the QDBI size rather than the HP size, so a 54-character record
                    ' read as QDBI gets 13 trailing spaces and its fields shift.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(tmpSize)))
                    Dim tmpObj As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return tmpObj
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' When there is no array, this returns spaces sized from the QDBI scratch buffer, so
            ''' the result matches the 67-character layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim tmpSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), tmpSize)
                    End If
                    Dim b As New System.Text.StringBuilder
                    For Each ch As Byte In byteArray
                        b.Append(Chr(ch))
                    Next
                    Return b.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Like the HP version, this produces UTF-16 bytes, two per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>VENDOR_EMP_CONFLICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
             Partial Public Structure VENDOR_RELATIONSHIP
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' The fields here have the same names and types as in VENDOR_EMP_CONFLICT; the
        ''' default-value rule for Tag and ExtraData applies in the same way.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public Dist As String
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public AuditId As String
        Public AuditDate As DateTime
        Public AuditTime As Int32
        ''' <summary>
        ''' These Shared scratch buffers belong to this structure and are separate from the ones in
        ''' VENDOR_EMP_CONFLICT.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing
        ''' <summary>
        ''' The argument is not read. Only Tag and ExtraData are initialized, and every other field
        ''' keeps its default value.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
        End Sub
    End Structure
End Class
