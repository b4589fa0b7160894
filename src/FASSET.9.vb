Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports System.ComponentModel

Partial Public Class FASSET
    Partial Public Structure CATEGORY
        Implements IMasterfileRetriever

#Region " Internal Structure declarations for HP3000 and QDBI data "

        ''' <summary>
        ''' Fields are marshaled in declaration order with no gaps, one byte per Char under the
        ''' default ANSI setting. The record is 3+2+30+8+8+8+8 = 67 bytes, and reordering or
        ''' resizing a field changes its layout.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend No() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            Friend Function AsString() As String
                'This function will convert this instance of the structure to a string
                AsString = ""
                Try
                    'determine size of structure
                    Dim mystringsize As Integer = Marshal.SizeOf(Me)
                    'create empty byte array
                    Dim mybytearray(Marshal.SizeOf(Me) - 1) As Byte
                    'allocate memory for struct
                    Dim myheapptr As IntPtr = Marshal.AllocHGlobal(mystringsize)
                    'get a pointer to the struct
                    Try
                        Marshal.StructureToPtr(Me, myheapptr, True)
                        'transfer the data from the pointer into the byte array
                        Marshal.Copy(myheapptr, mybytearray, 0, mystringsize)
                        'free memory
                    Finally
                        Marshal.FreeHGlobal(myheapptr)
                    End Try
                    'convert byte array to string and return
                    Return ByteArrayToString(mybytearray)
                Catch ex As Exception
                    ' MsgBox waits for the user before the exception is raised, so this path needs
                    ' an interactive session. When the public AsString is the caller, its own
                    ' handler shows a second box.
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The original exception is carried only as text in the message. Callers
                    ' receive an ApplicationException.
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' The string is copied to unmanaged memory as ANSI, one byte per character plus a
            ''' closing zero. PtrToStructure then reads Marshal.SizeOf bytes from that copy, so a
            ''' shorter str is first padded with spaces to the 67-character record length.
            ''' Characters with no ANSI equivalent do not come through the copy unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As CATEGORY.QDBIStruct
                Try
                    'read size of this structure into ssize
                    Dim ssize As Integer = Marshal.SizeOf(Me)
                    'allocate memory for struct (returns pointer IntPtr)
                    Dim myheapptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(ssize)))
                    'copy struct from memory to temporary structure
                    Dim tempstruct As CATEGORY.QDBIStruct = CType(Marshal.PtrToStructure(myheapptr, Me.GetType), CATEGORY.QDBIStruct)
                    'free memory
                    Marshal.FreeHGlobal(myheapptr)
                    'assign temporary structure to return value
                    Return tempstruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' Convert from a byte array to a string.
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    'length of record
                    Dim strlen As Integer = Marshal.SizeOf(sQDBIInt)
                    'allocates spaces in string
                    If byteArray Is Nothing Then
                        ' Nothing yields a string of blanks as long as the record, not an empty
                        ' string.
                        Return New String(CChar(Space(1)), strlen)
                    End If
                    ' Each byte becomes one character, so the string is exactly as long as the
                    ' byte array. Chr maps bytes above 127 through an ANSI code page.
                    Dim sb As New StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' Convert from a string to a byte array.
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>CATEGORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region

    End Structure

    Partial Public Structure CONDITION
        Implements IMasterfileRetriever

        Dim Tag As Object
        Public ExtraData As Generic.Dictionary(Of String, Object)

        ''' <summary>
        ''' Nothing here sets this flag, so a CONDITION returned by FromString has it False.
        ''' </summary>
        Public IsDirty As Boolean

        'main recordstructure
        Public Dist As String
        Public Code As String
        Public Name As String
        Public NameAbbr As String
        Public AuditDate As DateTime
        Public AuditTime As Integer
        Public AuditId As Integer

        'internal record structures
        Private Structure HPStruct
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            Friend Function AsString() As String
                'This function will convert this instance of the structure to a string
                AsString = ""
                Try
                    'determine size of structure
                    Dim mystringsize As Integer = Marshal.SizeOf(Me)
                    'create empty byte array
                    Dim mybytearray(Marshal.SizeOf(Me) - 1) As Byte
                    'allocate memory for struct
                    Dim myheapptr As IntPtr = Marshal.AllocHGlobal(mystringsize)
                    'get a pointer to the struct
                    Try
                        Marshal.StructureToPtr(Me, myheapptr, True)
                        'transfer the data from the pointer into the byte array
                        Marshal.Copy(myheapptr, mybytearray, 0, mystringsize)
                        'free memory
                    Finally
                        Marshal.FreeHGlobal(myheapptr)
                    End Try
                    'convert byte array to string and return
                    Return ByteArrayToString(mybytearray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' As with the QDBI FromString, a shorter str is first padded with spaces to the
            ''' 42 characters of the HP record, because PtrToStructure reads that many bytes
            ''' from the ANSI copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As CONDITION.HPStruct
                Try
                    'read size of this structure into ssize
                    Dim ssize As Integer = Marshal.SizeOf(Me)
                    'allocate memory for struct (returns pointer IntPtr)
                    Dim myheapptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(ssize)))
                    'copy struct from memory to temporary structure
                    Dim tempstruct As CONDITION.HPStruct = CType(Marshal.PtrToStructure(myheapptr, Me.GetType), CONDITION.HPStruct)
                    'free memory
                    Marshal.FreeHGlobal(myheapptr)
                    'assign temporary structure to return value
                    Return tempstruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' Convert from a byte array to a string.
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    'length of record
                    Dim strlen As Integer = Marshal.SizeOf(sHPInt)
                    'allocates spaces in string
                    If byteArray Is Nothing Then
                        ' Nothing yields 42 blanks, the length of the HP record.
                        Return New String(CChar(Space(1)), strlen)
                    End If
                    Dim sb As New StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' Convert from a string to a byte array.
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Same 67-byte layout as the QDBI record of CATEGORY (3+2+30+8+8+8+8), in declaration
            ''' order.
            ''' </summary>
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> Friend Dist() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            Friend Function AsString() As String
                'This function will convert this instance of the structure to a string
                AsString = ""
                Try
                    'determine size of structure
                    Dim mystringsize As Integer = Marshal.SizeOf(Me)
                    'create empty byte array
                    Dim mybytearray(Marshal.SizeOf(Me) - 1) As Byte
                    'allocate memory for struct
                    Dim myheapptr As IntPtr = Marshal.AllocHGlobal(mystringsize)
                    'get a pointer to the struct
                    Try
                        Marshal.StructureToPtr(Me, myheapptr, True)
                        'transfer the data from the pointer into the byte array
                        Marshal.Copy(myheapptr, mybytearray, 0, mystringsize)
                        'free memory
                    Finally
                        Marshal.FreeHGlobal(myheapptr)
                    End Try
                    'convert byte array to string and return
                    Return ByteArrayToString(mybytearray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' A str shorter than 67 characters is first padded with spaces, because
            ''' PtrToStructure reads the full record length from the ANSI copy of the string.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As CONDITION.QDBIStruct
                Try
                    'read size of this structure into ssize
                    Dim ssize As Integer = Marshal.SizeOf(Me)
                    'allocate memory for struct (returns pointer IntPtr)
                    Dim myheapptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(ssize)))
                    'copy struct from memory to temporary structure
                    Dim tempstruct As CONDITION.QDBIStruct = CType(Marshal.PtrToStructure(myheapptr, Me.GetType), CONDITION.QDBIStruct)
                    'free memory
                    Marshal.FreeHGlobal(myheapptr)
                    'assign temporary structure to return value
                    Return tempstruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' Convert from a byte array to a string.
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    'length of record
                    Dim strlen As Integer = Marshal.SizeOf(sQDBIInt)
                    'allocates spaces in string
                    If byteArray Is Nothing Then
                        ' Nothing yields 67 blanks, the length of the QDBI record.
                        Return New String(CChar(Space(1)), strlen)
                    End If
                    Dim sb As New StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#Region " Constructor and shared declarations for this class and internal structure "

        ''' <summary>
        ''' Every CONDITION shares these buffers. AsString fills one of them and FromString replaces
        ''' one on each call, so calls made at the same time use the same storage.
        ''' </summary>
        Private Shared sHPInt As CONDITION.HPStruct = New CONDITION.HPStruct
        Private Shared sQDBIInt As CONDITION.QDBIStruct = New CONDITION.QDBIStruct

        ''' <summary>
        ''' Structures cannot declare a parameterless Sub New, so this string only selects the
        ''' constructor and its value is ignored. A CONDITION created without this constructor has
        ''' ExtraData set to Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            'This constructor implements no parameters but takes a dummy string
            Tag = New Object
            ExtraData = New Generic.Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The format is trimmed and upper-cased as in AsString and FromString, so "QDBI" in any
        ''' case selects the 67-byte size, and any other value, including Nothing, gives the
        ''' 42-byte HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            'This function determines the size of the given record and 
            'returns as integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                'QDBI size
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                'MPE size
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' After trimming and upper-casing, any value other than "QDBI", including an empty
            ' string or Nothing, selects the HP layout.
            Dim dfs As String = Trim(UCase(DataFormatString))
            If dfs = "QDBI" Then
                'set internal structure
                Try
                    With sQDBIInt
                        ' A field left as Nothing is written as blanks of its full width instead
                        ' of failing on PadRight.
                        If Dist IsNot Nothing Then
                            ' The QDBI Dist field is 3 characters wide, while the HP one is 2.
                            ' When reading it back, FromString passes 2 to DeflateString.
                            .Dist = CType(QSSHPNET.InflateString((Dist.PadRight(3)), 3, "0", False), Char())
                        Else
                            .Dist = CType(QSSHPNET.InflateString((Space(3)), 3, "0", False), Char())
                        End If
                        If Code IsNot Nothing Then
                            ' PadRight only lengthens a string. A value longer than 2 characters
                            ' is passed on at full length, together with the width 2.
                            .Code = CType(QSSHPNET.VBStrToHPStr((Code.PadRight(2)), 2), Char())
                        Else
                            .Code = CType(QSSHPNET.VBStrToHPStr((Space(2)), 2), Char())
                        End If
                        If Name IsNot Nothing Then
                            .Name = CType(QSSHPNET.VBStrToHPStr((Name.PadRight(30)), 30), Char())
                        Else
                            .Name = CType(QSSHPNET.VBStrToHPStr((Space(30)), 30), Char())
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr((NameAbbr.PadRight(8)), 8), Char())
                        Else
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr((Space(8)), 8), Char())
                        End If
                        ' Each Char array placed in a ByValArray field needs at least its
                        ' SizeConst count, here 8. If it has fewer, StructureToPtr in the internal
                        ' AsString throws.
                        .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                        .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(CType(AuditTime, Object), 8, 0), Char())
                        .AuditId = CType(QSSHPNET.VarToHPUnsignedNum(CType(AuditId, Object), 8, 0), Char())
                    End With
                    ' The returned string is as long as GetSize("QDBI"), 67 characters.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                'set internal structure
                Try
                    ' Only Dist, Code, Name and NameAbbr fit the 42-byte HP layout. The audit
                    ' fields of this instance are not written, so they are lost when a record goes
                    ' out and back in HP format.
                    With sHPInt
                        'truncate Dist to two bytes
                        If Dist IsNot Nothing Then
                            .Dist = CType(QSSHPNET.VBStrToHPStr((Dist.PadRight(2)), 2), Char())
                        Else
                            .Dist = CType(QSSHPNET.VBStrToHPStr((Space(2)), 2), Char())
                        End If
                        If Code IsNot Nothing Then
                            .Code = CType(QSSHPNET.VBStrToHPStr((Code.PadRight(2)), 2), Char())
                        Else
                            .Code = CType(QSSHPNET.VBStrToHPStr((Space(2)), 2), Char())
                        End If
                        If Name IsNot Nothing Then
                            .Name = CType(QSSHPNET.VBStrToHPStr((Name.PadRight(30)), 30), Char())
                        Else
                            .Name = CType(QSSHPNET.VBStrToHPStr((Space(30)), 30), Char())
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr((NameAbbr.PadRight(8)), 8), Char())
                        Else
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr((Space(8)), 8), Char())
                        End If
                    End With
                    ' The returned string is as long as the HP record, 42 characters.
                    Return sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Returns a new CONDITION and never changes the fields of this instance. As a side effect
        ''' it overwrites the shared buffer for the chosen format.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As FASSET.CONDITION
            'convert from the string and update this instance from that record

            Try
                'declare working instance of class
                Dim myloans As New FASSET.CONDITION(Nothing)
                Dim dfs As String = Trim(UCase(DataFormatString))
                If dfs = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Pairs with the InflateString step in AsString: the record holds 3 characters
                    ' and the call passes 2.
                    myloans.Dist = QSSHPNET.DeflateString(New String((sQDBIInt.Dist)), 2, "0", True)
                    myloans.Code = QSSHPNET.HPStrToVBStr(New String((sQDBIInt.Code)))
                    myloans.Name = QSSHPNET.HPStrToVBStr(New String((sQDBIInt.Name)))
                    myloans.NameAbbr = QSSHPNET.HPStrToVBStr(New String((sQDBIInt.NameAbbr)))
                    myloans.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String((sQDBIInt.AuditDate)))
                    myloans.AuditTime = CType(QSSHPNET.HPUnsignedNumToVar(New String((sQDBIInt.AuditTime)), 0), Integer)
                    myloans.AuditId = CType(QSSHPNET.HPUnsignedNumToVar(New String((sQDBIInt.AuditId)), 0), Integer)
                Else
                    ' The HP layout has no audit fields. AuditDate, AuditTime and AuditId of the
                    ' result therefore keep their defaults: the default DateTime, 0 and 0.
                    sHPInt = sHPInt.FromString(str)
                    myloans.Dist = QSSHPNET.HPStrToVBStr(New String((sHPInt.Dist)))
                    myloans.Code = QSSHPNET.HPStrToVBStr(New String((sHPInt.Code)))
                    myloans.Name = QSSHPNET.HPStrToVBStr(New String((sHPInt.Name)))
                    myloans.NameAbbr = QSSHPNET.HPStrToVBStr(New String((sHPInt.NameAbbr)))
                End If
                Return myloans
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>FASSET and structure>CONDITION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

#End Region

#Region " internal structure and declarations for HP3000 and QDBI data "

#Region " Implements master file retrieval and storage "

        ''' <summary>
        ''' obj is not used; the record is built from this instance.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new CONDITION read from str and leaves this instance unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#End Region

#End Region

    End Structure
End Class
