' Converts fixed-width character records into D_ASSIGN_XREF values, using one of two record
' layouts chosen by a format string. FromString selects the QDBI layout for the format "QDBI" and
' the HP layout for any other format. It parses the text into the matching private structure by
' marshaling it through unmanaged memory, then converts each character array into a D_ASSIGN_XREF
' field through QSSHPNET helpers. The two layouts carry the same fields but differ in widths (124
' versus 137 characters) and in how the audit date and time are decoded. StringToObject and
' ObjectToString expose these paths through IMasterfileRetriever.
Imports Microsoft.VisualBasic
Imports System
Imports System.DateTime
Imports System.Text
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY
    Partial Public Structure D_ASSIGN_XREF
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds a new D_ASSIGN_XREF from one record and leaves the current instance's own fields
        ''' unchanged. The parsed layout is kept in sQDBIInt or sHPInt, so whichever of those
        ''' members matches the chosen layout is overwritten on every call.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_ASSIGN_XREF
            Try
                Dim result As New D_ASSIGN_XREF(Nothing)
                ' The format is matched after trimming and upper-casing, so " qdbi " selects the
                ' QDBI branch. "HP", an empty string, Nothing (which VB compares as an empty
                ' string), or any other text falls through to the HP branch.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The QDBI record is 137 characters: PatAxDist at 0-2, PatAxCode at 3-10,
                        ' PatAxType at 11-12, then ten pairs of an 8-character PatAxReqN and a
                        ' 2-character PatAxReqTypeN. PatAxReqN starts at 13+10*(N-1), so
                        ' PatAxReq10 sits at 103-110. The audit id, date and time follow in
                        ' 8-character fields at 113, 121 and 129.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Only PatAxDist is handled differently between the two layouts: the
                        ' 3-character QDBI value goes through DeflateString with the arguments 2,
                        ' "0" and True, while the 2-character HP value goes through HPStrToVBStr
                        ' like every other text field.
                        result.PatAxDist = QSSHPNET.DeflateString(New String(sQDBIInt.PatAxDist), 2, "0", True)
                        result.PatAxCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxCode))
                        result.PatAxType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxType))
                        result.PatAxReq1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReq1))
                        result.PatAxReqType1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReqType1))
                        result.PatAxReq2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReq2))
                        result.PatAxReqType2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReqType2))
                        result.PatAxReq3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReq3))
                        result.PatAxReqType3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReqType3))
                        result.PatAxReq4 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReq4))
                        result.PatAxReqType4 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReqType4))
                        result.PatAxReq5 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReq5))
                        result.PatAxReqType5 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReqType5))
                        result.PatAxReq6 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReq6))
                        result.PatAxReqType6 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReqType6))
                        result.PatAxReq7 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReq7))
                        result.PatAxReqType7 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReqType7))
                        result.PatAxReq8 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReq8))
                        result.PatAxReqType8 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReqType8))
                        result.PatAxReq9 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReq9))
                        result.PatAxReqType9 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReqType9))
                        result.PatAxReq10 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReq10))
                        result.PatAxReqType10 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxReqType10))
                        result.PatAxAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatAxAuditId))
                        ' The QDBI audit date and time are 8-character fields decoded as unsigned
                        ' numbers, whereas the HP branch decodes 4-character fields with the COMP
                        ' converters. Whoever changes one branch has to keep the field width and
                        ' the decoder in the other branch in step.
                        result.PatAxAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PatAxAuditDate))
                        ' The time is converted with CInt, so a decoded value outside the Integer
                        ' range raises an overflow. That overflow is caught below and reported
                        ' like any other parse failure.
                        result.PatAxAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PatAxAuditTime), 0))
                    Case Else
                        ' The HP record is 124 characters: PatAxDist at 0-1, PatAxCode at 2-9,
                        ' PatAxType at 10-11, then ten 8+2 request pairs with PatAxReqN at
                        ' 12+10*(N-1). The audit id, date and time then take four characters each,
                        ' at 112, 116 and 120.
                        sHPInt = sHPInt.FromString(str)
                        result.PatAxDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxDist))
                        result.PatAxCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxCode))
                        result.PatAxType = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxType))
                        result.PatAxReq1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReq1))
                        result.PatAxReqType1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReqType1))
                        result.PatAxReq2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReq2))
                        result.PatAxReqType2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReqType2))
                        result.PatAxReq3 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReq3))
                        result.PatAxReqType3 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReqType3))
                        result.PatAxReq4 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReq4))
                        result.PatAxReqType4 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReqType4))
                        result.PatAxReq5 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReq5))
                        result.PatAxReqType5 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReqType5))
                        result.PatAxReq6 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReq6))
                        result.PatAxReqType6 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReqType6))
                        result.PatAxReq7 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReq7))
                        result.PatAxReqType7 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReqType7))
                        result.PatAxReq8 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReq8))
                        result.PatAxReqType8 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReqType8))
                        result.PatAxReq9 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReq9))
                        result.PatAxReqType9 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReqType9))
                        result.PatAxReq10 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReq10))
                        result.PatAxReqType10 = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxReqType10))
                        result.PatAxAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatAxAuditId))
                        ' The audit date and time here come from the 4-character fields at offsets
                        ' 116 and 120 and are decoded with COMPToVBDate and COMPToVar. The QDBI
                        ' branch uses its unsigned-number converters instead.
                        result.PatAxAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PatAxAuditDate))
                        result.PatAxAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.PatAxAuditTime), 0))
                End Select
                ' The result is assigned only after every field has converted, so a failure
                ' part-way through never returns a partly filled value.
                FromString = result
            Catch ex As Exception
                ' Every failure shows a message box before rethrowing, so this path blocks on user
                ' interaction when running interactively. The new ApplicationException copies the
                ' message and stack trace into its text but does not pass the original exception
                ' as its inner exception.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes this structure's current value with AsString, using the same format string.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the D_ASSIGN_XREF produced by FromString. Because a structure is returned
        ''' through an interface type, the caller receives a boxed copy, and changes made to it do
        ''' not affect this instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Describes the 124-character HP layout. The fields are marshaled in declaration order as
        ''' fixed-length character arrays, so reordering or resizing any field moves every later
        ''' offset that FromString relies on.
        ''' </summary>
        Private Structure HPStruct 'not part of public Interface
#Region "Internal HP File Structure and Methods definitions"
            ''' <summary>
            ''' Each SizeConst gives the exact number of characters the field occupies in the
            ''' record. PatAxDist is 2 characters here and 3 in the QDBI layout.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxDist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType10() As Char
            ''' <summary>
            ''' The three audit fields are 4 characters each in this layout, 12 in total, compared
            ''' with 24 in the QDBI layout.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PatAxAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PatAxAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PatAxAuditTime() As Char


            ''' <summary>
            ''' Turns the structure back into a record string by copying its marshaled bytes into a
            ''' managed array. Each byte then becomes one character, so the result length equals
            ''' SizeOf(Me), which is 124 here.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' SizeOf reports the unmanaged size defined by the MarshalAs attributes, not
                    ' the managed size of the arrays. An array whose length differs from its
                    ' SizeConst can make StructureToPtr fail.
                    Dim intsize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(intsize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, intsize)
                    Finally
                        ' Freeing the buffer in Finally releases the unmanaged memory even when
                        ' StructureToPtr or Copy throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString maps each byte through Chr, so bytes above 127 are
                    ' converted using the current ANSI code page rather than copied as raw values.
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses one HP record string into this layout. Text longer than 124 characters is not
            ''' truncated, but PtrToStructure reads only the first 124 bytes, so any extra
            ''' characters are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A shorter record is padded with spaces to SizeOf(Me) characters, which is 124
                    ' for this layout. StringToHGlobalAnsi stores one byte per character, and
                    ' PtrToStructure then reads exactly SizeOf(Me) bytes from that buffer.
                    ' Characters outside the ANSI code page do not keep their value.
                    Dim i As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' When str is Nothing, StringToHGlobalAnsi returns a zero pointer and
                    ' PtrToStructure returns Nothing for it. That is the case the following check
                    ' handles.
                    Dim temp As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(i, Me.GetType)
                    ' For a Nothing input, the result is a default HPStruct whose arrays are all
                    ' Nothing. The caller then builds each field from New String on a Nothing
                    ' array, which yields an empty string.
                    If temp Is Nothing Then
                        FromString = New HPStruct
                    Else
                        FromString = CType(temp, HPStruct)
                    End If
                    ' The buffer from StringToHGlobalAnsi has to be released with FreeHGlobal
                    ' after PtrToStructure has copied the fields out. When the pointer is zero
                    ' this call does nothing.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(i)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Produces one character per byte in the array's order. For a Nothing array it returns
            ''' a string of spaces whose length is the HP record size, so callers always get a
            ''' record-shaped string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size is measured on sHPInt and pushed through ToString before being
                    ' converted back to Integer. For this layout the value is 124 in either form.
                    Dim intsize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt).ToString
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), intsize)
                    Else
                        Dim builder As New System.Text.StringBuilder
                        Dim item As Byte
                        ' Chr maps values 0-127 directly, and higher values through the current
                        ' code page, which mirrors the ANSI conversion used when parsing.
                        For Each item In byteArray
                            builder.Append(Chr(item))
                        Next
                        ByteArrayToString = builder.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes text as UTF-16 little-endian, two bytes per character. This differs from the
            ''' one-byte-per-character ANSI form used by FromString and AsString, so its output
            ''' cannot be fed to PtrToStructure as a record.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
#End Region
        End Structure
        ''' <summary>
        ''' Describes the 137-character QDBI layout. It has the same field order as HPStruct but a
        ''' 3-character PatAxDist and 8-character audit fields, so every offset from PatAxCode
        ''' onward is shifted by one compared with HP.
        ''' </summary>
        Private Structure QDBIStruct 'not part of public Interface
