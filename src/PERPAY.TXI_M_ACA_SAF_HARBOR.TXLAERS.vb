' Converts records between ordinary .NET fields and fixed-width text, using marshalled structures
' whose ByValArray widths fix each field's place in the text. TXLAERS is the entry point. AsString
' copies its fields through conversion helpers into a shared layout instance picked by the format
' string (QDBI, or HP for anything else), and that instance marshals itself to unmanaged memory
' and turns each byte into one character. FromString runs the reverse path into a new TXLAERS.
' Both layout instances are shared fields, so every call overwrites them and calls must not
' overlap. TXI_M_ACA_SAF_HARBOR's nested structures repeat the same marshalling pattern.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
    Partial Public Structure TXI_M_ACA_SAF_HARBOR
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Turns marshalled bytes into text, one character per byte, so the result has exactly
            ''' as many characters as the input has bytes; a 46-byte array gives a 46-character
            ''' string.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    ' When no bytes are given, the result is a run of spaces as long as sHPInt's
                    ' marshalled size, so callers still receive a full-width blank record instead
                    ' of an empty string.
                    Dim StructSize As Integer = Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        ByteArrayToString = New String(CChar(Space(1)), StructSize)
                        Exit Function
                    End If

                    Dim returnContent As String = ""
                    For Each b As Byte In byteArray
                        ' Chr maps 0 to 127 straight to ASCII and 128 to 255 through the current
                        ' ANSI code page; a zero byte stays in the string as a NUL character
                        ' rather than being dropped. Example: bytes 65, 32, 0 give "A", a space,
                        ' then a NUL.
                        returnContent += Chr(b).ToString
                    Next
                    ByteArrayToString = returnContent
                Catch ex As System.Exception
                    ' Each failure is shown in a message box and then rethrown as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace; the original exception is not attached as InnerException, so callers
                    ' only get that text.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character, so it is not the inverse
            ''' of ByteArrayToString, which maps one byte to one character; "AB" gives four bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Produces the structure's fixed-width text image: the marshaller writes the structure
            ''' into a temporary unmanaged block, the block is copied into a managed byte array, and
            ''' ByteArrayToString turns each byte into one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    'first get a byte array from the structure
                    Dim buf As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The upper bound is SizeOf minus one, so the array holds exactly SizeOf
                    ' bytes; a 46-byte layout gives StrData(45).
                    Dim StrData(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim pStrData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(buf)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, pStrData, True)
                        System.Runtime.InteropServices.Marshal.Copy(pStrData, StrData, 0, buf)
                    Finally
                        ' Freed in Finally so the unmanaged block is released even if marshalling
                        ' or copying throws; StrData already holds its own copy, so nothing reads
                        ' the pointer afterwards.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(pStrData)
                    End Try
                    Return ByteArrayToString(StrData)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses fixed-width text into a new structure value; Me only supplies the size and
            ''' type, and its own fields are left unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As TXI_M_ACA_SAF_HARBOR.HPStruct
                Try
                    ' size is the number of bytes PtrToStructure will read; PadRight never
                    ' shortens, so characters of a longer str past size are ignored.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim pStrData As IntPtr
                    ' This is an ANSI copy with a terminating zero. PtrToStructure then reads
                    ' SizeOf(Me) bytes from it, so a shorter str is first padded with spaces to
                    ' one full record of characters.
                    pStrData = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    Dim temp As Object = Marshal.PtrToStructure(pStrData, Me.GetType())

                    ' For a Nothing str, StringToHGlobalAnsi yields IntPtr.Zero and PtrToStructure
                    ' returns Nothing, so this falls back to a default HPStruct whose arrays are
                    ' all Nothing; FreeHGlobal on a zero pointer does nothing.
                    Dim results As HPStruct = If(temp Is Nothing, New HPStruct(), CType(temp, HPStruct))
                    Marshal.FreeHGlobal(pStrData)
                    Return results
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Layout of this record: fields sit in declaration order and their SizeConst widths add up
        ''' to 116 characters, so changing a width or the order shifts every later field in the
        ''' text.
        ''' </summary>
        Private Structure QDBIStruct

            ''' <summary>
            ''' Offsets in the text: tax year 0 to 3, safe harbor 4 to 5, name 6 to 65, abbreviation
            ''' 66 to 81.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AcaShTaxYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcaShSafeHarbor As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend AcaShName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend AcaShAbbr As Char()
            ''' <summary>
            ''' The ten one-character flags take positions 82 through 91.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag01 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag02 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag03 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag04 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag05 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag06 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag07 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag08 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag09 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcaShFlag10 As Char()
            ''' <summary>
            ''' Audit id, date and time take the last 24 characters, positions 92 through 115.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcaShAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcaShAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcaShAuditTime As Char()

            ''' <summary>
            ''' Same marshal, copy and convert round as HPStruct.AsString, giving one character per
            ''' marshalled byte of this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    'first get a byte array from the structure
                    Dim buf As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim StrData(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim pStrData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(buf)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, pStrData, True)
                        System.Runtime.InteropServices.Marshal.Copy(pStrData, StrData, 0, buf)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(pStrData)
                    End Try
                    Return ByteArrayToString(StrData)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reverse of AsString: pads str to SizeOf(Me) characters, copies it as ANSI to
            ''' unmanaged memory and reads one QDBIStruct back, so text positions map to the field
            ''' offsets above.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As TXI_M_ACA_SAF_HARBOR.QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim pStrData As IntPtr
                    ' A Nothing str is passed through unpadded, which yields a zero pointer and,
                    ' below, a default QDBIStruct with every array Nothing.
                    pStrData = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    Dim temp As Object = Marshal.PtrToStructure(pStrData, Me.GetType())

                    Dim results As QDBIStruct = If(temp Is Nothing, New QDBIStruct(), CType(temp, QDBIStruct))
                    ' Freed only after PtrToStructure has copied the data into the managed value,
                    ' so results does not point into the block.
                    Marshal.FreeHGlobal(pStrData)
                    Return results
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    ' The fallback width comes from the shared sQDBIInt, so a missing byte array
                    ' gives a blank record of that layout's length.
                    Dim StructSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        ByteArrayToString = New String(CChar(Space(1)), StructSize)
                        Exit Function
                    End If

                    Dim returnContent As String = ""
                    For Each b As Byte In byteArray
                        returnContent += Chr(b).ToString
                    Next
                    ByteArrayToString = returnContent
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXI_M_ACA_SAF_HARBOR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure TXLAERS
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty travel with the record but play no part in the text
        ''' conversions below.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' One shared layout instance per format for the whole type: AsString fills it and
        ''' FromString overwrites it, so it holds whatever the last call left and conversions must
        ''' not overlap.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
        ''' <summary>
        ''' Record values in .NET form; AsString and FromString convert them to and from text with
        ''' helpers chosen per format.
        ''' </summary>
        Public TxlaersEffDate As Date
        Public TxlaersAuditDate As Date
        Public TxlaersAuditId As String
        Public TxlaersComment As String
        Public TxlaersEeRate As Double
        Public TxlaersErRate As Double

        ''' <summary>
        ''' The dummy argument is ignored. A structure cannot declare a parameterless Sub New, so
        ''' instances that need Tag and ExtraData created must come through this overload; one made
        ''' with Dim or New TXLAERS() leaves both Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' This test trims and upper-cases first, like AsString and FromString, so "qdbi" or
        ''' " QDBI" gives the QDBI size here as well as the QDBI layout there.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf on the shared instance measures its type's marshalled layout, not its
                    ' current contents, so the result is the same on every call.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any other format text, including an empty one, selects the HP layout.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Serialises Me by filling the matching shared layout instance field by field, then asking
        ''' it for its text; only QDBI, after trimming and upper-casing, picks the QDBI layout.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim DataFormat As String = Trim(UCase(DataFormatString))
            If DataFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Dates go through VBDateToHPUnsignedNum here and VBDateToCOMP in the HP
                        ' branch, so the two formats store the same date with different helpers.
                        .TxlaersEffDate = VBDateToHPUnsignedNum(TxlaersEffDate)
                        .TxlaersAuditDate = VBDateToHPUnsignedNum(TxlaersAuditDate)
                        ' A Nothing audit id becomes eight spaces; otherwise it is padded on the
                        ' right to eight characters. PadRight never shortens, so an id of nine or
                        ' more characters reaches VBStrToHPStr at full length.
                        If TxlaersAuditId IsNot Nothing Then
                            .TxlaersAuditId = VBStrToHPStr(TxlaersAuditId.PadRight(8), 8)
                        Else
                            .TxlaersAuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        ' Comments use the same 30-character width in both formats.
                        If TxlaersComment IsNot Nothing Then
                            .TxlaersComment = VBStrToHPStr(TxlaersComment.PadRight(30), 30)
                        Else
                            .TxlaersComment = VBStrToHPStr(Space(30), 30)
                        End If
                        ' Both rates pass 0 and 4 to VarToHPUnsignedNum; FromString decodes them
                        ' with 4 to match.
                        .TxlaersEeRate = VarToHPUnsignedNum(TxlaersEeRate, 0, 4)
                        .TxlaersErRate = VarToHPUnsignedNum(TxlaersErRate, 0, 4)
                    End With
                    ' The text comes from the shared sQDBIInt, so its length is that layout's
                    ' marshalled size, whatever Me holds.
                    Return sQDBIInt.AsString
                Catch ex As System.Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        .TxlaersEffDate = VBDateToCOMP(TxlaersEffDate)
                        .TxlaersAuditDate = VBDateToCOMP(TxlaersAuditDate)
                        ' The HP layout keeps four characters for the audit id against eight in
                        ' QDBI, matching SizeConst 4 in HPStruct below.
                        If TxlaersAuditId IsNot Nothing Then
                            .TxlaersAuditId = VBStrToHPStr(TxlaersAuditId.PadRight(4), 4)
                        Else
                            .TxlaersAuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        If TxlaersComment IsNot Nothing Then
                            .TxlaersComment = VBStrToHPStr(TxlaersComment.PadRight(30), 30)
                        Else
                            .TxlaersComment = VBStrToHPStr(Space(30), 30)
                        End If
                        ' VarToCOMP gets the same 0 and 4 arguments as the QDBI branch; the HP
                        ' rate fields are two characters wide.
                        .TxlaersEeRate = VarToCOMP(TxlaersEeRate, 0, 4)
                        .TxlaersErRate = VarToCOMP(TxlaersErRate, 0, 4)
                    End With
                    ' Returns the HP image, whose SizeConst widths add up to 46 (4+4+4+30+2+2), in
                    ' the declaration order of HPStruct's fields below.
                    Return sHPInt.AsString
                Catch ex As System.Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Builds a new TXLAERS from text rather than changing Me; Me's fields are never read, so
        ''' any instance, including a default one, can be used to call it.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As TXLAERS
            Try
                ' Created through the one-argument Sub New so the result gets its own Tag and
                ' ExtraData.
                Dim retval As New TXLAERS(Nothing)
                Dim DataFormat As String = Trim(UCase(DataFormatString))
                If DataFormat = "QDBI" Then
                    ' The parsed layout replaces the shared sQDBIInt, which is then read field by
                    ' field, so nothing else may use it until this branch ends.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' New String turns each fixed-width char array into a string of that width;
                    ' when str was Nothing the arrays are Nothing and New String gives an empty
                    ' string, which the helpers then receive.
                    retval.TxlaersEffDate = HPUnsignedNumToVBDate(New String(sQDBIInt.TxlaersEffDate))
                    retval.TxlaersAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.TxlaersAuditDate))
                    retval.TxlaersAuditId = HPStrToVBStr(New String(sQDBIInt.TxlaersAuditId))
                    retval.TxlaersComment = HPStrToVBStr(New String(sQDBIInt.TxlaersComment))
                    ' Rates are decoded with 4, matching the 4 passed when encoding in AsString.
                    retval.TxlaersEeRate = HPUnsignedNumToVar(New String(sQDBIInt.TxlaersEeRate), 4)
                    retval.TxlaersErRate = HPUnsignedNumToVar(New String(sQDBIInt.TxlaersErRate), 4)
                Else
                    ' Mirrors the QDBI branch with the COMP helpers and the four-character audit
                    ' id; any format other than QDBI lands here.
                    sHPInt = sHPInt.FromString(str)
                    retval.TxlaersEffDate = COMPToVBDate(New String(sHPInt.TxlaersEffDate))
                    retval.TxlaersAuditDate = COMPToVBDate(New String(sHPInt.TxlaersAuditDate))
                    retval.TxlaersAuditId = HPStrToVBStr(New String(sHPInt.TxlaersAuditId))
                    retval.TxlaersComment = HPStrToVBStr(New String(sHPInt.TxlaersComment))
                    retval.TxlaersEeRate = COMPToVar(New String(sHPInt.TxlaersEeRate), 4)
                    retval.TxlaersErRate = COMPToVar(New String(sHPInt.TxlaersErRate), 4)
                End If
                Return retval
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored: the text always comes from Me.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a boxed copy of the new TXLAERS as IMasterfileRetriever; Me is left unchanged.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        Partial Private Structure HPStruct

            ''' <summary>
            ''' VB structures are laid out sequentially, so these fields sit in declaration order at
            ''' offsets 0, 4, 8, 12, 42 and 44, 46 characters in all; reordering or resizing one
            ''' moves every later field in the text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlaersEffDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlaersAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlaersAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxlaersComment As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxlaersEeRate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxlaersErRate As Char()

            ''' <summary>
            ''' Same marshal, copy and convert round as the other AsString members, giving one
            ''' character per marshalled byte of this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    'first get a byte array from the structure
                    Dim buf As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim StrData(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim pStrData As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(buf)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, pStrData, True)
                        System.Runtime.InteropServices.Marshal.Copy(pStrData, StrData, 0, buf)
                    Finally
                        ' Released in Finally so a marshalling failure does not leave the block
                        ' allocated.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(pStrData)
                    End Try
                    Return ByteArrayToString(StrData)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXLAERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure
End Class
