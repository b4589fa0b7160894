' Converts one fixed-width record string into typed record values for two text layouts, HP and
' QDBI. D_BFTE_CTL_TRANS nests one layout structure per format, HPStruct at 64 bytes and
' QDBIStruct at 89 bytes. Its public FromString picks the layout by format name and parses the
' text into the shared layout instance. It then converts each raw field with a QSSHPNET helper
' into a new D_BFTE_CTL_TRANS. StringToObject exposes that parse through IMasterfileRetriever.
' D_CHANGE_LOG holds change-log fields, has a constructor that allocates its reference members,
' and has GetSize, which reports the record width per layout from shared layout instances.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure D_BFTE_CTL_TRANS
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Holds the HP record as eleven character fields, marshaled one byte each in declaration
        ''' order, so position fixes meaning: BfctDiNo is bytes 0–1, BfctYrNo 2–3, BfctIdNo 4–11,
        ''' BfctEffDate 12–15, and so on up to BfctAuditTime at 60–63.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfctDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BfctYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfctIdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfctEffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfctTranFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfctRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfctBfteAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend BfctDesc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfctAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfctAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfctAuditTime() As Char

            ''' <summary>
            ''' Marshals this instance into a temporary unmanaged block of SizeOf bytes and copies
            ''' it back into a managed array. Each byte then becomes one character, so the result is
            ''' exactly 64 characters with the fields side by side. The Finally frees the block even
            ''' when marshaling throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim bytSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(bytSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, bytSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' Errors are shown to the user and also rethrown as ApplicationException
                    ' carrying the original message and stack trace, so callers still see the
                    ' failure after the message box.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct and leaves this instance unchanged, so the caller must keep
            ''' the result, as the public FromString does. Characters beyond the 64th are never read
            ''' because PtrToStructure copies only the layout width. For example, "0125" puts "01"
            ''' in BfctDiNo and "25" in BfctYrNo, and the rest of the record is spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads the full layout width from this buffer, so str is first
                    ' padded with spaces to 64 characters for the HP layout. The ANSI copy of str is
                    ' one byte per character.
                    Dim MyPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim obj As Object = Marshal.PtrToStructure(MyPtr, Me.GetType)
                    ' If the marshaler yields Nothing, a default HPStruct is returned, whose
                    ' arrays are Nothing.
                    Dim BfctBfte As HPStruct = If(obj Is Nothing, New HPStruct, DirectCast(obj, HPStruct))
                    ' PtrToStructure has already copied the bytes into managed arrays, so the
                    ' unmanaged copy can be released here.
                    Marshal.FreeHGlobal(MyPtr)
                    Return BfctBfte
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A Nothing array yields an all-space string as wide as the shared sHPInt layout,
            ''' which is 64 characters. Otherwise each byte maps to one character through Chr, so
            ''' the output length equals the byte count.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim intSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), intSize)
                    End If
                    Dim sb As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses UTF-16 little-endian with no byte-order mark, two bytes per character. The
            ''' output is therefore twice the length of str and does not follow the
            ''' one-byte-per-character layout that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As Text.Encoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' Holds the QDBI record, 89 bytes in declaration order. Most fields are wider than in HP:
        ''' the district is 3 characters, the year 4, the dates and audit fields 8, and the amount
        ''' 10. Example: BfctDiNo is bytes 0–2, BfctYrNo 3–6, BfctIdNo 7–14 and BfctEffDate 15–22.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend BfctDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BfctYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfctIdNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfctEffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfctTranFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BfctRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend BfctBfteAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend BfctDesc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfctAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfctAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BfctAuditTime() As Char

            ''' <summary>
            ''' Uses the same marshaling round trip as the HP layout, producing exactly 89
            ''' characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim bytSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(bytSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, bytSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new QDBIStruct without changing this instance. Input past 89 characters is
            ''' ignored because only the layout width is read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads the full layout width from this buffer, so str is first
                    ' padded with spaces to 89 characters for the QDBI layout. The ANSI copy of str
                    ' is one byte per character.
                    Dim MyPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim obj As Object = Marshal.PtrToStructure(MyPtr, Me.GetType)
                    Dim BfctBfte As QDBIStruct = If(obj Is Nothing, New QDBIStruct, DirectCast(obj, QDBIStruct))
                    Marshal.FreeHGlobal(MyPtr)
                    Return BfctBfte
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A Nothing array falls back to 89 spaces, the width of the shared sQDBIInt layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim intSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), intSize)
                    End If
                    Dim sb As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses the same UTF-16 encoding as the HP layout, so its output does not match the
            ''' one-byte QDBI text either.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As Text.Encoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' Builds a fresh D_BFTE_CTL_TRANS from one record string and leaves this instance as it
        ''' was. The format name is trimmed and upper-cased, so " qdbi " selects QDBI. Every other
        ''' value, including an empty one, is parsed as HP.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_BFTE_CTL_TRANS
            Try
                Dim BfctBfte As New D_BFTE_CTL_TRANS
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed raw layout is stored in the shared sQDBIInt, so each call
                        ' overwrites what the previous call left there, and all callers share the
                        ' one instance.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The 3-character QDBI district is passed to DeflateString with 2, "0" and
                        ' True. The HP branch instead reads a 2-character district as plain text.
                        BfctBfte.BfctDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.BfctDiNo), 2, "0", True)
                        ' The year is 4 characters here against 2 in HP, so it goes through
                        ' QDBIYearToVBStr rather than the plain text conversion.
                        BfctBfte.BfctYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.BfctYrNo))
                        BfctBfte.BfctIdNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BfctIdNo), 0)
                        ' QDBI dates are 8 characters read by HPUnsignedNumToVBDate. The HP branch
                        ' reads its 4-byte dates with COMPToVBDate.
                        BfctBfte.BfctEffDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BfctEffDate))
                        BfctBfte.BfctTranFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BfctTranFlag))
                        BfctBfte.BfctRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BfctRfu))
                        ' The amount is the only field read with a signed helper. It spans 10
                        ' characters and is passed 4, while the id and audit time helpers are
                        ' passed 0.
                        BfctBfte.BfctBfteAmt = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.BfctBfteAmt), 4)
                        BfctBfte.BfctDesc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BfctDesc))
                        BfctBfte.BfctAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BfctAuditId))
                        BfctBfte.BfctAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BfctAuditDate))
                        BfctBfte.BfctAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BfctAuditTime), 0)
                    Case Else
                        ' The parsed text goes into the shared sHPInt. Its 4-byte numeric and date
                        ' fields use the COMP helpers, and its text fields use HPStrToVBStr as in
                        ' the QDBI branch.
                        sHPInt = sHPInt.FromString(str)
                        BfctBfte.BfctDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BfctDiNo))
                        BfctBfte.BfctYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BfctYrNo))
                        BfctBfte.BfctIdNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.BfctIdNo), 0)
                        BfctBfte.BfctEffDate = QSSHPNET.COMPToVBDate(New String(sHPInt.BfctEffDate))
                        BfctBfte.BfctTranFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.BfctTranFlag))
                        BfctBfte.BfctRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.BfctRfu))
                        BfctBfte.BfctBfteAmt = QSSHPNET.COMPToVar(New String(sHPInt.BfctBfteAmt), 4)
                        BfctBfte.BfctDesc = QSSHPNET.HPStrToVBStr(New String(sHPInt.BfctDesc))
                        BfctBfte.BfctAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.BfctAuditId))
                        BfctBfte.BfctAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.BfctAuditDate))
                        BfctBfte.BfctAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.BfctAuditTime), 0)
                End Select
                Return BfctBfte
            Catch ex As Exception
                ' Failures inside either branch surface here under the public method's name, after
                ' any inner FromString has already shown and rethrown its own message.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_BFTE_CTL_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Implements the interface by delegating to AsString with the same format name.
        ''' </summary>
        Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed record boxed as IMasterfileRetriever. The receiving instance is not
        ''' filled, so callers must use the returned value.
        ''' </summary>
        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return [FromString](str, DataFormatString)
        End Function
    End Structure

    Partial Public Structure D_CHANGE_LOG
        Implements IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public PpchDiNo As String
        Public PpchLogType As String
        Public PpchLogValue As String
        Public PpchDiNo2 As String
        Public PpchLogType2 As String
        Public PpchSource As String
        Public PpchEvent As String
        ''' <summary>
        ''' This array is Nothing unless the value was created through New(dummy), which sizes it to
        ''' four elements, indices 0 to 3.
        ''' </summary>
        <ArraySize(3)> Public PpchChgSeq() As String
        Public PpchFromVal As String
        Public PpchToVal As String
        Public PpchMiscFlag1 As String
        Public PpchMiscFlag2 As String
        Public PpchMiscFlag3 As String
        Public PpchMiscFlag4 As String
        Public PpchMiscFlag5 As String
        Public PpchMiscFlag6 As String
        Public PpchMiscFlag7 As String
        Public PpchMiscFlag8 As String
        Public PpchMiscFlag9 As String
        Public PpchMiscFlag10 As String
        Public PpchMiscDate As Date
        Public PpchComment As String
        Public PpchAuditId As String
        Public PpchAuditDate As Date
        Public PpchAuditTime As Integer

        ''' <summary>
        ''' These are shared layout instances, one per structure type rather than one per record.
        ''' GetSize measures record widths from them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' A VB structure cannot declare a parameterless constructor, so this one takes an argument
        ''' it never reads. Only values made through it have Tag, ExtraData and PpchChgSeq
        ''' allocated; a plain New D_CHANGE_LOG leaves them Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ReDim PpchChgSeq(3)
        End Sub

        ''' <summary>
        ''' Returns the marshaled byte width of one record in the chosen layout, measured from the
        ''' shared layout instance. Each branch wraps its own call, so an error names the layout
        ''' that failed.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This match is trimmed and upper-cased, as in D_BFTE_CTL_TRANS.FromString. A value such
            ' as "qdbi" returns the QDBI size.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        Return Marshal.SizeOf(sQDBIInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_CHANGE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_CHANGE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        Return Marshal.SizeOf(sHPInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_CHANGE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_CHANGE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

    End Structure

End Class
