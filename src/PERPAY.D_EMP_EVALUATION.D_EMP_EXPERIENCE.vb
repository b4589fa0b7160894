' Defines fixed-width record layouts for employee evaluation data, converts them between
' marshalled structures and flat character strings, and reports the size of employee experience
' records. Each layout is sequential, packed to one byte and ANSI, so each Char field takes one
' byte and a record string is as long as the marshalled size. AsString copies a structure through
' unmanaged memory into bytes and then into one character per byte. FromString reverses this by
' placing a padded ANSI copy of the string in unmanaged memory and reading a new structure from
' it. GetSize picks one of two shared layout instances by a format name and returns its marshalled
' size, and failures show a message box before an ApplicationException carrying the original
' message and stack trace is raised.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Text
Partial Public Class PERPAY

#Region " D_EMP_EVALUATION "
    Partial Public Structure D_EMP_EVALUATION
        Implements IMasterfileRetriever
#Region " Structures "
        ''' <summary>
        ''' Twenty-seven fixed-width fields totalling 128 bytes, laid out in declaration order.
        ''' Inserting, removing or resizing a field shifts the offset of every later field and
        ''' changes the record length that FromString pads to.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
        Private Structure HPStruct
            ''' <summary>
            ''' DiSsn, Ssn0 and Ssn occupy offsets 0–1, 2 and 3–11, so the first 12 characters of a
            ''' record string are these three fields in that order, and DiNo starts at offset 12.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Position() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PositionDesc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EvlDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EvlSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EvlSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Rating() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Kind() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EvrPositNo() As Char
            ''' <summary>
            ''' EvrPositName starts at offset 68 and ends at 97; it is the widest field, and only
            ''' its first 30 characters survive a round trip.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend EvrPositName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Date1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Date2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Date3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Date4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Status1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Status2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Status3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Status4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Rfu() As Char
            ''' <summary>
            ''' Marshals this structure into a newly allocated unmanaged block, then copies the
            ''' block out byte by byte. On success the string therefore has exactly Marshal.SizeOf
            ''' characters, 128 for this layout, however much of each field is used.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim myLen As Integer = Marshal.SizeOf(Me)
                    Dim myArr(Marshal.SizeOf(Me) - 1) As Byte 'byte array large enough to hold the structure
                    Dim myPointer As IntPtr = Marshal.AllocHGlobal(myLen) 'allocates memory
                    ' The inner Try/Finally releases the unmanaged block even when marshalling or
                    ' copying throws; the outer Catch then reports the failure.
                    Try
                        Marshal.StructureToPtr(Me, myPointer, True) 'converts the structure to a pointer
                        Marshal.Copy(myPointer, myArr, 0, myLen) 'copies the data at pointer into myArr
                    Finally
                        Marshal.FreeHGlobal(myPointer) 'frees allocated memory
                    End Try
                    Return ByteArrayToString(myArr) 'converts to String and returns
                Catch e As System.Exception
                    ' MsgBox is modal, so this error path waits for the user before throwing. The
                    ' new ApplicationException holds the original exception only as text in its
                    ' message, not as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new structure and leaves this one unchanged. A shorter string is first
            ''' padded with spaces to the full 128-character record, because PtrToStructure reads
            ''' that many bytes from the ANSI copy whatever the string's length.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim myLen As Integer = Marshal.SizeOf(Me)
                    ' Nothing is passed to StringToHGlobalAnsi as is, without padding; any other
                    ' string is converted to ANSI after padding.
                    Dim myPointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myLen)))
                    ' PtrToStructure reads exactly the record size from the start of the ANSI
                    ' copy, and PadRight never truncates. Characters beyond 128 in a longer string
                    ' are therefore ignored, and each field takes its own slice; for example,
                    ' zero-based characters 12–13 become DiNo.
                    Dim myStruct As HPStruct = DirectCast(Marshal.PtrToStructure(myPointer, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(myPointer)
                    Return myStruct
                Catch e As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to one character with Chr, so the string is as long as the array and
            ''' bytes below 128 become the matching ASCII characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim origsize As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields a blank record, made of as many spaces as the
                    ' marshalled size of the shared sHPInt instance.
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), origsize)
                    Dim myString As String = ""
                    For Each tByte As Byte In byteArray
                        myString &= Chr(tByte).ToString
                    Next tByte
                    Return (myString)
                Catch e As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian at two bytes per character, so a
            ''' 128-character string gives 256 bytes. A Nothing string makes GetBytes throw, and
            ''' that failure surfaces here as an ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch e As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Has the same named fields as HPStruct in the same order, without Ssn0, DiNo, EvlDiNo,
        ''' EvlSsn0 or Rfu, and with wider slots: DiSsn 3, YrNo 4, Rating 4, and 8 each for
        ''' DateStamp, the audit fields and Date1–Date4. Its 22 fields total 149 bytes. Because the
        ''' offsets differ, a string of one layout cannot be read as the other.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
        Private Structure QDBIStruct
            ''' <summary>
            ''' DiSsn takes three bytes here, covering the width that HPStruct splits between DiSsn
            ''' and Ssn0, so Ssn starts at offset 3 in both layouts.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiSsn() As Char
            '* DI-SSN
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            '* SSN
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo() As Char
            '* YR-NO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Position() As Char
            '* POSITION
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PositionDesc() As Char
            '* POSITION-DESC
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EvlSsn() As Char
            '* EVL SSN
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateStamp() As Char
            '* DATE-STAMP
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Rating() As Char
            '* RATING
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Kind() As Char
            '* KIND
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            '* AUDIT-ID
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            '* AUDIT-DATE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            '* AUDIT-TIME
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EvrPositNo() As Char
            '* EVR-POSIT-NO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend EvrPositName() As Char
            '* EVR-POSIT-NAME
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Date1() As Char
            '* DATE1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Date2() As Char
            '* DATE2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Date3() As Char
            '* DATE3
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Date4() As Char
            '* DATE4
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Status1() As Char
            '* STATUS1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Status2() As Char
            '* STATUS2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Status3() As Char
            '* STATUS3
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Status4() As Char
            '* STATUS4
            Friend Function AsString() As String
                ' Follows the same path as HPStruct.AsString, producing 149 characters on success.
                Try
                    Dim myLen As Integer = Marshal.SizeOf(Me)
                    Dim myArr(Marshal.SizeOf(Me) - 1) As Byte 'byte array large enough to hold the structure
                    Dim myPointer As IntPtr = Marshal.AllocHGlobal(myLen) 'allocates memory
                    Try
                        Marshal.StructureToPtr(Me, myPointer, True) 'converts the structure to a pointer
                        Marshal.Copy(myPointer, myArr, 0, myLen) 'copies the data at pointer into myArr
                    Finally
                        Marshal.FreeHGlobal(myPointer) 'frees allocated memory
                    End Try
                    Return ByteArrayToString(myArr) 'converts to String and returns
                Catch e As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new structure and leaves this one unchanged. A shorter string is first
            ''' padded with spaces to the 149-character record, since PtrToStructure reads the full
            ''' record size from the ANSI copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim myLen As Integer = Marshal.SizeOf(Me)
                    ' For example, a 100-character string gets 49 spaces appended. EvrPositName,
                    ' at offsets 83–112, then receives characters 83–99 followed by 13 spaces, and
                    ' Date1 through Status4 all come back as spaces.
                    Dim myPointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myLen)))
                    Dim myStruct As QDBIStruct = DirectCast(Marshal.PtrToStructure(myPointer, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(myPointer)
                    Return myStruct
                Catch e As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Same byte-to-character mapping as the HPStruct version; only the size of the blank
            ''' record returned for a Nothing array comes from sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim origsize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), origsize)
                    Dim myString As String = ""
                    For Each tByte As Byte In byteArray
                        myString &= Chr(tByte).ToString
                    Next tByte
                    Return (myString)
                Catch e As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Yields two bytes per character, so a 149-character string gives 298 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch e As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_EVALUATION.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
    End Structure
