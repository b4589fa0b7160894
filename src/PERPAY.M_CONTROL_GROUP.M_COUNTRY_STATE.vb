' Converts PERPAY records between their public .NET fields and fixed-width text strings in two
' layouts: QDBI, chosen when the trimmed, upper-cased format name is "QDBI", and a 54-character HP
' layout for every other format name. The public AsString fills a Shared scratch structure field
' by field through QSSHPNET conversions, and that structure's own AsString copies it through
' unmanaged memory and reads the bytes back as one character per byte. FromString runs the reverse
' path: the text is copied to unmanaged memory as ANSI bytes and read into a new scratch structure
' by PtrToStructure, and each slot is converted into a new record. The Shared structures sHPInt
' and sQDBIInt are overwritten by each conversion, and ObjectToString and StringToObject simply
' forward to AsString and FromString. Each failure shows a message box and then throws an
' ApplicationException carrying the type names, message and stack trace.
Option Strict Off
Option Explicit On


Imports System.Text
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY

    Partial Public Structure M_CONTROL_GROUP
        Implements TELTANORNetBase.IMasterfileRetriever
        'the Implements line tells the compiler that this class implements the IMasterFileRetriever interface

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Encodes str as UTF-16 at two bytes per character, so "AB" gives four bytes; a
            ''' Nothing str makes GetBytes throw, and that lands in the Catch below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Return System.Text.UnicodeEncoding.Unicode.GetBytes(str)
                Catch ex As Exception
                ' The user sees the failure text in a dialog before it is rethrown, so the call
                ' does not return until the dialog is closed.
                MsgBox("Error in StringToByteArray.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_CONTROL_GROUP).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The rethrown ApplicationException carries only the text built here, naming
                ' PERPAY, M_CONTROL_GROUP, the original message and its stack trace.
                Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_CONTROL_GROUP).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        '-- define the "database internal" structures for record 
        '-- DBI structure for QDBI 
        Private Structure QDBIStruct

            ''' <summary>
            ''' Fields are one-byte characters with no gaps: McgDiNo at offsets 0 to 2, McgGroup 3
            ''' to 6, McgName 7 to 36, McgNameAbbr 37 to 44, then the three audit fields at 45, 53
            ''' and 61, eight characters each, 69 bytes in all.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
            Friend McgDiNo() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend McgGroup() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend McgName() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McgNameAbbr() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McgAuditId() As Char

            ''' <summary>
            ''' McgAuditDate and McgAuditTime are stored as eight characters of text, the same width
            ''' as McgAuditId.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McgAuditDate() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McgAuditTime() As Char


            ''' <summary>
            ''' Turns the structure into a string with exactly one character per marshalled byte, 69
            ''' for this layout, by copying it through a temporary unmanaged buffer.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    'this sub-procedure takes the internal structure and turns it into a fixed length string
                    Dim lQDBILen As Integer
                    ' The length comes from the marshalled layout and not from the managed arrays,
                    ' so it is 69 whatever the arrays currently hold.
                    lQDBILen = System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(Me)
                    'convert the structure to a character array
                    Dim byQDBI(System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(Me) - 1) As Byte
                    ' The unmanaged block is released in the Finally below even when
                    ' StructureToPtr or Copy throws.
                    Dim ptrQDBI As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lQDBILen)
                    Try
                        ' StructureToPtr writes each Char array as single ANSI bytes in
                        ' declaration order, which is what gives the record its fixed column
                        ' positions.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrQDBI, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptrQDBI, byQDBI, 0, lQDBILen)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrQDBI)
                    End Try

                    ' ByteArrayToString maps each byte back to one character, so the result length
                    ' equals lQDBILen and FromString can read it straight back.
                    AsString = ByteArrayToString(byQDBI)

                Catch ex As Exception
                MsgBox("Error in Internal AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_CONTROL_GROUP).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_CONTROL_GROUP).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns a new structure parsed from str; Me supplies only the type and size and is
            ''' left as it was, so callers must use the return value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try
                    Dim lQDBILen As Integer
                    lQDBILen = System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(Me)
                    ' StringToHGlobalAnsi copies the string as one byte per char plus a
                    ' terminating null. PtrToStructure then reads SizeOf(QDBIStruct) bytes, 69
                    ' here, so a shorter input is first padded with spaces to 69 characters.
                    Dim strptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(System.Runtime.InteropServices.Marshal.SizeOf(Me))))
                    ' PtrToStructure reads exactly SizeOf bytes, so characters past position 69 in
                    ' a longer input are ignored; [GetType]() names QDBIStruct as the target type.
                    Dim qdbi As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(strptr, [GetType]()), QDBIStruct)
                    ' The buffer from StringToHGlobalAnsi is no longer needed once PtrToStructure
                    ' has copied the bytes into qdbi's managed arrays.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(strptr)
                    Return qdbi

                Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_CONTROL_GROUP).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_CONTROL_GROUP).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Builds a string from bytes, one character per byte through Chr, so byte 65 becomes
            ''' "A"; when no array is given it falls back to a string of spaces as long as the QDBI
            ''' layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String

                Dim ByteArrayToStringRet As String = Nothing
                Try
                    Dim lLen As Integer
                    ' sQDBIInt is passed only to name the type; SizeOf reads the layout, not the
                    ' field values.
                    lLen = System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is a one-character string that Option Strict Off narrows to the
                        ' Char ' ', so this yields lLen spaces, 69 for this layout.
                        ByteArrayToStringRet = New String(Space(1), lLen)

                    Else
                        Dim results As New StringBuilder()

                        Dim b As Byte
                        ' Chr maps each code from 0 to 255 to a single character, so the string
                        ' length equals the array length.
                        For Each b In byteArray
                            results.Append(Chr(b))
                        Next b

                        ByteArrayToStringRet = results.ToString
                    End If

                Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_CONTROL_GROUP).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_CONTROL_GROUP).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                ' Reached only on success, since the Catch always throws.
                Return ByteArrayToStringRet

            End Function

            ''' <summary>
            ''' Same UTF-16 conversion as the HPStruct helper above; its two bytes per character
            ''' differ from the one-byte-per-character form that AsString and FromString use, so its
            ''' output is not a record string.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Return System.Text.UnicodeEncoding.Unicode.GetBytes(str)
                Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_CONTROL_GROUP).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_CONTROL_GROUP).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure


