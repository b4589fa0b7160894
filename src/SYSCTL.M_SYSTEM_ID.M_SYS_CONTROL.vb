' Converts M_SYSTEM_ID values to and from fixed-width text records in one of two layouts, chosen
' by a format string: "QDBI" (after trimming and upper-casing) selects the wider QDBI layout, and
' any other value selects the narrower HP layout. The public AsString fills the matching nested
' structure from the fields, padding the strings and converting the audit date and time. That
' structure's own AsString then marshals it to unmanaged memory and turns each byte into one
' character. FromString runs the reverse path: it pads the text to the record width, marshals it
' back into the structure and converts each slice into a new M_SYSTEM_ID. The nested structures
' are reached through the shared sHPInt and sQDBIInt instances, so each call overwrites them.
' M_SYS_CONTROL holds a control record's fields and reports the record width for either layout.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class SYSCTL

    Partial Public Structure M_SYSTEM_ID
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' The HP layout uses default ANSI marshaling, so each Char is one byte and the record is
        ''' 2+30+8+4+4+4 = 52 bytes. That is the width FromString pads to and the width
        ''' ByteArrayToString falls back to.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' Field order and SizeConst fix each slice's position in the record: system id at
            ''' characters 0–1, name 2–31, group 32–39, audit id 40–43, audit date 44–47 and audit
            ''' time 48–51.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend McsySystemId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend McsySystemName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend McsyGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend McsyAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend McsyAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend McsyAuditTime() As Char

            ''' <summary>
            ''' Builds the record text by copying the structure into a temporary unmanaged block of
            ''' exactly SizeOf bytes and reading that block back as bytes. The Finally frees the
            ''' block even when marshaling throws. The public AsString fills every array before
            ''' calling this.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pStr As IntPtr = Marshal.AllocHGlobal(structSize) 'AllocHGlobal allocates memory from unmanaged memory of the specified size (in bytes)
                    Try
                        Marshal.StructureToPtr(Me, pStr, True) 'Copy data from a structure object to unmanaged memory.
                        Marshal.Copy(pStr, byteArray, 0, structSize) 'Copy data from an unmanaged memory pointer to a managed 8-bit unsigned integer array.
                    Finally
                        Marshal.FreeHGlobal(pStr) 'Frees previously allocated unmanaged memory.
                    End Try
                    ' Each byte becomes one character, so the returned string is 52 characters
                    ' long.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' A failure is shown in a message box and then rethrown as an
                    ' ApplicationException carrying the message and stack trace text, so callers
                    ' see ApplicationException rather than the original exception type. Every
                    ' method here follows this pattern.
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Returns a new HPStruct parsed from record text. Me supplies only the size and type,
            ''' and the caller stores the result back into sHPInt. Characters past 52 are ignored,
            ''' because PtrToStructure reads only the layout's width. Example: "AB" becomes "AB"
            ''' plus 50 spaces, so McsySystemId is A,B and every other field is spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim pStr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    ' PtrToStructure reads a full record width from the copied text, so a shorter
                    ' str is padded with spaces to 52 characters first.
                    Dim iStruct As HPStruct = CType(Marshal.PtrToStructure(pStr, Me.GetType), HPStruct)
                    ' The block can be freed here because PtrToStructure has already copied its
                    ' contents into iStruct.
                    Marshal.FreeHGlobal(pStr)
                    Return iStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Maps each byte to one character with Chr, so the character count equals the byte
            ''' count. A Nothing array yields 52 spaces, sized from sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(Space(1), structSize)
                    Dim charret As String = ""
                    For Each thisByte As Byte In byteArray
                        charret += Chr(thisByte).ToString
                    Next
                    Return charret
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character, so its output does not
            ''' match the one-byte-per-character record that ByteArrayToString produces.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' The QDBI layout is 2+30+60+8+8+8 = 116 one-byte characters. Its group, audit id, date
        ''' and time slices are wider than in HPStruct, so the two record forms are not
        ''' interchangeable.
        ''' </summary>
        Private Structure QDBIStruct

            ''' <summary>
            ''' Slice positions: system id 0–1, name 2–31, group 32–91, audit id 92–99, audit date
            ''' 100–107, audit time 108–115.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend McsySystemId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend McsySystemName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> _
            Friend McsyGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend McsyAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend McsyAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend McsyAuditTime() As Char

            ''' <summary>
            ''' Uses the same marshaling path as HPStruct.AsString and yields 116 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pStr As IntPtr = Marshal.AllocHGlobal(structSize) 'AllocHGlobal allocates memory from unmanaged memory of the specified size (in bytes)
                    Try
                        Marshal.StructureToPtr(Me, pStr, True) 'Copy data from a structure object to unmanaged memory.
                        Marshal.Copy(pStr, byteArray, 0, structSize) 'Copy data from an unmanaged memory pointer to a managed 8-bit unsigned integer array.
                    Finally
                        Marshal.FreeHGlobal(pStr) 'Frees previously allocated unmanaged memory.
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Works like HPStruct.FromString with a 116-character width; the caller assigns the
            ''' result back into sQDBIInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim pStr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    ' PtrToStructure reads a full record width from the copied text, so a shorter
                    ' str is padded with spaces to 116 characters first.
                    Dim iStruct As QDBIStruct = CType(Marshal.PtrToStructure(pStr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(pStr)
                    Return iStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Uses the same per-byte mapping as in HPStruct; a Nothing array gives 116 spaces,
            ''' sized from sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(Space(1), structSize)
                    Dim charret As String = ""
                    For Each thisByte As Byte In byteArray
                        charret += Chr(thisByte).ToString
                    Next
                    Return charret
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Branches on the trimmed, upper-cased format: "qdbi " picks QDBI, while "HP", "" or any
        ''' other text falls to Case Else and the HP layout. Each string field is right-padded to
        ''' its slice width, or replaced by spaces when Nothing. PadRight never shortens, so a
        ''' longer value reaches VBStrToHPStr at full length.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim strRetVal As String

            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' QDBI widths are 60 for the group and 8 for the audit id; the audit date
                        ' and time go through the unsigned-number conversions for the 8-character
                        ' slices.
                        With sQDBIInt
                            If McsySystemId IsNot Nothing Then .McsySystemId = QSSHPNET.VBStrToHPStr(McsySystemId.PadRight(2), 2) Else .McsySystemId = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If McsySystemName IsNot Nothing Then .McsySystemName = QSSHPNET.VBStrToHPStr(McsySystemName.PadRight(30), 30) Else .McsySystemName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If McsyGroup IsNot Nothing Then .McsyGroup = QSSHPNET.VBStrToHPStr(McsyGroup.PadRight(60), 60) Else .McsyGroup = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            If McsyAuditId IsNot Nothing Then .McsyAuditId = QSSHPNET.VBStrToHPStr(McsyAuditId.PadRight(8), 8) Else .McsyAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            .McsyAuditDate = QSSHPNET.VBDateToHPUnsignedNum(McsyAuditDate)
                            .McsyAuditTime = QSSHPNET.VarToHPUnsignedNum(McsyAuditTime, 8, 0)
                            strRetVal = sQDBIInt.AsString()
                        End With

                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        ' HP widths are 8 for the group and 4 for the audit id. The date and time
                        ' use the COMP conversions for the 4-character slices, not the
                        ' unsigned-number ones used for QDBI.
                        With sHPInt
                            If McsySystemId IsNot Nothing Then .McsySystemId = QSSHPNET.VBStrToHPStr(McsySystemId.PadRight(2), 2) Else .McsySystemId = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If McsySystemName IsNot Nothing Then .McsySystemName = QSSHPNET.VBStrToHPStr(McsySystemName.PadRight(30), 30) Else .McsySystemName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If McsyGroup IsNot Nothing Then .McsyGroup = QSSHPNET.VBStrToHPStr(McsyGroup.PadRight(8), 8) Else .McsyGroup = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If McsyAuditId IsNot Nothing Then .McsyAuditId = QSSHPNET.VBStrToHPStr(McsyAuditId.PadRight(4), 4) Else .McsyAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            .McsyAuditDate = QSSHPNET.VBDateToCOMP(McsyAuditDate)
                            .McsyAuditTime = QSSHPNET.VarToCOMP(McsyAuditTime, 8, 0)

                            strRetVal = sHPInt.AsString()
                        End With

                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            Return strRetVal
        End Function
        ''' <summary>
        ''' Returns a new M_SYSTEM_ID and leaves Me's fields untouched; only the shared buffer for
        ''' the chosen layout is replaced. Each slice is turned back into a String and passed to the
        ''' QSSHPNET routine that mirrors the one AsString used, so text must be read with the
        ''' format string it was written with.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_SYSTEM_ID
            Dim obj As New M_SYSTEM_ID(Nothing)
            Try
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The result must be assigned back, because FromString returns a new
                        ' structure rather than filling sQDBIInt in place.
                        sQDBIInt = sQDBIInt.FromString(str)
                        obj.McsySystemId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.McsySystemId))
                        obj.McsySystemName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.McsySystemName))
                        obj.McsyGroup = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.McsyGroup))
                        obj.McsyAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.McsyAuditId))
                        obj.McsyAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.McsyAuditDate))
                        obj.McsyAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.McsyAuditTime), 0)
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        obj.McsySystemId = QSSHPNET.HPStrToVBStr(New String(sHPInt.McsySystemId))
                        obj.McsySystemName = QSSHPNET.HPStrToVBStr(New String(sHPInt.McsySystemName))
                        obj.McsyGroup = QSSHPNET.HPStrToVBStr(New String(sHPInt.McsyGroup))
                        obj.McsyAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.McsyAuditId))
                        obj.McsyAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.McsyAuditDate))
                        obj.McsyAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.McsyAuditTime), 0)
                End Select
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
            Return obj
        End Function

        ''' <summary>
        ''' Serializes Me in the given format; the obj argument is not read.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses str into a new M_SYSTEM_ID and returns it through the interface; Me is not
        ''' changed.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure

    Partial Public Structure M_SYS_CONTROL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public RecType As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
        <ArraySize(19)> _
        Public MiscFlags20() As String
        Public CtlParms As String
        Public CtlParmsRfu As String
        Public CtlParms2 As String

        ''' <summary>
        ''' The argument is not read. This overload is what allocates Tag, ExtraData and
        ''' MiscFlags20, while a value made with the default parameterless New leaves all three
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' An upper bound of 19 gives 20 elements, indexes 0 through 19.
            ReDim MiscFlags20(19)
        End Sub

        ''' <summary>
        ''' Each layout has one buffer, shared by every M_SYS_CONTROL value. GetSize uses only its
        ''' marshaled size, which depends on the structure's layout and not on its contents.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct


        ''' <summary>
        ''' Returns the marshaled record width for the chosen layout; any format other than QDBI,
        ''' including empty text, gives the HP width.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This comparison trims and upper-cases, like the one in AsString and FromString, so
            ' "qdbi" or " QDBI" gets the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>M_SYS_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        
    End Structure

End Class
