' Converts PERPAY master-file records between typed field values and fixed-width record strings.
' The layout structures declare each field as a Char array with a fixed size. Their AsString
' methods marshal a structure into unmanaged memory and read it back byte by byte into a string.
' Their FromString methods do the reverse, turning a string into a structure. M_SUBJECT picks a
' layout from the format name: "QDBI" selects one, and any other name selects HPStruct. Its
' AsString fills a shared layout instance through the QSSHPNET converters and then marshals that
' instance. Its FromString first marshals the string into that shared instance and then converts
' each field back, so the two steps must run in that order.
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure M_STA_DED_PROFLE
        Implements IMasterfileRetriever
        'Strongly Typed structures for use with Marshal.
        'These types should not be used directly.
        'This is a partial structure.  Declare only the
        'sections of this structure that refer to this Retriever.
        Partial Private Structure HPStruct
            ''' <summary>
            ''' Encodes with UnicodeEncoding (UTF-16 little-endian), so the result has two bytes per
            ''' character, e.g. 6 bytes for "ABC", unlike the one-byte-per-character records the
            ''' marshalling helpers produce.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    ' Every helper in this file handles errors the same way: it shows a blocking
                    ' message box and then throws an ApplicationException whose text holds the
                    ' original message and stack trace. The original exception is not passed on as
                    ' InnerException.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Fields are laid out sequentially in declaration order, the default for VB structures,
        ''' and each Char marshals as one ANSI byte. The offsets are: MspDiNo 0-2, MspProfile 3-8,
        ''' MspSeqNo 9-10, MspName 11-40, MspProfileUse 41-42, the deduction codes from 43, the
        ''' options from 83, the cycles from 103, the rates from 123 and the audit fields from 203.
        ''' The record is 227 bytes in all, so moving or resizing a field shifts every later offset.
        ''' </summary>
        Private Structure QDBIStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
            Friend MspDiNo() As Char 'MspDi-No (X's)
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend MspProfile() As Char 'MSP-PROFILE 999999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspSeqNo() As Char 'MSP-SEQ-NO (X's)
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend MspName() As Char 'MSP-NAME XXXXXXXXXXXXXXXXXXXXXXXXXXXXXX
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspProfileUse() As Char 'MSP-PROFILE-USE XX
            ''' <summary>
            ''' The ten deduction-code slots take four characters each and together span offsets 43
            ''' to 82.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MspStaDedCode_1() As Char 'MSP-STA-DED-CODE-1 9999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MspStaDedCode_2() As Char 'MSP-STA-DED-CODE-2 9999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MspStaDedCode_3() As Char 'MSP-STA-DED-CODE-3 9999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MspStaDedCode_4() As Char 'MSP-STA-DED-CODE-4 9999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MspStaDedCode_5() As Char 'MSP-STA-DED-CODE-5 9999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MspStaDedCode_6() As Char 'MSP-STA-DED-CODE-6 9999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MspStaDedCode_7() As Char 'MSP-STA-DED-CODE-7 9999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MspStaDedCode_8() As Char 'MSP-STA-DED-CODE-8 9999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MspStaDedCode_9() As Char 'MSP-STA-DED-CODE-9 9999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MspStaDedCode_10() As Char 'MSP-STA-DED-CODE-10 9999
            ''' <summary>
            ''' The option slots are two characters wide each, so all ten take offsets 83 to 102.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspOption_1() As Char 'MSP-OPTION-1 9
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspOption_2() As Char 'MSP-OPTION-2 9
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspOption_3() As Char 'MSP-OPTION-3 9
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspOption_4() As Char 'MSP-OPTION-4 9
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspOption_5() As Char 'MSP-OPTION-5 9
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspOption_6() As Char 'MSP-OPTION-6 9
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspOption_7() As Char 'MSP-OPTION-7 9
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspOption_8() As Char 'MSP-OPTION-8 9
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspOption_9() As Char 'MSP-OPTION-9 9
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspOption_10() As Char 'MSP-OPTION-10 9
            ''' <summary>
            ''' The cycle slots take two characters each, so all ten take offsets 103 to 122.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspCycle_1() As Char 'MSP-CYCLE-1 99
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspCycle_2() As Char 'MSP-CYCLE-2 99
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspCycle_3() As Char 'MSP-CYCLE-3 99
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspCycle_4() As Char 'MSP-CYCLE-4 99
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspCycle_5() As Char 'MSP-CYCLE-5 99
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspCycle_6() As Char 'MSP-CYCLE-6 99
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspCycle_7() As Char 'MSP-CYCLE-7 99
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspCycle_8() As Char 'MSP-CYCLE-8 99
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspCycle_9() As Char 'MSP-CYCLE-9 99
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MspCycle_10() As Char 'MSP-CYCLE-10 99
            ''' <summary>
            ''' Each rate slot is eight characters of raw text, and the ten slots take offsets 123
            ''' to 202. No numeric conversion happens inside this structure.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MspRate_1() As Char 'S9(4)V999 V9999   S9(4)V999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MspRate_2() As Char 'S9(4)V999 V9999   S9(4)V999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MspRate_3() As Char 'S9(4)V999 V9999   S9(4)V999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MspRate_4() As Char 'S9(4)V999 V9999   S9(4)V999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MspRate_5() As Char 'S9(4)V999 V9999   S9(4)V999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MspRate_6() As Char 'S9(4)V999 V9999   S9(4)V999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MspRate_7() As Char 'S9(4)V999 V9999   S9(4)V999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MspRate_8() As Char 'S9(4)V999 V9999   S9(4)V999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MspRate_9() As Char 'S9(4)V999 V9999   S9(4)V999
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MspRate_10() As Char 'S9(4)V999 V9999   S9(4)V999
            ''' <summary>
            ''' The three audit fields take eight characters each, at offsets 203, 211 and 219,
            ''' which ends the record at 227.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MspAuditId() As Char 'MSP-AUDIT-ID PPPPPPPP
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MspAuditDate() As Char 'MSP-AUDIT-DATE
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MspAuditTime() As Char 'MSP-AUDIT-TIME
            ''' <summary>
            ''' Produces one character per marshalled byte, so the returned string is exactly
            ''' SizeOf(Me) long, e.g. 227 characters for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim l As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged buffer is freed in the Finally block, so it is released even
                    ' if StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(l)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        ' Copies the marshalled bytes into the managed array before the buffer is
                        ' freed, because ByteArrayToString works from the array.
                        Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, l)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The conversion happens outside the inner Try, after the unmanaged memory is
                    ' already gone; only the managed copy is used.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Builds and returns a new structure from str; Me supplies only its size and type and
            ''' is not changed. Callers must store the result themselves, as M_SUBJECT does with its
            ''' shared instance.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim sizevar As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character plus a terminator. A str
                    ' longer than the record is not cut here, but PtrToStructure reads only the
                    ' first SizeOf(Me) bytes, so the extra characters are ignored.
                    Dim buff As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sizevar)))
                    ' PtrToStructure reads SizeOf(Me) bytes from the buffer, so a
                    ' shorter str is first padded with spaces to a full record of that
                    ' many characters.
                    Dim obj As Object = Runtime.InteropServices.Marshal.PtrToStructure(buff, Me.GetType)
                    Dim retstruct As QDBIStruct = CType(obj, QDBIStruct)
                    ' PtrToStructure has already copied the bytes into the managed Char arrays, so
                    ' the buffer can be freed before returning.
                    Runtime.InteropServices.Marshal.FreeHGlobal(buff)
                    Return retstruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to a character with Chr. Bytes 0 to 127 keep their codes, and higher
            ''' bytes go through Chr's current-code-page conversion.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' This size is used only for a Nothing array. In that case the result is a
                    ' string of that many spaces instead of an empty string.
                    Dim l As Integer = Runtime.InteropServices.Marshal.SizeOf(PERPAY.M_STA_DED_PROFLE.sQDBIInt)
                    If byteArray Is Nothing Then Return New String(Space(1), l)
                    Dim sBuilder As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sBuilder.Append(Chr(b))
                    Next
                    Return sBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Same UTF-16 encoding as the other StringToByteArray above: two bytes per character,
            ''' in contrast to the single-byte marshalling used by AsString and FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure
    End Structure
    Partial Public Structure M_SUBJECT
        Implements IMasterfileRetriever
        'Strongly Typed structures for use with Marshal.
        'These types should not be used directly.
        Partial Private Structure HPStruct
            ''' <summary>
            ''' These seven fields, in this order, take offsets Dist 0-1, Code 2-5, Name 6-35,
            ''' NameAbbr 36-43, AuditId 44-47, AuditDate 48-51 and AuditTime 52-55.
            ''' </summary>
            <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1823")> _
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend Dist() As Char             'X(2)
            <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1823")> _
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Code() As Char             'X(4)
            <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1823")> _
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> _
            Friend Name() As Char             'X(30)
            <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1823")> _
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend NameAbbr() As Char        'X(8)
            <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1823")> _
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditId() As Char         'X(4)
            ''' <summary>
            ''' Holds the value VBDateToCOMP returns in AsString, and FromString reads it back with
            ''' COMPToVBDate.
            ''' </summary>
            <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1823")> _
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditDate() As Char       'X(4) COMP date
            ''' <summary>
            ''' Filled from the integer AuditTime by VarToCOMP with width 8 and no decimals, and
            ''' read back through COMPToVar and CInt.
            ''' </summary>
            <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1823")> _
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditTime() As Char       'X(4) COMP integer
        End Structure
        ''' <summary>
        ''' The conversion methods below neither read nor copy Tag, ExtraData or IsDirty. A record
        ''' returned by FromString gets a new Tag and an empty ExtraData instead.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean
        'Strongly Typed structures for use with Marshal.  Only one struct should be needed per master file retriever.
        Private Shared sHPInt As New HPStruct, sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' In AsString a Nothing string is written as spaces of the field's width, and a shorter
        ''' string is padded on the right to that width.
        ''' </summary>
        Public Dist As String                'Dist     X(2)
        Public Code As String                'Code     X(4)
        Public Name As String                'Name     X(30)
        Public NameAbbr As String         'NameAbbr X(8)
        ''' <summary>
        ''' The width written depends on the format: 8 characters in the QDBI branch and 4 in the
        ''' other branch.
        ''' </summary>
        Public AuditId As String             'AuditId  X(4) Changed to string to support X values.
        ''' <summary>
        ''' As a value type this is always converted; an unset field goes through as the default
        ''' Date value.
        ''' </summary>
        Public AuditDate As Date             'AuditDate
        Public AuditTime As Integer          'AuditTime
        ''' <summary>
        ''' The dummy argument is ignored. It exists because a VB structure cannot declare its own
        ''' parameterless constructor, and this constructor is the only way fields get set up. A
        ''' value made with plain New M_SUBJECT has Tag and ExtraData left as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            'Provide a parameterized constructor that forces the
            'initialization of fields and properties that should have a value.
            Tag = New Object
            ExtraData = New Generic.Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' The name is trimmed and upper-cased first, as in AsString and FromString, so any
        ''' casing or padding of "QDBI" gives the size that matches the record they build.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            'Pass the DataFormatSting appropriate to the target system.
            'Options are QDBI for the AOSVS and HP3000 file systems.
            'HP3000 will be the default.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' Reached only when the format name, after trimming and upper-casing, equals
                ' "QDBI", e.g. " qdbi ".
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' Any other format name, including Nothing or an empty string, falls through
                    ' to the HP layout. With the fields declared above it is 2+4+30+8+4+4+4 = 56
                    ' characters.
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function
        ''' <summary>
        ''' Format selection matches GetSize: "QDBI" in any case or padding uses one layout, and
        ''' every other value uses HPStruct. The values of Me are copied into the shared layout
        ''' instance, and that instance's own AsString produces the string.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            'Pass the DataFormatSting appropriate to the target system.
            'Options are QDBI for the AOSVS and HP3000 file systems.
            'HP3000 will be the default.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' Dist is padded to 3 and passed through InflateString with fill "0",
                            ' not the plain string copy the HP branch uses. FromString undoes it
                            ' with DeflateString to width 2.
                            If Dist IsNot Nothing Then .Dist = QSSHPNET.InflateString(Dist.PadRight(3), 3, "0", False) Else .Dist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            ' Code is written as an unsigned number, 4 wide with 0 decimals,
                            ' instead of as text. For example, "12" is first padded to "12  " and
                            ' then converted.
                            If Code IsNot Nothing Then .Code = QSSHPNET.VarToHPUnsignedNum(Code.PadRight(4), 4, 0) Else .Code = QSSHPNET.VarToHPUnsignedNum(Space(4), 4, 0)
                            If Name IsNot Nothing Then .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30) Else .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If NameAbbr IsNot Nothing Then .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8) Else .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' AuditId is padded to 8 here, so a 4-character value such as "AB12"
                            ' fills only half the field and the rest is spaces.
                            If AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' The date and time go in as unsigned numbers in this format. The time
                            ' is 8 wide with no decimals.
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                            ' The string is taken from the shared instance right after it is
                            ' filled, so it reflects this call's values.
                            Return sQDBIInt.AsString()
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try
                ' This branch serves every non-QDBI format name. All text fields go through
                ' VBStrToHPStr at their HP widths.
                Case Else
                    Try
                        With sHPInt
                            ' For example, Dist "7" becomes "7 " before conversion, and Nothing
                            ' becomes two spaces.
                            If Dist IsNot Nothing Then .Dist = QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2) Else .Dist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Code IsNot Nothing Then .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(4), 4) Else .Code = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Name IsNot Nothing Then .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30) Else .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If NameAbbr IsNot Nothing Then .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8) Else .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If AuditId IsNot Nothing Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' The date and time are stored as COMP values in the four-character
                            ' AuditDate and AuditTime fields of the HP layout.
                            .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                            .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                            Return sHPInt.AsString()
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try
            End Select
        End Function
        ''' <summary>
        ''' Returns a new M_SUBJECT built from str and does not change Me's instance fields; only
        ''' the shared layout instance is overwritten. Any failure, including a number too large for
        ''' an Integer, comes back as an ApplicationException.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_SUBJECT
            'Pass the DataFormatSting appropriate to the target system.
            'Options are QDBI for the AOSVS and HP3000 file systems.
            'HP3000 will be the default.
            'This Function assumes that the record returned from QDB is an UnsignedNum
            'with no point.  If it is in some other format, this should be changed.
            Try
                ' Using the dummy constructor gives the result its own Tag and ExtraData, not
                ' those of Me.
                Dim ret As New M_SUBJECT(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is stored back into the shared field, because the
                        ' layout's FromString returns a new structure and leaves the old one
                        ' unchanged.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With ret
                            ' Reverses the InflateString step of AsString, bringing the
                            ' 3-character stored Dist back to width 2 with fill "0".
                            .Dist = QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                            ' Code comes back through a numeric conversion and CStr, so the result
                            ' is the number's text, not the raw four characters that were stored.
                            .Code = CStr(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Code), 0))
                            .Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                            .NameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                            .AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                            .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                            ' CInt throws an OverflowException if the stored number is larger than
                            ' Integer.MaxValue, and the Catch below turns it into an
                            ' ApplicationException.
                            .AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                        End With
                    Case Else
                        ' Every non-QDBI name, including Nothing, parses with the HP layout. All
                        ' text fields come back through HPStrToVBStr.
                        sHPInt = sHPInt.FromString(str)
                        With ret
                            .Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                            .Code = QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
                            .Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                            .NameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                            .AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                            ' The date and time are decoded from COMP, the reverse of VBDateToCOMP
                            ' and VarToCOMP in AsString.
                            .AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                            .AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                        End With
                End Select
                Return ret
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_SUBJECT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The obj argument is ignored. The string always comes from Me, through AsString in the
        ''' same format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns a new, boxed M_SUBJECT from FromString; Me itself is not filled from str.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure
End Class
