Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

#Region "D_AUDIT_LOG"
    ''' <summary>
    ''' Audit file; activity log.
    ''' </summary>
    Partial Public Structure D_AUDIT_LOG
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Private Partial Structure HPStruct
            ''' <summary>
            ''' UnicodeEncoding produces UTF-16, two bytes per character, so "AB" becomes 4 bytes.
            ''' This differs from the one-byte-per-character layout that AsString and FromString
            ''' use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    ' A message box is shown before every rethrow. The ApplicationException holds
                    ' the original message and stack trace only as text, not as InnerException.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Fixed-width layout of 54 bytes. With one byte per Char, the fields sit back to back in
        ''' declaration order: DlogDiNo at offset 0, DlogSsn at 3, DlogAuditDetKeyModule at 12, User
        ''' at 22, Id at 30, Date at 38 and Time at 46. Resizing or reordering any field shifts
        ''' every field after it.
        ''' </summary>
        Private Structure QDBIStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DlogDiNo() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)>
            Friend DlogSsn() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DlogAuditDetKeyModule() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DlogAuditDetUser() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DlogAuditDetId() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DlogAuditDetDate() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DlogAuditDetTime() As Char

            ''' <summary>
            ''' Flattens this structure into a string of exactly Marshal.SizeOf(Me) characters, 54
            ''' here, by copying it through unmanaged memory and mapping each byte to one character.
            ''' </summary>
            Friend Function AsString() As String
                Dim ReturnString As String
                Try
                    Dim size As Integer
                    size = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The buffer is released in the Finally block, so it is freed even when
                    ' StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ReturnString = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                Return ReturnString
            End Function

            ''' <summary>
            ''' Me only supplies the type and size. The parsed record is returned as a new value,
            ''' and the caller must assign it to keep it.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As D_AUDIT_LOG.QDBIStruct
                Dim ReturnStruct As D_AUDIT_LOG.QDBIStruct
                Try
                    Dim BSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A short input is padded with spaces to the layout width, so a 40-character
                    ' string becomes 54 characters. A longer string is not cut here, but only its
                    ' first BSize bytes are read. A Nothing string is passed on unpadded.
                    Dim b As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(BSize)))
                    ' PtrToStructure reads BSize bytes and splits them into the Char arrays in
                    ' order. The first 3 go to DlogDiNo, the next 9 go to DlogSsn, and so on.
                    Dim obj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(b, Me.GetType())
                    Dim retval As D_AUDIT_LOG.QDBIStruct = CType(obj, D_AUDIT_LOG.QDBIStruct)
                    ' This line is reached only when PtrToStructure and the cast succeed.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(b)
                    ReturnStruct = retval
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                Return ReturnStruct
            End Function

            ''' <summary>
            ''' Turns raw marshaled bytes into text, one character per byte, so the result length
            ''' equals the byte count.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim ReturnString As String
                Try
                    ' The width comes from the marshaled size of the shared sQDBIInt, not from the
                    ' argument, and it is used only for the Nothing case.
                    Dim BSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A missing array yields a blank record of full layout width instead of an
                        ' empty string.
                        Return New String(Space(1), BSize)
                    End If
                    Dim builder As System.Text.StringBuilder = New System.Text.StringBuilder
                    ' Chr maps byte values above 127 through the current code page.
                    For Each b As Byte In byteArray
                        builder.Append(Chr(b))
                    Next
                    ReturnString = builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
                Return ReturnString
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_AUDIT_LOG.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
#End Region 'D_AUDIT_LOG

#Region "D_BFTE_CTL_SCHED"
    ''' <summary>
    ''' BFTE Control File
    ''' </summary>
    Partial Public Structure D_BFTE_CTL_SCHED
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' None of these three fields is written by AsString or read back by FromString. They are
        ''' set only by the String constructor.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' These are the unpacked record values. The same field packs to different widths depending
        ''' on the format, such as BfcsDiNo at 3 characters in QDBI and 2 in HP.
        ''' </summary>
        Public BfcsDiNo As String
        Public BfcsYrNo As String
        Public BfcsIdNo As String
        Public BfcsSeqNo As String
        Public BfcsSsNo As String
        Public BfcsRangeBeg As String
        Public BfcsRangeEnd As String
        Public BfcsMfRfu As String
        Public BfcsAuditId As String
        Public BfcsAuditDate As Date
        Public BfcsAuditTime As Integer

        ''' <summary>
        ''' These are shared scratch layouts for every D_BFTE_CTL_SCHED. AsString fills them and
        ''' FromString overwrites them, so each holds the last record handled in its format.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' A structure cannot declare a parameterless constructor, so the unused argument only
        ''' selects this overload. Without it, Tag and ExtraData stay Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshaled byte width of the record layout for the named format.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim ReturnSize As Integer
            ' The format is trimmed and upper-cased first, so " qdbi " selects QDBI. Any other
            ' value, including "HP", gives the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ReturnSize = System.Runtime.InteropServices.Marshal.SizeOf(LorroZo.Databases.PERPAY.D_BFTE_CTL_SCHED.sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ReturnSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
            Return ReturnSize
        End Function

        ''' <summary>
        ''' Packs the public fields into one fixed-width record in the named format. It fills the
        ''' matching shared layout field by field and then flattens it.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim ReturnString As String
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' This writes into the shared instance, so the packed values stay there
                        ' after the call.
                        With sQDBIInt
                            ' Each string is padded to its field width before conversion. For
                            ' example, BfcsDiNo "7" becomes "7  " before InflateString fills it to
                            ' 3 with "0". PadRight never shortens a longer value.
                            If BfcsDiNo IsNot Nothing Then
                                .BfcsDiNo = QSSHPNET.InflateString(BfcsDiNo.PadRight(3), 3, "0", False)
                            Else
                                ' A Nothing field is packed as spaces of the field width, so
                                ' Nothing and an all-blank value give the same record text.
                                .BfcsDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If BfcsYrNo IsNot Nothing Then
                                ' QDBI stores the year as 4 characters, converted with the "XXXX"
                                ' pattern. The HP branch keeps it at 2 characters.
                                .BfcsYrNo = QSSHPNET.VBStrToQDBIYear(BfcsYrNo.PadRight(4), "XXXX")
                            Else
                                .BfcsYrNo = QSSHPNET.VBStrToQDBIYear((Space(4)), "XXXX")
                            End If
                            If BfcsIdNo IsNot Nothing Then
                                .BfcsIdNo = QSSHPNET.VBStrToHPStr(BfcsIdNo.PadRight(8), 8)
                            Else
                                .BfcsIdNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If BfcsSeqNo IsNot Nothing Then
                                .BfcsSeqNo = QSSHPNET.VBStrToHPStr(BfcsSeqNo.PadRight(2), 2)
                            Else
                                .BfcsSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If BfcsSsNo IsNot Nothing Then
                                .BfcsSsNo = QSSHPNET.VBStrToHPStr(BfcsSsNo.PadRight(2), 2)
                            Else
                                .BfcsSsNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If BfcsRangeBeg IsNot Nothing Then
                                .BfcsRangeBeg = QSSHPNET.VBStrToHPStr(BfcsRangeBeg.PadRight(4), 4)
                            Else
                                .BfcsRangeBeg = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If BfcsRangeEnd IsNot Nothing Then
                                .BfcsRangeEnd = QSSHPNET.VBStrToHPStr(BfcsRangeEnd.PadRight(4), 4)
                            Else
                                .BfcsRangeEnd = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If BfcsMfRfu IsNot Nothing Then
                                .BfcsMfRfu = QSSHPNET.VBStrToHPStr(BfcsMfRfu.PadRight(10), 10)
                            Else
                                .BfcsMfRfu = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            If BfcsAuditId IsNot Nothing Then
                                ' The audit id is 8 characters in QDBI but 4 in the HP branch, so
                                ' the same value packs differently.
                                .BfcsAuditId = QSSHPNET.VBStrToHPStr(BfcsAuditId.PadRight(8), 8)
                            Else
                                .BfcsAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' The date and time use the same converters and arguments in both
                            ' formats. The time is passed with 8 and 0.
                            .BfcsAuditDate = QSSHPNET.VBDateToHPUnsignedNum(BfcsAuditDate)
                            .BfcsAuditTime = QSSHPNET.VarToHPUnsignedNum(BfcsAuditTime, 8, 0)
                            ' The result is the flattened text of the shared layout that was just
                            ' filled.
                            ReturnString = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                ' Every format that is not "QDBI", including an empty one, is packed with the HP
                ' layout.
                Case Else
                    Try
                        With sHPInt
                            If BfcsDiNo IsNot Nothing Then
                                ' The HP district is 2 characters wide, written with VBStrToHPStr
                                ' rather than the zero-filling InflateString that QDBI uses.
                                .BfcsDiNo = QSSHPNET.VBStrToHPStr(BfcsDiNo.PadRight(2), 2)
                            Else
                                .BfcsDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If BfcsYrNo IsNot Nothing Then
                                .BfcsYrNo = QSSHPNET.VBStrToHPStr(BfcsYrNo.PadRight(2), 2)
                            Else
                                .BfcsYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If BfcsIdNo IsNot Nothing Then
                                .BfcsIdNo = QSSHPNET.VBStrToHPStr(BfcsIdNo.PadRight(8), 8)
                            Else
                                .BfcsIdNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If BfcsSeqNo IsNot Nothing Then
                                .BfcsSeqNo = QSSHPNET.VBStrToHPStr(BfcsSeqNo.PadRight(2), 2)
                            Else
                                .BfcsSeqNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If BfcsSsNo IsNot Nothing Then
                                .BfcsSsNo = QSSHPNET.VBStrToHPStr(BfcsSsNo.PadRight(2), 2)
                            Else
                                .BfcsSsNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If BfcsRangeBeg IsNot Nothing Then
                                .BfcsRangeBeg = QSSHPNET.VBStrToHPStr(BfcsRangeBeg.PadRight(4), 4)
                            Else
                                .BfcsRangeBeg = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If BfcsRangeEnd IsNot Nothing Then
                                .BfcsRangeEnd = QSSHPNET.VBStrToHPStr(BfcsRangeEnd.PadRight(4), 4)
                            Else
                                .BfcsRangeEnd = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If BfcsMfRfu IsNot Nothing Then
                                .BfcsMfRfu = QSSHPNET.VBStrToHPStr(BfcsMfRfu.PadRight(10), 10)
                            Else
                                .BfcsMfRfu = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            If BfcsAuditId IsNot Nothing Then
                                .BfcsAuditId = QSSHPNET.VBStrToHPStr(BfcsAuditId.PadRight(4), 4)
                            Else
                                .BfcsAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            .BfcsAuditDate = QSSHPNET.VBDateToHPUnsignedNum(BfcsAuditDate)
                            .BfcsAuditTime = QSSHPNET.VarToHPUnsignedNum(BfcsAuditTime, 8, 0)
                            ' As in the QDBI branch, the shared HP layout keeps this record after
                            ' the call.
                            ReturnString = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select
            Return ReturnString
        End Function

        ''' <summary>
        ''' Parses one fixed-width record into a new D_BFTE_CTL_SCHED. Only the shared layout for
        ''' the chosen format changes, not this instance.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PERPAY.D_BFTE_CTL_SCHED
            ' The implicit parameterless constructor is used, so the result has Tag and ExtraData
            ' set to Nothing and IsDirty set to False.
            Dim ReturnStruct As New PERPAY.D_BFTE_CTL_SCHED
            Try
                Dim tempdate As Date
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is assigned back to the shared field, which then holds
                        ' this record.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With ReturnStruct
                            ' This reverses AsString: the 3-character QDBI district is passed to
                            ' DeflateString with a width of 2 and "0", so both formats yield a
                            ' 2-character-wide value.
                            .BfcsDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.BfcsDiNo), 2, "0", True)
                            ' The 4-character QDBI year is converted back with the "XX" pattern,
                            ' matching the 2-character HP year.
                            .BfcsYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.BfcsYrNo), "XX")
                            .BfcsIdNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BfcsIdNo))
                            .BfcsSeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BfcsSeqNo))
                            .BfcsSsNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BfcsSsNo))
                            .BfcsRangeBeg = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BfcsRangeBeg))
                            .BfcsRangeEnd = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BfcsRangeEnd))
                            .BfcsMfRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BfcsMfRfu))
                            .BfcsAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BfcsAuditId))
                            tempdate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BfcsAuditDate))
                            .BfcsAuditDate = tempdate
                            ' CInt throws OverflowException when the converted time falls outside
                            ' the Integer range. The Catch below turns that into an
                            ' ApplicationException.
                            .BfcsAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BfcsAuditTime), 0))
                        End With
                    Case Else
                        ' Any format other than QDBI is read with the HP layout, and each field is
                        ' decoded with HPStrToVBStr.
                        sHPInt = sHPInt.FromString(str)
                        With ReturnStruct
                            .BfcsDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BfcsDiNo))
                            .BfcsYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BfcsYrNo))
                            .BfcsIdNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BfcsIdNo))
                            .BfcsSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BfcsSeqNo))
                            .BfcsSsNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BfcsSsNo))
                            .BfcsRangeBeg = QSSHPNET.HPStrToVBStr(New String(sHPInt.BfcsRangeBeg))
                            .BfcsRangeEnd = QSSHPNET.HPStrToVBStr(New String(sHPInt.BfcsRangeEnd))
                            .BfcsMfRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.BfcsMfRfu))
                            .BfcsAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.BfcsAuditId))
                            tempdate = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.BfcsAuditDate))
                            .BfcsAuditDate = tempdate
                            .BfcsAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.BfcsAuditTime), 0))
                        End With
                End Select
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_BFTE_CTL_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
            Return ReturnStruct
        End Function

        ''' <summary>
        ''' The obj argument is not used. The text always comes from this instance.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed record boxed as the interface. This instance is left unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure
#End Region 'D_BFTE_CTL_SCHED

End Class
