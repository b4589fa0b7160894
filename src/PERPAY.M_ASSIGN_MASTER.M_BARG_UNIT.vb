' Converts an assignment master record between its string fields and a fixed-width text record in
' one of two layouts: "QDBI", or the HP layout used for any other format name. AsString pads or
' encodes each field into a shared staging structure, marshals that structure to unmanaged bytes,
' and turns each byte into one character. FromString runs the same path backwards: the text is
' copied into unmanaged memory, read back into the staging structure, and each char array is
' decoded into a new instance. The IMasterfileRetriever methods only delegate to these two. The
' staging fields are Shared, so every call overwrites what the previous call left.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class PERPAY

    Partial Public Structure M_ASSIGN_MASTER
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "HP Data Structure  Conversion"

        ''' <summary>
        ''' Returns the marshaled byte length of the chosen layout, which is also the length of the
        ''' strings that AsString produces and FromString expects. The length is the sum of the
        ''' SizeConst values of the staging structure's fields, one byte per ANSI char: 73 for QDBI
        ''' and 60 for HP. If the caller allocates record buffers from this value, it stays in step
        ''' with any field-width change made below.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' The format name is trimmed and uppercased here, as AsString and FromString do. So
            ' "qdbi" returns the QDBI size here and selects the QDBI layout there.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' Every handler in this file follows the same pattern: it shows a modal
                    ' message box with the error text and stack trace, and then throws, so a
                    ' failure both interrupts the user and reaches the caller.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                    ' The rethrown ApplicationException carries the original message and stack
                    ' trace only as text. No InnerException is attached, so callers cannot catch
                    ' by the original exception type.
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                End Try
            End If

        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Matching is case- and space-insensitive. Any value other than "QDBI", including an
            ' empty one, falls to the HP layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' A Nothing field is written as blanks of the field width rather than
                            ' failing, so a partly filled record still serializes to full length.
                            If PatAmDist IsNot Nothing Then
                                ' In the QDBI layout the district is three wide and goes through
                                ' InflateString with "0" and False. FromString reads it back with
                                ' DeflateString at width 2, so the widths on the two sides must
                                ' change together.
                                .PatAmDist = TELTANORNetBase.QSSHPNET.InflateString(PatAmDist.PadRight(3), 3, "0", False)
                            Else
                                .PatAmDist = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If PatAmCode IsNot Nothing Then
                                ' PadRight only lengthens. A 35-character code reaches
                                ' VBStrToHPStr unshortened, along with width 8.
                                .PatAmCode = VBStrToHPStr(PatAmCode.PadRight(8), 8)
                            Else
                                .PatAmCode = VBStrToHPStr(Space(8), 8)
                            End If
                            If PatAmName IsNot Nothing Then
                                .PatAmName = VBStrToHPStr(PatAmName.PadRight(30), 30)
                            Else
                                .PatAmName = VBStrToHPStr(Space(30), 30)
                            End If
                            If PatAmAbbr IsNot Nothing Then
                                .PatAmAbbr = VBStrToHPStr(PatAmAbbr.PadRight(8), 8)
                            Else
                                .PatAmAbbr = VBStrToHPStr(Space(8), 8)
                            End If
                            If PatAmAuditId IsNot Nothing Then
                                ' The audit id is eight wide in QDBI but four in HP, so the same
                                ' value can round-trip differently depending on the format.
                                .PatAmAuditId = VBStrToHPStr(PatAmAuditId.PadRight(8), 8)
                            Else
                                .PatAmAuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            ' The audit date and time are not padded like the text fields. They go
                            ' through numeric encoders whose widths are eight each in QDBI,
                            ' matching the SizeConst of their arrays.
                            .PatAmAuditDate = VBDateToHPUnsignedNum(PatAmAuditDate)
                            .PatAmAuditTime = VarToHPUnsignedNum(PatAmAuditTime, 8, 0)
                            ' With every array now set, the staging structure marshals to the
                            ' 73-character QDBI record.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                            )
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                            )
                    End Try
                Case Else
                    Try
                        ' The HP branch fills the same staging instance used by GetSize, field by
                        ' field in layout order, before marshaling it.
                        With sHPInt
                            If PatAmDist IsNot Nothing Then
                                ' The HP district is two wide and is stored as plain text, with no
                                ' inflation step.
                                .PatAmDist = VBStrToHPStr(PatAmDist.PadRight(2), 2)
                            Else
                                .PatAmDist = VBStrToHPStr(Space(2), 2)
                            End If
                            If PatAmCode IsNot Nothing Then
                                .PatAmCode = VBStrToHPStr(PatAmCode.PadRight(8), 8)
                            Else
                                .PatAmCode = VBStrToHPStr(Space(8), 8)
                            End If
                            If PatAmName IsNot Nothing Then
                                .PatAmName = VBStrToHPStr(PatAmName.PadRight(30), 30)
                            Else
                                .PatAmName = VBStrToHPStr(Space(30), 30)
                            End If
                            If PatAmAbbr IsNot Nothing Then
                                .PatAmAbbr = VBStrToHPStr(PatAmAbbr.PadRight(8), 8)
                            Else
                                .PatAmAbbr = VBStrToHPStr(Space(8), 8)
                            End If
                            If PatAmAuditId IsNot Nothing Then
                                .PatAmAuditId = VBStrToHPStr(PatAmAuditId.PadRight(4), 4)
                            Else
                                .PatAmAuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            ' The HP layout stores the audit date and time in four-character COMP
                            ' fields, half the QDBI width.
                            .PatAmAuditDate = VBDateToCOMP(PatAmAuditDate)
                            .PatAmAuditTime = VarToCOMP(PatAmAuditTime, 8, 0)
                            ' The marshaled HP record is 60 characters: 2+8+30+8+4+4+4.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                            )
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                            & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                            )
                    End Try
            End Select
        End Function

        'Public function to convert strings to HP data returned as the structure
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_ASSIGN_MASTER
            Try
                ' A new instance is filled and returned, so the receiver's own fields are left as
                ' they were.
                Dim retStruct As New M_ASSIGN_MASTER(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' This replaces the shared QDBI staging value, so a later GetSize or
                        ' AsString sees this parsed record until it is rebuilt.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With retStruct
                            ' Only the QDBI district is deflated, back to width 2, the same width
                            ' the HP layout stores directly.
                            .PatAmDist = DeflateString(New String(sQDBIInt.PatAmDist), 2, "0", True)
                            .PatAmCode = HPStrToVBStr(New String(sQDBIInt.PatAmCode))
                            .PatAmName = HPStrToVBStr(New String(sQDBIInt.PatAmName))
                            .PatAmAbbr = HPStrToVBStr(New String(sQDBIInt.PatAmAbbr))
                            .PatAmAuditId = HPStrToVBStr(New String(sQDBIInt.PatAmAuditId))
                            ' The audit date and time are decoded from unsigned-number text,
                            ' mirroring the encoders in AsString.
                            .PatAmAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.PatAmAuditDate))
                            .PatAmAuditTime = HPUnsignedNumToVar(New String(sQDBIInt.PatAmAuditTime), 0)
                        End With
                    Case Else
                        ' The HP path parses into the shared HP staging value, in the same way as
                        ' the QDBI case.
                        sHPInt = sHPInt.FromString(str)
                        With retStruct
                            ' HP text fields need only HPStrToVBStr, since they were written at
                            ' their final widths.
                            .PatAmDist = HPStrToVBStr(New String(sHPInt.PatAmDist))
                            .PatAmCode = HPStrToVBStr(New String(sHPInt.PatAmCode))
                            .PatAmName = HPStrToVBStr(New String(sHPInt.PatAmName))
                            .PatAmAbbr = HPStrToVBStr(New String(sHPInt.PatAmAbbr))
                            .PatAmAuditId = HPStrToVBStr(New String(sHPInt.PatAmAuditId))
                            .PatAmAuditDate = COMPToVBDate(New String(sHPInt.PatAmAuditDate))
                            .PatAmAuditTime = COMPToVar(New String(sHPInt.PatAmAuditTime), 0)
                        End With
                End Select
                ' The result is returned as a value copy. Later changes to the shared staging
                ' fields do not reach it.
                Return retStruct
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                    & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                    )
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                    & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                    )
            End Try

        End Function

