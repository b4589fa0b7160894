' Converts fixed-width text records to and from two private marshaling layouts, and reports the
' record length for a chosen data format. Inside TXI_M_ACA_OFF_OF_COV, HPStruct and QDBIStruct
' share one 116-character field layout. AsString copies a structure into unmanaged memory and
' reads its bytes back one character each. FromString pads the input to the layout size, copies it
' to unmanaged memory as ANSI and marshals it back into a new structure. TXI_M_ACA_SAF_HARBOR
' holds a parallel set of fields as plain strings and a Date, and its shared sHPInt and sQDBIInt
' instances are what GetSize measures.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure TXI_M_ACA_OFF_OF_COV
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Each ByValArray field is marshaled inline as exactly SizeConst characters, in
        ''' declaration order: 4+2+60+16+10+8+8+8 gives a 116-character record. Resizing or
        ''' reordering a field shifts the offset of every later field in the text.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AcaOcTaxYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AcaOcOfferOfCov() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> _
            Friend AcaOcName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend AcaOcAbbr() As Char
            ''' <summary>
            ''' The ten one-character flags fill offsets 82 through 91, right after the name
            ''' (offsets 6 to 65) and the abbreviation (offsets 66 to 81).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag01() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag02() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag03() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag04() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag05() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag06() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag07() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag08() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag09() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag10() As Char
            ''' <summary>
            ''' The three audit fields take the last 24 characters, offsets 92 to 115, with the
            ''' audit date held as eight characters rather than as a Date.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AcaOcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AcaOcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AcaOcAuditTime() As Char

            ''' <summary>
            ''' Marshal.SizeOf gives the record length, StructureToPtr writes the fields into an
            ''' unmanaged block of that length, Marshal.Copy pulls the raw bytes back out, and
            ''' ByteArrayToString turns each byte into one character of the returned text.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim objectSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(objectSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, objectSize)
                    Finally
                        ' Runs from the Finally block, so the unmanaged block is released even
                        ' when StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' The same text goes to a message box and into the thrown
                    ' ApplicationException. The original exception is quoted only by its message
                    ' and stack trace and is not attached as the inner exception, so callers
                    ' catching a specific exception type will not see it.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct parsed from str and leaves this instance as it was. A Nothing
            ''' str makes StringToHGlobalAnsi return a zero pointer, PtrToStructure then returns
            ''' Nothing, and the result is a default HPStruct whose arrays are all Nothing.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim nsize As Integer = Marshal.SizeOf(Me)

                    ' PadRight only lengthens. A 6-character str becomes 116 characters, so
                    ' AcaOcTaxYear takes characters 1 to 4, AcaOcOfferOfCov takes characters 5 and
                    ' 6, and AcaOcName gets 60 spaces. A str longer than the record is passed
                    ' whole, and only its first 116 bytes are read.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nsize)))

                    ' PtrToStructure reads the full layout size from ptr, so a shorter str was first
                    ' padded with spaces to the record length to fill every field.
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim result As HPStruct = If(obj Is Nothing, New HPStruct(), CType(obj, HPStruct))
                    ' In the Nothing case the pointer is zero, and FreeHGlobal then does nothing.
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Chr maps each byte to one character, so byte values above 127 are read through the
            ''' current ANSI code page and the output has exactly one character per byte. A Nothing
            ''' array instead yields a string of spaces as long as the shared sHPInt layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim maxSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), maxSize) ' backup if blank
                    Dim chrArray As String = ""
                    For Each b As Byte In byteArray
                        ' Concatenation builds a new string on every byte, so the cost grows with
                        ' the square of the record length.
                        chrArray &= Chr(b).ToString
                    Next
                    Return chrArray
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Produces UTF-16 little-endian bytes with no byte-order mark, two per character,
            ''' while AsString and FromString work with one byte per character. A Nothing str makes
            ''' GetBytes throw, which then surfaces as an ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Matches HPStruct field for field, so the same text splits into the same fields through
        ''' either structure. Its own ByteArrayToString sizes the blank fallback from sQDBIInt
        ''' instead of sHPInt.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AcaOcTaxYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend AcaOcOfferOfCov() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> _
            Friend AcaOcName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend AcaOcAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag01() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag02() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag03() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag04() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag05() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag06() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag07() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag08() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag09() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend AcaOcFlag10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AcaOcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AcaOcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AcaOcAuditTime() As Char

            ''' <summary>
            ''' Follows the same path as HPStruct.AsString: marshal into unmanaged memory, copy the
            ''' bytes out, then turn each byte into one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim objectSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(objectSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, objectSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function

            ''' <summary>
            ''' Reads from the unmanaged copy of str and leaves this instance unchanged; a shorter
            ''' str is first padded with spaces to the whole record length.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim nsize As Integer = Marshal.SizeOf(Me)

                    ' A Nothing str gives a zero pointer, so PtrToStructure returns Nothing and
                    ' the next line substitutes a default QDBIStruct.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nsize)))

                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim result As QDBIStruct = If(obj Is Nothing, New QDBIStruct(), CType(obj, QDBIStruct))
                    ' This free is not inside a Finally, so it is skipped whenever PtrToStructure
                    ' throws.
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The blank fallback length comes from the shared sQDBIInt instance.
                    Dim maxSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), maxSize) ' backup if blank
                    Dim chrArray As String = ""
                    For Each b As Byte In byteArray
                        chrArray &= Chr(b).ToString
                    Next
                    Return chrArray
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses the same UTF-16 encoding as HPStruct.StringToByteArray, two bytes per
            ''' character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure TXI_M_ACA_SAF_HARBOR
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " Field Definitions "
        Public Tag As Object ' user defineable reference area.  null by default, user can instantiate a reference class or copy from another tag (for UOW's etc...)
        ''' <summary>
        ''' Stays Nothing unless the String-argument constructor ran, because a structure's default
        ''' value leaves reference fields unset.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

#End Region
        'define fields from data base.  Note that strings must be UPPER CASED
        ' and ALWAYS the code must Left Trim$ any data forwarded to These fields because
        ' These strings are fixed length...
        Public AcaShTaxYear As String
        ''' <summary>
        ''' These are ordinary variable-length strings, so nothing in this structure holds them to
        ''' the character widths of the marshaled layouts.
        ''' </summary>
        Public AcaShSafeHarbor As String
        Public AcaShName As String
        Public AcaShAbbr As String
        Public AcaShFlag01 As String
        Public AcaShFlag02 As String
        Public AcaShFlag03 As String
        Public AcaShFlag04 As String
        Public AcaShFlag05 As String
        Public AcaShFlag06 As String
        Public AcaShFlag07 As String
        Public AcaShFlag08 As String
        Public AcaShFlag09 As String
        Public AcaShFlag10 As String
        Public AcaShAuditId As String
        ''' <summary>
        ''' Held as a Date here, while the marshaled layouts carry the audit date as eight
        ''' characters, so the two forms differ in type.
        ''' </summary>
        Public AcaShAuditDate As Date
        Public AcaShAuditTime As String

        ' internal vars
        Private Shared sHPInt As HPStruct = Nothing
        ''' <summary>
        ''' Assigning Nothing to a structure variable gives its default value, so both shared fields
        ''' hold default instances that Marshal.SizeOf can measure.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' The argument is never read; passing it only selects this constructor, which creates Tag
        ''' and ExtraData. A structure created without it leaves both fields Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the byte length of the layout selected by DataFormatString, measured from the
        ''' matching shared instance.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Case and surrounding spaces are ignored, so " qdbi " selects the QDBI layout. Any
            ' other value, including an empty string or Nothing, falls through to the sHPInt size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
