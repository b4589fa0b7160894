' Converts absence-reason records between fixed-width text and marshalled structures, and declares
' the field layout of accrual-rule records with a size lookup. QDBIStruct lays out seven ANSI
' character fields of 3, 2, 30, 8, 8, 8 and 8 characters, 67 bytes in all. AsString marshals an
' instance into unmanaged memory and reads it back one character per byte, while FromString pads a
' string to that width and marshals it into a new instance. M_ABT_AC_RULES keeps its repeating
' fields in arrays sized by its string constructor, and GetSize reports the marshalled record
' width for the format the caller names. Each conversion and size method shows a message box on
' failure and then rethrows an ApplicationException carrying the message and stack trace.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
#Region "DataStructures"

    Partial Public Structure M_ABS_REASON : Implements IMasterfileRetriever
#Region "Hewlett-Packard Structure"
        Partial Private Structure HPStruct

            ''' <summary>
            ''' Turns each byte into one character through Chr, so the result has exactly as many
            ''' characters as byteArray has bytes; a Nothing array instead yields spaces as long as
            ''' the marshalled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    Dim length As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), length)
                    End If
                    Dim str As String = ""
                    For Each byt As Byte In byteArray
                        ' Each &= builds a new string, so the cost of the loop grows with the
                        ' square of the array length.
                        str &= Chr(byt).ToString()
                    Next
                    Return str
                Catch e As Exception
                    ' The failure is shown to the user first and then rethrown as an
                    ' ApplicationException whose text embeds the original message and stack trace,
                    ' so the caller still receives an exception after the message box closes.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try

            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two little-endian bytes per character, so "AB" becomes four
            ''' bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ABS_REASON.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ABS_REASON.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try

            End Function

        End Structure
#End Region
#Region "INtersystems QDBI Structure"
        ''' <summary>
        ''' Sequential layout with CharSet.Ansi marshals each Char array as one byte per character
        ''' with no gaps between fields, so the record is 3+2+30+8+8+8+8 = 67 bytes and the field
        ''' order is the order of the text record.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
        Private Structure QDBIStruct
            ''' <summary>
            ''' Each SizeConst fixes the field's width in the marshalled record; changing one shifts
            ''' every later field and the total length that FromString pads to.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditTime() As Char

            ''' <summary>
            ''' Marshals this instance into a freshly allocated unmanaged buffer of the record
            ''' length, copies that buffer into a byte array, and converts the bytes to text through
            ''' ByteArrayToString.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    Dim length As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(length)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, length)
                    Finally
                        ' Finally releases the buffer even when StructureToPtr or Copy throws, so
                        ' a failure does not leak the allocation.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try

            End Function

            ''' <summary>
            ''' Builds and returns a new QDBIStruct from str; Me supplies only the record size and
            ''' the type and is not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.M_ABS_REASON.QDBIStruct

                Try
                    Dim length As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads the full record length from this buffer, so a shorter str
                    ' is first padded with spaces to 67 characters; characters past that are
                    ' ignored.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(length)))
                    ' PtrToStructure fills the char arrays in declaration order, so for "01AB..."
                    ' the first three characters "01A" become Dist and the next two "B." become
                    ' Code, with Name taking the following thirty.
                    Dim result As PERPAY.M_ABS_REASON.QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), PERPAY.M_ABS_REASON.QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try

            End Function

            ''' <summary>
            ''' Uses the same per-byte conversion as the HP version, except that a Nothing array
            ''' yields spaces sized to sQDBIInt; AsString always passes a 67-byte array, so its
            ''' result always has 67 characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    Dim length As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), length)
                    End If
                    Dim str As String = ""
                    For Each byt As Byte In byteArray
                        str &= Chr(byt).ToString()
                    Next
                    Return str
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABS_REASON.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try

            End Function

            ''' <summary>
            ''' Like the HP version, this returns UTF-16 bytes, two per character, so the output
            ''' length is twice the string length rather than the record width.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ABS_REASON.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ABS_REASON.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try

            End Function

        End Structure
