' Converts records between typed fields and fixed-width character strings in one of two layouts,
' QDBI or a default HP layout, chosen by a format string. Each layout is a nested structure of
' fixed-size Char arrays: FromString copies the text as ANSI into unmanaged memory and reads the
' structure from it, and AsString writes the structure out and turns each byte back into one
' character. TXMDRET keeps one shared instance per layout, which its AsString fills from the
' public fields and its FromString parses into before building a new record. Each failing step
' shows a message box and rethrows as ApplicationException.
Partial Public Class PERPAY


#Region "TXLOC36"


#Region "Record_Type_Methods"


    Partial Public Structure TXLOC36
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Builds a new HPStruct from fixed-width text and returns it without changing Me. Me
            ''' is used only to find the layout size and type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As TXLOC36.HPStruct

                Try
                    Dim tSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Nothing is passed through unpadded. PadRight never shortens, so a longer
                    ' string is copied whole and characters past the record width are simply never
                    ' read.
                    Dim tIntPtr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(tSize)))
                    ' PtrToStructure reads SizeOf(Me) bytes starting at the copied string, so a
                    ' shorter string was padded with spaces to one full record above.
                    Dim tStruct As TXLOC36.HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(tIntPtr, Me.GetType), TXLOC36.HPStruct)
                    ' This frees the unmanaged copy. It runs only after PtrToStructure succeeds.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(tIntPtr)

                    Return tStruct

                Catch ex As Exception
                    ' This is the error pattern used throughout: the user sees a message box
                    ' first, then the caller gets an ApplicationException. Its text carries the
                    ' original message and stack trace, but the original exception is not kept as
                    ' its inner exception.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXLOC36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXLOC36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into exactly one character, so the result is as long as the array.
            ''' Chr maps bytes above 127 through the current ANSI code page, which matches the ANSI
            ''' copy made by FromString.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    Dim tSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A missing array yields a blank record: as many spaces as the shared HP
                        ' layout is wide. That width is used only here.
                        Return New String(Space(1), tSize)
                    End If

                    Dim sb As New System.Text.StringBuilder()
                    For Each btmp As Byte In byteArray
                        sb.Append(Chr(btmp))
                    Next

                    Return sb.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXLOC36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXLOC36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding gives two bytes per character (UTF-16 little-endian), so the result
            ''' is twice the string's length, not one byte per record position.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Return (New System.Text.UnicodeEncoding()).GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXLOC36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXLOC36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' QDBI layout, with fields in declaration order. The SizeConst values add up to 366
        ''' characters, which is the record width when each Char marshals as one ANSI byte. Resizing
        ''' or reordering a field moves every later offset.
        ''' </summary>
        Private Structure QDBIStruct

            ''' <summary>
            ''' Occupies characters 0 to 7. The three following 8-, 8- and 30-character fields bring
            ''' the offset to 54.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Txloc36EffDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Txloc36AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Txloc36AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Txloc36Comment() As Char
            ''' <summary>
            ''' Characters 54 to 57. Txloc36Whallow then fills 58 to 65.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Txloc36SupRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend Txloc36Whallow() As Char
            ''' <summary>
            ''' Ten 2-character slots cover characters 66 to 85. For example, slot _3 occupies 70
            ''' and 71.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_10() As Char
            ''' <summary>
            ''' Ten 20-character slots cover characters 86 to 285. Slot _n starts at 86 + 20 × (n −
            ''' 1); slot _10 therefore starts at 266.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_10() As Char
            ''' <summary>
            ''' Ten 6-character slots cover characters 286 to 345.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txloc36TaxPct_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txloc36TaxPct_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txloc36TaxPct_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txloc36TaxPct_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txloc36TaxPct_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txloc36TaxPct_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txloc36TaxPct_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txloc36TaxPct_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txloc36TaxPct_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Txloc36TaxPct_10() As Char
            ''' <summary>
            ''' Ten 2-character slots cover characters 346 to 365, which ends the record at 366.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_10() As Char

            ''' <summary>
            ''' Serializes the current field values to one record-width string. It is the inverse of
            ''' FromString for text representable in the ANSI code page.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim tSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim tIntPtr As System.IntPtr = Nothing
                    ' The managed buffer is sized to the same SizeOf value as the unmanaged block,
                    ' so Copy moves the whole record and nothing more.
                    Dim tSer(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    tIntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(tSize)
                    Try
                        ' Marshals each Char array into its fixed slot in the unmanaged block,
                        ' using the offsets described above.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, tIntPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(tIntPtr, tSer, 0, tSize)
                    Finally
                        ' This is inside Finally, so the unmanaged block is released even when
                        ' marshalling throws. The outer handler then reports the error.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(tIntPtr)
                    End Try

                    ' Each marshalled byte becomes one character, giving a string as wide as the
                    ' layout.
                    AsString = ByteArrayToString(tSer)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXLOC36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXLOC36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses fixed-width text into a new QDBIStruct. Me supplies only the size and type,
            ''' and its own fields are left unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As TXLOC36.QDBIStruct

                Try
                    Dim tSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' With 366 characters per record, input "AB" becomes "AB" followed by 364
                    ' spaces. A 400-character input stays 400 characters, and only its first 366
                    ' are read.
                    Dim tIntPtr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(tSize)))
                    ' A shorter input was padded with spaces to SizeOf(Me) characters, because
                    ' that many bytes are read from the copied string.
                    Dim tStruct As TXLOC36.QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(tIntPtr, Me.GetType), TXLOC36.QDBIStruct)
                    ' Release the ANSI copy; the parsed structure no longer depends on it.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(tIntPtr)

                    Return tStruct

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXLOC36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXLOC36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    ' The shared QDBI instance supplies the record width, which is used only when
                    ' the array is Nothing.
                    Dim tSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), tSize)
                    End If

                    Dim sb As New System.Text.StringBuilder()
                    For Each btmp As Byte In byteArray
                        ' One character per byte keeps each field at the same position it had in
                        ' the byte buffer.
                        sb.Append(Chr(btmp))
                    Next

                    Return sb.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXLOC36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXLOC36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    ' Produces UTF-16 bytes, two per character. This is not the
                    ' one-byte-per-character form that ByteArrayToString reads back.
                    Return (New System.Text.UnicodeEncoding()).GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXLOC36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXLOC36.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
