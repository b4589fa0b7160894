' Converts a D_LABOR_HIST record between its in-memory fields and a fixed-width character record
' in one of two layouts: "QDBI", or the HP layout for any other format string. AsString encodes
' each field through QSSHPNET helpers into a layout structure. That structure marshals itself to
' bytes, and each byte becomes one character. FromString runs the reverse: it parses the string
' into the layout structure and decodes each field into a new record. ObjectToString and
' StringToObject expose these conversions through IMasterfileRetriever, and GetSize reports the
' record width for a format. The layout structures are held in shared fields, so every instance
' and every call reuses the same scratch values; the file also adds byte/string helpers to
' D_HW_DETAIL's QDBI layout.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared


Partial Public Class PERPAY

    Partial Public Structure D_HW_DETAIL
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Turns each byte into one character with Chr, so the result is exactly as long as the
            ''' array; for example, a 3-byte array gives a 3-character string. A Nothing array
            ''' instead yields spaces as long as the marshaled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iStructSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iStructSize)
                    End If
                    Dim builder As New StringBuilder
                    For Each by As Byte In byteArray
                        builder.Append(Chr(by))
                    Next
                    ByteArrayToString = builder.ToString()
                Catch ex As Exception
                    ' Every catch block in this file works the same way: it shows the message and
                    ' stack trace in a message box, then throws a new ApplicationException
                    ' carrying that same text. The caller therefore still sees the failure, but
                    ' only as text.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses UTF-16 (UnicodeEncoding), which gives two bytes per character, so this is not
            ''' the byte-for-character inverse of ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim eEncoding As New System.Text.UnicodeEncoding
                    Return eEncoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_HW_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
    End Structure

    Partial Public Structure D_LABOR_HIST
        Implements IMasterfileRetriever

        ''' <summary>
        ''' The conversion code neither reads nor writes Tag and ExtraData; FromString only gives
        ''' its result new, empty instances of them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' No method here changes IsDirty, so a record built by FromString starts with False.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' Any string field may be Nothing; AsString writes a Nothing string as spaces filling that
        ''' field's width in the chosen layout.
        ''' </summary>
        Public PlhDiSsn As String
        ''' <summary>
        ''' Only the HP layout carries PlhSsn0; a QDBI round trip leaves it at 0 in the result.
        ''' </summary>
        Public PlhSsn0 As Integer
        Public PlhSsn As Integer
        ''' <summary>
        ''' Only the HP branch of AsString writes PlhDiNo.
        ''' </summary>
        Public PlhDiNo As String
        Public PlhYrNo As String
        Public PlhPayType As String
        Public PlhAcctclass As String
        Public PlhHours As Double
        Public PlhDays As Double
        Public PlhGross As Double
        Public PlhAuditDate As DateTime
        Public PlhAuditTime As Integer
        Public PlhAuditId As String

        ''' <summary>
        ''' The argument is ignored. The constructor only allocates Tag and ExtraData, which stay
        ''' Nothing in an instance created without it.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' These two shared layout values are scratch space for every D_LABOR_HIST: each AsString
        ''' or FromString call overwrites what the previous call left in them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' The width comes from the marshaled layout, so changing any SizeConst in a layout changes
        ''' the value returned here.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' As in AsString and FromString, the format is trimmed and upper-cased before this
            ' comparison, so lower case or padded "QDBI" also matches. Any other value returns the
            ' HP layout size. At one byte per Char, that size is 2+1+9+2+2+4+40+6+6+6+4+4+4 = 90.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Fills the shared layout for the chosen format from this record's fields, one encoder
        ''' call per field, then returns the layout's serialized string. The record's own fields are
        ''' not changed.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Because the format is trimmed and upper-cased, " qdbi " selects the QDBI layout,
            ' while an empty or Nothing format falls through to the HP layout.
            Dim dfs As String = Trim(UCase(DataFormatString))
            If dfs = "QDBI" Then
                Try
                    ' Assignments through this With block change the shared sQDBIInt itself, which
                    ' is then serialized at the end of the block.
                    With sQDBIInt
                        If PlhDiSsn Is Nothing Then
                            ' In this layout the field is three characters wide, against two in
                            ' the HP layout; InflateString receives width 3 and fill "0".
                            .PlhDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        Else
                            .PlhDiSsn = QSSHPNET.InflateString(PlhDiSsn.PadRight(3), 3, "0", False)
                        End If
                        ' Encoded as an unsigned number of 9 digits with 0 decimals.
                        .PlhSsn = QSSHPNET.VarToHPUnsignedNum(PlhSsn, 9, 0)
                        If PlhYrNo Is Nothing Then
                            ' The QDBI year is four characters wide, converted with the "XXXX"
                            ' pattern; FromString reverses it with "XX".
                            .PlhYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        Else
                            .PlhYrNo = QSSHPNET.VBStrToQDBIYear(PlhYrNo.PadRight(4), "XXXX")
                        End If
                        If PlhPayType Is Nothing Then
                            ' PadRight only lengthens. For example, "RG" becomes "RG  " before
                            ' being written to the 4-character field, but a longer value reaches
                            ' VBStrToHPStr at full length.
                            .PlhPayType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        Else
                            .PlhPayType = QSSHPNET.VBStrToHPStr(PlhPayType.PadRight(4), 4)
                        End If
                        If PlhAcctclass Is Nothing Then
                            ' The QDBI account class is 50 characters wide, against 40 in the HP
                            ' layout.
                            .PlhAcctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        Else
                            .PlhAcctclass = QSSHPNET.VBStrToHPStr(PlhAcctclass.PadRight(50), 50)
                        End If
                        ' Hours, days and gross each use the signed QDBI encoder with 9 digits and
                        ' 2 decimals, matching the 2 decimals FromString decodes with.
                        .PlhHours = QSSHPNET.VarToQDBISignedNum(PlhHours, 9, 2)
                        .PlhDays = QSSHPNET.VarToQDBISignedNum(PlhDays, 9, 2)
                        .PlhGross = QSSHPNET.VarToQDBISignedNum(PlhGross, 9, 2)
                        .PlhAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PlhAuditDate)
                        ' The audit time is encoded as an unsigned number of 8 digits with 0
                        ' decimals.
                        .PlhAuditTime = QSSHPNET.VarToHPUnsignedNum(PlhAuditTime, 8, 0)
                        If PlhAuditId Is Nothing Then
                            .PlhAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        Else
                            ' The audit id is 8 characters wide here and 4 in the HP layout.
                            .PlhAuditId = QSSHPNET.VBStrToHPStr(PlhAuditId.PadRight(8), 8)
                        End If
                        ' Serializes the whole QDBI layout, including any member this branch did
                        ' not assign, which keeps its value from the previous call.
                        Return sQDBIInt.AsString()
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If PlhDiSsn Is Nothing Then
                            ' The HP branch writes all thirteen HPStruct members, so the string it
                            ' returns reflects only this record.
                            .PlhDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .PlhDiSsn = QSSHPNET.VBStrToHPStr(PlhDiSsn.PadRight(2), 2)
                        End If
                        ' PlhSsn0 gets a single unsigned digit; a 0 field value is still encoded
                        ' like any other digit.
                        .PlhSsn0 = QSSHPNET.VarToHPUnsignedNum(PlhSsn0, 1, 0)
                        .PlhSsn = QSSHPNET.VarToHPUnsignedNum(PlhSsn, 9, 0)
                        If PlhDiNo Is Nothing Then
                            .PlhDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .PlhDiNo = QSSHPNET.VBStrToHPStr(PlhDiNo.PadRight(2), 2)
                        End If
                        If PlhYrNo Is Nothing Then
                            .PlhYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .PlhYrNo = QSSHPNET.VBStrToHPStr(PlhYrNo.PadRight(2), 2)
                        End If
                        If PlhPayType Is Nothing Then
                            .PlhPayType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        Else
                            .PlhPayType = QSSHPNET.VBStrToHPStr(PlhPayType.PadRight(4), 4)
                        End If
                        If PlhAcctclass Is Nothing Then
                            .PlhAcctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        Else
                            .PlhAcctclass = QSSHPNET.VBStrToHPStr(PlhAcctclass.PadRight(40), 40)
                        End If
                        ' Hours, days and gross are packed with VarToCOMP3 (9 digits, 2 decimals)
                        ' into the 6-character members of HPStruct.
                        .PlhHours = QSSHPNET.VarToCOMP3(PlhHours, 9, 2)
                        .PlhDays = QSSHPNET.VarToCOMP3(PlhDays, 9, 2)
                        .PlhGross = QSSHPNET.VarToCOMP3(PlhGross, 9, 2)
                        ' The date and the 8-digit time go through the COMP encoders into
                        ' 4-character members.
                        .PlhAuditDate = QSSHPNET.VBDateToCOMP(PlhAuditDate)
                        .PlhAuditTime = QSSHPNET.VarToCOMP(PlhAuditTime, 8, 0)
                        If PlhAuditId Is Nothing Then
                            .PlhAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        Else
                            .PlhAuditId = QSSHPNET.VBStrToHPStr(PlhAuditId.PadRight(4), 4)
                        End If
                        ' Returns exactly the number of characters given by GetSize for the HP
                        ' layout (90, per the GetSize comment).
                        Return sHPInt.AsString()
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Reads no field of Me: it parses the string into the shared layout and copies each
        ''' decoded member into a new record, which it returns, leaving Me unchanged.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_LABOR_HIST
            Try
                ' A Nothing argument runs the constructor, so the result gets fresh Tag and
                ' ExtraData objects, and IsDirty and PlhSsn0 start at their defaults.
                Dim result As New D_LABOR_HIST(Nothing)
                Dim dsf As String = Trim(UCase(DataFormatString))
                If dsf = "QDBI" Then
                    With sQDBIInt
                        ' The parsed layout replaces the shared field, so the member reads below
                        ' take their values from the string just parsed.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The 3-character field is deflated back to width 2 with fill "0", the
                        ' reverse of the inflation in AsString.
                        result.PlhDiSsn = QSSHPNET.DeflateString(New String(.PlhDiSsn), 2, "0", True)
                        result.PlhSsn = CInt(QSSHPNET.HPUnsignedNumToVar(New String(.PlhSsn), 0))
                        result.PlhDiNo = QSSHPNET.DeflateString(New String(.PlhDiSsn), 2, "0", True)
                        result.PlhYrNo = QSSHPNET.QDBIYearToVBStr(New String(.PlhYrNo), "XX")
                        result.PlhPayType = QSSHPNET.HPStrToVBStr(New String(.PlhPayType))
                        result.PlhAcctclass = QSSHPNET.HPStrToVBStr(New String(.PlhAcctclass))
                        ' Each amount decodes with 2 decimals and is converted to Double; CDbl
                        ' fails if the decoder returns something non-numeric, and the catch block
                        ' below reports that.
                        result.PlhHours = CDbl(QSSHPNET.QDBISignedNumToVar(New String(.PlhHours), 2))
                        result.PlhDays = CDbl(QSSHPNET.QDBISignedNumToVar(New String(.PlhDays), 2))
                        result.PlhGross = CDbl(QSSHPNET.QDBISignedNumToVar(New String(.PlhGross), 2))
                        result.PlhAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.PlhAuditDate))
                        result.PlhAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(.PlhAuditTime), 0))
                        result.PlhAuditId = QSSHPNET.HPStrToVBStr(New String(.PlhAuditId))
                    End With
                Else
                    With sHPInt
                        ' The HP branch parses the string into sHPInt and decodes all thirteen
                        ' members, so an HP round trip restores every field AsString wrote.
                        sHPInt = sHPInt.FromString(str)
                        result.PlhDiSsn = QSSHPNET.HPStrToVBStr(New String(.PlhDiSsn))
                        result.PlhSsn0 = CInt(QSSHPNET.HPUnsignedNumToVar(New String(.PlhSsn0), 0))
                        result.PlhSsn = CInt(QSSHPNET.HPUnsignedNumToVar(New String(.PlhSsn), 0))
                        result.PlhDiNo = QSSHPNET.HPStrToVBStr(New String(.PlhDiNo))
                        result.PlhYrNo = QSSHPNET.HPStrToVBStr(New String(.PlhYrNo))
                        result.PlhPayType = QSSHPNET.HPStrToVBStr(New String(.PlhPayType))
                        result.PlhAcctclass = QSSHPNET.HPStrToVBStr(New String(.PlhAcctclass))
                        ' COMP3ToVar receives the same 9 digits and 2 decimals that VarToCOMP3
                        ' used in AsString.
                        result.PlhHours = CDbl(QSSHPNET.COMP3ToVar(New String(.PlhHours), 9, 2))
                        result.PlhDays = CDbl(QSSHPNET.COMP3ToVar(New String(.PlhDays), 9, 2))
                        result.PlhGross = CDbl(QSSHPNET.COMP3ToVar(New String(.PlhGross), 9, 2))
                        result.PlhAuditDate = QSSHPNET.COMPToVBDate(New String(.PlhAuditDate))
                        ' CInt overflows for a decoded time outside the Integer range, and the
                        ' catch block below reports that.
                        result.PlhAuditTime = CInt(QSSHPNET.COMPToVar(New String(.PlhAuditTime), 0))
                        result.PlhAuditId = QSSHPNET.HPStrToVBStr(New String(.PlhAuditId))
                    End With
                End If
                Return result
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used; the result is always this instance's own AsString for the
        ''' format.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new, boxed D_LABOR_HIST decoded from str; this instance stays unchanged.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Declaration order is byte order: marshaling lays these fixed-size arrays out one after
        ''' another, so each member starts at the sum of the sizes declared before it.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PlhDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PlhSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend PlhSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PlhDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PlhYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PlhPayType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)>
            Friend PlhAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PlhHours() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PlhDays() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PlhGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PlhAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PlhAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PlhAuditId() As Char
            ''' <summary>
            ''' Marshals the structure into unmanaged memory, copies the bytes back into a managed
            ''' array, and maps each byte to one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    ' The array has exactly structSize bytes, so the string is always the full
                    ' layout width.
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim unmanagedMemory As IntPtr
                    unmanagedMemory = Marshal.AllocHGlobal(structSize)
                    Try
                        Marshal.StructureToPtr(Me, unmanagedMemory, True)
                        Marshal.Copy(unmanagedMemory, byteArray, 0, structSize)
                    Finally
                        ' Frees the unmanaged block even when marshaling or copying throws.
                        Marshal.FreeHGlobal(unmanagedMemory)
                    End Try
                    ' The array here is never Nothing, so the spaces branch of ByteArrayToString
                    ' is not reached from this call.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As D_LABOR_HIST.HPStruct
                Try
                    'skip the null test...this is called internally only and will always have a structure...
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim unmanagedMemory As IntPtr
                    ' Padding to the layout size ensures that PtrToStructure does not read past
                    ' the ANSI copy when the input is short; a longer input is copied whole, and
                    ' only its first structSize bytes are read.
                    unmanagedMemory = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    ' Builds a new HPStruct from the unmanaged bytes; Me only supplies the type
                    ' and size and is not changed.
                    Dim res As HPStruct = CType(Marshal.PtrToStructure(unmanagedMemory, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(unmanagedMemory)
                    Return res
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' The HP counterpart of the helper above. A Nothing array gives spaces as long as
            ''' sHPInt's marshaled size (90); any other array gives one character per byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iStructSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iStructSize)
                    End If
                    Dim builder As New StringBuilder
                    For Each by As Byte In byteArray
                        builder.Append(Chr(by))
                    Next
                    ByteArrayToString = builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns UTF-16 bytes, two per character, just like the QDBI version above.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim eEncoding As New System.Text.UnicodeEncoding
                    Return eEncoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

End Class
