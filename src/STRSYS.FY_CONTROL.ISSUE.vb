' Defines a fixed-width native record layout for FY_CONTROL and moves it between a flat string and
' the structure by copying through unmanaged memory. It also holds ISSUE's managed field set and
' its record-size lookup. AsString marshals the structure into a temporary unmanaged buffer,
' copies the bytes out and turns each byte into one character. FromString goes the other way: it
' places a padded ANSI string in unmanaged memory and reads the structure back from it. GetSize
' chooses between two shared layout instances by a format name, and each failure path shows a
' message box, then throws an ApplicationException that carries the original message and stack
' trace as text.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS


    Partial Public Structure FY_CONTROL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
#Region "Structures"

        '------------------------------------------------------------------------------------------------------ 
#Region "Stucture Native_Structure_For_QDBI"
#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.
#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.

        ''' <summary>
        ''' Field order and SizeConst values define the record. Each field sits right after the
        ''' previous one, so reordering or resizing any field shifts every later field in the flat
        ''' string. With one byte per Char, the widths add up to 283: 27 for the leading fields, 24
        ''' for the twelve TransType codes, 96 each for the start and end dates, and 40 for the five
        ''' trailing fields.
        ''' </summary>
        Private Structure QDBIStruct

            '*****Start Structure for FY_CONTROL although using QDBIStruct name.

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DiNo() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend WhNo() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend YrNo() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateOpen() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateClosed() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Status() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_1() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_2() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_3() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_4() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_5() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_6() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_7() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_8() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_9() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_10() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_11() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TransType_12() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrStartDate_1() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrStartDate_2() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrStartDate_3() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrStartDate_4() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrStartDate_5() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrStartDate_6() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrStartDate_7() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrStartDate_8() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrStartDate_9() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrStartDate_10() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrStartDate_11() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrStartDate_12() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrEndDate_1() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrEndDate_2() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrEndDate_3() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrEndDate_4() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrEndDate_5() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrEndDate_6() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrEndDate_7() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrEndDate_8() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrEndDate_9() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrEndDate_10() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrEndDate_11() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TrEndDate_12() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateAdded() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateChged() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend OprIdAdd() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend OprIdChg() As Char
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TimeStamp() As Char
            '


            Friend Function AsString() As String
                Try
                    ' Len1 and the array length both come from Marshal.SizeOf, so the buffer, the
                    ' copy and the resulting string are all exactly one record long.
                    Dim Len1 As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(Len1)
                    ' The inner Try/Finally frees the unmanaged buffer even when StructureToPtr or
                    ' Copy throws, before the outer Catch reports the error.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, Len1)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the string length equals the record
                    ' length and character positions match the native field offsets.
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    ' The dialog appears before the exception is raised, so the user sees the
                    ' error even if a caller catches it. The new ApplicationException keeps only
                    ' the text of the original, not its type or an inner exception.
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>FY_CONTROL.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>FY_CONTROL.  message>" & ex.Message.ToString _
                                                          & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new value; Me is used only for its type and is not changed. The input
            ''' should be laid out one character per byte, as AsString produces; a shorter one
            ''' is first padded with spaces to one record length.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' PadRight(size) makes the ANSI buffer hold at least a full record, so
                    ' PtrToStructure reads within the string's memory. A longer input is copied
                    ' whole, but only its first size characters reach the fields. For example,
                    ' "00101" yields DiNo "001", WhNo "01" and spaces in every later field.
                    Dim intptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure builds a fresh boxed QDBIStruct from the buffer, and the
                    ' CType below unboxes it into the return value.
                    Dim mystr As Object = Marshal.PtrToStructure(intptr, Me.[GetType]())

                    FromString = CType(mystr, QDBIStruct)
                    ' The buffer is freed only after the structure has been read, since the
                    ' marshaled fields are copied out of it.
                    Marshal.FreeHGlobal(intptr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>FY_CONTROL.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>FY_CONTROL.  message>" & ex.Message.ToString _
                                                          & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Given Nothing, this returns a string of spaces one record long, so callers get a
            ''' blank record rather than Nothing. Otherwise the result has exactly one character per
            ''' input byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' size is used only for the Nothing case; sQDBIInt supplies the layout whose
                    ' size sets the blank record's length.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(Space(1), size)
                    Dim builder As New StringBuilder()
                    For Each b As Byte In byteArray
                        ' Chr maps bytes 0 to 127 directly and 128 to 255 through the current ANSI
                        ' code page, so characters for high bytes depend on the machine's
                        ' settings.
                        builder.Append(Chr(b))
                    Next b
                    Return builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>FY_CONTROL.  message>" & ex.Message.ToString & _
                   "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>FY_CONTROL.  message>" & ex.Message.ToString _
                                                          & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces two bytes per character, unlike the
                    ' one-byte-per-character form used by AsString and FromString, so its output
                    ' is twice the string's length.
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>FY_CONTROL.  message>" & ex.Message.ToString & _
               "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>FY_CONTROL.  message>" & ex.Message.ToString _
                                                          & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.
#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.

#End Region

#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.
#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.

#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.
#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.

#End Region

    End Structure

    Partial Public Structure ISSUE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are not read in this file. The constructor below sets both, while a
        ''' default-initialized ISSUE leaves them Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