#End Region

#Region " Interface for IMasterfileRetriever"

        'Interface IMasterfileRetriever
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' obj is not read. The receiver's own fields are what get serialized.
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' The receiver is unchanged. The parsed record comes back as a fresh structure, boxed
            ' to the interface type.
            Return FromString(str, DataFormatString)
        End Function

#End Region

#Region "Internal structures and conversion from string to hp and visa versa"

        ''' <summary>
        ''' HP record layout, at one byte per char: district 0–1, code 2–9, name 10–39, abbreviation
        ''' 40–47, audit id 48–51, date 52–55, time 56–59, 60 bytes in all.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PatAmDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAmCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend PatAmName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAmAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PatAmAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PatAmAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PatAmAuditTime() As Char


            'Convert the structure to a string.
            Friend Function AsString() As String
                Try
                    ' SizeOf is taken from the SizeConst attributes, so it gives 60 even before
                    ' any array has been assigned.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim buffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' With ANSI marshaling, each Char is written as one byte at its field's
                        ' offset.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, buffer, 0, size)
                    Finally
                        ' The unmanaged block is freed in Finally, even when the copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the returned string is exactly 60 long.
                    Return ByteArrayToString(buffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                End Try
            End Function

            'Convert the string back to a structure
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies str as ANSI bytes plus a terminating null.
                    ' StringToHGlobalAnsi copies str as ANSI bytes plus a terminating null.
                    ' PtrToStructure then reads SizeOf bytes from that block, so a shorter str is
                    ' first padded with spaces to 60 characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim myA As HPStruct
                    ' PtrToStructure reads exactly SizeOf bytes from the block and splits them
                    ' into the arrays by offset. For example, bytes 10–39 become the name.
                    myA = DirectCast(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return myA
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                End Try
            End Function

            ''' <summary>
            ''' Builds the record text by passing each byte through Chr, which maps it via the
            ''' current ANSI code page. The output length therefore always equals the input byte
            ''' count.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim myLen As Integer
                    myLen = Marshal.SizeOf(sHPInt)
                    ' A Nothing array produces a blank string of the staging structure's marshaled
                    ' length, not an empty one.
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), myLen)
                    Else
                        Dim buff As New System.Text.StringBuilder()
                        For Each [bytE] As Byte In byteArray
                            buff.Append(Chr([bytE]))
                        Next
                        ByteArrayToString = buff.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                End Try
            End Function

            'Convert the string back to a bytearray
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding yields two bytes per character, so 60 characters give 120
                    ' bytes. That is twice the one-byte-per-char mapping used by
                    ' ByteArrayToString.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI record layout: district 0–2, code 3–10, name 11–40, abbreviation 41–48, audit id
        ''' 49–56, date 57–64, time 65–72, 73 bytes in all.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PatAmDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAmCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend PatAmName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAmAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAmAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAmAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatAmAuditTime() As Char


            'Convert the struture to a string
            Friend Function AsString() As String
                Try
                    ' As in HPStruct, the size comes from the SizeConst attributes: 3+8+30+8+8+8+8
                    ' = 73.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim buffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, buffer, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The resulting string has one character per marshaled byte, so its length is
                    ' 73.
                    Return ByteArrayToString(buffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                End Try
            End Function

            'Convert the string back to a structure
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' As in HPStruct, PtrToStructure reads SizeOf bytes from the ANSI copy, so a
                    ' shorter str is first padded with spaces to 73 characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim myA As QDBIStruct
                    ' The fields are sliced by offset from the padded ANSI copy. For example,
                    ' characters 49–56 become the audit id.
                    myA = DirectCast(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return myA
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                End Try
            End Function

            'Convert the byte array to a string
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim myLen As Integer
                    ' Here the blank fallback length is the QDBI size, so a Nothing array yields
                    ' 73 spaces.
                    myLen = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), myLen)
                    Else
                        Dim buff As New System.Text.StringBuilder()
                        For Each [bytE] As Byte In byteArray
                            buff.Append(Chr([bytE]))
                        Next
                        ByteArrayToString = buff.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                End Try
            End Function

            'Convert the string back to a bytearray
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' As in HPStruct, this produces UTF-16 bytes, two for each character.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ASSIGN_MASTER.  message>" _
                        & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString _
                        )
                End Try
            End Function

        End Structure

#End Region

    End Structure


    Partial Public Structure M_BARG_UNIT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag is an untyped slot left for callers. The parameterized constructor sets it to a
        ''' fresh Object.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' A structure's default value leaves Tag and ExtraData Nothing. Only this constructor
        ''' allocates them, and the argument itself is never read.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' ExtraData holds extra named values beyond the fixed fields. It exists only after
        ''' New(dummy) has run.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' These fields hold the record's decoded, trimmed values. AuditDate and AuditTime are
        ''' value types, so they never need the Nothing checks that the string fields get.
        ''' </summary>
        Public Dist As String
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public AuditId As String
        Public AuditDate As DateTime
        Public AuditTime As Integer
#Region "HP Data Structure  Conversion"

        ''' <summary>
        ''' These staging structures are Shared across all instances. New leaves their arrays
        ''' Nothing until a conversion assigns them, but SizeOf on them still gives the full layout
        ''' length.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

#End Region

    End Structure

End Class
