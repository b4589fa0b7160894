' Converts records held as ordinary .NET fields to and from fixed-width character strings in one
' of two layouts, chosen by a format name: "QDBI", or the HP layout for any other name. For
' PHST_M_DI_YEAR, AsString runs each field through a conversion helper into a private layout
' structure, marshals that structure into unmanaged memory and reads the bytes back as one
' character per byte. FromString runs the same path backwards: it copies the string into unmanaged
' memory, lets the marshaler fill a layout structure, then converts its arrays into a new record.
' The layout copies are Shared, so AsString and FromString both overwrite the same scratch values
' on every call. PHST_M_DI_SSN and PROG_OPTION contribute only helpers, fields, a constructor and
' a size query here.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
#Region "PHST_M_DI_SSN"
    Partial Public Structure PHST_M_DI_SSN
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Builds the text form of a marshaled byte buffer. Each byte becomes exactly one
            ''' character, so the result is as long as the array.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim result As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A null array yields a string of spaces as long as the marshaled size of the
                    ' shared sQDBIInt layout, not an empty string.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim text As String = ""
                    ' Chr maps each byte through the current ANSI code page, so bytes above 127
                    ' depend on that code page. The loop appends one character at a time.
                    For Each value As Byte In byteArray
                        text &= Chr(value).ToString
                    Next
                    result = text
                Catch ex As Exception
                    ' This shows a message box first and then throws an ApplicationException. The
                    ' caught exception is not attached as InnerException, so its message and stack
                    ' trace reach the caller only as text. Most methods in this file repeat this
                    ' pattern.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return result
            End Function

            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian, which is two bytes per character. For
            ''' example, "AB" becomes 4 bytes. This is a different width from the
            ''' one-byte-per-character form that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PHST_M_DI_SSN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
#End Region

#Region "PHST_M_DI_YEAR"
    ''' <summary>
    ''' One record with a two-digit-style key and year plus audit fields. It can be read from or
    ''' written to either fixed-width layout through IMasterfileRetriever.
    ''' </summary>
    Public Structure PHST_M_DI_YEAR
        Implements IMasterfileRetriever
#Region "Helper Variables"
        ''' <summary>
        ''' Tag and ExtraData are created only by the New(String) overload. A structure made with
        ''' the default New has both set to Nothing, so code that uses them needs that overload.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' IsDirty is not set anywhere in this file. A record returned by FromString starts with it
        ''' False.
        ''' </summary>
        Public IsDirty As Boolean
#End Region
#Region "Structure Variables"
        ''' <summary>
        ''' These strings hold unpadded values. AsString pads each one to the width of the chosen
        ''' layout, and Nothing is treated as all spaces.
        ''' </summary>
        Public MdyDiNo As String
        Public MdyYear As String
        Public MdyAuditId As String
        Public MdyAuditDate As Date
        Public MdyAuditTime As Integer