#Region "Properties/Variables"
        ''' <summary>
        ''' IsDirty is a plain public flag that no code in this file sets or clears, so code that
        ''' edits the fields must keep it current.
        ''' </summary>
        Public IsDirty As Boolean
        Public RefDiNo, RefWhNo, RefYrNo As String


        Public No As String
        Public LineNo As String
        Public DiNo As String
        Public WhNo As String
        Public YrNo As String
        Public SiDist As String
        Public SiteNo As String
        Public Desc As String
        Public GlMode As String
        Public AcctControl As String
        Public Version As String

        ''' <summary>
        ''' ArraySize(2) is only an attribute: the arrays stay Nothing until the constructor's ReDim
        ''' runs.
        ''' </summary>
        <ArraySize(2)> Public ApprFlag() As String
        <ArraySize(2)> Public ApprDate() As Date
        <ArraySize(2)> Public ApprTime() As Integer
        <ArraySize(2)> Public ApprOprId() As String

        Public DateStamp As Date
        Public DateAdded As Date
        Public DateChged As Date
        Public OprIdAdd As String
        Public OprIdChg As String
        Public TimeStamp As Integer
        Public RfuData As String

#End Region

        ''' <summary>
        ''' These shared instances let GetSize pass an instance to Marshal.SizeOf. Every ISSUE
        ''' shares them, and their field values are never set here.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The dummy argument is never read. The constructor allocates Tag, ExtraData and the four
        ''' approval arrays, which a plain default value of ISSUE lacks.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with an upper bound of 2 gives three elements, indices 0 to 2, in each
            ' approval array, all holding default values.
            ReDim ApprFlag(2)
            ReDim ApprDate(2)
            ReDim ApprTime(2)
            ReDim ApprOprId(2)
        End Sub

        ''' <summary>
        ''' Returns the native record length for the named data format, taken from a shared template
        ''' instance rather than from ISSUE's own managed fields.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The value is trimmed and upper-cased first, so "qdbi" also selects the QDBI layout.
            ' Any other value, including an empty string or Nothing, gets the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' This message names GetSizeQDBI and the other branch names GetSizeMPE, so the
                    ' text shows which layout failed to size.
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>ISSUE.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>ISSUE.  message>" & ex.Message.ToString _
                                                          & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any format name other than QDBI lands here, so a misspelled name quietly
                    ' gets the HPStruct size instead of raising an error.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>ISSUE.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>ISSUE.  message>" & ex.Message.ToString _
                                                          & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

#Region "Structures"

        '------------------------------------------------------------------------------------------------------ 
#Region "Stucture Native_Structure_For_QDBI"
#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.
#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.

#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.
#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.

#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.
#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.

#End Region
#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.
#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.

#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.
#Enable Warning BC42016 ' Conversion from 'System.UInt64' to 'UInteger' may overflow.

#End Region
    End Structure
End Class
