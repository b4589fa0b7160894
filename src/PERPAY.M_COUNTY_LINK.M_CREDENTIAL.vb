' Converts a credential record between its in-memory fields and fixed-width record strings in two
' layouts: one chosen by the format name "QDBI", and a default one used for any other name.
' M_CREDENTIAL.AsString pads or converts each field to a fixed width, copies it into a shared
' layout structure, then returns that structure's own string form. GetSize reports the marshalled
' size of the same layout. For M_COUNTY_LINK, the QDBI layout gets helpers that rebuild it from a
' string through unmanaged memory and convert between strings and byte arrays. Every helper shows
' a message box on failure, then throws an ApplicationException carrying the original message and
' stack trace as text.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    Partial Public Structure M_COUNTY_LINK
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        'Structure for QDBI File
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Returns a new value and uses Me only for its size and type. The string is copied
            ''' into unmanaged memory as ANSI text, right-padded with spaces to at least the
            ''' marshalled size so PtrToStructure has enough bytes to read. For a 40-byte layout, a
            ''' 10-character input gets 30 trailing spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim structSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A Nothing input is passed through unpadded instead of being padded.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    Dim structobj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType())
                    Dim struct As QDBIStruct = CType(structobj, QDBIStruct)
                    ' The buffer is freed only after PtrToStructure has finished copying out of it
                    ' into the managed value.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return struct
                Catch exc As Exception
                    ' The box blocks until it is dismissed, and only then is the wrapped exception
                    ' thrown. The original exception object is not attached to it, only its
                    ' message and stack trace as text.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_COUNTY_LINK.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_COUNTY_LINK.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds a string with one character per byte. A missing array gives an all-blank
            ''' string of the QDBI layout's size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim defaultsize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(PERPAY.M_COUNTY_LINK.sQDBIInt)
                    If byteArray Is Nothing Then
                        ' The result is as many spaces as the marshalled QDBI layout has bytes,
                        ' for example 40 spaces for a 40-byte layout.
                        Return New String(Space(1), defaultsize)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each onebyte As Byte In byteArray
                            ' Each byte becomes exactly one character through Chr, so the result
                            ' is as long as the array. For example, bytes 65 and 66 give "AB".
                            sb.Append(Chr(onebyte))
                        Next
                        Return sb.ToString
                    End If
                Catch exc As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_COUNTY_LINK.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_COUNTY_LINK.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian, two bytes per character, so
                    ' "AB" becomes the four bytes 65, 0, 66, 0.
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch exc As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_COUNTY_LINK.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_COUNTY_LINK.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                End Try
            End Function
        End Structure 'QDBIStruct

    End Structure 'M_COUNTY_LINK

    '****************************
    'Structure for File:CREDENTIAL
    Partial Public Structure M_CREDENTIAL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        '---------------
        'Declare Variables
        Public Tag As Object
        ''' <summary>
        ''' Tag and ExtraData are created only by the constructor below. A value made without it
        ''' leaves both Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public Kind As String
        Public Level As String
        ''' <summary>
        ''' Subject holds 18 values, which AsString writes to Subject_1 through Subject_18.
        ''' </summary>
        <ArraySizeAttribute(17)>
        Public Subject() As Integer
        Public AuditId As String
        ''' <summary>
        ''' AuditDate and AuditTime go through different converters in each layout, as AsString
        ''' shows.
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer
        '-------------
        'Declare Structures
        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' Both layout fields are single instances shared by every M_CREDENTIAL value. AsString
        ''' refills one of them on each call, and GetSize measures it.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is ignored; it is there because a structure cannot declare its own
        ''' parameterless constructor. A value created without calling it has Subject Nothing, so
        ''' AsString fails at Subject(0) and throws.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' Upper bound 17 gives indices 0 through 17, the 18 slots that AsString reads. A
            ' shorter array makes AsString throw.
            Subject = New Integer(17) {}
        End Sub

        '-------------
        'Declare Get size Function
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            'Default format is Hp data format
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' The format name is trimmed and upper-cased before the test, so " qdbi" selects
                ' this branch. Any other name, including an empty one, measures the default layout
                ' instead.
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch exc As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_CREDENTIAL.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_CREDENTIAL.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                End Try
            Else
                'Bring back the HP data
                Try
                    ' Marshal.SizeOf gives the unmanaged size of the default layout structure, not
                    ' of this managed M_CREDENTIAL value.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch exc As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_CREDENTIAL.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_CREDENTIAL.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                End Try
            End If
        End Function
        '-------------
        'Declare Public As String
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            'Default format is Hp data format
            Select Case Trim(UCase(DataFormatString))
                ' Uses the same trim and upper-case test as GetSize, so both pick the same layout
                ' for a given format name.
                Case "QDBI"
                    Try
                        ' Fills the shared instance in place and writes every field on each call,
                        ' so nothing from an earlier record survives. Two calls running at the
                        ' same time would share it.
                        With sQDBIInt
                            'Move Variables to Non-Dirty Fixed String Representation
                            If Not (Me.Code Is Nothing) Then
                                ' Each text field is padded to its fixed width, and Nothing
                                ' becomes all spaces. For example, Code "AB" goes in as "AB" plus
                                ' six spaces. The widths are Code 8, Name 30, NameAbbr 8, Kind 2
                                ' and Level 2.
                                .Code = VBStrToHPStr(Me.Code.PadRight(8), 8)
                            Else
                                .Code = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not (Me.Name Is Nothing) Then
                                .Name = VBStrToHPStr(Me.Name.PadRight(30), 30)
                            Else
                                .Name = VBStrToHPStr(Space(30), 30)
                            End If
                            If Not (Me.NameAbbr Is Nothing) Then
                                .NameAbbr = VBStrToHPStr(Me.NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not (Me.Kind Is Nothing) Then
                                .Kind = VBStrToHPStr(Me.Kind.PadRight(2), 2)
                            Else
                                .Kind = VBStrToHPStr(Space(2), 2)
                            End If
                            If Not (Me.Level Is Nothing) Then
                                .Level = VBStrToHPStr(Me.Level.PadRight(2), 2)
                            Else
                                .Level = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Subject(0) through Subject(17) map one-to-one onto Subject_1 through
                            ' Subject_18, so the array index is always one less than the field
                            ' suffix.
                            .Subject_1 = VarToHPUnsignedNum(CType(Me.Subject(0), Integer), 4, 0)
                            .Subject_2 = VarToHPUnsignedNum(CType(Me.Subject(1), Integer), 4, 0)
                            .Subject_3 = VarToHPUnsignedNum(CType(Me.Subject(2), Integer), 4, 0)
                            .Subject_4 = VarToHPUnsignedNum(CType(Me.Subject(3), Integer), 4, 0)
                            .Subject_5 = VarToHPUnsignedNum(CType(Me.Subject(4), Integer), 4, 0)
                            .Subject_6 = VarToHPUnsignedNum(CType(Me.Subject(5), Integer), 4, 0)
                            .Subject_7 = VarToHPUnsignedNum(CType(Me.Subject(6), Integer), 4, 0)
                            .Subject_8 = VarToHPUnsignedNum(CType(Me.Subject(7), Integer), 4, 0)
                            .Subject_9 = VarToHPUnsignedNum(CType(Me.Subject(8), Integer), 4, 0)
                            .Subject_10 = VarToHPUnsignedNum(CType(Me.Subject(9), Integer), 4, 0)
                            .Subject_11 = VarToHPUnsignedNum(CType(Me.Subject(10), Integer), 4, 0)
                            .Subject_12 = VarToHPUnsignedNum(CType(Me.Subject(11), Integer), 4, 0)
                            .Subject_13 = VarToHPUnsignedNum(CType(Me.Subject(12), Integer), 4, 0)
                            .Subject_14 = VarToHPUnsignedNum(CType(Me.Subject(13), Integer), 4, 0)
                            .Subject_15 = VarToHPUnsignedNum(CType(Me.Subject(14), Integer), 4, 0)
                            .Subject_16 = VarToHPUnsignedNum(CType(Me.Subject(15), Integer), 4, 0)
                            .Subject_17 = VarToHPUnsignedNum(CType(Me.Subject(16), Integer), 4, 0)
                            .Subject_18 = VarToHPUnsignedNum(CType(Me.Subject(17), Integer), 4, 0)
                            If Not (Me.AuditId Is Nothing) Then
                                ' AuditId is 8 wide in this layout but 4 in the default layout
                                ' below.
                                .AuditId = VBStrToHPStr(Me.AuditId.PadRight(8), 8)
                            Else
                                .AuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            ' Date and time use the unsigned-number converters here, while the
                            ' default layout uses the COMP converters.
                            .AuditDate = VBDateToHPUnsignedNum(Me.AuditDate)
                            .AuditTime = VarToHPUnsignedNum(Me.AuditTime, 8, 0)
                        End With
                        ' The returned text comes from the filled shared structure's own AsString,
                        ' not directly from the fields of Me.
                        Return sQDBIInt.AsString()
                    Catch exc As Exception
                        ' Any failure above ends here, such as a Subject array that is Nothing or
                        ' has fewer than 18 elements.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                    End Try
                ' Every format name other than QDBI lands here, including an empty one. Field
                ' order and text widths match the QDBI branch except for AuditId and the date and
                ' time converters, so a change to one field usually has to be made in both
                ' branches.
                Case Else
                    'Bring back the HP data
                    Try
                        With sHPInt
                            'Move Variables to Non-Dirty Fixed String Representation
                            If Not (Me.Code Is Nothing) Then
                                .Code = VBStrToHPStr(Me.Code.PadRight(8), 8)
                            Else
                                .Code = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not (Me.Name Is Nothing) Then
                                .Name = VBStrToHPStr(Me.Name.PadRight(30), 30)
                            Else
                                .Name = VBStrToHPStr(Space(30), 30)
                            End If
                            If Not (Me.NameAbbr Is Nothing) Then
                                .NameAbbr = VBStrToHPStr(Me.NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = VBStrToHPStr(Space(8), 8)
                            End If
                            If Not (Me.Kind Is Nothing) Then
                                .Kind = VBStrToHPStr(Me.Kind.PadRight(2), 2)
                            Else
                                .Kind = VBStrToHPStr(Space(2), 2)
                            End If
                            If Not (Me.Level Is Nothing) Then
                                .Level = VBStrToHPStr(Me.Level.PadRight(2), 2)
                            Else
                                .Level = VBStrToHPStr(Space(2), 2)
                            End If
                            .Subject_1 = VarToHPUnsignedNum(CType(Me.Subject(0), Integer), 4, 0)
                            .Subject_2 = VarToHPUnsignedNum(CType(Me.Subject(1), Integer), 4, 0)
                            .Subject_3 = VarToHPUnsignedNum(CType(Me.Subject(2), Integer), 4, 0)
                            .Subject_4 = VarToHPUnsignedNum(CType(Me.Subject(3), Integer), 4, 0)
                            .Subject_5 = VarToHPUnsignedNum(CType(Me.Subject(4), Integer), 4, 0)
                            .Subject_6 = VarToHPUnsignedNum(CType(Me.Subject(5), Integer), 4, 0)
                            .Subject_7 = VarToHPUnsignedNum(CType(Me.Subject(6), Integer), 4, 0)
                            .Subject_8 = VarToHPUnsignedNum(CType(Me.Subject(7), Integer), 4, 0)
                            .Subject_9 = VarToHPUnsignedNum(CType(Me.Subject(8), Integer), 4, 0)
                            .Subject_10 = VarToHPUnsignedNum(CType(Me.Subject(9), Integer), 4, 0)
                            .Subject_11 = VarToHPUnsignedNum(CType(Me.Subject(10), Integer), 4, 0)
                            .Subject_12 = VarToHPUnsignedNum(CType(Me.Subject(11), Integer), 4, 0)
                            .Subject_13 = VarToHPUnsignedNum(CType(Me.Subject(12), Integer), 4, 0)
                            .Subject_14 = VarToHPUnsignedNum(CType(Me.Subject(13), Integer), 4, 0)
                            .Subject_15 = VarToHPUnsignedNum(CType(Me.Subject(14), Integer), 4, 0)
                            .Subject_16 = VarToHPUnsignedNum(CType(Me.Subject(15), Integer), 4, 0)
                            .Subject_17 = VarToHPUnsignedNum(CType(Me.Subject(16), Integer), 4, 0)
                            .Subject_18 = VarToHPUnsignedNum(CType(Me.Subject(17), Integer), 4, 0)
                            If Not (Me.AuditId Is Nothing) Then
                                ' Only 4 characters in this layout, so "AB" becomes "AB" plus two
                                ' spaces, and Nothing becomes four spaces.
                                .AuditId = VBStrToHPStr(Me.AuditId.PadRight(4), 4)
                            Else
                                .AuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            ' COMP converters replace the unsigned-number ones used for the same
                            ' two fields in the QDBI branch.
                            .AuditDate = VBDateToCOMP(Me.AuditDate)
                            .AuditTime = VarToCOMP(Me.AuditTime, 8, 0)
                        End With
                        ' Returns the default layout's own string form of the structure just
                        ' filled.
                        Return sHPInt.AsString()
                    Catch exc As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                    End Try
            End Select
        End Function


    End Structure 'M_CREDENTIAL

End Class
