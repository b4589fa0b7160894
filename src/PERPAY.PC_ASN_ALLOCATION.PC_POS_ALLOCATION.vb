' Holds fixed-width record layouts for two PERPAY record structures, and converts between a
' marshaled structure and its flat string image. Within PC_ASN_ALLOCATION, the private QDBIStruct
' lays out each field as a fixed-length char array. AsString marshals that structure into
' unmanaged memory and turns each byte into one character, and FromString goes the other way
' through an ANSI copy of a padded string. PC_POS_ALLOCATION exposes its record as public typed
' fields plus caller bookkeeping, and GetSize reports the byte width of its QDBI or HP layout,
' chosen by a format name. Each conversion and size method shows a failure in a message box and
' then rethrows it as an ApplicationException carrying the message and stack trace text.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Text
Imports System.Diagnostics.CodeAnalysis

Partial Public Class PERPAY
    Partial Public Structure PC_ASN_ALLOCATION
        Implements IMasterfileRetriever
        ''' <summary>
        ''' This is the private record image for the QDBI format. With the structure's default ANSI
        ''' marshaling each Char takes one byte, so the widths add up to 229 bytes: 86 for the
        ''' fields through PcaaComment, 7 × 17 for the day and time slots, and 24 for the audit
        ''' fields. Field order is the byte order of the record, so reordering or resizing a field
        ''' shifts every later column.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' An array shorter than its SizeConst makes StructureToPtr throw, so each array must
            ''' be filled to its declared width before AsString runs.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PcaaDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PcaaSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcaaYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcaaSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaDateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaDateEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcaaLocation() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PcaaFunction() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaPercentage() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PcaaFundingClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend PcaaComment() As Char
            ''' <summary>
            ''' Seven slots follow, each made of a 1-char day, an 8-char start time and an 8-char
            ''' end time, which is 17 chars per slot.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaaWork_day1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_startTime1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_endTime1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaaWork_day2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_startTime2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_endTime2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaaWork_day3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_startTime3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_endTime3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaaWork_day4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_startTime4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_endTime4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaaWork_day5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_startTime5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_endTime5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaaWork_day6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_startTime6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_endTime6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PcaaWork_day7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_startTime7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaWork_endTime7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PcaaAuditTime() As Char
            ''' <summary>
            ''' Marshals this structure into an unmanaged block exactly one record wide, copies that
            ''' block into a byte array, and maps each byte to one character. The resulting string
            ''' is therefore as long as the record, 229 characters for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Dim mTemp As String = ""
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
                    Dim arr(Marshal.SizeOf(Of QDBIStruct)(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Of QDBIStruct)(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    mTemp = ByteArrayToString(arr)
                Catch ex As Exception
                    ' The message box blocks until it is dismissed, and then the failure is
                    ' rethrown as an ApplicationException whose text holds the original message
                    ' and stack trace. Callers only see that exception type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return mTemp
            End Function
            ''' <summary>
            ''' Reads a record image back into a new structure. A string shorter than the record
            ''' width is first padded with spaces, since PtrToStructure reads a full structure's
            ''' worth of bytes from the buffer.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Dim temp As QDBIStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
                    ' Padding is to the record width. A longer string is copied whole, and
                    ' PtrToStructure reads only its first record-width bytes. StringToHGlobalAnsi
                    ' writes one byte per character in the system ANSI code page.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure builds a new value and fills each char array from successive
                    ' slices of the buffer. For example, the first 3 bytes become PcaaDiNo and the
                    ' next 9 become PcaaSsn.
                    temp = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return temp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to a character with Chr, so bytes 0–127 come back as the same code,
            ''' while higher values are read through the system ANSI code page. A Nothing array
            ''' yields a string of spaces as wide as the record, which is a blank record.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim i As Integer = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), i)
                    End If
                    Dim s As String = ""
                    For Each b As Byte In byteArray
                        s += Chr(b).ToString
                    Next
                    Return s
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes with UnicodeEncoding, which is UTF-16 little-endian with two bytes per
            ''' character and no byte order mark. Its output is therefore not the
            ''' one-byte-per-character form that ByteArrayToString reads; a 229-character image
            ''' gives 458 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PC_ASN_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
    Partial Public Structure PC_POS_ALLOCATION
        Implements IMasterfileRetriever
#Region "Variables"
        ''' <summary>
        ''' Tag, ExtraData and IsDirty are not part of the record layout; they are slots for
        ''' callers. Only Tag and ExtraData are given values, and only by the constructor.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' The Pcpa fields hold the record as typed values: dates as Date, the percentage as
        ''' Double, and each work time as Integer, while codes and text stay as String.
        ''' </summary>
        Public PcpaDiNo As String
        Public PcpaYrNo As String
        Public PcpaPosition As String
        Public PcpaDateStart As Date
        Public PcpaDateEnd As Date
        Public PcpaLocation As String
        Public PcpaFunction As String
        Public PcpaPercentage As Double
        Public PcpaFundingClass As String
        Public PcpaComment As String
        Public PcpaWork_day1 As String
        Public PcpaWork_startTime1 As Integer
        Public PcpaWork_endTime1 As Integer
        Public PcpaWork_day2 As String
        Public PcpaWork_startTime2 As Integer
        Public PcpaWork_endTime2 As Integer
        Public PcpaWork_day3 As String
        Public PcpaWork_startTime3 As Integer
        Public PcpaWork_endTime3 As Integer
        Public PcpaWork_day4 As String
        Public PcpaWork_startTime4 As Integer
        Public PcpaWork_endTime4 As Integer
        Public PcpaWork_day5 As String
        Public PcpaWork_startTime5 As Integer
        Public PcpaWork_endTime5 As Integer
        Public PcpaWork_day6 As String
        Public PcpaWork_startTime6 As Integer
        Public PcpaWork_endTime6 As Integer
        Public PcpaWork_day7 As String
        Public PcpaWork_startTime7 As Integer
        Public PcpaWork_endTime7 As Integer
        Public PcpaAuditId As String
        Public PcpaAuditDate As Date
        Public PcpaAuditTime As Integer
#Enable Warning CA1051 ' Do not declare visible instance fields
        ''' <summary>
        ''' These shared default instances serve only as arguments to Marshal.SizeOf, so GetSize can
        ''' measure each layout without building a value on every call.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
#End Region 'Variables
#Region "Constructors"
        ''' <summary>
        ''' Tells code analysis that the dummy parameter is unused on purpose.
        ''' </summary>
        <SuppressMessage("Microsoft.Performance", "CA1801:RemoveUnusedParameters", MessageId:="dummy")>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub 'New 

#End Region 'Constructors
#Region "Methods"
        ''' <summary>
        ''' Returns the marshaled byte width of the chosen layout, which callers can use to size
        ''' buffers or step through records. The width depends only on the structure type, not on
        ''' the instance passed. For example, " qdbi " is trimmed and upper-cased to "QDBI" and
        ''' picks the QDBI width.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased, and then only "QDBI" selects the QDBI layout.
            ' Any other value, including Nothing or an empty string, returns the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(Of PC_POS_ALLOCATION.QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    ' A failure to measure follows the same pattern as the conversions: a blocking
                    ' message box, then an ApplicationException with the original text.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(Of PC_POS_ALLOCATION.HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
#End Region 'Methods
#Region "Structures"
#End Region 'Structures
    End Structure
End Class 'end partial class PERPAY