#End Region
#Region "Constructors/Methods"
        ''' <summary>
        ''' These Shared copies serve as scratch buffers for AsString, FromString and GetSize. A
        ''' call fills them, then reads them back, so their contents are whatever the most recent
        ''' call left.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' The argument is never read. It exists only so that a Structure can offer a constructor
        ''' that creates Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub
#End Region

#Region "Methods"
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This check trims and upper-cases first, as AsString and FromString do, so "qdbi"
            ' also matches. Any other value returns the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' With one byte per Char under the default ANSI marshaling, this is 3+4+8+8+8
                    ' = 31.
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP fields total 2+2+4+4+4 = 16 bytes.
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Produces the fixed-width string for this record's current fields. It picks the QDBI
        ''' layout only when the trimmed, upper-cased format equals "QDBI"; any other value,
        ''' including an empty string, selects the HP layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim dataFormat As String = Trim(UCase(DataFormatString))
            If dataFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each string field is padded with PadRight to its QDBI width before
                        ' conversion, and Nothing becomes the same width of spaces. PadRight only
                        ' adds characters, so a longer value reaches the helper at its full
                        ' length.
                        If MdyDiNo IsNot Nothing Then
                            ' For example, "7" becomes "7  " and is passed with width 3 and "0" as
                            ' arguments to InflateString.
                            .MdyDiNo = CType(InflateString(MdyDiNo.PadRight(3), 3, "0", False), Char())
                        Else
                            .MdyDiNo = CType(InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If MdyYear IsNot Nothing Then
                            ' The year goes through VBStrToQDBIYear with the format "XXXX" across
                            ' a 4-character field. This matches the 4-character MdyYear array in
                            ' QDBIStruct.
                            .MdyYear = CType(VBStrToQDBIYear(MdyYear.PadRight(4), "XXXX"), Char())
                        Else
                            .MdyYear = CType(VBStrToQDBIYear(Space(4), "XXXX"), Char())
                        End If
                        If MdyAuditId IsNot Nothing Then
                            .MdyAuditId = CType(VBStrToHPStr(MdyAuditId.PadRight(8), 8), Char())
                        Else
                            .MdyAuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Date and Integer are value types, so no Nothing check is needed. A
                        ' default date or a zero time is converted like any other value.
                        .MdyAuditDate = CType(VBDateToHPUnsignedNum(MdyAuditDate), Char())
                        .MdyAuditTime = CType(VarToHPUnsignedNum(MdyAuditTime, 8, 0), Char())
                    End With
                    ' This marshals the freshly filled shared layout and returns its characters,
                    ' 31 for this layout.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP branch uses the narrower widths 2, 2 and 4 and COMP conversions for
                    ' the date and time. For example, MdyAuditId "AB" becomes "AB  " before
                    ' VBStrToHPStr.
                    With sHPInt
                        If MdyDiNo IsNot Nothing Then
                            .MdyDiNo = CType(VBStrToHPStr(MdyDiNo.PadRight(2), 2), Char())
                        Else
                            .MdyDiNo = CType(VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If MdyYear IsNot Nothing Then
                            .MdyYear = CType(VBStrToHPStr(MdyYear.PadRight(2), 2), Char())
                        Else
                            .MdyYear = CType(VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If MdyAuditId IsNot Nothing Then
                            .MdyAuditId = CType(VBStrToHPStr(MdyAuditId.PadRight(4), 4), Char())
                        Else
                            .MdyAuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' VarToCOMP receives 8 and 0 as its two numeric arguments, the same values
                        ' the QDBI branch passes to VarToHPUnsignedNum.
                        .MdyAuditDate = CType(VBDateToCOMP(MdyAuditDate), Char())
                        .MdyAuditTime = CType(VarToCOMP(MdyAuditTime, 8, 0), Char())
                    End With
                    ' The result is 16 characters, matching GetSize for any format other than
                    ' QDBI.
                    Return sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' This reads a fixed-width string into a new record and leaves the instance it is called
        ''' on unchanged. That is why StringToObject can call it on any instance.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PHST_M_DI_YEAR
            Try
                ' The New(String) overload ensures that the returned record has its own Tag and
                ' ExtraData.
                Dim result As New PHST_M_DI_YEAR(Nothing)
                Dim dataFormat As String = Trim(UCase(DataFormatString))
                If dataFormat = "QDBI" Then
                    ' Parsing replaces the shared QDBI scratch copy, so a following AsString
                    ' starts from these values until it overwrites them.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Reading back passes width 2 to DeflateString and "XX" to QDBIYearToVBStr on
                    ' the next line. These are the HP widths, even though the QDBI arrays hold 3
                    ' and 4 characters.
                    result.MdyDiNo = DeflateString(New String(sQDBIInt.MdyDiNo), 2, "0", True)
                    result.MdyYear = QDBIYearToVBStr(New String(sQDBIInt.MdyYear), "XX")
                    result.MdyAuditId = HPStrToVBStr(New String(sQDBIInt.MdyAuditId))
                    result.MdyAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.MdyAuditDate))
                    ' CInt converts the helper's result to Integer. It rounds any fraction and
                    ' throws an OverflowException when the value is out of range, which the catch
                    ' below rewraps.
                    result.MdyAuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.MdyAuditTime), 0))
                Else
                    ' The HP branch reads the 16-character layout. All three string fields go
                    ' through HPStrToVBStr without any width argument.
                    sHPInt = sHPInt.FromString(str)
                    result.MdyDiNo = HPStrToVBStr(New String(sHPInt.MdyDiNo))
                    result.MdyYear = HPStrToVBStr(New String(sHPInt.MdyYear))
                    result.MdyAuditId = HPStrToVBStr(New String(sHPInt.MdyAuditId))
                    result.MdyAuditDate = COMPToVBDate(New String(sHPInt.MdyAuditDate))
                    result.MdyAuditTime = CInt(COMPToVar(New String(sHPInt.MdyAuditTime), 0))
                End If
                Return result
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read, so the string always comes from this instance's fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The returned record is boxed as the interface type, so callers must cast it back to
        ''' PHST_M_DI_YEAR to reach the fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
#End Region

#Region "HPStruct"
        ''' <summary>
        ''' Field order and SizeConst values fix the byte offsets: MdyDiNo at 0, MdyYear at 2,
        ''' MdyAuditId at 4, MdyAuditDate at 8 and MdyAuditTime at 12.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdyDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MdyYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MdyAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MdyAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MdyAuditTime As Char()

            ''' <summary>
            ''' Copies the structure into a temporary unmanaged block of exactly its marshaled size,
            ''' then copies that block into a managed byte array.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' The marshaler writes each Char array as single bytes into its fixed
                        ' slot.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        ' The block is freed in Finally, so it is released even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' This turns the 16 bytes into 16 characters.
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Copies the text into unmanaged memory and lets the marshaler split it into the five
            ''' arrays by offset. Characters beyond the 16th are placed in the buffer, but the
            ''' marshaler does not read them.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi turns each character into one byte through the system
                    ' ANSI code page, the reverse of Chr in ByteArrayToString. A shorter string is
                    ' first padded with spaces to the 16 characters of this layout, because
                    ' PtrToStructure reads that many bytes from the buffer.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure builds a new HPStruct from the buffer. The shared instance it
                    ' was called on is not modified.
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' This matches the QDBI helper except that the null-array fallback is sized from the
            ''' HP layout, giving 16 spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim result As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim text As String = ""
                    For Each value As Byte In byteArray
                        text &= Chr(value).ToString
                    Next
                    result = text
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return result
            End Function

            ''' <summary>
            ''' Produces two bytes per character, like the helper of the same name in the other
            ''' layouts.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

#Region "QDBIStruct"
        ''' <summary>
        ''' Field offsets are MdyDiNo at 0, MdyYear at 3, MdyAuditId at 7, MdyAuditDate at 15 and
        ''' MdyAuditTime at 23, for 31 bytes in all.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend MdyDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MdyYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdyAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdyAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdyAuditTime As Char()

            ''' <summary>
            ''' This follows the same allocate, marshal, copy and free sequence as
            ''' HPStruct.AsString, over 31 bytes.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' The padded string is 31 characters, so each array is filled from its own offset and
            ''' no array reads past the buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Marshal.SizeOf(Me)
                    ' A shorter string is first padded with spaces to the 31 characters of
                    ' this layout, because PtrToStructure reads that many bytes from the
                    ' buffer.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A null array here yields 31 spaces, taken from the size of the shared QDBI layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim result As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim text As String = ""
                    For Each value As Byte In byteArray
                        text &= Chr(value).ToString
                    Next
                    result = text
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return result
            End Function

            ''' <summary>
            ''' Produces UTF-16 bytes, two per character, unlike the one-byte-per-character form
            ''' used by AsString and FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PHST_M_DI_YEAR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
    End Structure
#End Region

#Region "PROG_OPTION"
    Partial Public Structure PROG_OPTION
        Implements IMasterfileRetriever
#Region "Helper Variables"
        ''' <summary>
        ''' Tag and ExtraData are set only by the New(String) overload; a default-constructed
        ''' PROG_OPTION leaves them as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
#End Region
#Region "Structure Variables"
        ''' <summary>
        ''' These are the record's values as plain strings plus the audit date and time. This file
        ''' converts them to no layout.
        ''' </summary>
        Public DiNo As String
        Public ProgName As String
        Public ParmData As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
#End Region
#Region "Constructors/Methods"
        ''' <summary>
        ''' GetSize reads these Shared layout copies to report the marshaled width of each format.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' The argument is ignored, and the constructor only creates Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub
#End Region

#Region "Methods"
        ''' <summary>
        ''' The result depends only on the format argument. It is the marshaled size of the shared
        ''' QDBI layout for "QDBI" and of the HP layout otherwise.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This check trims and upper-cases first. Any value other than "QDBI" returns
            ' the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PROG_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PROG_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PROG_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PROG_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
#End Region
    End Structure
#End Region

End Class
