' Converts notepad records between fixed-width text and typed fields, in one of two byte layouts
' chosen by a format name: "QDBI" selects the QDBI layout, and any other name selects the HP
' layout. FromString reads the text into a private marshalled structure held in a shared field,
' then converts each character array into a public field through QSSHPNET helpers. StringToObject
' and ObjectToString expose this conversion through IMasterfileRetriever. Each private structure
' writes itself to unmanaged memory to produce one character per byte, and reads itself back from
' an ANSI buffer. D_PF_DETAIL holds the fields of a detail record and reports the record length
' for either layout.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Partial Public Class GLDSYS

    Partial Public Structure D_NOTEPAD
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds a new D_NOTEPAD from one record string and leaves the current instance unchanged.
        ''' The text is first split into fixed-width character arrays by the matching private
        ''' structure, and each array is then converted into a typed field. The parse is stored in
        ''' the shared sQDBIInt or sHPInt before it is read, so every D_NOTEPAD value shares that
        ''' scratch storage.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As GLDSYS.D_NOTEPAD
            Try
                Dim DN_NOTEPAD As New GLDSYS.D_NOTEPAD(Nothing)
                ' The name is trimmed and upper-cased before the match, so "qdbi " selects the
                ' QDBI branch. Nothing or an empty name falls through to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Overwrites the shared QDBI scratch structure. The lines below read their
                        ' fields back from it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' In this branch, district, year, audit date and audit time go through
                        ' QDBI-specific helpers. Type, reference number, text, sequence number and
                        ' audit id use the same HPStrToVBStr conversion in both branches.
                        DN_NOTEPAD.NtglDist = QSSHPNET.DeflateString(New String(sQDBIInt.NtglDist), 2, "0", True)
                        DN_NOTEPAD.NtglYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.NtglYear), "XX")
                        DN_NOTEPAD.NtglType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NtglType))
                        DN_NOTEPAD.NtglRefNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NtglRefNo))
                        DN_NOTEPAD.NtglText = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NtglText))
                        DN_NOTEPAD.NtglSeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NtglSeqNo))
                        DN_NOTEPAD.NtglAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.NtglAuditDate))
                        DN_NOTEPAD.NtglAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NtglAuditId))
                        ' CInt throws OverflowException for a value outside the Integer range.
                        ' That exception is caught below and reported like any other parse error.
                        DN_NOTEPAD.NtglAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.NtglAuditTime), 0))
                    ' HP layout: the date and time are converted with the COMP helpers rather than
                    ' the unsigned-number helpers used for QDBI.
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        DN_NOTEPAD.NtglDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.NtglDist))
                        DN_NOTEPAD.NtglYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.NtglYear))
                        DN_NOTEPAD.NtglType = QSSHPNET.HPStrToVBStr(New String(sHPInt.NtglType))
                        DN_NOTEPAD.NtglRefNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.NtglRefNo))
                        DN_NOTEPAD.NtglText = QSSHPNET.HPStrToVBStr(New String(sHPInt.NtglText))
                        DN_NOTEPAD.NtglSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.NtglSeqNo))
                        DN_NOTEPAD.NtglAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.NtglAuditDate))
                        DN_NOTEPAD.NtglAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.NtglAuditId))
                        DN_NOTEPAD.NtglAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.NtglAuditTime), 0))
                End Select
                FromString = DN_NOTEPAD
            Catch e As System.Exception
                ' A modal message box is shown first, so the rethrow waits until the user
                ' dismisses it. The new ApplicationException carries only the original message and
                ' stack trace as text, with no InnerException attached.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used. The current value is serialized in the requested layout.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new D_NOTEPAD. The instance this is called on is not modified.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' HP record layout, 90 bytes in sequential order. Dist 0–1, Year 2–3, Type 4–7, RefNo
        ''' 8–13, Text 14–73, SeqNo 74–77, AuditDate 78–81, AuditId 82–85, AuditTime 86–89. Changing
        ''' a SizeConst or the field order moves every later offset.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend NtglDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend NtglYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NtglType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend NtglRefNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend NtglText() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NtglSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NtglAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NtglAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NtglAuditTime() As Char
            Friend Function AsString() As String
                Try
                    ' Char arrays in this structure marshal as one ANSI byte each, so the size is
                    ' the sum of the SizeConst values.
                    Dim nStructSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(nStructSize)
                    Try
                        ' Each Char array is written out as ANSI bytes at its sequential offset.
                        ' An array shorter than its SizeConst is padded with zero bytes.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, nStructSize)
                    Finally
                        ' The Finally block frees the unmanaged buffer even when the copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Maps the marshalled bytes back to a string of one character per byte. For
                    ' this layout the result is 90 characters.
                    AsString = GLDSYS.D_NOTEPAD.HPStruct.ByteArrayToString(byteArray)

                Catch e As System.Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As GLDSYS.D_NOTEPAD.HPStruct
                Dim DH_NOTEPADTemp As GLDSYS.D_NOTEPAD.HPStruct
                Try
                    Dim nStructSize As Integer = Marshal.SizeOf(Me)
                    ' A shorter str is first padded with spaces to a full record (90 characters for
                    ' this layout), since PtrToStructure reads that many bytes from a buffer sized
                    ' only to the string plus its terminator. Each character becomes one byte
                    ' through the system ANSI code page.
                    Dim iPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nStructSize)))
                    ' The fields are read back in declaration order from the padded buffer.
                    ' Characters beyond the first 90 are never read.
                    DH_NOTEPADTemp = CType(Marshal.PtrToStructure(iPtr, Me.GetType()), GLDSYS.D_NOTEPAD.HPStruct)
                    Marshal.FreeHGlobal(iPtr)
                    FromString = DH_NOTEPADTemp
                Catch e As System.Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into one character with Chr. Bytes below 128 keep their ASCII
            ''' meaning, and higher bytes are mapped through the current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' sHPInt is the enclosing structure's shared HP instance. Its marshalled size
                    ' matches this layout, so a Nothing array yields 90 spaces.
                    Dim nStructSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), nStructSize)
                        Exit Function
                    End If
                    Dim tString As StringBuilder = New StringBuilder
                    For Each b As Byte In byteArray
                        tString.Append(Chr(b))
                    Next
                    ByteArrayToString = tString.ToString
                Catch e As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes the text as UTF-16, two bytes per character. This differs from the
            ''' one-byte-per-character mapping that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch e As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI record layout, 105 bytes. Dist 0–2, Year 3–6, Type 7–10, RefNo 11–16, SeqNo 17–20,
        ''' Text 21–80, AuditDate 81–88, AuditId 89–96, AuditTime 97–104. Here SeqNo comes before
        ''' Text, unlike the HP layout.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend NtglDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NtglYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NtglType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend NtglRefNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NtglSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend NtglText() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NtglAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NtglAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NtglAuditTime() As Char
            Friend Function AsString() As String
                Try
                    Dim nStructSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(nStructSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, nStructSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' For this layout the resulting string is 105 characters, one per marshalled
                    ' byte.
                    AsString = GLDSYS.D_NOTEPAD.QDBIStruct.ByteArrayToString(byteArray)

                Catch e As System.Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As GLDSYS.D_NOTEPAD.QDBIStruct
                Dim DH_NOTEPADTemp As GLDSYS.D_NOTEPAD.QDBIStruct
                Try
                    Dim nStructSize As Integer = Marshal.SizeOf(Me)
                    ' A shorter str is first padded with spaces to a full record (105 characters for
                    ' this layout), since PtrToStructure reads that many bytes from a buffer sized
                    ' only to the string plus its terminator.
                    Dim iPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nStructSize)))
                    ' The fields are filled in QDBI declaration order, so characters 18 to 21 of
                    ' the text land in NtglSeqNo.
                    DH_NOTEPADTemp = CType(Marshal.PtrToStructure(iPtr, Me.GetType()), GLDSYS.D_NOTEPAD.QDBIStruct)
                    ' The buffer is freed only after PtrToStructure has copied the data into the
                    ' managed structure.
                    Marshal.FreeHGlobal(iPtr)
                    FromString = DH_NOTEPADTemp
                Catch e As System.Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Uses the shared QDBI instance for the size, so a Nothing array yields 105
                    ' spaces.
                    Dim nStructSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), nStructSize)
                        Exit Function
                    End If
                    Dim tString As StringBuilder = New StringBuilder
                    For Each b As Byte In byteArray
                        tString.Append(Chr(b))
                    Next
                    ByteArrayToString = tString.ToString
                Catch e As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Produces UTF-16 bytes, two per character, unlike the one-byte ANSI mapping of the
            ''' other members.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch e As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_NOTEPAD.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure D_PF_DETAIL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are set only by the string constructor. A default-initialized
        ''' D_PF_DETAIL has both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        Public PfdDiNo As String
        Public PfdCode As String
        Public PfdNo As String
        Public PfdRecNum As Integer
        Public PfdDist As String
        Public PfdAcctclass As String
        Public PfdDesc As String
        Public PfdAmount As Double
        Public PfdArFlag As String
        Public PfdAuditDate As Date
        Public PfdAuditId As String
        Public PfdAuditTime As Integer

        ''' <summary>
        ''' Shared by every D_PF_DETAIL. In the code here, GetSize uses them only as arguments to
        ''' Marshal.SizeOf.
        ''' </summary>
        Private Shared sHPInt As GLDSYS.D_PF_DETAIL.HPStruct = New GLDSYS.D_PF_DETAIL.HPStruct
        Private Shared sQDBIInt As GLDSYS.D_PF_DETAIL.QDBIStruct = New GLDSYS.D_PF_DETAIL.QDBIStruct

        ''' <summary>
        ''' A VB Structure cannot declare its own parameterless Sub New. The ignored argument gives
        ''' callers a way to get Tag and ExtraData allocated.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the byte length of one record in the chosen layout, taken from the marshalled
        ''' size of the matching shared structure. Any name other than QDBI, including Nothing,
        ''' gives the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' As in D_NOTEPAD.FromString, the name is trimmed and upper-cased first, so "qdbi" or
            ' "QDBI " returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch e As System.Exception
                    ' Reports a failure to size the QDBI layout with a message box, then rethrows
                    ' with the original message and stack trace as text.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch e As System.Exception
                    ' The HP branch reports its failure under the GetSizeMPE label, otherwise
                    ' handling it the same way as the QDBI branch.
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_PF_DETAIL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure

End Class
