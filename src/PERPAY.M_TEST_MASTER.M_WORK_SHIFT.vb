' Converts M_WORK_SHIFT records between their field values and fixed-width strings of one
' character per byte, in one of two layouts chosen by a format name: "QDBI", or HP for any other
' name. Public AsString fills a shared layout instance field by field from the record, then has
' that instance marshal itself into unmanaged memory and back into bytes, which become the string.
' FromString goes the other way: it marshals a padded string into the shared layout and converts
' each field back into a new record. Because both directions write into the same shared layout
' instances, each AsString or FromString call overwrites what the previous one left there. GetSize
' reports a layout's byte length, and the interface methods hand off to AsString and FromString;
' M_TEST_MASTER carries its own QDBI layout with the same marshaling helpers.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

#Region " M_TEST_MASTER Class "

    Partial Public Structure M_TEST_MASTER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


#Region "Fields"
        ''' <summary>
        ''' QDBI record layout for M_TEST_MASTER. Each Char array is marshaled inline as SizeConst
        ''' characters, so the field order and widths fix every field's offset in the string. Its
        ''' Code is 4 wide, against the 2-wide Code in M_WORK_SHIFT's QDBI layout.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
                   Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                   Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
                   Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                   Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                   Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                   Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                   Friend AuditTime() As Char

            ''' <summary>
            ''' Marshals this layout into a newly allocated unmanaged block of Marshal.SizeOf bytes
            ''' and copies those bytes into a managed array of the same length. It then turns the
            ''' array into a string of one character per byte. The Finally frees the block even when
            ''' StructureToPtr or Copy throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim byteSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pStr As IntPtr = Marshal.AllocHGlobal(byteSize)
                    Try
                        Marshal.StructureToPtr(Me, pStr, True)
                        Marshal.Copy(pStr, byteArray, 0, byteSize)
                    Finally
                        Marshal.FreeHGlobal(pStr)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' Every handler in this file uses the same pattern: it shows the error in a
                    ' message box, then throws an ApplicationException whose text carries the
                    ' original message and stack trace. The original exception is not attached as
                    ' InnerException, so callers only ever see ApplicationException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_TEST_MASTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_TEST_MASTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new layout decoded from str; Me supplies only the size and the type. A
            ''' Nothing str makes StringToHGlobalAnsi return IntPtr.Zero, PtrToStructure then
            ''' returns Nothing, and the result is a default layout whose arrays are all Nothing.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' PadRight only lengthens the string. A str longer than the record is passed
                    ' whole, but PtrToStructure reads only the first Marshal.SizeOf bytes, so any
                    ' extra characters are ignored.
                    Dim pin As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim obj As Object = Marshal.PtrToStructure(pin, Me.GetType())
                    Dim retVal As QDBIStruct = If(obj Is Nothing, Nothing, CType(obj, QDBIStruct))
                    Marshal.FreeHGlobal(pin)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_TEST_MASTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_TEST_MASTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to the character Chr gives for it, so the string has exactly as many
            ''' characters as the array has bytes. Byte values below 128 keep their code; higher
            ''' values go through the current ANSI code page. A Nothing array returns spaces
            ''' instead, as many as Marshal.SizeOf(sQDBIInt).
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim byteSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), byteSize)
                    End If
                    Dim bytearraystring As System.Text.StringBuilder = New System.Text.StringBuilder
                    For Each bytebyte As Byte In byteArray
                        bytearraystring.Append(Chr(bytebyte))
                    Next
                    Return bytearraystring.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_TEST_MASTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_TEST_MASTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses UTF-16 little-endian without a byte-order mark, so n characters become 2n
            ''' bytes. This differs from the one byte per character that AsString and FromString
            ''' work with. A Nothing str throws inside GetBytes and ends in the handler below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_TEST_MASTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_TEST_MASTER.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

    End Structure

#End Region

#Region " M_WORK_SHIFT Class "

