' Converts between fixed-width text records and two sequential character layouts, one 1082 bytes
' wide and one 1064 bytes wide. AsString marshals a layout into unmanaged memory and turns each
' byte into one character, and FromString does the reverse, so a string from one can be fed back
' to the other. TXI_M_ACA_CLASS_CODE holds the fields of a class-code row as plain public members.
' Its GetSize reports the width of whichever layout a format name selects. The shared sHPInt and
' sQDBIInt values are only used to measure those layouts.
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient

Partial Public Class PERPAY

#Region " Formats "

    Partial Public Structure TXI_D_W2_Record
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Sequential layout with the ANSI character set, so each Char takes one byte and the
        ''' arrays sit back to back: 1082 bytes in all. Changing any SizeConst shifts the offset of
        ''' every later field and the width of every string this layout reads or writes.
        ''' </summary>
        <StructLayoutAttribute(LayoutKind.Sequential,
        CharSet:=CharSet.Ansi)>
        Private Structure HPStruct

            ''' <summary>
            ''' Occupies bytes 0-1, the filler is byte 2, and W2hSsn is bytes 3-11.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend W2hDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
            Friend W2hSsn() As Char
            ''' <summary>
            ''' The second group repeats the first group's pattern at bytes 12-23: 2 bytes, then 1
            ''' filler byte, then 9 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend W2hDiSsn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend Filler2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
            Friend W2hSsn2() As Char
            ''' <summary>
            ''' The tax year is bytes 24-27, W2hDiNo is bytes 28-29 and W2hDiTaxYear is bytes 30-33.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend W2hTaxYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend W2hDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend W2hDiTaxYear() As Char
            ''' <summary>
            ''' The three audit fields are 8 bytes each, covering bytes 34-57.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend W2hAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend W2hAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend W2hAuditTime() As Char
            ''' <summary>
            ''' The data block takes the rest of the record, bytes 58-1081.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1024)>
            Friend W2hData() As Char

            ''' <summary>
            ''' Builds the record text by copying the marshalled bytes of this value into a byte
            ''' array. The result is always exactly as long as the layout: 1082 characters.
            ''' </summary>
            Friend Function AsString() As String
                ' ************************************************************************************************
                '   Routine:    AsString
                '
                ' ************************************************************************************************
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim a(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = IntPtr.Zero
                    ptr = Marshal.AllocHGlobal(size)
                    Try
                        ' The ANSI marshalling writes one byte per character into the block just
                        ' allocated.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, a, 0, size)
                    Finally
                        ' The unmanaged block is released in Finally, so it is freed even if
                        ' marshalling or copying throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(a)
                Catch ex As Exception
                    ' Each routine here shows the error in a message box and then rethrows. The
                    ' original message and stack trace are folded into the text of the new
                    ' ApplicationException, not attached as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new value parsed from the text and leaves this instance unchanged; Me
            ''' supplies only the layout size and type. Text longer than 1082 characters is not
            ''' trimmed, but only the first 1082 bytes are read.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                ' ************************************************************************************************
                '   Routine:    FromString
                '
                ' ************************************************************************************************
                Try
                    Dim a As Integer = Marshal.SizeOf(Me)

                    ' The text is written out as one ANSI byte per character, and PtrToStructure
                    ' then reads the full layout width. The input is laid out field by field in
                    ' declared order, and a shorter one is first padded with spaces to the record
                    ' length (1082 characters).
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(a)))
                    Dim [structure] As Object = Marshal.PtrToStructure(ptr, Me.[GetType]())
                    ' A Nothing input makes StringToHGlobalAnsi return a zero pointer.
                    ' PtrToStructure then yields Nothing, and a default value is returned whose
                    ' arrays are all unset.
                    Dim result As HPStruct = If([structure] Is Nothing, New HPStruct(), CType([structure], HPStruct))
                    Marshal.FreeHGlobal(ptr)
                    Return result

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to the character with the same code, so the string length equals the
            ''' byte count, for example 1082 bytes give 1082 characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                ' ************************************************************************************************
                '   Routine:    ByteArrayToString
                '
                ' ************************************************************************************************
                Try
                    Dim Size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array still produces a full-width record made entirely of
                        ' spaces.
                        Return New [String](" "c, Size)
                    Else
                        Dim s As String = ""
                        For Each b As Byte In byteArray
                            ' Chr keeps bytes 0-127 as the same codes and maps higher bytes
                            ' through the current ANSI code page. A zero byte becomes Chr(0), not
                            ' a space.
                            s += Chr(b).ToString
                        Next
                        Return s
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character, so a 1082-character record
            ''' gives 2164 bytes. This differs from the one-byte ANSI form AsString and FromString
            ''' use. A Nothing string fails inside GetBytes and takes the message-box-and-rethrow
            ''' path.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                ' ************************************************************************************************
                '   Routine:    StringToByteArray
                '
                '   Description:
                '       Convert to Byte Array.
                '
                ' ************************************************************************************************
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' The second layout uses the same sequential one-byte-per-Char rules but has no filler
        ''' bytes or second identifier group: 1064 bytes in all.
        ''' </summary>
        <StructLayoutAttribute(LayoutKind.Sequential,
        CharSet:=CharSet.Ansi)>
        Private Structure QDBIStruct

            ''' <summary>
            ''' W2hDiSsn is 3 bytes wide here, bytes 0-2, then W2hSsn is bytes 3-11 and the tax year
            ''' is bytes 12-15.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend W2hDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)>
            Friend W2hSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend W2hTaxYear() As Char
            ''' <summary>
            ''' The audit fields cover bytes 16-39, 8 bytes each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend W2hAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend W2hAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend W2hAuditTime() As Char
            ''' <summary>
            ''' The data block is bytes 40-1063, the same 1024 bytes as in the wider layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1024)>
            Friend W2hData() As Char

            ''' <summary>
            ''' Works the same way as the wider layout's AsString, always returning 1064 characters.
            ''' </summary>
            Friend Function AsString() As String
                ' ************************************************************************************************
                '   Routine:    AsString
                '
                ' ************************************************************************************************
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim a(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = IntPtr.Zero
                    ptr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, a, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(a)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Works the same way as the wider layout's FromString, measured against 1064 bytes.
            ''' Only the first 1064 bytes of longer text are read, and Nothing yields a default
            ''' value.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                ' ************************************************************************************************
                '   Routine:    FromString
                '
                ' ************************************************************************************************
                Try
                    Dim a As Integer = Marshal.SizeOf(Me)

                    ' As in the other layout, the input is in declared field order, and a shorter
                    ' one is first padded with spaces to 1064 characters, because PtrToStructure
                    ' reads the whole layout.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(a)))
                    Dim [structure] As Object = Marshal.PtrToStructure(ptr, Me.[GetType]())
                    Dim result As QDBIStruct = If([structure] Is Nothing, New QDBIStruct(), CType([structure], QDBIStruct))
                    Marshal.FreeHGlobal(ptr)
                    Return result

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' For a Nothing array this returns 1064 spaces, the width of this layout; otherwise it
            ''' returns one character per byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                ' ************************************************************************************************
                '   Routine:    ByteArrayToString
                '
                ' ************************************************************************************************
                Try
                    Dim Size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New [String](" "c, Size)
                    Else
                        Dim s As String = ""
                        For Each b As Byte In byteArray
                            s += Chr(b).ToString
                        Next
                        Return s
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Produces two bytes per character in the same way as the wider layout's version.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                ' ************************************************************************************************
                '   Routine:    StringToByteArray
                '
                '   Description:
                '       Convert to Byte Array.
                '
                ' ************************************************************************************************
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXI_D_W2_Record.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure
    Partial Public Structure TXI_M_ACA_CLASS_CODE
        Implements TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        ''' <summary>
        ''' Set to an empty dictionary only by the one-argument constructor; a value created with
        ''' New TXI_M_ACA_CLASS_CODE() leaves it Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public AcaClDiNo As String
        Public AcaClClassCode As String
        Public AcaClName As String
        Public AcaClAbbr As String
        Public AcaClFlag01 As String
        Public AcaClFlag02 As String
        Public AcaClFlag03 As String
        Public AcaClFlag04 As String
        Public AcaClFlag05 As String
        Public AcaClFlag06 As String
        Public AcaClFlag07 As String
        Public AcaClFlag08 As String
        Public AcaClFlag09 As String
        Public AcaClFlag10 As String
        Public AcaClAuditId As String
        Public AcaClAuditDate As DateTime
        Public AcaClAuditTime As String

        ''' <summary>
        ''' Used only as arguments to Marshal.SizeOf. The size depends on the layout, not on
        ''' contents, so these never need to be filled in.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' A structure cannot declare its own parameterless constructor, so this overload exists to
        ''' create Tag and ExtraData. Any string, including Nothing, works as the argument.
        ''' </summary>
        Sub New(ByVal dummy As String)
            ' ************************************************************************************************
            '   Routine:    TXI_M_ACA_CLASS_CODE
            '
            '   Parameters: 
            '       dummy - UNUSED - just to allow constructor with no args to be overloaded.
            '
            ' ************************************************************************************************

            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)

        End Sub
        ''' <summary>
        ''' The format name is upper-cased and trimmed before it is compared, so " qdbi " and "QDBI"
        ''' both select the 1064-byte layout. Every other name selects the 1082-byte layout,
        ''' including an empty name or Nothing, which Trim turns into an empty string.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            Dim Size As Integer
            ' ************************************************************************************************
            '   Routine:    GetSize
            '
            ' ************************************************************************************************
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Gives 1064, the sum of the compact layout's array widths.
                    Size = Marshal.SizeOf(TXI_M_ACA_CLASS_CODE.sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Gives 1082, the sum of the wider layout's widths, including its two filler
                    ' bytes.
                    Size = Marshal.SizeOf(TXI_M_ACA_CLASS_CODE.sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXI_M_ACA_CLASS_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' Size is assigned on both branches before this point, because each Catch rethrows
            ' rather than falling through.
            Return Size
        End Function
    End Structure
#End Region

#Region " Tables "

#End Region

End Class
