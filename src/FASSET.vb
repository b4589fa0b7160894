' Converts fixed-width masterfile records to and from .NET structures for two record layouts
' chosen by a format name, where "QDBI" selects one layout and any other name selects the MPE
' layout. ASSET_DESC keeps one record's values as ordinary strings, numbers and a Date. To write a
' record, AsString encodes each value with the QSSHPNET helpers into a Shared fixed-width
' structure, marshals that structure to unmanaged bytes and maps each byte to one character.
' FromString runs the same path in reverse. M_BUILDING follows the same pattern for its own fields
' and GetSize. Every conversion shows a message box on failure and then rethrows the error as an
' ApplicationException.
Imports LorroZo.TELTANORNetBase

Partial Public Class FASSET

    ''' <summary>
    ''' This implementation will parase in a file like
    ''' MASTERFILE ,A,,,FASSET,V,4342|PRIMARY|QDBI|DI      |SI   |DESCRIPTION|SEQUENCE|AUDIT_DATE|AUDIT_TIME|AUDIT_ID|F|0|0|0|ASSET_DESC-DI|1|0
    ''' </summary>
    Public Structure ASSET_DESC
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Optional data that can be included with an object.  This data will NOT be saved from AsString()
        ''' </summary>
        Public Tag As Object

        ''' <summary>
        ''' Optional data that can be included with an object.  This data WILL be saved from AsString()
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' Not read or set by any conversion in this structure.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' Written to three characters in the QDBI layout and two in the MPE layout, so the same
        ''' value takes a different width depending on the format name.
        ''' </summary>
        Public FaadDiNo As String
        Public FaadIdNo As String
        Public FaadDescription As String
        Public FaadSeqNo As Integer
        ''' <summary>
        ''' Carried only by the QDBI layout; the MPE path neither writes nor reads the three audit
        ''' fields.
        ''' </summary>
        Public FaadAuditDate As Date
        Public FaadAuditTime As Integer
        Public FaadAuditId As String

        ''' <summary>
        ''' One buffer for each layout, shared by every ASSET_DESC value. Each AsString or
        ''' FromString call overwrites it, so the field copies for one record must finish before
        ''' another call reuses the same buffer.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is never read. This constructor is how Tag and ExtraData get created,
        ''' because a default ASSET_DESC leaves both of them Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the overall size of the structure.  Be sure only to change one of the instances of 
        ''' sizeof calls to match the argument needed for the compiler
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The match ignores case and surrounding spaces, like AsString and FromString,
            ' so " qdbi" here returns the QDBI size. Char is marshaled as one ANSI byte, so MPE is
            ' 44 bytes (2 + 10 + 30 + 2) and QDBI is 71 (3 + 10 + 30 + 4 + 8 + 8 + 8).
            DataFormatString = Trim(UCase(DataFormatString))
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf only measures the marshaled layout from the field attributes,
                    ' so the unfilled Char arrays in the shared buffer do not affect the result.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' Every catch in this file follows the same pattern: it shows the message and
                    ' stack trace in a message box and then throws a new ApplicationException
                    ' holding that same text, without setting the original exception as
                    ' InnerException.
                    MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            Else
                Try

                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End If
        End Function

        ''' <summary>
        ''' Converts a Visual Basic structure to a String.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Builds the record from this instance's fields, placing them into the shared buffer
            ' of the chosen layout and then serializing that buffer.
            Dim str As String
            DataFormatString = Trim(UCase(DataFormatString))
            If DataFormatString = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each string field is padded to its field width before conversion, and a
                        ' Nothing value is replaced by spaces of that width, so every fixed field
                        ' is always given a value of its full width.
                        If Not FaadDiNo Is Nothing Then
                            ' The QDBI division field goes through InflateString with width 3 and
                            ' fill "0", while the MPE path uses VBStrToHPStr with width 2.
                            .FaadDiNo = CType(QSSHPNET.InflateString(FaadDiNo.PadRight(3), 3, "0", False), Char())
                        Else
                            .FaadDiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If Not FaadIdNo Is Nothing Then
                            .FaadIdNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaadIdNo.PadRight(10), 10), Char())
                        Else
                            .FaadIdNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
                        End If
                        If Not FaadDescription Is Nothing Then
                            .FaadDescription = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaadDescription.PadRight(30), 30), Char())
                        Else
                            .FaadDescription = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        ' The digit count 4 matches both the 9(4) picture noted on the field and
                        ' the QDBI field's SizeConst of 4.
                        .FaadSeqNo = CType(QSSHPNET.VarToHPUnsignedNum(FaadSeqNo, 4, 0), Char())
                        ' The audit date and audit time each fill an 8-character field; the 8
                        ' passed for the time matches the hhmmssss layout noted on the field.
                        .FaadAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(FaadAuditDate), Char())
                        .FaadAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(FaadAuditTime, 8, 0), Char())
                        If Not FaadAuditId Is Nothing Then
                            .FaadAuditId = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaadAuditId.PadRight(8), 8), Char())
                        Else
                            .FaadAuditId = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If

                    End With
                    ' The shared buffer is serialized only after all seven of its fields have been
                    ' set, because it still holds values from the last record written or read.
                    str = sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            Else
                Try
                    With sHPInt
                        If Not FaadDiNo Is Nothing Then
                            ' The MPE branch sets only four fields, so the audit values never
                            ' reach an MPE record.
                            .FaadDiNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaadDiNo.PadRight(2), 2), Char())
                        Else
                            .FaadDiNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Not FaadIdNo Is Nothing Then
                            .FaadIdNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaadIdNo.PadRight(10), 10), Char())
                        Else
                            .FaadIdNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
                        End If
                        If Not FaadDescription Is Nothing Then
                            .FaadDescription = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(FaadDescription.PadRight(30), 30), Char())
                        Else
                            .FaadDescription = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        ' VarToCOMP is given 4 digits, but the result goes into a field only two
                        ' characters wide in the MPE layout.
                        .FaadSeqNo = CType(TELTANORNetBase.QSSHPNET.VarToCOMP(FaadSeqNo, 4, 0), Char())
                    End With
                    ' For example, a full MPE record comes out as 44 characters: 2 + 10 + 30 + 2,
                    ' one character per marshaled byte.
                    str = sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End If
            ' str is always assigned by the time this line runs, because each branch either sets
            ' it or throws.
            Return str
        End Function

        ''' <summary>
        ''' Converts a standard formatted string into the VisualBasic Structure equivalent
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As Databases.FASSET.ASSET_DESC
            Try

                ' The result is a new value, so the fields of the instance this method is called
                ' on are never read or changed; passing Nothing to the constructor still creates
                ' Tag and ExtraData.
                Dim ret As Databases.FASSET.ASSET_DESC = New Databases.FASSET.ASSET_DESC(Nothing)

                DataFormatString = Trim(UCase(DataFormatString))
                If DataFormatString = "QDBI" Then

                    ' The parsed record replaces the shared buffer before its fields are copied
                    ' out, so the fields read below belong to this str only until the next
                    ' conversion call.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With ret
                        ' The 3-character QDBI division field is converted back by DeflateString
                        ' with width argument 2 and fill "0".
                        .FaadDiNo = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.FaadDiNo), 2, "0", True)
                        .FaadIdNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FaadIdNo))
                        .FaadDescription = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FaadDescription))
                        ' The numeric text fields are converted back with HPUnsignedNumToVar,
                        ' using 0 for the last argument, the same value AsString passes as the
                        ' third argument when encoding.
                        .FaadSeqNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.FaadSeqNo), 0)
                        ' HPUnsignedNumToVBDate reverses the VBDateToHPUnsignedNum encoding that
                        ' AsString uses for the same 8-character field.
                        .FaadAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.FaadAuditDate))
                        .FaadAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.FaadAuditTime), 0)
                        .FaadAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FaadAuditId))

                    End With
                Else

                    ' Only four fields are filled from an MPE record, so ret keeps its audit
                    ' defaults: Nothing for FaadAuditId, 0 for FaadAuditTime and the zero Date for
                    ' FaadAuditDate.
                    sHPInt = sHPInt.FromString(str)
                    With ret
                        .FaadDiNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.FaadDiNo))
                        .FaadIdNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.FaadIdNo))
                        .FaadDescription = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.FaadDescription))
                        ' COMPToVar is the reverse counterpart of the VarToCOMP call that AsString
                        ' uses for this 2-character field.
                        .FaadSeqNo = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.FaadSeqNo), 0)
                    End With
                End If
                Return ret
            Catch ex As Exception
                ' A failure inside the nested FromString has already shown its own message box and
                ' been wrapped once, so the user sees a second box here and the message text is
                ' nested inside this one.
                MsgBox("Error in Public FromString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)

            End Try
        End Function

        ''' <summary>
        ''' The result comes from this instance's fields through AsString, using the same format
        ''' name.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The returned ASSET_DESC is boxed as IMasterfileRetriever; callers cast it back to
            ' reach its fields.
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Represents the structure layout in the appropriate data format.
        ''' </summary>
        Private Structure HPStruct

            'FaadDi:2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend FaadDiNo() As Char

            'FaadIdNo:X(10).
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
             Friend FaadIdNo() As Char

            'FaadDescription:X(30).
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
             Friend FaadDescription() As Char

            'FaadSeqNo:9(4)
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
             Friend FaadSeqNo() As Char


            ''' <summary>
            ''' Converts a structure to string format.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' SizeOf(Me) is the fixed layout width, 44 bytes for this structure, and it
                    ' sets both the byte array and the unmanaged buffer size.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim myBuf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        ' StructureToPtr writes the fields in declaration order at their SizeConst
                        ' widths, one ANSI byte per Char, which fixes each field's position in the
                        ' record.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myBuf, True)
                        System.Runtime.InteropServices.Marshal.Copy(myBuf, byteArray, 0, size)
                    Finally
                        ' The unmanaged buffer is freed even when the marshal or copy step throws,
                        ' because the copy in byteArray is all that is needed afterwards.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(myBuf)
                    End Try

                    ' Each byte becomes exactly one character, so the returned string's length
                    ' equals the record's byte width.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function

            ''' <summary>
            ''' Fills a structure from a string
            ''' </summary>
            Friend Function FromString(ByVal str As String) As Databases.FASSET.ASSET_DESC.HPStruct
                ' Declared outside the Try so that the buffer pointer stays in scope until the
                ' FreeHGlobal call below.
                Dim ptr As System.IntPtr
                Try
                    ' Create a struct with the HP String
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' StringToHGlobalAnsi writes str in the ANSI code page, and PtrToStructure
                    ' then reads SizeOf(Me) bytes from that buffer. So a shorter str is first padded
                    ' with spaces to 44 characters for this layout.
                    ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim tempObj As Object
                    ' PtrToStructure copies SizeOf(Me) bytes into a new boxed structure, so the
                    ' unmanaged buffer is not referenced once this call returns.
                    tempObj = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType())
                    Dim fromObj As Databases.FASSET.ASSET_DESC.HPStruct
                    ' When str is Nothing, StringToHGlobalAnsi returns a zero pointer and
                    ' PtrToStructure then returns Nothing. In that case the result is a default
                    ' structure whose Char arrays are Nothing, and New String on them in
                    ' ASSET_DESC.FromString produces empty strings.
                    If tempObj Is Nothing Then
                        fromObj = New Databases.FASSET.ASSET_DESC.HPStruct
                    Else
                        fromObj = CType(tempObj, Databases.FASSET.ASSET_DESC.HPStruct)
                    End If


                    ' FreeHGlobal does nothing for a zero pointer, so the Nothing input case
                    ' passes through here without error.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return fromObj
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            ' Unpacks a byte into a string
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size is only used when byteArray is Nothing, and it comes from the
                    ' shared MPE buffer, which gives 44 spaces.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Databases.FASSET.ASSET_DESC.sHPInt)
                    If byteArray Is Nothing Then
                        ' An all-space string keeps the record width, so a missing byte array
                        ' still yields a record of the expected width.
                        Return New String(" ", size)
                    Else


                        Dim sb As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            ' Chr maps values 0 to 127 as ASCII and higher values through the
                            ' system ANSI code page, which matches the ANSI encoding
                            ' StringToHGlobalAnsi uses on the reading side.
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two little-endian bytes per character, so a 44-character
            ''' string gives 88 bytes, not the 44 that ByteArrayToString reads one per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

        End Structure

        ''' <summary>
        ''' The QDBI layout widens the division field to 3 and adds the sequence and audit fields: 3
        ''' + 10 + 30 + 4 + 8 + 8 + 8 gives 71 bytes, in this declaration order.
        ''' </summary>
        Private Structure QDBIStruct

            'FaadDi:2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend FaadDiNo() As Char

            'FaadIdNo:X(10).
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> _
             Friend FaadIdNo() As Char

            'FaadDescription:X(30).
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> _
             Friend FaadDescription() As Char

            'FaadSeqNo:9(4)
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
             Friend FaadSeqNo() As Char

            'FaadAuditDate.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend FaadAuditDate() As Char

            'FaadAuditTime:hhmmssss
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
             Friend FaadAuditTime() As Char

            'faadAuditId
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
             Friend FaadAuditId() As Char

            ''' <summary>
            ''' Converts a structure to string format.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim myBuf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        ' As in the MPE structure, this writes the seven fields in declaration
                        ' order at their fixed widths, so reordering fields here changes every
                        ' QDBI record's layout.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myBuf, True)
                        System.Runtime.InteropServices.Marshal.Copy(myBuf, byteArray, 0, size)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(myBuf)
                    End Try

                    ' The result is 71 characters, one per byte, for any filled buffer.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString() &
                           "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function

            ''' <summary>
            ''' Fills a structure from a string
            ''' </summary>
            Friend Function FromString(ByVal str As String) As Databases.FASSET.ASSET_DESC.QDBIStruct
                Dim ptr As System.IntPtr
                Try
                    ' Create a struct with the HP String
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' PtrToStructure reads SizeOf(Me) bytes here, so a shorter str is first padded
                    ' with spaces to 71 characters for the QDBI layout.
                    ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim tempObj As Object
                    ' Reads exactly 71 bytes from the padded ANSI copy of str, and a Nothing str
                    ' goes through the same zero-pointer path as in the MPE structure.
                    tempObj = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType())
                    Dim fromObj As Databases.FASSET.ASSET_DESC.QDBIStruct
                    If tempObj Is Nothing Then
                        fromObj = New Databases.FASSET.ASSET_DESC.QDBIStruct
                    Else
                        fromObj = CType(tempObj, Databases.FASSET.ASSET_DESC.QDBIStruct)
                    End If


                    ' The structure has already been copied out of the buffer, so releasing it
                    ' here does not affect fromObj.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return fromObj
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            ' Unpacks a byte into a string
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Measured from the shared QDBI buffer, so a Nothing byte array yields 71
                    ' spaces.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Databases.FASSET.ASSET_DESC.sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(" ", size)
                    Else


                        Dim sb As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            ' One character per byte keeps the QDBI string the same length as the
                            ' marshaled record.
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Produces two bytes per character, as in the MPE structure's version of this
                    ' method.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>ASSET_DESC.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

        End Structure

    End Structure

    ''' <summary>
    ''' This implementation will parase in a file like
    ''' M_BUILDING
    ''' </summary>
    Partial Public Structure M_BUILDING
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Optional data that can be included with an object.  This data will NOT be saved from AsString()
        ''' </summary>
        Public Tag As Object

        ''' <summary>
        ''' Optional data that can be included with an object.  This data WILL be saved from AsString()
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' Filled and read by M_BUILDING's own conversions; the shared buffers below serve those
        ''' conversions and GetSize.
        ''' </summary>
        Public IsDirty As Boolean
        Public BuDiNo As String
        Public BuBldg As String
        Public BuName As String
        Public BuNameAbbr As String
        Public BuAuditDate As Date
        Public BuAuditTime As Integer
        Public BuAuditId As String

        ''' <summary>
        ''' Shared across every M_BUILDING value, and used here by GetSize, which measures them with
        ''' Marshal.SizeOf.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is never read. This constructor creates Tag and ExtraData, which stay
        ''' Nothing on a default M_BUILDING.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the overall size of the structure.  Be sure only to change one of the instances of 
        ''' sizeof calls to match the argument needed for the compiler
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" also gives the QDBI size.
            ' Any other value gives the MPE size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Measures only the attribute-defined layout of the shared QDBI buffer,
                    ' regardless of what it currently holds.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            Else
                Try

                    ' Any format name other than QDBI, including a misspelled one, returns the MPE
                    ' layout width.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>FASSET and structure>M_BUILDING.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End If
        End Function

    End Structure

End Class
