' Defines a fixed-width text record layout for D_AT_BATCH_TRAN and a record-size lookup for
' D_BFTE_CTL_HDR, both nested in PERPAY. QDBIStruct maps a 520-character line onto fixed-length
' ANSI char fields. FromString parses a string into a new structure through unmanaged memory, and
' AsString reverses that by marshaling the structure back to bytes and turning each byte into one
' character. D_BFTE_CTL_HDR keeps shared empty layout instances whose only job here is to be
' measured by GetSize, which chooses a layout from a format name. Every conversion failure shows a
' message box and then rethrows as ApplicationException, so callers must still handle the
' exception.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure D_AT_BATCH_TRAN
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Sequential Ansi layout stores each Char as one byte with no padding, so each field's
        ''' offset is the running sum of the SizeConst values before it. DatArNo_1 starts at 36,
        ''' DatHoursAbsent_1 at 86, DatDateAbsent_1 at 286, DatNoAbsence at 486 and DatAuditId at
        ''' 512, giving a 520-byte record. Reordering or resizing any field shifts every later
        ''' offset and changes how stored lines parse.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DatDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend DatSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DatRefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DatNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DatSite() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend DatFormNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DatFormSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatPppSeqNo() As Char
            ''' <summary>
            ''' DatArNo, DatHoursAbsent and DatDateAbsent are three parallel groups of 25 slots.
            ''' Slot n of each group begins at 36+2(n-1), 86+8(n-1) and 286+8(n-1) respectively, so
            ''' slot 3 of DatHoursAbsent begins at 102.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DatArNo_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatHoursAbsent_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatDateAbsent_25() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DatNoAbsence() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatPostedDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DatAuditId() As Char

            ''' <summary>
            ''' Produces the record text by copying the structure into a temporary unmanaged buffer
            ''' and then reading that buffer back as raw bytes. The result has exactly one character
            ''' per marshaled byte, which is the same width FromString expects.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The size is taken from the marshaled layout rather than the managed
                    ' structure, so it is 520 bytes and not the managed size of the array
                    ' references.
                    Dim RecSize As Int32 = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(RecSize)
                    Try
                        ' Each char array is written as single bytes at its fixed offset. Copy
                        ' then pulls back exactly RecSize bytes, so arr holds the whole record in
                        ' field order.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, RecSize)
                    Finally
                        ' Freeing the buffer in Finally releases the unmanaged memory even when
                        ' marshaling or copying throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The same pattern recurs throughout: show the message and stack trace, then
                    ' throw a new ApplicationException carrying that text, so the caller still
                    ' sees a failure after the box is closed.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure parsed from str and leaves Me unchanged, so callers must use
            ''' the return value. Me is needed only to supply the layout size and type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim sz = Marshal.SizeOf(Me)
                    ' Padding with spaces to the record size means a short line still fills every
                    ' field. For example, a 36-character string fills the fields through
                    ' DatPppSeqNo, and every later field reads as spaces. A longer string is not
                    ' cut, but only the first sz bytes are read into the structure.
                    Dim strPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
                    ' A Nothing input gives a zero pointer. The check on the next line then falls
                    ' back to a default QDBIStruct instead of casting Nothing.
                    Dim obj = Marshal.PtrToStructure(strPtr, Me.GetType())
                    FromString = If(obj Is Nothing, New QDBIStruct, CType(obj, QDBIStruct))
                    Marshal.FreeHGlobal(strPtr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into one character in order, so the string length equals the array
            ''' length. This is how AsString keeps its output at the record width.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim Size = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A missing array yields a run of spaces as long as sQDBIInt's marshaled
                        ' size, which matches what FromString produces for an empty line.
                        Return New String(Space(1), Size)
                    End If

                    Dim builder As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        ' Chr maps each byte through the current ANSI code page, so bytes above
                        ' 127 can become characters outside the ASCII range.
                        builder.Append(Chr(b))
                    Next
                    Return builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two little-endian bytes per character, so the result
                    ' is twice the string length. For example, 520 characters give 1040 bytes.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_AT_BATCH_TRAN.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
    Partial Public Structure D_BFTE_CTL_HDR
        Implements IMasterfileRetriever

        ''' <summary>
        ''' These shared instances are never filled in the code shown. They exist so that
        ''' Marshal.SizeOf has an instance of each layout to measure.
        ''' </summary>
        Private Shared sHPInt As New HPStruct()
        Private Shared sQDBIInt As New QDBIStruct()

        ''' <summary>
        ''' Tag, ExtraData and IsDirty are caller-owned state. Nothing in this file reads them, and
        ''' the parameterized constructor only initializes Tag and ExtraData.
        ''' </summary>
        Public Tag As Object
        'this dictionary collection can be used to house any data
        Public ExtraData As Dictionary(Of String, Object)
        'this boolean can be used to indicate if the data has changed
        Public IsDirty As Boolean

        ''' <summary>
        ''' Structures in VB cannot declare a parameterless constructor, so the unused string
        ''' parameter gives callers a way to run this initialization. A value created with plain New
        ''' D_BFTE_CTL_HDR() leaves Tag and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' After trimming and upper-casing, only "QDBI" selects the QDBI size. Any other value,
        ''' including Nothing or an empty string, returns the size of HPStruct.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The comparison ignores case and surrounding spaces. For example, " qdbi " becomes
            ' "QDBI" and selects the QDBI layout, while "QDBI2" falls through to HPStruct.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The two branches use different message names, GetSizeQDBI and GetSizeMPE, so
                    ' the error text shows which layout could not be measured.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_BFTE_CTL_HDR.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure

End Class