#End Region

#End Region

#Region "TXMDRET"

#Region "Record_Type_Methods"


    Partial Public Structure TXMDRET
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are set only by the String constructor. A TXMDRET created by default
        ''' leaves both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Nothing in these conversions sets or reads this flag. FromString returns records with it
        ''' False.
        ''' </summary>
        Public IsDirty As Boolean

        ''' <summary>
        ''' The typed values that AsString writes and FromString fills. Dates and rates are
        ''' converted to layout-specific encodings, and strings are padded to fixed widths.
        ''' </summary>
        Public TxmdretEffDate As Date
        Public TxmdretAuditDate As Date
        Public TxmdretAuditId As String
        Public TxmdretComment As String
        Public TxmdretEeRate As Double
        Public TxmdretErRate As Double

        ''' <summary>
        ''' These two are shared by every TXMDRET. Each AsString or FromString call overwrites the
        ''' instance for its format, so afterwards it holds the last record converted.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A structure cannot declare a parameterless constructor, so this overload takes an
        ''' argument it never reads. FromString calls it with Nothing to get a record whose Tag and
        ''' ExtraData exist.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Like AsString and FromString, this trims and upper-cases the text before comparing it.
        ''' "QDBI", "qdbi" or " QDBI" returns the QDBI size; any other value returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' A Nothing or blank format string does not equal "QDBI", so it falls to the HP
            ' branch.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' This is the width a QDBI string must have for FromString to read every
                        ' field without relying on padding.
                        Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    Catch ex As Exception
                        MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    Catch ex As Exception
                        MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Serializes this record by copying its fields into the shared layout instance for the
        ''' chosen format and asking that instance for its string. Any format text other than QDBI
        ''' (after trimming and upper-casing) uses the HP layout.
        ''' </summary>
        Public Overloads Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' QDBI dates use the unsigned-number encoding, whereas the HP branch
                            ' uses the COMP encoding. Text written in one format must be read back
                            ' with the same format string.
                            .TxmdretEffDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(TxmdretEffDate)     'DIFFERENT FORMAT TYPES CANNOT BE MIXED (DATE to QDBI)
                            .TxmdretAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(TxmdretAuditDate)     'DIFFERENT FORMAT TYPES CANNOT BE MIXED (DATE to QDBI)
                            If TxmdretAuditId IsNot Nothing Then
                                ' The QDBI audit id is 8 characters wide. "AB" is padded to "AB"
                                ' plus six spaces, and Nothing becomes eight spaces, so the field
                                ' is never left unset.
                                .TxmdretAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(TxmdretAuditId.PadRight(8), 8)
                            Else
                                .TxmdretAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If TxmdretComment IsNot Nothing Then
                                ' The comment field is 30 characters in both layouts. Nothing is
                                ' written as 30 spaces.
                                .TxmdretComment = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(TxmdretComment.PadRight(30), 30)
                            Else
                                .TxmdretComment = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' Both rates are passed the same extra arguments here and in the HP
                            ' branch. FromString reads them back with 4 as its matching argument.
                            .TxmdretEeRate = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(TxmdretEeRate, 0, 4)
                            .TxmdretErRate = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(TxmdretErRate, 0, 4)
                        End With
                        ' If the inner serialization fails, its own handler has already shown a
                        ' message box, so the user sees a second one from the handler below.
                        Return sQDBIInt.AsString()

                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        ' The HP branch fills the same fields, but uses COMP encodings and a
                        ' narrower audit id.
                        With sHPInt
                            .TxmdretEffDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(TxmdretEffDate)
                            .TxmdretAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(TxmdretAuditDate)
                            If TxmdretAuditId IsNot Nothing Then
                                ' The HP audit id is only 4 characters wide, against 8 in QDBI.
                                ' "AB" becomes "AB" plus two spaces.
                                .TxmdretAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(TxmdretAuditId.PadRight(4), 4)
                            Else
                                .TxmdretAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If TxmdretComment IsNot Nothing Then
                                .TxmdretComment = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(TxmdretComment.PadRight(30), 30)
                            Else
                                .TxmdretComment = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' COMP encoding for the rates, which COMPToVar in FromString decodes.
                            .TxmdretEeRate = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(TxmdretEeRate, 0, 4)
                            .TxmdretErRate = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(TxmdretErRate, 0, 4)
                        End With
                        ' After this returns, the shared HP instance still holds this record's
                        ' encoded values.
                        Return sHPInt.AsString()

                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Returns a new TXMDRET decoded from fixed-width text, leaving Me unchanged. It replaces
        ''' the shared layout instance for the chosen format with the parsed one and then decodes
        ''' each field from it.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXMDRET

            Try
                ' Uses the String constructor so the returned record has Tag and ExtraData
                ' created, unlike a default-initialized structure.
                Dim tmprecord As New TXMDRET(Nothing)

                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed structure replaces the shared QDBI instance, so its old
                        ' contents from earlier calls are gone.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With tmprecord
                            ' Each Char array is turned into a String before decoding. Dates here
                            ' use the unsigned-number form that the QDBI branch of AsString
                            ' writes.
                            .TxmdretEffDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.TxmdretEffDate))     'DIFFERENT FORMAT TYPES CANNOT BE MIXED (QDBI to DATE)
                            .TxmdretAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.TxmdretAuditDate))     'DIFFERENT FORMAT TYPES CANNOT BE MIXED (QDBI to DATE)
                            ' Strings are decoded from the same fixed-width slots that AsString
                            ' padded: 8 characters for the QDBI audit id and 30 for the comment.
                            .TxmdretAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxmdretAuditId))
                            .TxmdretComment = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxmdretComment))
                            ' The 4 here matches the last argument AsString passes when encoding
                            ' the rates.
                            .TxmdretEeRate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxmdretEeRate), 4)
                            .TxmdretErRate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxmdretErRate), 4)
                        End With
                    Case Else
                        ' Any format other than QDBI parses with the HP layout, whose audit id is
                        ' 4 characters wide.
                        sHPInt = sHPInt.FromString(str)
                        With tmprecord
                            ' COMP decoding mirrors VBDateToCOMP in AsString, so a record written
                            ' in the HP format reads back with the same dates.
                            .TxmdretEffDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.TxmdretEffDate))
                            .TxmdretAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.TxmdretAuditDate))
                            .TxmdretAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxmdretAuditId))
                            .TxmdretComment = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxmdretComment))
                            .TxmdretEeRate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxmdretEeRate), 4)
                            .TxmdretErRate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxmdretErRate), 4)
                        End With
                End Select
                ' A failure in the inner parse has already shown its own message box before the
                ' handler below shows another.
                Return tmprecord

            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXMDRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        'DO NOT MODIFY THE FOLLOWING TWO FUNCTIONS BY HAND--THEY ARE NEEDED TO IMPLEMENT LorroZo.TELTANORNetBase.IMasterfileRetriever
        Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' Delegates to AsString with the same format string, so both produce identical text
            ' for this record.
            Return Me.AsString(DataFormatString)
        End Function

        Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' The structure returned by FromString is boxed as the interface type, so the caller
            ' gets its own copy.
            Return Me.FromString(str, DataFormatString)
        End Function


    End Structure

#End Region

#End Region

End Class