#End Region

#Region " D_EMP_EXPERIENCE "
    Partial Public Structure D_EMP_EXPERIENCE
        Implements IMasterfileRetriever

        Public Tag As Object
        ''' <summary>
        ''' Tag and ExtraData are Nothing in a default value of this structure; only the constructor
        ''' below creates them.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DiSsn As String
        Public Ssn0 As Integer
        Public Ssn As Integer
        Public DiNo As String
        Public ExpType As String
        Public Years As String
        Public DateStart As DateTime
        Public DateEnd As DateTime
        Public Rating As Integer
        Public Employer As String
        Public LeaveReason As String
        Public AuditId As String
        Public AuditDate As DateTime
        Public AuditTime As Integer
        ''' <summary>
        ''' These shared instances act as size references for GetSize. Marshal.SizeOf depends only
        ''' on a type's layout, not on the contents of its fields, so the instances never need
        ''' populating.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' The argument is ignored. Visual Basic does not let a structure declare a parameterless
        ''' Sub New, so this overload is the way to get Tag and ExtraData allocated. A value built
        ''' with New D_EMP_EXPERIENCE() or left at its default keeps both as Nothing, and every
        ''' other field stays at its default.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Trims and upper-cases the name before comparing, so " qdbi " selects the QDBI layout.
        ''' Any other value, including Nothing, falls through to the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch e As System.Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_EXPERIENCE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_EXPERIENCE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            Else
                ' Each branch has its own Try, so the error text names which layout failed to
                ' size, using the labels GetSizeQDBI and GetSizeMPE.
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch e As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_EXPERIENCE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_EXPERIENCE.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure
#End Region
End Class
