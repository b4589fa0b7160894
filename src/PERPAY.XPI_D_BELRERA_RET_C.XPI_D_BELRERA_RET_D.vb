Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
#Region "Retirement Database"

#Region "XPI-D-BELRERA-RET"
    Partial Public Structure XPI_D_BELRERA_RET_C
        Implements IMasterfileRetriever

#Region "Primary Key"
#End Region
#Region "Alternate Keys"
#End Region
#Region "Other Fields"
#End Region
#Region "Private variables"
#End Region
#Region "Public Methods"
        ''' <summary>
        ''' Builds the fixed-width record text for this instance. Each field is converted by a
        ''' QSSHPNET routine into its slot of sHPInt, and that buffer is then marshaled to one
        ''' character per byte. Text fields go through VBStrToHPStr, the amount through VarToCOMP3,
        ''' the three dates through VBDateToCOMP and the audit time through VarToCOMP. FromString
        ''' uses the reverse routine for each field.
        ''' </summary>
        Public Shadows Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Dim strRet As String
            Dim dataFormat As String
            ' Normalizing here lets callers pass the format name in any case and with surrounding
            ' blanks. The original DataFormatString is still what appears in the error text.
            dataFormat = Trim(UCase$(DataFormatString))
            ' Only "QDBI" is rejected, compared after trimming and upper-casing, so " qdbi " is
            ' rejected too. Every other value, including an empty string or an unknown name, is
            ' handled as the HP layout.
            Select Case dataFormat
                Case Is = "QDBI"
                    ' The message quotes DataFormatString as the caller wrote it, for example "
                    ' qdbi ", not the normalized "QDBI".
                    Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
                Case Else
                    'Treat as is (HP3000 Database Struct and variable length string) 
                    Try 'to convert all to string (from native format)
                        ' Assignments inside this With go to the fields of sHPInt itself. All 17
                        ' slots are assigned before sHPInt.AsString runs, so nothing left by an
                        ' earlier call survives into the result.
                        With sHPInt
                            ' Each text field is right-padded to its record width and a missing
                            ' value becomes all spaces, so every slot is filled. PadRight only
                            ' lengthens, so a longer value reaches VBStrToHPStr at its full
                            ' length.
                            If Not (PilcDiNo Is Nothing) Then
                                ' Example: a PilcDiNo of "7" becomes "7 " and fills offsets 0 to 1
                                ' of the record. A Nothing value takes the Else branch and fills
                                ' the same two positions with blanks.
                                .PilcDiNo = QSSHPNET.VBStrToHPStr(PilcDiNo.PadRight(2), 2)
                            Else
                                .PilcDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not (PilcYrNo Is Nothing) Then
                                ' PilcYrNo occupies offsets 2 to 3. Its position comes from the
                                ' HPStruct declaration order, not from the order of these
                                ' assignments.
                                .PilcYrNo = QSSHPNET.VBStrToHPStr(PilcYrNo.PadRight(2), 2)
                            Else
                                .PilcYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not (PilcIdNo Is Nothing) Then
                                ' Four wide, at offsets 4 to 7: "12" becomes "12  " with two
                                ' trailing blanks.
                                .PilcIdNo = QSSHPNET.VBStrToHPStr(PilcIdNo.PadRight(4), 4)
                            Else
                                .PilcIdNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not (PilcSsn0 Is Nothing) Then
                                ' With a width of 1, PadRight(1) changes only an empty string,
                                ' turning "" into " ". Any one-character value passes unchanged
                                ' into offset 8.
                                .PilcSsn0 = QSSHPNET.VBStrToHPStr(PilcSsn0.PadRight(1), 1)
                            Else
                                .PilcSsn0 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Not (PilcSsn Is Nothing) Then
                                ' Offsets 9 to 17. A five-character value such as "12345" gains
                                ' four trailing blanks to reach 9.
                                .PilcSsn = QSSHPNET.VBStrToHPStr(PilcSsn.PadRight(9), 9)
                            Else
                                .PilcSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            If Not (PilcWrNo Is Nothing) Then
                                ' Offsets 18 to 25, eight characters wide.
                                .PilcWrNo = QSSHPNET.VBStrToHPStr(PilcWrNo.PadRight(8), 8)
                            Else
                                .PilcWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Not (PilcSeqNo Is Nothing) Then
                                ' Offsets 26 to 27, just before the currency code at 28 to 31.
                                .PilcSeqNo = QSSHPNET.VBStrToHPStr(PilcSeqNo.PadRight(2), 2)
                            Else
                                .PilcSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Not (PilcCurCode Is Nothing) Then
                                .PilcCurCode = QSSHPNET.VBStrToHPStr(PilcCurCode.PadRight(4), 4)
                            Else
                                .PilcCurCode = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' The 5 and 2 here must match the COMP3ToVar call in FromString;
                            ' change both together so written and read amounts use the same
                            ' packing.
                            .PilcAmount = QSSHPNET.VarToCOMP3(PilcAmount, 5, 2)
                            ' Unlike the text fields, the amount and these two dates reach their
                            ' converters with no Nothing check. The amount fills offsets 32 to 35,
                            ' the start date 36 to 39 and the end date 40 to 43.
                            .PilcDateStart = QSSHPNET.VBDateToCOMP(PilcDateStart)
                            .PilcDateEnd = QSSHPNET.VBDateToCOMP(PilcDateEnd)
                            If Not (PilcFiller Is Nothing) Then
                                ' The 52-character filler at offsets 44 to 95 is the widest slot.
                                ' Even with no PilcFiller value, the Else branch supplies exactly
                                ' 52 elements, as the layout requires.
                                .PilcFiller = QSSHPNET.VBStrToHPStr(PilcFiller.PadRight(52), 52)
                            Else
                                .PilcFiller = QSSHPNET.VBStrToHPStr(Space(52), 52)
                            End If
                            If Not (PilcVdNo Is Nothing) Then
                                ' Offsets 96 to 99.
                                .PilcVdNo = QSSHPNET.VBStrToHPStr(PilcVdNo.PadRight(4), 4)
                            Else
                                .PilcVdNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Not (PilcRfu Is Nothing) Then
                                ' Offsets 100 to 149, 50 characters.
                                .PilcRfu = QSSHPNET.VBStrToHPStr(PilcRfu.PadRight(50), 50)
                            Else
                                .PilcRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            If Not (PilcAuditId Is Nothing) Then
                                ' Offsets 150 to 153.
                                .PilcAuditId = QSSHPNET.VBStrToHPStr(PilcAuditId.PadRight(4), 4)
                            Else
                                .PilcAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' The audit date takes four bytes at offsets 154 to 157. The audit
                            ' time that follows fills the last four, 158 to 161.
                            .PilcAuditDate = QSSHPNET.VBDateToCOMP(PilcAuditDate)
                            ' Read back with COMPToVar using the same 0 scale; keep the two calls
                            ' in step.
                            .PilcAuditTime = QSSHPNET.VarToCOMP(PilcAuditTime, 8, 0)
                            ' Serializes the shared buffer just filled above, so this must come
                            ' after every field assignment.
                            strRet = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' The box is shown before the rethrow. A failure already wrapped by
                        ' HPStruct.AsString has shown its own box, so one failure can show two.
                        ' The new exception carries the original message and stack trace only as
                        ' text.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The exception is built from a message string only, so the original
                        ' exception is not attached as InnerException. Callers always get an
                        ' ApplicationException, and the original details survive only as text.
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            ' strRet is set only on the HP path; the QDBI path throws before reaching here.
            Return strRet
        End Function

        ''' <summary>
        ''' Parses one record string into a new XPI_D_BELRERA_RET_C. HPStruct.FromString first turns
        ''' the string into sHPInt. Each slot is then converted with the reverse of the routine
        ''' AsString used: HPStrToVBStr for text, COMP3ToVar for the amount, COMPToVBDate for dates
        ''' and COMPToVar for the audit time.
        ''' </summary>
        Public Shadows Function FromString(ByVal str As String, ByVal DataFormatString As String) As XPI_D_BELRERA_RET_C
            Try
                ' workStruct comes from the one-argument constructor and every Pilc field is
                ' assigned below. The result therefore does not depend on the field values of the
                ' record this method is called on.
                Dim workStruct As New XPI_D_BELRERA_RET_C(Nothing)
                Dim dataFormat As String
                ' This is the same normalization as in AsString, so " Qdbi " and "QDBI" both reach
                ' the Throw below.
                dataFormat = Trim(UCase$(DataFormatString))
                Select Case dataFormat
                    ' This Throw is inside the Try, so an unsupported format in FromString is
                    ' shown in a message box and rewrapped by the Catch below. In AsString the
                    ' same check sits outside the Try and raises without a box.
                    Case Is = "QDBI"
                        Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
                    Case Else
                        'Treat as is (HP3000 Database Struct and variable length string) 
                        sHPInt = sHPInt.FromString(str)
                        With workStruct
                            ' New String over the fixed array keeps its full width, two characters
                            ' for PilcDiNo, including any trailing blanks AsString added.
                            ' HPStrToVBStr then produces the field value from that.
                            .PilcDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PilcDiNo))
                            .PilcYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PilcYrNo))
                            .PilcIdNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PilcIdNo))
                            .PilcSsn0 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PilcSsn0))
                            .PilcSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.PilcSsn))
                            .PilcWrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PilcWrNo))
                            .PilcSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PilcSeqNo))
                            .PilcCurCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.PilcCurCode))
                            ' The four packed bytes at offsets 32 to 35 become the amount again.
                            .PilcAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.PilcAmount), 5, 2)
                            ' Dates are read back with COMPToVBDate, the reverse of the
                            ' VBDateToCOMP calls in AsString.
                            .PilcDateStart = QSSHPNET.COMPToVBDate(New String(sHPInt.PilcDateStart))
                            .PilcDateEnd = QSSHPNET.COMPToVBDate(New String(sHPInt.PilcDateEnd))
                            .PilcFiller = QSSHPNET.HPStrToVBStr(New String(sHPInt.PilcFiller))
                            .PilcVdNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PilcVdNo))
                            .PilcRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.PilcRfu))
                            .PilcAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.PilcAuditId))
                            .PilcAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PilcAuditDate))
                            .PilcAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.PilcAuditTime), 0)
                        End With
                        ' Every path through the Select either throws or returns here. The
                        ' function never reaches End Function without a value.
                        Return workStruct
                End Select
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' Errors from HPStruct.FromString arrive here already wrapped and already shown
                ' once. A bad record string can therefore raise two message boxes and nest one
                ' "Error in" text inside another.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The obj argument is not used; the string is always built from this instance.
        ''' </summary>
        Public Shadows Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' obj is ignored, and the call serializes this instance with the same format rules. A
            ' "QDBI" request therefore raises the same ApplicationException as AsString.
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns a new record boxed as IMasterfileRetriever; this instance is not modified.
        ''' </summary>
        Public Shadows Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The XPI_D_BELRERA_RET_C returned by FromString is boxed to fit the interface return
            ' type. A caller can convert it back with CType to read the Pilc fields.
            Return FromString(str, DataFormatString)
        End Function

#End Region
#Region "Private Structs and functions"

        ''' <summary>
        ''' Field order and each SizeConst fix the byte offsets of the fixed-width record, so
        ''' reordering or resizing a field moves every field after it. With the default ANSI
        ''' marshaling each Char takes one byte, so the record is 162 bytes: 32 for the key fields
        ''' and currency code, 4 for the amount, 8 for the two dates, 52 of filler, 4, then 50, then
        ''' 4, and 8 for audit date and time.
        ''' </summary>
        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
        Private Structure HPStruct
            ''' <summary>
            ''' Each array assigned here must have exactly SizeConst elements, or StructureToPtr
            ''' raises an ArgumentException when the record is serialized.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend PilcDiNo() As Char '(2) 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend PilcYrNo() As Char '(2) 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PilcIdNo() As Char '(4) 
            ''' <summary>
            ''' A single element, at offset 8.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend PilcSsn0() As Char '(1) 
            ''' <summary>
            ''' Offsets 9 to 17.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)> _
            Friend PilcSsn() As Char '(9) 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend PilcWrNo() As Char '(8) 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend PilcSeqNo() As Char '(2) 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PilcCurCode() As Char '(4) 
            ''' <summary>
            ''' Holds the VarToCOMP3 output for the amount, at offsets 32 to 35, rather than padded
            ''' text.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PilcAmount() As Char '(5)9(7)v9(2) packed (size(4)) 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PilcDateStart() As Char '(4) 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PilcDateEnd() As Char '(4) 
            ''' <summary>
            ''' Offsets 44 to 95, the largest slot. Changing its SizeConst shifts PilcVdNo and every
            ''' field after it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=52)> _
            Friend PilcFiller() As Char '(52) 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PilcVdNo() As Char '(4) 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)> _
            Friend PilcRfu() As Char '(50) 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PilcAuditId() As Char '(4) 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PilcAuditDate() As Char '(4) 
            ''' <summary>
            ''' The last slot, at offsets 158 to 161.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PilcAuditTime() As Char '(4) 
            ''' <summary>
            ''' Marshals the buffer into unmanaged memory, copies it out as bytes and turns those
            ''' bytes into a string with ByteArrayToString. A fully filled record gives 162
            ''' characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim arraySize As Integer
                    ' SizeOf gives the marshaled record size, 162 bytes, which sets both the
                    ' buffer and the copy length below.
                    arraySize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The upper bound is SizeOf - 1, that is 161, so the array has 162 elements,
                    ' the same count as arraySize.
                    Dim byteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged block is freed in the Finally. It is therefore released even
                    ' when StructureToPtr raises, for example for an array of the wrong length.
                    Dim pointer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(arraySize)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, pointer, True)
                        ' Copies exactly the record length, so byteArray holds one byte per record
                        ' position.
                        Runtime.InteropServices.Marshal.Copy(pointer, byteArray, 0, arraySize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(pointer)
                    End Try
                    ' Each byte becomes one character, with no separators between fields. Only
                    ' positions mark where each field starts.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Rebuilds an HPStruct from record text. The text is copied as ANSI bytes into
            ''' unmanaged memory, and PtrToStructure reads the fields from those bytes in
            ''' declaration order. The value it is called on supplies only the size and the type,
            ''' and the result is a new value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim arraySize As Integer
                    arraySize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PtrToStructure reads the full record size from this buffer, so a shorter str
                    ' is first padded with spaces to 162 characters. StringToHGlobalAnsi converts
                    ' through the system ANSI code page, one byte per character, the same width
                    ' ByteArrayToString produces.
                    Dim pointer As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(arraySize)))
                    ' Reading stops at the record size. With a single-byte code page, characters
                    ' past position 162 of a longer string have no effect on the result.
                    Dim workStruct As HPStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(pointer, Me.GetType), HPStruct)
                    ' After PtrToStructure the values are in workStruct, so the unmanaged ANSI
                    ' copy is released here.
                    Runtime.InteropServices.Marshal.FreeHGlobal(pointer)
                    Return workStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to one character, so the result length equals the record size. A
            ''' Nothing array yields a record-length string of spaces instead.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim arraySize As Integer
                    ' The size comes from sHPInt, 162 bytes, and is used only for the Nothing
                    ' case. A non-Nothing array is converted at whatever length it has.
                    arraySize = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), arraySize)
                    Else
                        Dim str As String = ""
                        For Each singlebyte As Byte In byteArray
                            ' Chr maps bytes 0 to 127 to the same character codes, while bytes 128
                            ' to 255 go through the current ANSI code page. The string grows by
                            ' one character per pass, 162 passes for a full record.
                            str &= Chr(singlebyte).ToString
                        Next
                        Return str
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding is UTF-16 little-endian, so each character yields two bytes: 162
            ''' characters give 324 bytes. GetBytes adds no byte order mark.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBIStruct repeats the marshal-to-bytes and bytes-to-structure steps of HPStruct, sized
        ''' by SizeOf on its own layout. The public AsString and FromString above throw for "QDBI"
        ''' and take the HP path for every other format, so neither calls into QDBIStruct.
        ''' </summary>
        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
        Private Structure QDBIStruct
            Private Dummy As String '(1)
            Friend Function AsString() As String
                Try
                    Dim arraySize As Integer
                    ' arraySize and byteArray come from the same SizeOf, so the copy below fills
                    ' the array exactly, as in HPStruct.AsString.
                    arraySize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim pointer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(arraySize)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, pointer, True)
                        Runtime.InteropServices.Marshal.Copy(pointer, byteArray, 0, arraySize)
                    Finally
                        ' As in HPStruct, the unmanaged block is freed even if marshaling raises.
                        Runtime.InteropServices.Marshal.FreeHGlobal(pointer)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim arraySize As Integer
                    arraySize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The padding uses this structure's own size rather than 162, so it follows
                    ' whatever layout QDBIStruct declares.
                    Dim pointer As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(arraySize)))
                    Dim workStruct As QDBIStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(pointer, Me.GetType), QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(pointer)
                    Return workStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim arraySize As Integer
                    ' SizeOf(sQDBIInt) makes the all-blank result for a Nothing array as long as
                    ' QDBIStruct, not the HP record's 162.
                    arraySize = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), arraySize)
                    Else
                        Dim str As String = ""
                        For Each singlebyte As Byte In byteArray
                            ' This is the same per-byte Chr mapping as in the HP version.
                            str &= Chr(singlebyte).ToString
                        Next
                        Return str
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' This uses the same two-bytes-per-character encoding as
                    ' HPStruct.StringToByteArray.
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_C.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region
    End Structure


    Partial Public Structure XPI_D_BELRERA_RET_D
        Implements IMasterfileRetriever
#Region "DataTable Base Properties"

        ''' <summary>
        ''' Dim inside a Structure declares public fields. Tag, ExtraData and IsDirty are as
        ''' reachable from outside as the Pild fields below.
        ''' </summary>
        Dim Tag As Object
        ''' <summary>
        ''' The dictionary is created with the default String comparer, so its keys are
        ''' case-sensitive.
        ''' </summary>
        Dim ExtraData As Dictionary(Of String, Object)
        Dim IsDirty As Boolean
#End Region
#Region " Primary Key"
        ''' <summary>
        ''' Seven String fields sit in this region, named to match the first seven Pilc slots,
        ''' PilcDiNo through PilcSeqNo. Each starts as Nothing in a new record.
        ''' </summary>
        Public PildDiNo As String
        Public PildYrNo As String
        Public PildIdNo As String
        Public PildSsn0 As String
        Public PildSsn As String
        Public PildWrNo As String
        Public PildSeqNo As String
#End Region
#Region " Other Fields"

        ''' <summary>
        ''' Date is a value type, so an unset date holds Date.MinValue rather than Nothing.
        ''' </summary>
        Public PildEffDate As Date
        Public PildJobClass As String
        Public PildRetPlanCode As String
        Public PildRetEffDate As Date
        Public PildJobStatus As String
        Public PildPayBasis As String
        Public PildRetStatus As String
        Public PildRetSpecInd As String
        Public PildRetPersCaseStatus As String
        Public PildMiscFlagRfu As String
        ''' <summary>
        ''' Doubles start at 0 in a new record, so a 0 here looks the same as a value never
        ''' assigned.
        ''' </summary>
        Public PildPercent As Double
        Public PildPayRate As Double
        Public PildRetAnnualBase As Double
        ''' <summary>
        ''' This field is a String, not a number, unlike the Double fields above it.
        ''' </summary>
        Public PildEarningMonths As String
        Public PildFiller As String
        Public PildRfu As String
        Public PildAuditId As String
        Public PildAuditDate As Date
        ''' <summary>
        ''' Stored as Int32 while the audit date is a Date, and it starts at 0.
        ''' </summary>
        Public PildAuditTime As Int32
#End Region

#Region " Constructors and destructors"
        'Constructor
        Public Sub New(ByVal dummy As String)
            ' Only this constructor creates Tag and ExtraData; a record made with the
            ' parameterless New leaves both Nothing and IsDirty False. The dummy argument is not
            ' used.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
#End Region
#Region " Private variables"
        ''' <summary>
        ''' Shared, so one HPStruct serves every XPI_D_BELRERA_RET_D value. As New on a structure
        ''' yields its default, with every Char array field Nothing until a value is assigned.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' Likewise one shared QDBIStruct default value, with Dummy starting as Nothing.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct
#End Region


#Region " Private Structs and functions"
#End Region

    End Structure


#End Region

#End Region

End Class
