' Converts fixed-width records between .NET structures and strings that hold one character per
' byte. M_JOB_CODE's private QDBIStruct is a sequence of fixed-length char arrays. Its AsString
' marshals the whole structure into unmanaged memory and turns the bytes back into a string, and
' its FromString marshals such a string back into a structure. M_LANGUAGE keeps its data in
' ordinary .NET fields. Its AsString picks a layout by format name, fills a Shared layout instance
' field by field, then returns that layout's AsString, and GetSize reports the byte size of the
' same layouts. Every Catch shows a modal message box, then rethrows as an ApplicationException
' whose text carries the original message and stack trace.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY
#Region "Structures"

    Partial Public Structure M_JOB_CODE
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Fields marshal in declaration order, and each SizeConst fixes that field's width, so the
        ''' trailing byte-range comments double as the record map. Summing the widths gives 271: the
        ''' 247 covered by the commented ranges plus 8 each for AuditId, AuditDate and AuditTime.
        ''' Changing any SizeConst or field order shifts every later field and changes the record
        ''' length.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Before StructureToPtr, each array put in a ByValArray field must have exactly
            ''' SizeConst elements; the marshaler throws on a length mismatch.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend Dist() As Char '1-3 QDBI is binary, hence std num
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend Code() As Char '4-9 X(6)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
        Friend Name() As Char '10-39
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend NameAbbr() As Char '40-47
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend Category() As Char '48-51 X(4) 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend ReqCredential_1() As Char '52-59
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend ReqCredential_2() As Char '60-67
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend ReqCredential_3() As Char '68-75
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqSkill_1() As Char '76-79
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqSkill_2() As Char '80-83
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqSkill_3() As Char '84-87
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend ReqExperience_1() As Char '88-89  
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend ReqExperience_2() As Char '90-91
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend ReqExperience_3() As Char '92-93
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqExpYears_1() As Char '94-97
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqExpYears_2() As Char '98-101
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqExpYears_3() As Char '102-105
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend ReqDegree_1() As Char '106-107 X(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend ReqDegree_2() As Char '108-109 X(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend ReqDegree_3() As Char '110-111 X(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqSubject_1() As Char '112-115 X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqSubject_2() As Char '116-119 X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqSubject_3() As Char '120-123 X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqSubject_4() As Char '124-127 X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqSubject_5() As Char '128-131 X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqSubject_6() As Char '132-135 X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqProgGrad_1() As Char '136-139 X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqProgGrad_2() As Char '140-143 X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqProgGrad_3() As Char '144-147 X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqTest_1() As Char '148-151 X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqTest_2() As Char '152-155 X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqTest_3() As Char '156-159 X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqTest_4() As Char '160-163 X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqTest_5() As Char '164-167 X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqTest_6() As Char '168-171 X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqTestScore_1() As Char '172-175 9(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqTestScore_2() As Char '176-179 9(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqTestScore_3() As Char '180-183 9(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqTestScore_4() As Char '184-187 9(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqTestScore_5() As Char '188-191 9(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ReqTestScore_6() As Char '192-195 9(4)
            ''' <summary>
            ''' The 28 one-char fields fill positions 196-223 with one char apiece; only ReqRfu
            ''' after them is wider.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqCr_1() As Char '196-X flags
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqCr_2() As Char '197-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqCr_3() As Char '198-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqSk_1() As Char '199-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqSk_2() As Char '200-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqSk_3() As Char '201-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqEx_1() As Char '202-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqEx_2() As Char '203-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqEx_3() As Char '204-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqDt_1() As Char '205-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqDt_2() As Char '206-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqDt_3() As Char '207-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqSu_1() As Char '208-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqSu_2() As Char '209-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqSu_3() As Char '210-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqSu_4() As Char '211-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqSu_5() As Char '212-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqSu_6() As Char '213-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqPg_1() As Char '214-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqPg_2() As Char '215-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqPg_3() As Char '216-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqTs_1() As Char '217-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqTs_2() As Char '218-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqTs_3() As Char '219-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqTs_4() As Char '220-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqTs_5() As Char '221-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqTs_6() As Char '222-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ReqRf() As Char '223-X
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
        Friend ReqRfu() As Char '224-235 total; X(12)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend Eeo1() As Char '236-241
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend Eeo2() As Char '242-247
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend AuditDate() As Char '                 Num 9(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend AuditTime() As Char '                 Num 9(8)

            ''' <summary>
            ''' Produces the record as a string of the marshaled length, one char per byte, by way
            ''' of an unmanaged buffer.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf reports the unmanaged (marshaled) size, which here is the sum
                    ' of the SizeConst widths rather than the managed size of the array
                    ' references.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The array is sized by the same SizeOf call as size, so Copy fills it exactly
                    ' with no spare element.
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' Writes each char array into the buffer at its fixed offset, converting
                        ' chars to bytes as it goes.
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' Copies the whole marshaled record out of unmanaged memory into the
                        ' managed array.
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        ' The buffer is released in Finally, so it is freed whether or not
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString maps each byte to one char, so the result length equals
                    ' size.
                    AsString = ByteArrayToString(bytes)
                Catch ex As Exception
                    ' MsgBox blocks until the user dismisses it, so the rethrow below happens only
                    ' after that.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Only the message and stack trace text travel on; the caught exception is not
                    ' attached as InnerException.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reads a record back from str. The string is copied out as ANSI bytes, one per char,
            ''' and the structure is read from the start of that buffer. For that reason a shorter
            ''' str is first padded with spaces to the record length. Chars past the record length
            ''' are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts with the system ANSI code page and adds a
                    ' terminating zero byte. After padding, the buffer therefore holds at least
                    ' SizeOf bytes for PtrToStructure to read. For example, a 10-char str becomes
                    ' SizeOf chars, with the trailing fields all spaces.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' Me.GetType is QDBIStruct, so the bytes are laid out into a new QDBIStruct
                    ' whose fields each get SizeConst chars. The current instance is left
                    ' unchanged.
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    ' The buffer is freed only after PtrToStructure has copied everything into
                    ' managed arrays.
                    Marshal.FreeHGlobal(ptr)
                    FromString = result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns raw record bytes into a string that keeps one char per byte, the form AsString
            ''' returns.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The size is used only for the null case below, to produce a blank string of
                    ' full record length.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A null array yields size spaces, so callers still get a string of record
                        ' length.
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim s As String = ""
                    ' Chr maps each byte, 0-255, to one char; above 127 the char depends on the
                    ' current ANSI code page. The string grows by concatenation once per byte.
                    For Each b As Byte In byteArray
                        s &= Chr(b).ToString
                    Next
                    ByteArrayToString = s
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns the string's UTF-16 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding with its default constructor writes two little-endian bytes
                    ' per char and no byte-order mark, so a 5-char string gives 10 bytes. This is
                    ' not the one-byte-per-char form ByteArrayToString reads back. A null str
                    ' makes GetBytes throw, which the Catch below reports and rethrows.
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_JOB_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure M_LANGUAGE
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' An untyped slot for callers; nothing shown reads it.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Stays Nothing unless the String constructor runs, since a default-constructed structure
        ''' leaves reference fields null.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' The dummy argument is never read. It gives a way to construct the structure with Tag and
        ''' ExtraData already allocated.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' Zero-initializes every field first, so all strings start as Nothing, AuditDate as
            ' Date's default and AuditTime as 0.
            Me.New()

            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Nothing shown sets or clears this flag; AsString neither reads nor resets it.
        ''' </summary>
        Public IsDirty As Boolean