#Region "Internal QDBI File Structure and Methods definitions"
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend PatAxDist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxReq10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAxReqType10() As Char
            ''' <summary>
            ''' The audit id, date and time are each 8 characters here. Together they fill offsets
            ''' 113-136, the last 24 characters of the record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAxAuditTime() As Char


            ''' <summary>
            ''' Works the same way as the HP AsString but yields 137 characters. The buffer is freed
            ''' in Finally before the bytes are mapped to characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim intsize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(intsize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, intsize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses one QDBI record string. A 50-character input, for example, is padded so that
            ''' everything from offset 50 onward is spaces: PatAxReq4 (43-50) keeps only its first
            ''' seven characters, and all later fields are blank.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A shorter record is padded with spaces to 137 characters, the QDBI SizeOf(Me).
                    ' StringToHGlobalAnsi stores one byte per character, and PtrToStructure reads
                    ' exactly that many bytes from the buffer.
                    Dim i As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' A zero pointer from a Nothing input makes PtrToStructure return Nothing. The
                    ' check below then substitutes a default QDBIStruct whose arrays are Nothing.
                    Dim temp As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(i, Me.GetType)
                    If temp Is Nothing Then
                        FromString = New QDBIStruct
                    Else
                        FromString = CType(temp, QDBIStruct)
                    End If
                    ' This releases the ANSI copy of the input once its bytes have been marshaled
                    ' into the managed structure.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(i)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts marshaled bytes to a string one character per byte. For a Nothing array it
            ''' returns a string of spaces as long as the QDBI record size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The length is measured on sQDBIInt, and because this layout's arrays have
                    ' fixed SizeConst values it comes to 137.
                    Dim intsize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt).ToString
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), intsize)
                    Else
                        Dim builder As New System.Text.StringBuilder
                        Dim item As Byte
                        For Each item In byteArray
                            builder.Append(Chr(item))
                        Next
                        ByteArrayToString = builder.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns the UTF-16 little-endian bytes of str, two per character. This is not the
            ''' single-byte form that the marshaling in FromString and AsString works with.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_ASSIGN_XREF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
#End Region
        End Structure
    End Structure
End Class
