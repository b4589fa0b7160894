' Lays out one field-relation header record as a fixed 182-byte block (HPStruct) and converts that
' block to and from a flat string with one character per byte. AsString copies the structure into
' unmanaged memory, reads the bytes back and turns each byte into a character. FromString does the
' reverse: it writes the string as ANSI bytes into unmanaged memory and marshals a new HPStruct
' out of them. The outer structure's interface methods pass conversions on to its own AsString and
' FromString overloads, which take a data format string. Every helper shows a message box on
' failure and then throws an ApplicationException.
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Partial Public Class GLDSYS

    Partial Public Structure M_FLDREL_HEADER
        Implements IMasterfileRetriever

#Region "Private Structure"
        ''' <summary>
        ''' Sequential layout keeps declaration order, and every field is a byte-aligned character
        ''' array, so offsets can be added up directly: Id 0-11, Name 12-41, Fy 42-43, RuleType 44,
        ''' EnabledFlag 45, FieldId_1 to FieldId_6 at 46-69, Dist_1 to Dist_100 at 70-169, and the
        ''' three audit fields at 170-181.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)>
        Private Structure HPStruct
            ''' <summary>
            ''' Each ByValArray field is marshalled inline as exactly SizeConst single-byte
            ''' characters. Changing any SizeConst, or inserting a field, shifts every later offset
            ''' and changes the 182-byte total that AsString and FromString depend on.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend FldrelHId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend FldrelHName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend FldrelHFy As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHRuleType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHEnabledFlag As Char()
            ''' <summary>
            ''' The six field ids are 4 bytes each, so FieldId_n starts at offset 46 + 4 × (n - 1);
            ''' FieldId_3, for example, covers bytes 54-57.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend FldrelHFieldId_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend FldrelHFieldId_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend FldrelHFieldId_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend FldrelHFieldId_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend FldrelHFieldId_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend FldrelHFieldId_6 As Char()
            ''' <summary>
            ''' The hundred Dist flags are one byte each, so Dist_n sits at offset 69 + n; Dist_1 is
            ''' byte 70, Dist_50 is byte 119 and Dist_100 is byte 169.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_16 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_17 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_18 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_19 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_20 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_21 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_22 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_23 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_24 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_25 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_26 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_27 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_28 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_29 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_30 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_31 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_32 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_33 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_34 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_35 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_36 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_37 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_38 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_39 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_40 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_41 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_42 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_43 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_44 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_45 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_46 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_47 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_48 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_49 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_50 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_51 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_52 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_53 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_54 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_55 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_56 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_57 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_58 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_59 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_60 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_61 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_62 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_63 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_64 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_65 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_66 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_67 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_68 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_69 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_70 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_71 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_72 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_73 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_74 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_75 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_76 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_77 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_78 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_79 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_80 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_81 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_82 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_83 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_84 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_85 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_86 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_87 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_88 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_89 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_90 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_91 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_92 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_93 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_94 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_95 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_96 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_97 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_98 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_99 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend FldrelHDist_100 As Char()
            ''' <summary>
            ''' The three 4-byte audit fields fill the last 12 bytes of the record, ending at byte
            ''' 181.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend FldrelHAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend FldrelHAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend FldrelHAuditTime As Char()

