' Maps record values to and from fixed-length character images in two layouts: a 62-character QDBI
' form and a 46-character compact form. TXLATRSO.AsString converts each field with the library
' converters into a private marshalled layout structure, copies that structure's unmanaged bytes
' out and turns each byte into one character. FromString runs the same path backwards and builds a
' new TXLATRSO. ObjectToString and StringToObject only forward to these two methods. A string must
' be read with the same format string that wrote it, because the two layouts place the fields at
' different offsets. TXLOC36 holds its own fields, allocates its four arrays in its constructor
' and reports the size of either layout through GetSize.
Imports System
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


    Partial Public Structure TXLATRSO
        Implements IMasterfileRetriever

#Region "Utility Methods"

        ''' <summary>
        ''' Picks the layout from DataFormatString. " qdbi " trims and upper-cases to "QDBI" and
        ''' selects the 62-character form. Every other value, including an empty string, takes the
        ''' compact branch. The fields are written into the layout structure, and that structure's
        ''' AsString produces the result.
        ''' </summary>
        Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"      'Build a version of this data in physical image format in QDBI form, before returning the string
                    Try
                        ' All six fields of sQDBIInt are assigned before its AsString is called,
                        ' so values left in it by an earlier FromString or AsString never reach
                        ' the output.
                        With sQDBIInt
                            ' Dates use VBDateToHPUnsignedNum here but VBDateToCOMP in the compact
                            ' branch. FromString applies the matching reverse converter for each
                            ' branch.
                            .TxlatrsoEffDate = VBDateToHPUnsignedNum(TxlatrsoEffDate)
                            .TxlatrsoAuditDate = VBDateToHPUnsignedNum(TxlatrsoAuditDate)
                            ' A Nothing id becomes eight spaces. A non-null one is padded on the
                            ' right, so "AB" reaches VBStrToHPStr as "AB" followed by six spaces.
                            If TxlatrsoAuditId IsNot Nothing Then
                                .TxlatrsoAuditId = VBStrToHPStr(TxlatrsoAuditId.PadRight(8), 8)
                            Else
                                .TxlatrsoAuditId = VBStrToHPStr(Space(8), 8)

                            End If
                            ' The comment has the same 30-character width in both layouts, and a
                            ' Nothing comment becomes 30 spaces.
                            If TxlatrsoComment IsNot Nothing Then
                                .TxlatrsoComment = VBStrToHPStr(TxlatrsoComment.PadRight(30), 30)
                            Else
                                .TxlatrsoComment = VBStrToHPStr(Space(30), 30)

                            End If
                            ' Both rates are passed the same 0 and 4 arguments, and FromString
                            ' passes 4 back to HPUnsignedNumToVar when reading them.
                            .TxlatrsoEeRate = VarToHPUnsignedNum(TxlatrsoEeRate, 0, 4)
                            .TxlatrsoErRate = VarToHPUnsignedNum(TxlatrsoErRate, 0, 4)
                            Return .AsString
                        End With

                    Catch e As Exception
                        ' The user sees a message box before the exception is rethrown. The new
                        ' ApplicationException carries only the text of the original message and
                        ' stack trace, not the original exception. An error raised inside the
                        ' layout structure's AsString arrives here already wrapped, so it shows a
                        ' second box and is wrapped again.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    End Try
                ' Any format other than QDBI, including Nothing, which Select Case compares as an
                ' empty string, is written in the compact 46-character layout.
                Case Else             'Build a version of this data in physical image format in most compact form, before returning the string
                    Try
                        With sHPInt
                            .TxlatrsoEffDate = VBDateToCOMP(TxlatrsoEffDate)
                            .TxlatrsoAuditDate = VBDateToCOMP(TxlatrsoAuditDate)
                            If TxlatrsoAuditId IsNot Nothing Then
                                ' The compact layout holds the id in four characters rather than
                                ' eight, so "AB" is padded to "AB" followed by two spaces.
                                .TxlatrsoAuditId = VBStrToHPStr(TxlatrsoAuditId.PadRight(4), 4)
                            Else
                                .TxlatrsoAuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            If TxlatrsoComment IsNot Nothing Then
                                .TxlatrsoComment = VBStrToHPStr(TxlatrsoComment.PadRight(30), 30)
                            Else
                                .TxlatrsoComment = VBStrToHPStr(Space(30), 30)
                            End If
                            ' Rates go through VarToCOMP here, and FromString reads them back with
                            ' COMPToVar and the same 4.
                            .TxlatrsoEeRate = VarToCOMP(TxlatrsoEeRate, 0, 4)
                            .TxlatrsoErRate = VarToCOMP(TxlatrsoErRate, 0, 4)
                            Return .AsString
                        End With

                    Catch e As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Builds and returns a new TXLATRSO from str. The value it is called on keeps its own
        ''' fields. The format string is trimmed and upper-cased exactly as in AsString, so both
        ''' methods choose the same branch for the same argument.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXLATRSO
            Try
                Dim t As New TXLATRSO(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"      'Read the data from its physical image format in QDBI form
                        ' The parsed layout is stored back in sQDBIInt, and each field is then
                        ' converted from it into t.
                        sQDBIInt = sQDBIInt.FromString(str)
                        t.TxlatrsoEffDate = HPUnsignedNumToVBDate(sQDBIInt.TxlatrsoEffDate)
                        t.TxlatrsoAuditDate = HPUnsignedNumToVBDate(sQDBIInt.TxlatrsoAuditDate)
                        t.TxlatrsoAuditId = HPStrToVBStr(sQDBIInt.TxlatrsoAuditId)
                        t.TxlatrsoComment = HPStrToVBStr(sQDBIInt.TxlatrsoComment)
                        t.TxlatrsoEeRate = HPUnsignedNumToVar(sQDBIInt.TxlatrsoEeRate, 4)
                        t.TxlatrsoErRate = HPUnsignedNumToVar(sQDBIInt.TxlatrsoErRate, 4)
                    Case Else
                        ' The compact layout is parsed into sHPInt and its fields are converted
                        ' with the COMP readers, which mirror the writers in the compact branch of
                        ' AsString.
                        sHPInt = sHPInt.FromString(str)
                        t.TxlatrsoEffDate = COMPToVBDate(sHPInt.TxlatrsoEffDate)
                        t.TxlatrsoAuditDate = COMPToVBDate(sHPInt.TxlatrsoAuditDate)
                        t.TxlatrsoAuditId = HPStrToVBStr(sHPInt.TxlatrsoAuditId)
                        t.TxlatrsoComment = HPStrToVBStr(sHPInt.TxlatrsoComment)
                        t.TxlatrsoEeRate = COMPToVar(sHPInt.TxlatrsoEeRate, 4)
                        t.TxlatrsoErRate = COMPToVar(sHPInt.TxlatrsoErRate, 4)

                End Select
                ' A format that differs from the one used to write str makes the fields read from
                ' the wrong offsets. For example, reading a QDBI string in the compact form puts
                ' the first four characters of the eight-character QDBI effective date into
                ' TxlatrsoEffDate.
                Return t

            Catch e As Exception
                ' As in AsString, a failure is shown in a message box and rethrown as an
                ' ApplicationException that holds only the original text.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used. The result is always this value's own AsString for the
        ''' given format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new TXLATRSO built by FromString, boxed as IMasterfileRetriever, and leaves
        ''' the current value unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
#End Region

#Region "Access MPE"
        '**********************************************************************************************
        '*Internal HP Struture that reflects the MPE version of a Structure
        '**********************************************************************************************
        Private Structure HPStruct
            ''' <summary>
            ''' Field order and the SizeConst values fix the offsets. The effective date sits at 0,
            ''' the audit date at 4, the audit id at 8, the comment at 12, EeRate at 42 and ErRate
            ''' at 44, giving 46 characters in all.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlatrsoEffDate() As Char         ' (8=QDBI 4=COMP) Txlatrso - Effdate
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlatrsoAuditDate() As Char       ' (8=QDBI 4=COMP) Txlatrso - Auditdate
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlatrsoAuditId() As Char         ' (8=QDBI 4=COMP) Txlatrso - Auditid
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxlatrsoComment() As Char        ' (30=QDBI 30=COMP) Txlatrso - Comment
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxlatrsoEeRate() As Char          ' (4=QDBI 2=COMP) Txlatrso - Eerate
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxlatrsoErRate() As Char          ' (4=QDBI 2=COMP) Txlatrso - Errate

            ''' <summary>
            ''' Marshals this structure into unmanaged memory, copies the bytes into arr and
            ''' converts them one byte to one character. The Finally block releases the buffer even
            ''' when the copy fails.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' SizeOf takes the unmanaged size from the MarshalAs sizes, not from the
                    ' lengths of the Char arrays the fields currently hold.
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(structSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, structSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Copies str into unmanaged memory as ANSI bytes and marshals the first SizeOf bytes
            ''' back into a new HPStruct. Characters beyond that length are never read, so a
            ''' 50-character string contributes only its first 46.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes the string as ANSI bytes followed by a
                    ' terminating zero, and PtrToStructure then reads SizeOf bytes from that
                    ' buffer. A shorter str is therefore first padded with spaces to 46
                    ' characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    Dim sHP As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return sHP
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Each byte becomes exactly one character through Chr, so a 46-byte array gives a
            ''' 46-character string. Bytes 0 to 127 map to the matching ASCII characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields a blank string as long as the sHPInt layout rather
                    ' than an empty string.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), structSize)
                    End If

                    Dim strBuilder As New StringBuilder
                    Dim b As Byte
                    For Each b In byteArray
                        strBuilder.Append(Chr(b))
                    Next
                    Return strBuilder.ToString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding gives two bytes per character, so "AB" becomes the four bytes 41 00
            ''' 42 00. This differs from the one byte per character that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function
        End Structure

#End Region

#Region "Access QDBI"

        '**********************************************************************************************
        '*Internal HP Struture that reflects the QDBI version of a Structure
        '**********************************************************************************************
        Private Structure QDBIStruct
            ''' <summary>
            ''' Field order and the SizeConst values fix the offsets. The effective date sits at 0,
            ''' the audit date at 8, the audit id at 16, the comment at 24, EeRate at 54 and ErRate
            ''' at 58, giving 62 characters in all.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxlatrsoEffDate() As Char         ' (8=QDBI 4=COMP) Txlatrso - Effdate
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxlatrsoAuditDate() As Char       ' (8=QDBI 4=COMP) Txlatrso - Auditdate
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxlatrsoAuditId() As Char         ' (8=QDBI 4=COMP) Txlatrso - Auditid
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxlatrsoComment() As Char        ' (30=QDBI 30=COMP) Txlatrso - Comment
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlatrsoEeRate() As Char          ' (4=QDBI 2=COMP) Txlatrso - Eerate
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlatrsoErRate() As Char          ' (4=QDBI 2=COMP) Txlatrso - Errate

            ''' <summary>
            ''' Follows the same marshal-and-copy path as HPStruct.AsString, producing one character
            ''' per byte of this larger layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(structSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, structSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Works like HPStruct.FromString but reads the first 62 ANSI bytes of str into a new
            ''' QDBIStruct. Longer input is ignored past that point.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    ' A shorter str is first padded with spaces to the 62 characters of
                    ' this layout.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    Dim sQDBI As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return sQDBI
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Uses the same byte-to-character conversion as in HPStruct, except that the blank
            ''' result for a Nothing array is sized from sQDBIInt's layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), structSize)
                    End If

                    Dim strBuilder As New StringBuilder
                    Dim b As Byte
                    For Each b In byteArray
                        strBuilder.Append(Chr(b))
                    Next
                    Return strBuilder.ToString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Also produces UTF-16 bytes, two per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXLATRSO.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function
        End Structure
#End Region

    End Structure

    Partial Public Structure TXLOC36
        Implements IMasterfileRetriever

        Dim Tag As Object
        Dim ExtraData As Dictionary(Of String, Object)
        Dim IsDirty As Boolean
        Dim Txloc36EffDate As Date
        Dim Txloc36AuditDate As Date
        Dim Txloc36AuditId As String
        Dim Txloc36Comment As String
        Dim Txloc36SupRate As Double
        Dim Txloc36Whallow As Double
        ''' <summary>
        ''' These four arrays are allocated only by the String constructor. A TXLOC36 created
        ''' through the structure's default parameterless form leaves them, Tag and ExtraData as
        ''' Nothing.
        ''' </summary>
        <ArraySize(9)> Dim Txloc36W4Cc() As String
        <ArraySize(9)> Dim Txloc36W4Name() As String
        <ArraySize(9)> Dim Txloc36TaxPct() As Object
        <ArraySize(9)> Dim Txloc36TaxRule() As String
        ''' <summary>
        ''' GetSize uses these two values only for their layout types, because Marshal.SizeOf
        ''' depends on the type's marshalling sizes and not on field contents.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

#Region "Utility Methods"

        ''' <summary>
        ''' The dummy argument is never read. Passing any value, including Nothing, selects this
        ''' constructor instead of the zero-filling default, so Tag, ExtraData and the arrays are
        ''' allocated.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with an upper bound of 9 gives ten elements, indexes 0 through 9, each
            ' initially Nothing.
            ReDim Txloc36W4Cc(9)
            ReDim Txloc36W4Name(9)
            ReDim Txloc36TaxPct(9)
            ReDim Txloc36TaxRule(9)
        End Sub

        ''' <summary>
        ''' Matches "QDBI" after the same trimming and upper-casing that AsString applies, so
        ''' "qdbi" here reports the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The format string is trimmed and upper-cased as in AsString, so " Qdbi " returns the
            ' QDBI size.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' Returns the size of the QDBI layout type held in sQDBIInt.
                        Return Marshal.SizeOf(sQDBIInt)
                    Catch e As Exception
                        MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXLOC36.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                        Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXLOC36.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    End Try
                ' Nothing, an empty string or any text other than QDBI falls through to the
                ' compact layout size.
                Case Else
                    Try
                        Return Marshal.SizeOf(sHPInt)
                    Catch e As Exception
                        MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXLOC36.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                        Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXLOC36.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString())
                    End Try
            End Select
        End Function
#End Region

    End Structure

End Class