Partial Public Structure M_WORK_SHIFT
Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Fields"

    ''' <summary>
    ''' Tag, ExtraData and IsDirty belong to neither record layout. AsString never reads them, and
    ''' FromString leaves them at the values New gives its result.
    ''' </summary>
    Public Tag As Object
    Public ExtraData As Dictionary(Of String, Object)
    Public IsDirty As Boolean
    ''' <summary>
    ''' Dist through AuditTime are the only values written to and read from the record strings.
    ''' AsString writes a Nothing string field as blanks of the field's width, while AuditDate and
    ''' AuditTime are value types and always go through the numeric converters.
    ''' </summary>
    Public Dist As String
    Public Code As String
    Public Name As String
    Public NameAbbr As String
    Public AuditId As String
    Public AuditDate As Date
    Public AuditTime As Integer

#End Region

#Region "Structures"

    ''' <summary>
    ''' Sequential layout with Ansi characters and Pack 1, so each Char array takes SizeConst bytes,
    ''' laid end to end with no padding: 2+2+30+8+4+4+4 = 54 bytes. Size 0 leaves the total to the
    ''' fields.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1, Size:=0)> _
    Private Structure HPStruct

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
           Friend Dist() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
           Friend Code() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
           Friend Name() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
           Friend NameAbbr() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend AuditId() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend AuditDate() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend AuditTime() As Char

        ''' <summary>
        ''' Follows the same marshal-and-copy steps as the M_TEST_MASTER layout. For HP the byte
        ''' array is 54 long, so the returned string is always 54 characters, the length GetSize
        ''' reports for HP.
        ''' </summary>
        Friend Function AsString() As String
            Try
                Dim byteSize As Integer = Marshal.SizeOf(Me)
                Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                Dim pStr As IntPtr = Marshal.AllocHGlobal(byteSize)
                Try
                    Marshal.StructureToPtr(Me, pStr, True)
                    Marshal.Copy(pStr, byteArray, 0, byteSize)
                Finally
                    Marshal.FreeHGlobal(pStr)
                End Try
                AsString = ByteArrayToString(byteArray)
            Catch ex As Exception
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Public FromString calls this as sHPInt.FromString(str) and stores the result back into
        ''' sHPInt, so the shared instance ends up holding the last record read.
        ''' </summary>
        Friend Function FromString(ByVal str As String) As HPStruct
            Try
                Dim size As Integer = Marshal.SizeOf(Me)
                ' StringToHGlobalAnsi writes one byte per character plus a terminating null.
                ' PtrToStructure then reads Marshal.SizeOf bytes from the start, so a
                ' shorter str is first padded with spaces to the record length, e.g. 54
                ' characters for HP.
                Dim pin As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                Dim obj As Object = Marshal.PtrToStructure(pin, Me.GetType())
                Dim retVal As HPStruct = If(obj Is Nothing, Nothing, CType(obj, HPStruct))
                Marshal.FreeHGlobal(pin)
                Return retVal
            Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Marshal.SizeOf depends only on the layout type, so the Nothing case returns 54 spaces
        ''' whatever sHPInt currently holds.
        ''' </summary>
        Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
                Dim byteSize As Integer = Marshal.SizeOf(sHPInt)
                If byteArray Is Nothing Then
                    Return New String(CType(Space(1), Char), byteSize)
                End If
                Dim bytearraystring As System.Text.StringBuilder = New System.Text.StringBuilder
                For Each bytebyte As Byte In byteArray
                    bytearraystring.Append(Chr(bytebyte))
                Next
                Return bytearraystring.ToString
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
                Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                Return encoding.GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function
    End Structure

    Partial Private Structure QDBIStruct

        ''' <summary>
        ''' M_WORK_SHIFT's QDBI layout is wider than HP in four places: Dist is 3 against 2, AuditId
        ''' is 8 against 4, and AuditDate and AuditTime are 8 each against 4. A QDBI record is
        ''' therefore longer than the 54-byte HP record.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
           Friend Dist() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
           Friend Code() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
           Friend Name() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
           Friend NameAbbr() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
           Friend AuditId() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
           Friend AuditDate() As Char
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
           Friend AuditTime() As Char

        ''' <summary>
        ''' Builds the QDBI string with the same allocate, StructureToPtr, copy and free steps as
        ''' HPStruct.AsString.
        ''' </summary>
        Friend Function AsString() As String
            Try
                Dim byteSize As Integer = Marshal.SizeOf(Me)
                Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                Dim pStr As IntPtr = Marshal.AllocHGlobal(byteSize)
                Try
                    Marshal.StructureToPtr(Me, pStr, True)
                    Marshal.Copy(pStr, byteArray, 0, byteSize)
                Finally
                    Marshal.FreeHGlobal(pStr)
                End Try
                AsString = ByteArrayToString(byteArray)
            Catch ex As Exception
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

    End Structure