#Region "Basic Data "
        Public Dist As String
        Public Code As String
        Public Name As String
        Public NameAbbr As String

        Public AuditId As String
        ''' <summary>
        ''' Stored as a Date here. AsString converts it to the numeric form of whichever layout is
        ''' chosen.
        ''' </summary>
        Public AuditDate As Date
        ''' <summary>
        ''' Serialized as an eight-digit field with no decimals in both layouts (the 8, 0 arguments
        ''' in AsString).
        ''' </summary>
        Public AuditTime As Int32
#End Region


#Region "Procedures ' functions"

        ''' <summary>
        ''' Shared by every M_LANGUAGE value. AsString overwrites its fields on each non-QDBI call,
        ''' so it holds whatever the last call wrote.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        ''' <summary>
        ''' Shared buffer for the QDBI layout, filled by AsString and also used by GetSize to
        ''' measure the QDBI record length.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' Picks the record size for a format. The name is trimmed and upper-cased first, as in
        ''' AsString, so "qdbi" or " QDBI" returns the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            Dim i As Int32
            ' Any other value, including an empty or null name, takes the Else branch and returns
            ' the HP layout size. VB string comparison treats Nothing as an empty string.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    i = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_LANGUAGE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_LANGUAGE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Measures the marshaled size of the Shared HP instance; the field values do
                    ' not affect the result.
                    i = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_LANGUAGE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_LANGUAGE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return i
        End Function
        ''' <summary>
        ''' Fills the Shared buffer for the chosen layout from this value's fields, then returns
        ''' that buffer's AsString. The returned length therefore matches GetSize for the same
        ''' format name.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim dataFormat As String
            ' Normalizing here lets "qdbi", " QDBI" and "QDBI" all choose the same layout as
            ' GetSize.
            dataFormat = Trim(UCase(DataFormatString))

            ' Only an exact "QDBI" after trimming chooses this branch. Every other name builds the
            ' HP record in the Else branch.
            If dataFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        'Dist is binary
                        If Me.Dist IsNot Nothing Then
                            ' The value is right-padded to 3 and then passed through
                            ' QSSHPNET.InflateString instead of VBStrToHPStr. A null Dist is sent
                            ' as three spaces through the same call, so this field always goes
                            ' through the same conversion.
                            .Dist = CType(QSSHPNET.InflateString(Me.Dist.PadRight(3), 3, "0", False), Char())
                        Else
                            .Dist = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        'Code X(2)
                        If Me.Code IsNot Nothing Then
                            ' PadRight only lengthens, so a Code longer than 2 reaches
                            ' VBStrToHPStr at full length together with the width 2. A null Code
                            ' becomes two spaces.
                            .Code = CType(VBStrToHPStr(Me.Code.PadRight(2), 2), Char())
                        Else
                            .Code = CType(VBStrToHPStr(Space(2), 2), Char())
                        End If

                        'Name X(30)
                        If Me.Name IsNot Nothing Then
                            ' For example, "Spanish" (7 chars) becomes "Spanish" plus 23 spaces
                            ' before conversion, so a blank-padded field is written either way.
                            .Name = CType(VBStrToHPStr(Me.Name.PadRight(30), 30), Char())
                        Else
                            .Name = CType(VBStrToHPStr(Space(30), 30), Char())
                        End If
                        'NameAbbr X(8)
                        If Me.NameAbbr IsNot Nothing Then
                            .NameAbbr = CType(VBStrToHPStr(Me.NameAbbr.PadRight(8), 8), Char())
                        Else
                            .NameAbbr = CType(VBStrToHPStr(Space(8), 8), Char())
                        End If

                        'AuditId X(8)
                        If Me.AuditId IsNot Nothing Then
                            ' The QDBI branch gives AuditId 8 chars, while the HP branch below
                            ' gives it 4, so the same value can fit one layout and overrun the
                            ' other.
                            .AuditId = CType(VBStrToHPStr(Me.AuditId.PadRight(8), 8), Char())
                        Else
                            .AuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' In this branch the date and time go through the HP unsigned-number
                        ' converters, and the HP branch uses the COMP converters instead.
                        .AuditDate = CType(VBDateToHPUnsignedNum(Me.AuditDate), Char())
                        ' AuditTime is passed with width 8 and 0 decimals, matching the 8-char
                        ' audit fields.
                        .AuditTime = CType(VarToHPUnsignedNum(Me.AuditTime, 8, 0), Char())

                        ' Serializes the whole Shared buffer, so any field not assigned above
                        ' keeps its previous contents in the output.
                        AsString = sQDBIInt.AsString

                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Mirrors the QDBI branch, with three differences: Dist is 2 chars and goes
                    ' through VBStrToHPStr, AuditId is 4 chars, and the audit date and time use
                    ' the COMP converters.
                    With sHPInt
                        'Dist 
                        If Me.Dist IsNot Nothing Then
                            .Dist = CType(VBStrToHPStr(Me.Dist.PadRight(2), 2), Char())
                        Else
                            .Dist = CType(VBStrToHPStr(Space(2), 2), Char())
                        End If
                        'Code X(2)
                        If Me.Code IsNot Nothing Then
                            .Code = CType(VBStrToHPStr(Me.Code.PadRight(2), 2), Char())
                        Else
                            .Code = CType(VBStrToHPStr(Space(2), 2), Char())
                        End If

                        'Name X(30)
                        If Me.Name IsNot Nothing Then
                            .Name = CType(VBStrToHPStr(Me.Name.PadRight(30), 30), Char())
                        Else
                            .Name = CType(VBStrToHPStr(Space(30), 30), Char())
                        End If
                        'NameAbbr X(8)
                        If Me.NameAbbr IsNot Nothing Then
                            .NameAbbr = CType(VBStrToHPStr(Me.NameAbbr.PadRight(8), 8), Char())
                        Else
                            .NameAbbr = CType(VBStrToHPStr(Space(8), 8), Char())
                        End If

                        'AuditId X(4)
                        If Me.AuditId IsNot Nothing Then
                            ' A null AuditId becomes four spaces. A longer value is not cut by
                            ' PadRight and reaches VBStrToHPStr at full length with the width 4.
                            .AuditId = CType(VBStrToHPStr(Me.AuditId.PadRight(4), 4), Char())
                        Else
                            .AuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                        End If


                        ' VBDateToCOMP and VarToCOMP supply the two numeric audit fields in the HP
                        ' layout's form, in place of the unsigned-number converters used for QDBI.
                        .AuditDate = CType(VBDateToCOMP(Me.AuditDate), Char())
                        .AuditTime = CType(VarToCOMP(Me.AuditTime, 8, 0), Char())

                        ' The HP buffer is serialized by its own AsString, so the result length is
                        ' GetSize for any non-QDBI name.
                        AsString = sHPInt.AsString

                    End With
                Catch ex As Exception
                    ' Reports and rethrows exactly as the QDBI branch does, so a caller cannot
                    ' tell from the exception text which layout failed.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_LANGUAGE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If
        End Function
#End Region

    End Structure
#End Region
End Class