#Region " To and From String to be used with VB6 Mapped Strings"


            ''' <summary>
            ''' Returns the record as a 182-character string in which character i holds byte i of
            ''' the marshalled layout. That makes it the counterpart of FromString for strings made
            ''' of single-byte characters.
            ''' </summary>
            Friend Function AsString() As String
                'Purpose: This function will take Current structure and return equivalent string 
                Try
                    ' SizeOf boxes the structure and measures its marshalled size, 182, not its
                    ' managed size.
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    ' A VB array bound is the upper index, so subtracting one gives exactly Size
                    ' elements.
                    Dim Buffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim Ptr As IntPtr = Marshal.AllocHGlobal(Size)
                    Try
                        ' The char arrays are written as ANSI bytes, one per character, at the
                        ' offsets listed on the structure.
                        Marshal.StructureToPtr(Me, Ptr, True)
                        ' The bytes are copied out before the unmanaged block is freed in the
                        ' Finally block.
                        Marshal.Copy(Ptr, Buffer, 0, Size)
                    Finally
                        ' Freeing inside Finally releases the unmanaged block even when the copy
                        ' throws.
                        Marshal.FreeHGlobal(Ptr)
                    End Try
                    ' The conversion to text happens after the block is freed; it only uses the
                    ' managed Buffer copy.
                    Return ByteArrayToString(Buffer)
                Catch ex As Exception
                    ' The message box blocks until the user dismisses it, and only then is the
                    ' exception thrown.
                    MsgBox("Error in Internal AsString.  " & "Class>" & "GLDSYS" & " and " & "structure>" &
                           "M_FLDREL_HEADER" & ".  " &
                           "message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    ' The new exception carries only the text of the original message and stack
                    ' trace; the original exception is not attached as an inner exception, and
                    ' callers receive an ApplicationException whatever went wrong.
                    Throw New ApplicationException("Error in Internal AsString.  " & "Class>" & "GLDSYS" & " and " & "structure>" & "M_FLDREL_HEADER" & ".  " &
                                                   "message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds and returns a new HPStruct from the string instead of changing Me, so the
            ''' caller must use the return value. A 182-character string from AsString gives back an
            ''' equal structure.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As M_FLDREL_HEADER.HPStruct
                'Purpose: This function will receive a string and populate the calling structure with values from passed string
                Try
                    ' The padding target is the marshalled size, so a string of 100 characters
                    ' gains 82 trailing spaces.
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts each character to ANSI bytes in a fresh
                    ' unmanaged block that ends with a null byte.
                    Dim Ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    ' PtrToStructure reads 182 bytes from the start of the block, so a shorter str
                    ' was padded with spaces to 182 characters; characters past 182 are not read.
                    Dim hp As HPStruct = CType(Marshal.PtrToStructure(Ptr, Me.GetType()), HPStruct)
                    ' The block must be freed here because PtrToStructure has already copied
                    ' everything it needs into managed arrays.
                    Marshal.FreeHGlobal(Ptr)
                    ' Fields that came from padding hold space characters, not empty arrays.
                    Return hp
                Catch ex As Exception
                    ' Failures here are reported the same way as in AsString: a message box first,
                    ' then an ApplicationException with the text only.
                    MsgBox("Error in Internal FromString.  " & "Class>" & "GLDSYS" & " and " & "structure>" & "M_FLDREL_HEADER" & ".  " &
                           "message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  " & "Class>" & "GLDSYS" & " and " & "structure>" & "M_FLDREL_HEADER" & ".  " &
                                                   "message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character, so the string length always equals the array
            ''' length. This keeps string positions lined up with the record's byte offsets.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                'Purpose: This function will convert array of bytes to a string
                Try
                    ' Size is used only on the Nothing path, where it sets how many spaces are
                    ' returned.
                    Dim Size As Integer = Marshal.SizeOf(M_FLDREL_HEADER.sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) gives a single space and CChar takes it as a Char, so the
                        ' result is Size space characters.
                        Return New String(CChar(Space(1)), Size)
                    End If
                    Dim stringBuilder As New StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr turns byte value b into a character; for example, byte 65 becomes
                        ' "A" at the same position.
                        stringBuilder.Append(Chr(b))
                    Next
                    Return stringBuilder.ToString()
                Catch ex As Exception
                    ' Even this simple loop reports through a message box and rethrows as
                    ' ApplicationException, matching the other helpers.
                    MsgBox("Error in ByteArrayToString.  " & "Class>" & "GLDSYS" & " and " & "structure>" & "M_FLDREL_HEADER" & ".  " &
                           "message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  " & "Class>" & "GLDSYS" & " and " & "structure>" & "M_FLDREL_HEADER" & ".  " &
                                                   "message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns UTF-16 bytes, so its output does not have the one-byte-per-character shape
            ''' that ByteArrayToString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                'Purpose: This function will convert a passed string to Array Of Bytes
                Try
                    ' UnicodeEncoding is little-endian by default, so "AB" becomes the four bytes
                    ' 65, 0, 66, 0.
                    Dim enc As New System.Text.UnicodeEncoding     ' 2 bytes per char if using .Unicode 
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    ' Errors are reported the same way as in the other helpers.
                    MsgBox("Error in StringToByteArray.  " & "Class>" & "GLDSYS" & " and " & "structure>" & "M_FLDREL_HEADER" & ".  " &
                           "message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  " & "Class>" & "GLDSYS" & " and " & "structure>" & "M_FLDREL_HEADER" & ".  " &
                                                   "message>" & ex.Message.ToString & "<" & "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
#End Region
        End Structure
#End Region

#Region "Interface methods"
        ''' <summary>
        ''' Serialises this instance by calling the outer structure's AsString overload and passing
        ''' DataFormatString through unchanged.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Builds the result with the outer structure's FromString overload, passing
        ''' DataFormatString through, and returns it typed as IMasterfileRetriever.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
#End Region

    End Structure
End Class