#End Region

    End Structure

    Partial Public Structure M_ABT_AC_RULES : Implements IMasterfileRetriever

#Region "Common Properties"
        ''' <summary>
        ''' Tag and ExtraData stay Nothing in a default instance; only the string constructor
        ''' creates them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
#End Region
#Region "Fields"
        Public IsDirty As Boolean
        Public AcrDiNo As String
        Public AcrLvg As String
        Public AcrSy As String
        ''' <summary>
        ''' ArraySize(9) matches the ReDim upper bound of 9 in the constructor, which gives ten
        ''' elements indexed 0 to 9; keep the two in step when changing a size.
        ''' </summary>
        <ArraySize(9)> _
        Public AcrRate() As Double
        <ArraySize(9)> _
        Public AcrCarryover() As Double
        <ArraySize(9)> _
        Public AcrMax() As Double
        <ArraySize(9)> _
        Public AcrCalcFte() As String
        <ArraySize(9)> _
        Public AcrFteCode() As String
        <ArraySize(9)> _
        Public AcrProbVal() As Double
        <ArraySize(9)> _
        Public AcrResRule() As String
        <ArraySize(9)> _
        Public AcrResVal() As Double
        <ArraySize(9)> _
        Public AcrRollCode() As String
        ''' <summary>
        ''' AcrMoInd is the largest array: ReDim 119 gives 120 elements.
        ''' </summary>
        <ArraySize(119)> _
        Public AcrMoInd() As String
        Public AcrAuditId As String
        Public AcrAuditDate As Date
        Public AcrAuditTime As Integer
        <ArraySize(9)> _
        Public AcrWorkCal() As String
        ''' <summary>
        ''' AcrWorkDay holds 20 Integers, indexed 0 to 19.
        ''' </summary>
        <ArraySize(19)> _
        Public AcrWorkDay() As Integer
        <ArraySize(9)> _
        Public AcrOverflow() As String

        ''' <summary>
        ''' Structures cannot declare a parameterless Sub New, so this constructor takes a string it
        ''' never reads. A default New M_ABT_AC_RULES() leaves every array, Tag and ExtraData as
        ''' Nothing, so callers must use this overload before indexing the arrays.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
            ' ReDim takes the upper bound, so 9 allocates ten zeroed Doubles; the String arrays
            ' start with Nothing elements.
            ReDim Me.AcrRate(9)
            ReDim Me.AcrCarryover(9)
            ReDim Me.AcrMax(9)
            ReDim Me.AcrCalcFte(9)
            ReDim Me.AcrFteCode(9)
            ReDim Me.AcrProbVal(9)
            ReDim Me.AcrResRule(9)
            ReDim Me.AcrResVal(9)
            ReDim Me.AcrRollCode(9)
            ReDim Me.AcrMoInd(119)
            ReDim Me.AcrWorkCal(9)
            ReDim Me.AcrWorkDay(19)
            ReDim Me.AcrOverflow(9)
        End Sub
        ''' <summary>
        ''' Within this structure these shared instances are only passed to Marshal.SizeOf in
        ''' GetSize, so their field values do not affect the result.
        ''' </summary>
        Private Shared sHPInt As PERPAY.M_ABT_AC_RULES.HPStruct = New PERPAY.M_ABT_AC_RULES.HPStruct
        Private Shared sQDBIInt As PERPAY.M_ABT_AC_RULES.QDBIStruct = New PERPAY.M_ABT_AC_RULES.QDBIStruct
        ''' <summary>
        ''' Returns the marshalled byte width of one record in the chosen layout; a failure in
        ''' Marshal.SizeOf is shown and rethrown rather than returning zero.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim length As Integer
            ' Only "QDBI", after Trim and UCase, measures sQDBIInt; any other value, including
            ' Nothing, measures sHPInt.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    length = Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            Else
                Try
                    length = Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_ABT_AC_RULES.  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End If
            ' length is always assigned by this point, because each branch either sets it or
            ' throws.
            Return length
        End Function
#End Region

    End Structure

#End Region
End Class
