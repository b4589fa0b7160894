' Defines fixed-width record layouts inside the PERPAY class and converts them to and from flat
' strings. QDBIStruct, nested in PC_POS_ALLOCATION, lays a record out as fixed-size char arrays.
' AsString marshals it to unmanaged memory and turns the bytes into a string, and FromString pads
' a string to the record width and marshals it back into a new structure. PERS holds a record as
' ordinary typed fields, and GetSize reports the byte width of the QDBI or HP layout from shared
' instances kept for measuring. Every conversion shows a message box on failure and then throws an
' ApplicationException.
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.Databases.DataBaseHelpers

Partial Public Class PERPAY

    Partial Public Structure PC_POS_ALLOCATION
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Fields sit back to back in declaration order, which is the default sequential layout of
        ''' a VB structure, and their SizeConst values sum to 224 chars. For example, PcpaYrNo takes
        ''' chars 3 to 6, right after the 3-char PcpaDiNo. Reordering or resizing any field shifts
        ''' every later field in strings made by AsString or read by FromString.
        ''' </summary>
        Private Structure QDBIStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
            Friend PcpaDiNo() As Char              ' division
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PcpaYrNo() As Char              ' year
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PcpaPosition() As Char              ' position no
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaDateStart() As Char          ' ASG date start
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaDateEnd() As Char          ' ASG date end
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PcpaLocation() As Char          ' location
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PcpaFunction() As Char          ' function code
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaPercentage() As Char          ' percentage
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PcpaFundingClass() As Char          ' funding class
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend PcpaComment() As Char          ' comment
            ''' <summary>
            ''' Seven groups of a 1-char day, an 8-char start time and an 8-char end time follow, 17
            ''' chars each and 119 in all. They start after the 81 chars of the fields above.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PcpaWork_day1() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaWork_startTime1() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaWork_endTime1() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PcpaWork_day2() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaWork_startTime2() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaWork_endTime2() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PcpaWork_day3() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaWork_startTime3() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaWork_endTime3() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PcpaWork_day4() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaWork_startTime4() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaWork_endTime4() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PcpaWork_day5() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaWork_startTime5() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaWork_endTime5() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PcpaWork_day6() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaWork_startTime6() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaWork_endTime6() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PcpaWork_day7() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaWork_startTime7() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaWork_endTime7() As Char
            ''' <summary>
            ''' The three audit fields close the record, each 8 chars wide, filling chars 200 to
            ''' 223.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaAuditId() As Char            ' audit trail - who
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaAuditDate() As Char      ' audit trail - yymmdd
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PcpaAuditTime() As Char      ' audit trail - time
            ''' <summary>
            ''' Serializes the record by marshalling it into an unmanaged buffer of Marshal.SizeOf
            ''' bytes and copying those bytes into a managed array. Each byte then becomes one char,
            ''' so the result is exactly the record width and each field appears at the offset its
            ''' SizeConst values give it. FromString reads such a string back.
            ''' </summary>
            Friend Function AsString() As String
                Dim X As String
                Dim BuffSize As Integer
                Dim TmpArray() As Byte
                Dim DataPointer As IntPtr
                Try
                    BuffSize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim TmpArray((Runtime.InteropServices.Marshal.SizeOf(Me) - 1))
                    DataPointer = Runtime.InteropServices.Marshal.AllocHGlobal(BuffSize)
                    Try
                        ' StructureToPtr writes each char array into its fixed slot in the buffer,
                        ' so the byte image follows the layout, not the managed arrays.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, DataPointer, True)
                        Runtime.InteropServices.Marshal.Copy(DataPointer, TmpArray, 0, BuffSize)
                        ' The Finally frees the unmanaged buffer on the success path and
                        ' also when either call throws.
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(DataPointer)
                    End Try
                    ' Conversion happens after the buffer is freed, because only the managed copy
                    ' in TmpArray is needed from here on.
                    X = ByteArrayToString(TmpArray)
                Catch ex As Exception
                    ' MsgBox blocks until the user closes it, and then the error is rethrown as an
                    ' ApplicationException. That exception carries the original message and stack
                    ' trace as text, so callers see one exception type from every conversion here.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return X
            End Function
            ''' <summary>
            ''' Returns a new structure and leaves this instance unchanged. A shorter str is
            ''' first padded with spaces to the full record width, because PtrToStructure
            ''' reads that many bytes from the copied buffer.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Dim X As QDBIStruct
                Dim BuffSize As Integer
                Dim DataPointer As IntPtr
                Try
                    BuffSize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per char under a single-byte code page,
                    ' matching the one-byte Ansi chars of the fields. PadRight only lengthens the
                    ' string and never shortens it.
                    DataPointer = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(BuffSize)))
                    ' Me.GetType() is QDBIStruct, so PtrToStructure fills a new structure from the
                    ' first BuffSize bytes. Chars past the record width in a longer input are
                    ' ignored.
                    X = CType(Runtime.InteropServices.Marshal.PtrToStructure(DataPointer, Me.GetType()), QDBIStruct)
                    ' The new structure already holds its own managed arrays, so the unmanaged
                    ' copy of the string can be released here.
                    Runtime.InteropServices.Marshal.FreeHGlobal(DataPointer)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return X
            End Function
            ''' <summary>
            ''' Builds the string one char per byte with Chr, so a 224-byte array gives a 224-char
            ''' string. Chr maps bytes above 127 through the current code page. A null array yields
            ''' a blank record, made of spaces as wide as the QDBI layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim X As String
                Try
                    Dim BuffSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        X = New String(CChar(Space(1)), BuffSize)
                    Else
                        X = String.Empty
                        For Each b As Byte In byteArray
                            X = (X & Chr(b).ToString())
                        Next
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return X
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian, two bytes per char, so "AB" gives 4
            ''' bytes. Because of that it does not reverse ByteArrayToString, which maps one byte to
            ''' one char.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim X As Byte()
                Try
                    X = New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PC_POS_ALLOCATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return X
            End Function
        End Structure

    End Structure

    Partial Public Structure PERS
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are created only by the dummy constructor. A PERS made with New PERS()
        ''' or taken as a default value has both as Nothing, and callers must check for that before
        ''' use.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public Ssn0 As Integer
        Public Ssn As Integer
        Public DiNo As String
        Public SeqNo As String
        Public RetAcctCode As String

        Public ServMonth As String

        Public ServYear As String

        Public RetPayCode As String

        Public RetBaseSalary As Double

        Public RetGross As Double

        Public RetRate As Double

        Public RetContCode As String

        Public RetContAmt As Double

        Public SurvBen As Double
        Public BoContCode As String
        Public BoContAmt As Double
        Public WorkSched As String

        Public AuditId As String
        Public AuditDate As Date

        Public AuditTime As Integer
        ''' <summary>
        ''' In the shown code these shared instances are only passed to Marshal.SizeOf, so their
        ''' field values never matter.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
        ''' <summary>
        ''' The argument is never read. It exists because a VB structure cannot declare its own
        ''' parameterless Sub New, and calling this overload is the way to get Tag and ExtraData
        ''' initialised.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Lets callers size a read buffer for one record before converting it, choosing the layout
        ''' by format name.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            Dim x As Integer
            ' The value is trimmed and upper-cased first, so "qdbi" also selects the QDBI
            ' layout. Any other value, including an empty string or Nothing, returns the
            ' HPStruct size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf depends only on the layout and the SizeConst values, not on field
                    ' contents, so the default shared instance measures the full QDBI width.
                    x = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Every format name other than QDBI is measured against HPStruct, so a
                    ' misspelt name silently returns the HP width.
                    x = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return x
        End Function

    End Structure

End Class