Partial Public Structure M_COUNTRY_STATE
    Implements TELTANORNetBase.IMasterfileRetriever
        'the Implements line tells the compiler that this class implements the IMasterFileRetriever interface

        'properties here are common to all classes; don't change them
        Public Tag As Object
        ''' <summary>
        ''' Tag and ExtraData are created only by the one-argument constructor; a record made with
        ''' New M_COUNTRY_STATE() or left at its default value has both set to Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        '-- define the elements of the record class here
        Public IsDirty As Boolean
        ''' <summary>
        ''' The sizes in these notes are the HP widths; in the QDBI layout AuditId, AuditDate and
        ''' AuditTime each take eight characters.
        ''' </summary>
        Public Code As String 'MV Type X, Size 2, 
        Public Name As String 'MV Type X, Size 30, 
        Public NameAbbr As String 'MV Type X, Size 8, 
        Public Kind As String 'MV Type X, Size 2, 
        Public AuditId As String 'MV Type X, Size 4, 
        ''' <summary>
        ''' AuditDate and AuditTime go through numeric conversions rather than the padded-text path
        ''' that the five string fields take.
        ''' </summary>
        Public AuditDate As Date 'MV Type D
        Public AuditTime As Integer 'MV Type I

        ''' <summary>
        ''' FromString builds every record through this constructor, passing Nothing, and the
        ''' argument's value is never read.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            'dummy forces the compiler to ask for the dummy argument, ensuring this sub can't be called without a pass through StringToObject
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshalled byte length of one record: 54 for the HP layout, and for QDBI the
        ''' sum of the QDBIStruct field widths.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' This trims and upper-cases before comparing with "QDBI", as AsString and FromString
            ' do, so "qdbi" or " QDBI" gets the QDBI size here as well as the QDBI layout there.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                MsgBox("Error in GetSizeQDBI.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any format string other than QDBI, including an empty one, selects the
                    ' 54-byte HP layout, matching the Else branches of AsString and FromString.
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                MsgBox("Error in GetSizeMPE.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeMPE.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' Writes the public fields into the Shared scratch structure for the chosen layout and
        ''' returns that structure's fixed-width text; this record's own fields are only read.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Normalising once here means "qdbi " and "QDBI" choose the same branch, while Nothing
            ' or any other text falls to the HP branch.
            Dim sFormat As String = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    ' sQDBIInt is Shared, so this overwrites whatever an earlier AsString or
                    ' FromString on any M_COUNTRY_STATE left in it.
                    With sQDBIInt
                        ' A Nothing field is written as blanks of the full width; otherwise
                        ' PadRight fills a short value up to the width, so Code "A" becomes "A ",
                        ' but it never shortens a longer value, which reaches VBStrToHPStr at full
                        ' length with the width passed alongside.
                        If Code IsNot Nothing Then
                            .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2)
                        Else
                            .Code = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Name IsNot Nothing Then
                            ' Name "Ohio" becomes "Ohio" followed by 26 spaces before conversion.
                            .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                        Else
                            .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Kind IsNot Nothing Then
                            .Kind = QSSHPNET.VBStrToHPStr(Kind.PadRight(2), 2)
                        Else
                            .Kind = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If AuditId IsNot Nothing Then
                            ' In the QDBI layout AuditId is padded to eight characters, the width
                            ' of QDBIStruct.AuditId, twice the four used in the HP branch.
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' QDBI uses the unsigned-number conversions for the date and time, where
                        ' the HP branch uses the COMP conversions; both pass 8 and 0 with
                        ' AuditTime.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                    End With
                    ' sQDBIInt.AsString does the marshalling; a failure there is caught again
                    ' here, so the user sees a second dialog and the outer message wraps the inner
                    ' one.
                    AsString = sQDBIInt.AsString()
                Catch ex As Exception
                MsgBox("Error in public AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in public AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP branch repeats the same field steps against sHPInt, whose slots are
                    ' 2, 30, 8, 2 and 4 characters, plus four each for the date and time.
                    With sHPInt
                        If Code IsNot Nothing Then
                            .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2)
                        Else
                            .Code = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Name IsNot Nothing Then
                            .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                        Else
                            .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Kind IsNot Nothing Then
                            .Kind = QSSHPNET.VBStrToHPStr(Kind.PadRight(2), 2)
                        Else
                            .Kind = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If AuditId IsNot Nothing Then
                            ' Padded to four here, not eight, because HPStruct.AuditId is four
                            ' characters wide.
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                    End With
                    ' HPStruct.AsString returns exactly 54 characters, one per marshalled byte.
                    AsString = sHPInt.AsString()
                Catch ex As Exception
                MsgBox("Error in public AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in public AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' Parses str in the chosen layout into the matching Shared scratch structure and copies
        ''' each slot into a new record; this instance's own fields are neither read nor changed,
        ''' and the result has IsDirty False.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_COUNTRY_STATE

            Try
                ' Passing Nothing selects the one-argument constructor, so the returned record
                ' gets a fresh Tag and an empty ExtraData.
                Dim rec As New M_COUNTRY_STATE(Nothing)
                Dim sFormat As String = Trim(UCase(DataFormatString))
                If sFormat = "QDBI" Then
                    ' The internal FromString returns a new structure, and this assignment stores
                    ' it, so sQDBIInt holds this parse until the next conversion.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' New String turns each Char array into text of exactly the slot width, two
                    ' characters for Code, before HPStrToVBStr converts it.
                    rec.Code = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
                    rec.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                    rec.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                    rec.Kind = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Kind))
                    rec.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    rec.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    ' CInt converts the result to Integer; a value outside the Integer range
                    ' raises an OverflowException, which the Catch below reports.
                    rec.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                Else
                    ' Any format other than QDBI reads str as the 54-character HP layout, and a
                    ' longer string is parsed from its first 54 characters only.
                    sHPInt = sHPInt.FromString(str)
                    rec.Code = QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
                    rec.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                    rec.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                    rec.Kind = QSSHPNET.HPStrToVBStr(New String(sHPInt.Kind))
                    rec.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                    rec.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                    ' The four-character COMP slot is turned back into a number and then into an
                    ' Integer, mirroring VarToCOMP in the public AsString.
                    rec.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                End If
                ' Assigning the function name sets the return value; the Catch always throws, so
                ' no caller gets a default record on failure.
                FromString = rec
            Catch ex As Exception
            MsgBox("Error in Public FromString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in Public FromString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' The obj argument is not used; the text always comes from this instance.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The new record is a structure, so it comes back boxed as IMasterfileRetriever and must
        ''' be cast to M_COUNTRY_STATE to reach its fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        '-- define the database internal structures for each datatype here
        Private Structure HPStruct
            ''' <summary>
            ''' HP offsets: Code 0 to 1, Name 2 to 31, NameAbbr 32 to 39, Kind 40 to 41, AuditId 42
            ''' to 45, AuditDate 46 to 49, AuditTime 50 to 53, giving the 54 bytes that GetSize
            ''' reports.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Code() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Kind() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId() As Char
            ''' <summary>
            ''' AuditDate and AuditTime hold four characters each, the output of the COMP
            ''' conversions in the public AsString.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime() As Char

            ''' <summary>
            ''' Same marshalling as the QDBI version: the structure is copied into a temporary
            ''' unmanaged block and read back byte for byte, giving a 54-character string.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    'this sub-procedure takes the internal structure and turns it into a fixed length string
                    Dim lHPLen As Integer
                    lHPLen = System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(Me)
                    'convert the structure to a character array
                    Dim byHP(System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(Me) - 1) As Byte
                    ' The block is released in the Finally below even when StructureToPtr or Copy
                    ' throws.
                    Dim ptrHP As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lHPLen)
                    Try
                        ' The public AsString assigns all seven arrays before calling this, so
                        ' every slot is written from record data.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrHP, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptrHP, byHP, 0, lHPLen)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrHP)
                    End Try

                    ' The result length equals lHPLen, which is what the internal FromString
                    ' expects to read back.
                    AsString = ByteArrayToString(byHP)

                Catch ex As Exception
                MsgBox("Error in Internal AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Called by the public FromString, which stores the returned structure in sHPInt
            ''' before reading its slots.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try
                    Dim lHPLen As Integer
                    lHPLen = System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(Me)
                    ' StringToHGlobalAnsi copies the string as ANSI bytes plus a terminating null.
                    ' PtrToStructure then reads SizeOf(HPStruct) bytes, 54 here, from that buffer.
                    ' A shorter input is therefore first padded with spaces to 54 characters. The
                    ' fields come back in a new structure and Me is not changed.
                    Dim strptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(System.Runtime.InteropServices.Marshal.SizeOf(Me))))
                    ' PtrToStructure reads only the first 54 bytes, so extra characters in a
                    ' longer input are dropped.
                    Dim hp As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(strptr, [GetType]()), HPStruct)
                    ' The buffer is no longer needed once PtrToStructure has copied the bytes into
                    ' hp's managed arrays.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(strptr)
                    Return hp

                Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' One character per byte through Chr; when no array is given it returns 54 spaces, the
            ''' HP record length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String

                Dim ByteArrayToStringRet As String = Nothing
                Try
                    Dim lLen As Integer
                    ' sHPInt only supplies the type; SizeOf does not read its field values.
                    lLen = System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is narrowed to the Char ' ' under Option Strict Off, giving
                        ' lLen spaces.
                        ByteArrayToStringRet = New String(Space(1), lLen)

                    Else
                        Dim results As New StringBuilder()

                        Dim b As Byte
                        For Each b In byteArray
                            results.Append(Chr(b))
                        Next b

                        ByteArrayToStringRet = results.ToString
                    End If

                Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                ' Reached only on success, since the Catch always throws.
                Return ByteArrayToStringRet

            End Function

            ''' <summary>
            ''' UTF-16 at two bytes per character, not the one-byte-per-character form used for
            ''' record strings.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Return System.Text.UnicodeEncoding.Unicode.GetBytes(str)
                Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(PERPAY).Name & " and structure>" & GetType(M_COUNTRY_STATE).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI offsets for this record: Code 0 to 1, Name 2 to 31, NameAbbr 32 to 39, Kind 40
            ''' to 41, then AuditId, AuditDate and AuditTime at 42, 50 and 58, eight characters
            ''' each, 66 bytes across these fields.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Code() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Kind() As Char
            ''' <summary>
            ''' The eight-character width matches the PadRight(8) applied to AuditId in the QDBI
            ''' branch of the public AsString.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime() As Char
        End Structure

        ''' <summary>
        ''' A single Shared scratch structure per layout serves every M_COUNTRY_STATE: AsString
        ''' fills it from a record and FromString fills it from text, so it holds the most recent
        ''' conversion in that layout.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        ''' <summary>
        ''' Holds the QDBI layout in both directions, the way sHPInt does for every other format
        ''' name.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct

    End Structure

End Class
