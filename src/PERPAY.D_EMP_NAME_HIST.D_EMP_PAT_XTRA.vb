' Converts two record types between in-memory values and fixed-width record strings. For the
' name-history record, a private fixed-layout structure is marshalled to unmanaged memory and
' back. Each byte becomes one character on the way out, and incoming text is padded to the record
' length on the way in. The extra-data record keeps two shared staging structures, one for each
' layout. AsString fills the chosen structure field by field through width-specific helpers and
' then serializes it, while FromString parses text into it and copies each field into a new
' record. The layout is chosen by a trimmed, upper-cased format name: QDBI picks one layout, every
' other value the HP layout, and the interface members only forward to these two methods.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Structure D_EMP_NAME_HIST
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width record image in which every field is a Char array of set length. VB
        ''' structures default to sequential layout with ANSI character marshalling, so each Char
        ''' takes one byte and the thirteen fields add up to 3+9+20+12+2+8+8+1+1+60+8+8+8 = 148
        ''' bytes with no gaps. Field order is byte order in the record string, so moving or
        ''' resizing a field shifts every field after it.
        ''' </summary>
        Private Structure QDBIStruct

            ''' <summary>
            ''' When the structure is marshalled, each array is expected to hold exactly its
            ''' SizeConst characters.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DiSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend LastName() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend FirstName() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MidInit() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Soundex() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DateLastUsed() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend NameType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Source() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> Friend Comment() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Serializes by marshalling the structure into a temporary unmanaged block of
            ''' SizeOf(Me) bytes, copying those bytes into a managed array, and turning each byte
            ''' into one character. The result is therefore 148 characters long.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    With Me

                        Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                        Dim data(0 To System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                        Dim ptr As IntPtr = IntPtr.Zero

                        ' The Finally frees the block even when StructureToPtr or Copy throws.
                        ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                        Try
                                System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                                System.Runtime.InteropServices.Marshal.Copy(ptr, data, 0, size)
                        Finally
                                System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                        End Try

                        Return ByteArrayToString(data)

                    End With

                Catch e As Exception

                    ' Every Catch in this file shows the message and stack trace in a message box
                    ' and then rethrows them inside an ApplicationException. Callers therefore see
                    ' ApplicationException rather than the original exception type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Parses a record string. The text is padded with spaces to the structure size, copied
            ''' to unmanaged memory as ANSI bytes, and read back as a new structure. Me supplies
            ''' only its size and type, and the parsed value is returned rather than written into
            ''' Me. For example, a 10-character string gains 138 trailing spaces, so every later
            ''' field reads as blanks; from a longer string only the first 148 bytes are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try

                    Dim i As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = IntPtr.Zero
                    Dim obj As Object = Nothing

                    ' Padding ensures the unmanaged block is at least as long as the structure, so
                    ' PtrToStructure has enough bytes to read. Characters outside the system ANSI
                    ' code page are converted by that code page and may not come back unchanged.
                    ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(i)))
                    obj = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    FromString = CType(obj, QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)

                Catch e As Exception

                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Builds one character per byte with Chr, so the string is as long as the array. A
            ''' Nothing array yields a run of spaces as long as the shared sQDBIInt structure.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try

                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    Dim buffer As Byte

                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If

                    With New System.Text.StringBuilder
                        For Each buffer In byteArray
                            .Append(Chr(buffer))
                        Next
                        Return .ToString
                    End With

                Catch e As Exception

                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character, so its output is twice the
            ''' string length. This differs from the one-byte-per-character form that
            ''' ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try

                    Return (New System.Text.UnicodeEncoding).GetBytes(str)

                Catch e As Exception

                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_NAME_HIST.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)

                End Try

            End Function

        End Structure

    End Structure

    Partial Structure D_EMP_PAT_XTRA : Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty belong to neither record layout. AsString does not write
        ''' them, and FromString gives the new record a fresh Object, an empty dictionary and
        ''' IsDirty False.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public PatExDiSsn As String
        ''' <summary>
        ''' Only the HP layout carries PatExSsn0, so a QDBI parse leaves it at 0.
        ''' </summary>
        Public PatExSsn0 As Integer
        Public PatExSsn As Integer
        ''' <summary>
        ''' PatExDiNo and PatExDi are written only in the HP layout. A QDBI parse fills both from
        ''' the same bytes as PatExDiSsn.
        ''' </summary>
        Public PatExDiNo As String
        Public PatExDi As String
        Public PatExSch As String
        Public PatExType As String
        Public PatExRfu As String
        Public PatExCode As String
        Public PatExData As String
        Public PatExAuditId As String
        ''' <summary>
        ''' Audit date and time are stored as unsigned numeric text in QDBI and through the COMP
        ''' helpers in the HP layout.
        ''' </summary>
        Public PatExAuditDate As Date
        Public PatExAuditTime As Integer
        ''' <summary>
        ''' Shared staging structures, one per layout. AsString fills one in place and serializes
        ''' it, and FromString parses into it. Every instance and call therefore writes to the same
        ''' two buffers, and their contents reflect only the most recent call that touched them.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' The argument is ignored. Calling this constructor creates Tag and ExtraData, which a
        ''' default-initialized structure leaves as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)

            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)

        End Sub

        ''' <summary>
        ''' The format string is trimmed and upper-cased before it is compared, as AsString and
        ''' FromString do, so "qdbi" also selects QDBI. Any other value returns the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' Each branch has its own Try so the message names the layout whose size could not be
            ' taken.
            If Trim(UCase(DataFormatString)) = "QDBI" Then

                Try

                    Return Marshal.SizeOf(sQDBIInt)

                Catch e As Exception

                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)

                End Try

            Else

                Try

                    Return Marshal.SizeOf(sHPInt)

                Catch e As Exception

                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)

                End Try

            End If

        End Function

        ''' <summary>
        ''' Builds the record text by copying each field into the staging structure for the chosen
        ''' layout and then serializing that structure. Every string field is padded to its fixed
        ''' width first, and Nothing becomes that many spaces, before the helper converts it. The
        ''' two layouts differ in which fields they carry and in their widths; for example,
        ''' PatExAuditId takes 8 characters in QDBI but 4 in HP.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Select Case Trim(UCase(DataFormatString))

                Case "QDBI"

                    Try

                        With sQDBIInt

                            ' This field is written 3 wide through InflateString, but FromString
                            ' reads it back through DeflateString at width 2.
                            If Not PatExDiSsn Is Nothing Then
                                .PatExDiSsn = InflateString(PatExDiSsn.PadRight(3), 3, "0", False)
                            Else
                                .PatExDiSsn = InflateString(Space(3), 3, "0", False)
                            End If
                            ' QDBI has no slot for PatExSsn0, PatExDiNo or PatExDi, so those
                            ' values are not written in this format.
                            .PatExSsn = VarToHPUnsignedNum(PatExSsn, 9, 0)
                            If Not PatExSch Is Nothing Then
                                .PatExSch = VBStrToHPStr(PatExSch.PadRight(4), 4)
                            Else
                                .PatExSch = VBStrToHPStr(Space(4), 4)
                            End If
                            If Not PatExType Is Nothing Then
                                .PatExType = VBStrToHPStr(PatExType.PadRight(1), 1)
                            Else
                                .PatExType = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not PatExRfu Is Nothing Then
                                .PatExRfu = VBStrToHPStr(PatExRfu.PadRight(1), 1)
                            Else
                                .PatExRfu = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not PatExCode Is Nothing Then
                                .PatExCode = VBStrToHPStr(PatExCode.PadRight(8), 8)
                            Else
                                .PatExCode = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatExData Is Nothing Then
                                .PatExData = VBStrToHPStr(PatExData.PadRight(50), 50)
                            Else
                                .PatExData = VBStrToHPStr(Space(50), 50)
                            End If
                            If Not PatExAuditId Is Nothing Then
                                .PatExAuditId = VBStrToHPStr(PatExAuditId.PadRight(8), 8)
                            Else
                                .PatExAuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            ' Date and time go through the unsigned-number helpers here, while the
                            ' HP branch uses the COMP helpers, so the two layouts encode them
                            ' differently.
                            .PatExAuditDate = VBDateToHPUnsignedNum(PatExAuditDate)
                            .PatExAuditTime = VarToHPUnsignedNum(PatExAuditTime, 8, 0)
                            ' The With block only sets fields; the text comes from the staging
                            ' structure's own AsString once every field is filled.
                            AsString = sQDBIInt.AsString()

                        End With

                    Catch e As Exception

                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)

                    End Try

                ' Any format name other than QDBI, including an empty one, selects the HP layout.
                Case Else

                    Try

                        With sHPInt

                            If Not PatExDiSsn Is Nothing Then
                                ' In this layout PatExDiSsn is 2 wide and goes through
                                ' VBStrToHPStr, not the 3-wide InflateString form used for QDBI.
                                .PatExDiSsn = VBStrToHPStr(PatExDiSsn.PadRight(2), 2)
                            Else
                                .PatExDiSsn = VBStrToHPStr(Space(2), 2)
                            End If
                            ' PatExSsn0 gets width 1 and PatExSsn width 9 in this layout.
                            .PatExSsn0 = VarToHPUnsignedNum(PatExSsn0, 1, 0)
                            .PatExSsn = VarToHPUnsignedNum(PatExSsn, 9, 0)
                            If Not PatExDiNo Is Nothing Then
                                .PatExDiNo = VBStrToHPStr(PatExDiNo.PadRight(2), 2)
                            Else
                                .PatExDiNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If Not PatExDi Is Nothing Then
                                .PatExDi = VBStrToHPStr(PatExDi.PadRight(2), 2)
                            Else
                                .PatExDi = VBStrToHPStr(Space(2), 2)
                            End If
                            If Not PatExSch Is Nothing Then
                                .PatExSch = VBStrToHPStr(PatExSch.PadRight(4), 4)
                            Else
                                .PatExSch = VBStrToHPStr(Space(4), 4)
                            End If
                            If Not PatExType Is Nothing Then
                                .PatExType = VBStrToHPStr(PatExType.PadRight(1), 1)
                            Else
                                .PatExType = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not PatExRfu Is Nothing Then
                                .PatExRfu = VBStrToHPStr(PatExRfu.PadRight(1), 1)
                            Else
                                .PatExRfu = VBStrToHPStr(Space(1), 1)
                            End If
                            If Not PatExCode Is Nothing Then
                                .PatExCode = VBStrToHPStr(PatExCode.PadRight(8), 8)
                            Else
                                .PatExCode = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not PatExData Is Nothing Then
                                .PatExData = VBStrToHPStr(PatExData.PadRight(50), 50)
                            Else
                                .PatExData = VBStrToHPStr(Space(50), 50)
                            End If
                            If Not PatExAuditId Is Nothing Then
                                ' HP keeps a 4-wide audit id, where QDBI keeps 8.
                                .PatExAuditId = VBStrToHPStr(PatExAuditId.PadRight(4), 4)
                            Else
                                .PatExAuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            ' Date and time use the COMP helpers, which FromString's HP branch
                            ' reverses with COMPToVBDate and COMPToVar.
                            .PatExAuditDate = VBDateToCOMP(PatExAuditDate)
                            .PatExAuditTime = VarToCOMP(PatExAuditTime, 8, 0)
                            AsString = sHPInt.AsString()

                        End With

                    Catch e As Exception

                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)

                    End Try

            End Select

        End Function

        ''' <summary>
        ''' Parses record text into a new record and leaves Me unchanged. The text is read into the
        ''' shared staging structure for the chosen layout, and each field is converted back by the
        ''' helper that mirrors how AsString wrote it. Fields the layout lacks keep the defaults of
        ''' the new record.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_PAT_XTRA

            Try

                ' The constructor is used so that Tag and ExtraData are created. The value passed
                ' to it is ignored.
                FromString = New D_EMP_PAT_XTRA(Nothing)

                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"

                        ' The staging structure's FromString returns a new value. Storing it back
                        ' into the shared field lets the following lines read the parsed data.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt

                            ' PatExDiSsn, PatExDiNo and PatExDi are all taken from the same bytes
                            ' through DeflateString at width 2, so the three end up equal after a
                            ' QDBI parse.
                            FromString.PatExDiSsn = DeflateString(New String(sQDBIInt.PatExDiSsn), 2, "0", True)
                            FromString.PatExSsn = HPUnsignedNumToVar(New String(sQDBIInt.PatExSsn), 0)
                            FromString.PatExDiNo = DeflateString(New String(sQDBIInt.PatExDiSsn), 2, "0", True)
                            FromString.PatExDi = DeflateString(New String(sQDBIInt.PatExDiSsn), 2, "0", True)
                            FromString.PatExSch = HPStrToVBStr(New String(sQDBIInt.PatExSch))
                            FromString.PatExType = HPStrToVBStr(New String(sQDBIInt.PatExType))
                            FromString.PatExRfu = HPStrToVBStr(New String(sQDBIInt.PatExRfu))
                            FromString.PatExCode = HPStrToVBStr(New String(sQDBIInt.PatExCode))
                            FromString.PatExData = HPStrToVBStr(New String(sQDBIInt.PatExData))
                            FromString.PatExAuditId = HPStrToVBStr(New String(sQDBIInt.PatExAuditId))
                            ' Date and time are read with the unsigned-number converters,
                            ' mirroring the QDBI branch of AsString.
                            FromString.PatExAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.PatExAuditDate))
                            FromString.PatExAuditTime = HPUnsignedNumToVar(New String(sQDBIInt.PatExAuditTime), 0)

                        End With

                    ' This is the same HP layout that AsString uses for every non-QDBI format
                    ' name.
                    Case Else

                        sHPInt = sHPInt.FromString(str)
                        With sHPInt

                            FromString.PatExDiSsn = HPStrToVBStr(New String(sHPInt.PatExDiSsn))
                            FromString.PatExSsn0 = HPUnsignedNumToVar(New String(sHPInt.PatExSsn0), 0)
                            FromString.PatExSsn = HPUnsignedNumToVar(New String(sHPInt.PatExSsn), 0)
                            FromString.PatExDiNo = HPStrToVBStr(New String(sHPInt.PatExDiNo))
                            FromString.PatExDi = HPStrToVBStr(New String(sHPInt.PatExDi))
                            FromString.PatExSch = HPStrToVBStr(New String(sHPInt.PatExSch))
                            FromString.PatExType = HPStrToVBStr(New String(sHPInt.PatExType))
                            FromString.PatExRfu = HPStrToVBStr(New String(sHPInt.PatExRfu))
                            FromString.PatExCode = HPStrToVBStr(New String(sHPInt.PatExCode))
                            FromString.PatExData = HPStrToVBStr(New String(sHPInt.PatExData))
                            FromString.PatExAuditId = HPStrToVBStr(New String(sHPInt.PatExAuditId))
                            ' The COMP converters reverse the VBDateToCOMP and VarToCOMP calls in
                            ' AsString.
                            FromString.PatExAuditDate = COMPToVBDate(New String(sHPInt.PatExAuditDate))
                            FromString.PatExAuditTime = COMPToVar(New String(sHPInt.PatExAuditTime), 0)

                        End With

                End Select

            Catch e As Exception

                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_PAT_XTRA.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)

            End Try

        End Function

        ''' <summary>
        ''' Delegates to AsString, so the text is built from this record's own fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The parsed record is boxed as the interface, so the caller holds a copy of the structure
        ''' value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