#End Region

#Region "Strings"
    ''' <summary>
    ''' Shared scratch instances, one per layout, used by every M_WORK_SHIFT value. AsString fills
    ''' them before marshaling and FromString stores decoded records in them, so their contents are
    ''' whatever record was converted last. GetSize reads only their type.
    ''' </summary>
    Private Shared sHPInt As HPStruct
    Private Shared sQDBIInt As QDBIStruct

#End Region

#Region " Constructors "

    ''' <summary>
    ''' The argument is ignored. A structure cannot declare a parameterless Sub New, so this
    ''' overload is where Tag and ExtraData get set. A value made with New M_WORK_SHIFT() or left at
    ''' its default has both fields as Nothing.
    ''' </summary>
    Public Sub New(ByVal dummy As String)
        Tag = New Object
        ExtraData = New Dictionary(Of String, Object)
    End Sub

#End Region

#Region "Methods"

#Region "Public Overrides"

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' This trims and upper-cases the name before comparing to "QDBI", as AsString and
    ''' FromString do. So "qdbi" and " QDBI" return the QDBI size, and Nothing returns the HP
    ''' size of 54.
    ''' </summary>
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

        'Get Record Size
        If Trim(UCase(DataFormatString)) = "QDBI" Then
            Try
                ' SizeOf takes the size from the layout type of the boxed instance, so the shared
                ' instance's current contents do not change the result.
                GetSize = Marshal.SizeOf(sQDBIInt)
            Catch ex As Exception
                MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        Else
            Try
                GetSize = Marshal.SizeOf(sHPInt)
            Catch ex As Exception
                MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End If

    End Function

    ''' <summary>
    ''' Any format name other than "QDBI" after trimming and upper-casing, including Nothing and the
    ''' empty string, falls into the HP branch. Each field value is padded to its field width before
    ''' conversion. PadRight never shortens, so a longer value reaches the converter at its full
    ''' length.
    ''' </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
        'Set Database Structure
        Select Case Trim(UCase(DataFormatString))
            ' QDBI uses different converters from HP for Dist, AuditDate and AuditTime, and wider
            ' fields for Dist and AuditId. A value written in one format must be read back with
            ' the same format name.
            Case "QDBI"
                Try
                    With sQDBIInt
                        If Me.Dist Is Nothing Then
                            ' Dist alone goes through InflateString with "0" and width 3, rather
                            ' than VBStrToHPStr; for a Nothing Dist it receives three spaces.
                            .Dist = InflateString(Space(3), 3, "0", False)
                        Else
                            .Dist = InflateString(Me.Dist.PadRight(3), 3, "0", False)
                        End If
                        If Me.Code Is Nothing Then
                            .Code = VBStrToHPStr(Space(2), 2)
                        Else
                            .Code = VBStrToHPStr(Me.Code.PadRight(2), 2)
                        End If
                        If Me.Name Is Nothing Then
                            .Name = VBStrToHPStr(Space(30), 30)
                        Else
                            .Name = VBStrToHPStr(Me.Name.PadRight(30), 30)
                        End If
                        If Me.NameAbbr Is Nothing Then
                            .NameAbbr = VBStrToHPStr(Space(8), 8)
                        Else
                            .NameAbbr = VBStrToHPStr(Me.NameAbbr.PadRight(8), 8)
                        End If
                        If Me.AuditId Is Nothing Then
                            .AuditId = VBStrToHPStr(Space(8), 8)
                        Else
                            .AuditId = VBStrToHPStr(Me.AuditId.PadRight(8), 8)
                        End If
                        ' The QDBI branch uses the unsigned-number converters for the two audit
                        ' fields. The HP branch uses the COMP converters for the same fields,
                        ' passing the same AuditTime arguments 8 and 0.
                        .AuditDate = VBDateToHPUnsignedNum(Me.AuditDate)
                        .AuditTime = VarToHPUnsignedNum(Me.AuditTime, 8, 0)
                        ' The result comes from the shared sQDBIInt after every field above has
                        ' been set, so all seven assignments must come before this call.
                        AsString = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Case Else 'HP
                Try
                    With sHPInt
                        If Me.Dist Is Nothing Then
                            ' Unlike QDBI, HP stores Dist as plain text two characters wide. For
                            ' example, "A" is padded to "A " before conversion.
                            .Dist = VBStrToHPStr(Space(2), 2)
                        Else
                            .Dist = VBStrToHPStr(Me.Dist.PadRight(2), 2)
                        End If
                        If Me.Code Is Nothing Then
                            .Code = VBStrToHPStr(Space(2), 2)
                        Else
                            .Code = VBStrToHPStr(Me.Code.PadRight(2), 2)
                        End If
                        If Me.Name Is Nothing Then
                            .Name = VBStrToHPStr(Space(30), 30)
                        Else
                            .Name = VBStrToHPStr(Me.Name.PadRight(30), 30)
                        End If
                        If Me.NameAbbr Is Nothing Then
                            .NameAbbr = VBStrToHPStr(Space(8), 8)
                        Else
                            .NameAbbr = VBStrToHPStr(Me.NameAbbr.PadRight(8), 8)
                        End If
                        If Me.AuditId Is Nothing Then
                            ' HP keeps only 4 characters of AuditId, against 8 in QDBI.
                            .AuditId = VBStrToHPStr(Space(4), 4)
                        Else
                            .AuditId = VBStrToHPStr(Me.AuditId.PadRight(4), 4)
                        End If
                        .AuditDate = VBDateToCOMP(Me.AuditDate)
                        .AuditTime = VarToCOMP(Me.AuditTime, 8, 0)
                        ' Returns the 54-character HP string built from the shared sHPInt.
                        AsString = sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
        End Select
    End Function

    ''' <summary>
    ''' Returns a new record. The instance this is called on is not changed, and its Tag, ExtraData
    ''' and IsDirty are not copied. The format name is routed the same way as in AsString, so a
    ''' string must be read with the format it was written in.
    ''' </summary>
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As Databases.PERPAY.M_WORK_SHIFT
        Try
            ' New(Nothing) is used so the result gets a fresh Tag and ExtraData dictionary;
            ' IsDirty starts False.
            Dim returnv As New M_WORK_SHIFT(Nothing)
            'Set Database Structure
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    ' The decoded layout replaces the shared sQDBIInt, and the fields are then
                    ' read from it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Dist is read back through DeflateString with width 2 and "0", the
                    ' counterpart of the InflateString call that AsString uses for the 3-wide QDBI
                    ' field.
                    returnv.Dist = DeflateString(sQDBIInt.Dist, 2, "0", True)
                    returnv.Code = HPStrToVBStr(sQDBIInt.Code)
                    returnv.Name = HPStrToVBStr(sQDBIInt.Name)
                    returnv.NameAbbr = HPStrToVBStr(sQDBIInt.NameAbbr)
                    returnv.AuditId = HPStrToVBStr(sQDBIInt.AuditId)
                    returnv.AuditDate = HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                    returnv.AuditTime = HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                Case Else 'HP
                    ' A Nothing str yields a default HPStruct whose arrays are Nothing, and the
                    ' conversions below then receive those Nothing arrays.
                    sHPInt = sHPInt.FromString(str)
                    returnv.Dist = HPStrToVBStr(sHPInt.Dist)
                    returnv.Code = HPStrToVBStr(sHPInt.Code)
                    returnv.Name = HPStrToVBStr(sHPInt.Name)
                    returnv.NameAbbr = HPStrToVBStr(sHPInt.NameAbbr)
                    returnv.AuditId = HPStrToVBStr(sHPInt.AuditId)
                    ' The HP audit fields are read with the COMP converters, matching how AsString
                    ' writes them in this branch.
                    returnv.AuditDate = COMPToVBDate(sHPInt.AuditDate)
                    returnv.AuditTime = COMPToVar(sHPInt.AuditTime, 0)
            End Select

            Return returnv
        Catch ex As Exception
            MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_WORK_SHIFT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
        End Try
    End Function

#End Region

#Region "Public Shared Methods"

    Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
        ' Serializes this instance in the given format by calling AsString.
        Return AsString(DataFormatString)
    End Function

    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
        ' FromString returns a structure, so this cast boxes a copy of the new record as the
        ' interface; the instance this is called on is unchanged.
        Return CType(FromString(str, DataFormatString), LorroZo.TELTANORNetBase.IMasterfileRetriever)
    End Function
#End Region

#Region "Private Methods"


#End Region

#End Region

End Structure


#End Region

End Class
