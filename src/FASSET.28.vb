' Converts records that hold an identifier, a description and create, close, reopen and delete
' stamps between a .NET structure and fixed-width text, in one of two layouts chosen by a format
' name: "QDBI", or the HP layout for any other name. M_INV_SET keeps its fields as ordinary .NET
' types. Its AsString copies them, one converter call per field, into a shared private record
' structure and returns that record as text. Its FromString goes the other way: the text is parsed
' into the shared record and each field is converted into a new M_INV_SET. The QDBIStruct helpers
' marshal such a record to unmanaged memory and read it back as one character per byte. The
' IMasterfileRetriever members forward to AsString and FromString, and GetSize reports the record
' width for a format.
Option Strict Off
Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Data
Imports System.Data.SqlClient
Imports System.DBNull
Imports LorroZo.TELTANORNetBase.TELTANOROleDBNET

Partial Public Class FASSET

    Partial Public Structure FIXED_ASSET
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Serialises the record as text: the structure is written into a new unmanaged block
            ''' of exactly Marshal.SizeOf bytes, copied into a managed array, and each byte becomes
            ''' one character, so the result is as long as the record size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim length As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(length)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, length)
                    Finally
                        ' Freed in Finally so the unmanaged block is released even when
                        ' marshalling or the copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(arr)
                Catch e As Exception
                    ' Each failure is reported twice: first a message box, then an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace; the original exception is not attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>FIXED_ASSET." + _
                           "  message>" + _
                           e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>FIXED_ASSET." + _
                                           "  message>" + _
                                           e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' The string is copied to unmanaged memory as ANSI, one byte per character, and the
            ''' structure is read from the start of that buffer. Shorter input is first padded
            ''' with spaces to one full record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim length As Integer = Marshal.SizeOf(Me)
                    ' Nothing is passed on unchanged rather than padded; a longer string is not
                    ' cut, but only the first record-size bytes of the buffer are read.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(length)))
                    ' PtrToStructure builds a new copy from the buffer, and Me is used only for
                    ' its type, so the current instance is left unchanged.
                    Dim o As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim s As QDBIStruct = CType(o, QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    FromString = s
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>FIXED_ASSET." + _
                           "  message>" + _
                           e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>FIXED_ASSET." + _
                                           "  message>" + _
                                           e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds one character per byte with Chr, so a record of N bytes gives a string of N
            ''' characters, the same one-byte-per-character form that FromString reads.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim length As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A Nothing array gives a string of spaces as long as the shared QDBI record,
                    ' that is, a blank record of full width.
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), length)
                    Dim temp As String = ""
                    For Each b As Byte In byteArray
                        temp &= Chr(b).ToString
                    Next
                    Return temp
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>FIXED_ASSET." + _
                           "  message>" + _
                           e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>FIXED_ASSET." + _
                                           "  message>" + _
                                           e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding is UTF-16, so each character gives two bytes, unlike the
            ''' one-byte-per-character form the other methods here read and write.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>FIXED_ASSET." + _
                           "  message>" + _
                           e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>FIXED_ASSET." + _
                                           "  message>" + _
                                           e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure M_INV_SET
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData hold the caller's own data; the constructor creates them, and neither
        ''' is written to or read from either record layout.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' The conversion methods neither read nor write this flag, so a value returned by
        ''' FromString has it False.
        ''' </summary>
        Public IsDirty As Boolean
        Public DiNo As String
        Public InvSet As String
        Public InvSetDesc As String
        ''' <summary>
        ''' Each of the four stamps is kept as a date, an Integer time and an audit string, as three
        ''' separate fields in both layouts.
        ''' </summary>
        Public CreateDate As DateTime
        Public CreateTime As Integer
        Public CreateAudit As String
        Public CloseDate As DateTime
        Public CloseTime As Integer
        Public CloseAudit As String
        Public ReopenDate As DateTime
        Public ReopenTime As Integer
        Public ReopenAudit As String
        Public DeleteDate As DateTime
        Public DeleteTime As Integer
        Public DeleteAudit As String

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Declaration order sets the order of the fields in the HP record. The declared widths
            ''' total 86 characters, and M_INV_SET's AsString pads and sizes each string field to
            ''' the same width as its SizeConst here.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend InvSet() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend InvSetDesc() As Char
            ''' <summary>
            ''' Dates and times get 4-character fields in this layout and are filled by the COMP
            ''' converters; the QDBI branch uses the unsigned-number converters instead.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend CreateDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend CreateTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend CreateAudit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend CloseDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend CloseTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend CloseAudit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ReopenDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ReopenTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ReopenAudit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DeleteDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DeleteTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DeleteAudit() As Char
        End Structure

        ''' <summary>
        ''' Shared scratch records used by every instance: AsString fills one field by field and
        ''' then serialises it, and FromString overwrites it from the input, so each one keeps
        ''' whatever record was processed last.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless Sub New, so this constructor
        ''' takes a string it ignores and uses it to create Tag and ExtraData; New M_INV_SET()
        ''' leaves both Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)()
        End Sub

        ''' <summary>
        ''' As in AsString and FromString, the format name is trimmed and upper-cased before the
        ''' compare. Any other value, including Nothing, returns the HP record size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim length As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    length = Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>M_INV_SET." + _
                           "  message>" + _
                           e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>FASSET and structure>M_INV_SET." + _
                                           "  message>" + _
                                           e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP record's size comes from its fixed SizeConst arrays, so it does not
                    ' depend on what the shared record currently holds.
                    length = Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>M_INV_SET." + _
                           "  message>" + _
                           e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>FASSET and structure>M_INV_SET." + _
                                           "  message>" + _
                                           e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End If
            Return length
        End Function

        ''' <summary>
        ''' Me is only read. Only the shared record for the chosen layout is overwritten, and the
        ''' returned text is that record in serialised form.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim strFmt As String
            strFmt = Trim(UCase(DataFormatString))
            If strFmt = "QDBI" Then
                Try
                    With sQDBIInt
                        ' DiNo is stored 2 wide in the HP layout, but here it goes through
                        ' InflateString with width 3 and fill "0"; FromString's DeflateString with
                        ' width 2 is its counterpart.
                        If Me.DiNo Is Nothing Then .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False) Else .DiNo = QSSHPNET.InflateString(Me.DiNo.PadRight(3), 3, "0", False)
                        ' A Nothing string field is written as spaces, so Nothing and a blank
                        ' string give the same bytes and cannot be told apart after a round trip.
                        If Me.InvSet Is Nothing Then .InvSet = QSSHPNET.VBStrToHPStr(Space(1), 6) Else .InvSet = QSSHPNET.VBStrToHPStr(Me.InvSet.PadRight(1), 6)
                        If Me.InvSetDesc Is Nothing Then .InvSetDesc = QSSHPNET.VBStrToHPStr(Space(30), 30) Else .InvSetDesc = QSSHPNET.VBStrToHPStr(Me.InvSetDesc.PadRight(30), 30)
                        ' Dates and times are value types, so they get no Nothing check; an unset
                        ' date is DateTime.MinValue and an unset time is 0, and both are converted
                        ' like any other value.
                        .CreateDate = QSSHPNET.VBDateToHPUnsignedNum(Me.CreateDate)
                        .CreateTime = QSSHPNET.VarToHPUnsignedNum(Me.CreateTime, 8, 0)
                        ' Audit fields are written 8 wide here but 4 wide in the HP branch, so the
                        ' same value takes a different width in each format.
                        If Me.CreateAudit Is Nothing Then .CreateAudit = QSSHPNET.VBStrToHPStr(Space(8), 8) Else .CreateAudit = QSSHPNET.VBStrToHPStr(Me.CreateAudit.PadRight(8), 8)
                        .CloseDate = QSSHPNET.VBDateToHPUnsignedNum(Me.CloseDate)
                        .CloseTime = QSSHPNET.VarToHPUnsignedNum(Me.CloseTime, 8, 0)
                        If Me.CloseAudit Is Nothing Then .CloseAudit = QSSHPNET.VBStrToHPStr(Space(8), 8) Else .CloseAudit = QSSHPNET.VBStrToHPStr(Me.CloseAudit.PadRight(8), 8)
                        .ReopenDate = QSSHPNET.VBDateToHPUnsignedNum(Me.ReopenDate)
                        .ReopenTime = QSSHPNET.VarToHPUnsignedNum(Me.ReopenTime, 8, 0)
                        If Me.ReopenAudit Is Nothing Then .ReopenAudit = QSSHPNET.VBStrToHPStr(Space(8), 8) Else .ReopenAudit = QSSHPNET.VBStrToHPStr(Me.ReopenAudit.PadRight(8), 8)
                        .DeleteDate = QSSHPNET.VBDateToHPUnsignedNum(Me.DeleteDate)
                        .DeleteTime = QSSHPNET.VarToHPUnsignedNum(Me.DeleteTime, 8, 0)
                        If Me.DeleteAudit Is Nothing Then .DeleteAudit = QSSHPNET.VBStrToHPStr(Space(8), 8) Else .DeleteAudit = QSSHPNET.VBStrToHPStr(Me.DeleteAudit.PadRight(8), 8)
                    End With
                    ' If the record's own AsString fails, its catch shows a message box and
                    ' throws, and the catch below then shows a second box and wraps that exception
                    ' again.
                    AsString = sQDBIInt.AsString
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>FASSET and structure>M_INV_SET." + _
                           "  message>" + _
                           e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>M_INV_SET." + _
                                           "  message>" + _
                                           e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' Each string field is padded to its HP width and passed that same width,
                        ' matching the SizeConst of the field in HPStruct.
                        If Me.DiNo Is Nothing Then .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2) Else .DiNo = QSSHPNET.VBStrToHPStr(Me.DiNo.PadRight(2), 2)
                        If Me.InvSet Is Nothing Then .InvSet = QSSHPNET.VBStrToHPStr(Space(6), 6) Else .InvSet = QSSHPNET.VBStrToHPStr(Me.InvSet.PadRight(6), 6)
                        If Me.InvSetDesc Is Nothing Then .InvSetDesc = QSSHPNET.VBStrToHPStr(Space(30), 30) Else .InvSetDesc = QSSHPNET.VBStrToHPStr(Me.InvSetDesc.PadRight(30), 30)
                        ' The COMP converters fill the 4-character date and time fields of
                        ' HPStruct.
                        .CreateDate = QSSHPNET.VBDateToCOMP(Me.CreateDate)
                        .CreateTime = QSSHPNET.VarToCOMP(Me.CreateTime, 8, 0)
                        If Me.CreateAudit Is Nothing Then .CreateAudit = QSSHPNET.VBStrToHPStr(Space(4), 4) Else .CreateAudit = QSSHPNET.VBStrToHPStr(Me.CreateAudit.PadRight(4), 4)
                        .CloseDate = QSSHPNET.VBDateToCOMP(Me.CloseDate)
                        .CloseTime = QSSHPNET.VarToCOMP(Me.CloseTime, 8, 0)
                        If Me.CloseAudit Is Nothing Then .CloseAudit = QSSHPNET.VBStrToHPStr(Space(4), 4) Else .CloseAudit = QSSHPNET.VBStrToHPStr(Me.CloseAudit.PadRight(4), 4)
                        .ReopenDate = QSSHPNET.VBDateToCOMP(Me.ReopenDate)
                        .ReopenTime = QSSHPNET.VarToCOMP(Me.ReopenTime, 8, 0)
                        If Me.ReopenAudit Is Nothing Then .ReopenAudit = QSSHPNET.VBStrToHPStr(Space(4), 4) Else .ReopenAudit = QSSHPNET.VBStrToHPStr(Me.ReopenAudit.PadRight(4), 4)
                        .DeleteDate = QSSHPNET.VBDateToCOMP(Me.DeleteDate)
                        .DeleteTime = QSSHPNET.VarToCOMP(Me.DeleteTime, 8, 0)
                        If Me.DeleteAudit Is Nothing Then .DeleteAudit = QSSHPNET.VBStrToHPStr(Space(4), 4) Else .DeleteAudit = QSSHPNET.VBStrToHPStr(Me.DeleteAudit.PadRight(4), 4)
                    End With
                    AsString = sHPInt.AsString
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>FASSET and structure>M_INV_SET." + _
                           "  message>" + _
                           e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>M_INV_SET." + _
                                           "  message>" + _
                                           e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Decodes str into a new M_INV_SET and returns it without changing Me. The new value comes
        ''' from the constructor that takes a string, so Tag and ExtraData are new objects and
        ''' IsDirty is False.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_INV_SET
            Dim s As New M_INV_SET(Nothing)
            Dim strFmt As String
            Try
                strFmt = Trim(UCase(DataFormatString))
                If strFmt = "QDBI" Then
                    ' The parsed record is stored in the shared field before its fields are read,
                    ' so after the call that field still holds the last decoded record.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' DeflateString gets width 2 and fill "0", the counterpart of the width-3
                    ' InflateString in AsString; the HP branch needs no such step because DiNo is
                    ' stored 2 wide there.
                    s.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                    s.InvSet = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.InvSet))
                    s.InvSetDesc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.InvSetDesc))
                    ' New String over each Char array turns the fixed field back into text; the
                    ' unsigned-number readers here match the unsigned-number writers in AsString's
                    ' QDBI branch.
                    s.CreateDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.CreateDate))
                    s.CreateTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.CreateTime), 0)
                    s.CreateAudit = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CreateAudit))
                    s.CloseDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.CloseDate))
                    s.CloseTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.CloseTime), 0)
                    s.CloseAudit = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CloseAudit))
                    s.ReopenDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.ReopenDate))
                    s.ReopenTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ReopenTime), 0)
                    s.ReopenAudit = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReopenAudit))
                    s.DeleteDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DeleteDate))
                    s.DeleteTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DeleteTime), 0)
                    s.DeleteAudit = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DeleteAudit))
                Else
                    ' Any format other than QDBI, including Nothing, is parsed with the HP layout,
                    ' as in AsString's fallback, so text must be read with the same format name it
                    ' was written with.
                    sHPInt = sHPInt.FromString(str)
                    s.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                    s.InvSet = QSSHPNET.HPStrToVBStr(New String(sHPInt.InvSet))
                    s.InvSetDesc = QSSHPNET.HPStrToVBStr(New String(sHPInt.InvSetDesc))
                    s.CreateDate = QSSHPNET.COMPToVBDate(New String(sHPInt.CreateDate))
                    s.CreateTime = QSSHPNET.COMPToVar(New String(sHPInt.CreateTime), 0)
                    s.CreateAudit = QSSHPNET.HPStrToVBStr(New String(sHPInt.CreateAudit))
                    s.CloseDate = QSSHPNET.COMPToVBDate(New String(sHPInt.CloseDate))
                    s.CloseTime = QSSHPNET.COMPToVar(New String(sHPInt.CloseTime), 0)
                    s.CloseAudit = QSSHPNET.HPStrToVBStr(New String(sHPInt.CloseAudit))
                    s.ReopenDate = QSSHPNET.COMPToVBDate(New String(sHPInt.ReopenDate))
                    s.ReopenTime = QSSHPNET.COMPToVar(New String(sHPInt.ReopenTime), 0)
                    s.ReopenAudit = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReopenAudit))
                    s.DeleteDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DeleteDate))
                    s.DeleteTime = QSSHPNET.COMPToVar(New String(sHPInt.DeleteTime), 0)
                    s.DeleteAudit = QSSHPNET.HPStrToVBStr(New String(sHPInt.DeleteAudit))
                End If
                FromString = s
            Catch e As Exception
                MsgBox("Error in Public FromString.  Class>FASSET and structure>M_INV_SET." + _
                       "  message>" + _
                       e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>FASSET and structure>M_INV_SET." + _
                                       "  message>" + _
                                       e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not read: the result is always Me serialised, so this must be called on the value
        ''' that is to be written.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The M_INV_SET from FromString is boxed as IMasterfileRetriever, so changes made through
        ''' the returned reference affect that boxed copy and not Me.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure

End Class
