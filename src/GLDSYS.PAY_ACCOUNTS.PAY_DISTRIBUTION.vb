Imports System.Convert
Imports System.IO
Imports System.IO.MemoryMappedFiles
Imports System.Math
Imports System.Text
Imports System.Runtime
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.TELTANORNetBase
Imports LorroZo.TELTANORNetCache
Imports LorroZo.TELTANORNetDictionaries

Partial Public Class GLDSYS
    Partial Public Structure PAY_ACCOUNTS
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure HPStruct
            'Original file path>	QSSnet\Doc\Galactus\HP DB Spec\gldsys.77
            'Original file date>	12/16/2002
            'Original file time>	3:19pm
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                'This function converts a byte array to a "string", to be used
                '...in aiding retrieval of data from this structure's counterpart
                '...binary Disk File.
                Dim returnString As String

                Try
                    ' A Nothing array yields a string of spaces as long as the HP record, so the
                    ' caller gets a blank record of the right width instead of an exception.
                    Dim len As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        returnString = New [String](CChar(Space(1)), len)
                        Return returnString
                    End If

                    Dim structureAsString As New System.Text.StringBuilder()
                    ' Each byte becomes exactly one character, so the string length equals the
                    ' byte count. Chr maps codes above 127 through the current thread's code page,
                    ' so those characters depend on that setting.
                    For Each b As Byte In byteArray
                        structureAsString.Append(Chr(b))
                    Next
                    Return structureAsString.ToString()
                Catch ex As Exception
                    ' The message box blocks until it is dismissed, and only then is the exception
                    ' rethrown. The new exception carries the original message and stack trace as
                    ' text, not as an inner exception.
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PAY_ACCOUNTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PAY_ACCOUNTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function 'ByteArrayToString

            Private Shared Function StringToByteArray(str As String) As Byte()
                'This function converts a "string" to a byte array, to be used to write the byte array to
                '...its counterpart binary file.
                'At least for I/O from AIMMS 32 bit services, the AIMMS string variable
                '... is assumed to map directly to the semantics of C++ "unsigned short" string
                '... which allows direct mapping to MicroSoft C#, Visual C++ and VB.Net Unicode strings.
                'If a need to read/write binary structure's counterpart file from a 16 bit service appears, then
                '...'the AIMMS string variable will be assumed to map to a C++ "char" string and the binary
                '... file structure retrieval method should reflect this.

                Try

                    ' UnicodeEncoding here is UTF-16 little-endian with no byte order mark, so
                    ' each character becomes two bytes: an 8-character field gives 16 bytes. This
                    ' is not the inverse of ByteArrayToString, which reads one byte per character.
                    Dim encoding As New UnicodeEncoding()
                    Return encoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PAY_ACCOUNTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PAY_ACCOUNTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function 'StringToByteArray

        End Structure 'HPStruct

        ''' <summary>
        ''' Field order and SizeConst values define the record layout. The widths total 141
        ''' characters, and changing or reordering one field shifts every field after it.
        ''' </summary>
        Private Structure QDBIStruct
            'Original file path>	QSSnet\Doc\Galactus\HP DB Spec\gldsys.77
            'Original file date>	12/16/2002
            'Original file time>	3:19pm
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend WrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
            Friend Amount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend LiabFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend PostingCtl() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Active() As Char
            ''' <summary>
            ''' Filler holds its position in the layout so that the fields after it keep their
            ''' offsets.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ActualDatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend PositNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PositPppSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend PositPpaSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateUsed() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditTime() As Char

            Friend Function AsString() As String
                'Convert this structure to a "string" given the structure is defined according 
                '...to the Quick DB (QDBI) documentation
                Dim returnString As String

                Try

                    ' The structure is copied into unmanaged memory in its marshaled layout and
                    ' then back into a managed array. The bytes therefore follow the declared
                    ' field order and sizes, not the managed layout.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As [Byte]

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' One character per byte, so the returned string is exactly size characters
                    ' long.
                    returnString = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PAY_ACCOUNTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PAY_ACCOUNTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

                Return returnString
            End Function 'AsString

            Friend Function FromString(str As String) As QDBIStruct
                'Convert this "string" to a structure given the structure is defined according 
                '...to the Quick DB (QDBI) documentation

                Dim returnStructure As QDBIStruct
                Try

                    Dim len As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character plus a terminating null.
                    ' PtrToStructure then reads a full record from that buffer, so a shorter str
                    ' is first padded with spaces to a record's worth of characters. Characters
                    ' outside the ANSI code page may not survive the conversion unchanged.
                    Dim ptrStruct As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
                    ' A new structure is returned. Me is used only for its type and is not
                    ' changed, so callers must use the return value.
                    returnStructure = DirectCast(Marshal.PtrToStructure(ptrStruct, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(ptrStruct)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PAY_ACCOUNTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PAY_ACCOUNTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

                Return returnStructure

            End Function 'FromString

            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                'This function converts a byte array to a "string", to be used
                '...in aiding retrieval of data from this structure's counterpart
                '...binary Disk File.
                Dim returnString As String

                Try
                    ' A Nothing array yields a blank string of the QDBI record width.
                    Dim len As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        returnString = New [String](CChar(Space(1)), len)
                        Return returnString
                    End If

                    Dim structureAsString As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        structureAsString.Append(Chr(b))
                    Next
                    Return structureAsString.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PAY_ACCOUNTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PAY_ACCOUNTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function 'ByteArrayToString

            Private Shared Function StringToByteArray(str As String) As Byte()
                'This function converts a "string" to a byte array, to be used to write the byte array to
                '...its counterpart binary file.
                'At least for I/O from AIMMS 32 bit services, the AIMMS string variable
                '... is assumed to map directly to the semantics of C++ "unsigned short" string
                '... which allows direct mapping to MicroSoft C#, Visual C++ and VB.Net Unicode strings.
                'If a need to read/write binary structure's counterpart file from a 16 bit service appears, then
                '...'the AIMMS string variable will be assumed to map to a C++ "char" string and the binary
                '... file structure retrieval method should reflect this.

                Try

                    Dim encoding As New UnicodeEncoding()
                    Return encoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PAY_ACCOUNTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PAY_ACCOUNTS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function 'StringToByteArray

        End Structure 'QDBIStruct

    End Structure 'PAY_ACCOUNTS

    Partial Public Structure PAY_DISTRIBUTION
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Public fields hold one record. String fields left as Nothing are written by AsString as
        ''' spaces of the field's width.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public WrNo As String
        Public DiNo As String
        Public DatePaid As DateTime
        Public Acctclass As String
        Public Amount As Double
        Public Flag As String
        Public [Class] As String
        Public YrNo As String
        Public LiabFlag As String
        Public PostingCtl As String
        Public AuditDate As DateTime
        Public AuditId As String
        Public AuditTime As Integer

        ''' <summary>
        ''' These are shared by every instance. AsString overwrites their fields on each call and
        ''' then serializes them, so all instances write into the same two buffers.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless instance constructor, so the
        ''' unused parameter only makes this constructor possible. A value created without it has
        ''' Tag and ExtraData set to Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(DataFormatString As String) As Integer
            'Return the record size of the structure for the requested data format
            Dim returnSize As Integer

            ' The value is trimmed and uppercased as in AsString, so " qdbi " gets the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    returnSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>PAY_DISTRIBUTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>PAY_DISTRIBUTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    returnSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>PAY_DISTRIBUTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>PAY_DISTRIBUTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If

            Return returnSize
        End Function 'GetSize

        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            'Convert this structure to a "string" in the requested data format
            Dim returnString As String
            ' The value is trimmed and uppercased, so " qdbi " selects QDBI. Any other value,
            ' including empty or Nothing, selects the HP layout.
            Dim dataFormat As String = Trim(UCase(DataFormatString))

            If dataFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Nothing becomes spaces of the same width. PadRight only adds spaces, so
                        ' a value already wider than the field reaches the converter unshortened.
                        If WrNo IsNot Nothing Then
                            .WrNo = CType(QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8), Char())
                        Else
                            .WrNo = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DiNo IsNot Nothing Then
                            ' In this branch DiNo is 3 wide and goes through InflateString with a
                            ' "0" argument. The HP branch uses VBStrToHPStr with width 2.
                            .DiNo = CType(QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False), Char())
                        Else
                            .DiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        ' DateTime fields that were never set hold DateTime.MinValue and are
                        ' converted as that value.
                        .DatePaid = CType(QSSHPNET.VBDateToHPUnsignedNum(DatePaid), Char())
                        If Acctclass IsNot Nothing Then
                            .Acctclass = CType(QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50), Char())
                        Else
                            .Acctclass = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        .Amount = CType(QSSHPNET.VarToQDBISignedNum(Amount, 13, 2), Char())
                        If Flag IsNot Nothing Then
                            .Flag = CType(QSSHPNET.VBStrToHPStr(Flag.PadRight(2), 2), Char())
                        Else
                            .Flag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If [Class] IsNot Nothing Then
                            .[Class] = CType(QSSHPNET.VBStrToHPStr([Class].PadRight(2), 2), Char())
                        Else
                            .[Class] = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If YrNo IsNot Nothing Then
                            .YrNo = CType(QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX"), Char())
                        Else
                            .YrNo = CType(QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                        End If
                        If LiabFlag IsNot Nothing Then
                            .LiabFlag = CType(QSSHPNET.VBStrToHPStr(LiabFlag.PadRight(2), 2), Char())
                        Else
                            .LiabFlag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If PostingCtl IsNot Nothing Then
                            .PostingCtl = CType(QSSHPNET.VBStrToHPStr(PostingCtl.PadRight(6), 6), Char())
                        Else
                            .PostingCtl = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                        If AuditId IsNot Nothing Then
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                    End With
                    ' The converted values stay in the shared instance until the next call
                    ' replaces them.
                    returnString = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>PAY_DISTRIBUTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PAY_DISTRIBUTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' Several HP widths differ from the QDBI ones: DiNo 2 vs 3, Acctclass 40
                        ' vs 50, YrNo 2 vs 4, AuditId 4 vs 8. In each field the pad length equals
                        ' the width passed alongside it, and the two must change together.
                        If WrNo IsNot Nothing Then
                            .WrNo = CType(QSSHPNET.VBStrToHPStr(WrNo.PadRight(8), 8), Char())
                        Else
                            .WrNo = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If DiNo IsNot Nothing Then
                            .DiNo = CType(QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
                        Else
                            .DiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        ' HP dates, the amount and the audit time use the COMP converters, while
                        ' the QDBI branch uses the unsigned and signed number converters. A string
                        ' produced for one format cannot be read as the other.
                        .DatePaid = CType(QSSHPNET.VBDateToCOMP(DatePaid), Char())
                        If Acctclass IsNot Nothing Then
                            .Acctclass = CType(QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40), 40), Char())
                        Else
                            .Acctclass = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                        End If
                        .Amount = CType(QSSHPNET.VarToCOMP3(Amount, 13, 2), Char())
                        If Flag IsNot Nothing Then
                            .Flag = CType(QSSHPNET.VBStrToHPStr(Flag.PadRight(2), 2), Char())
                        Else
                            .Flag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If [Class] IsNot Nothing Then
                            .[Class] = CType(QSSHPNET.VBStrToHPStr([Class].PadRight(2), 2), Char())
                        Else
                            .[Class] = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If YrNo IsNot Nothing Then
                            .YrNo = CType(QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2), Char())
                        Else
                            .YrNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If LiabFlag IsNot Nothing Then
                            .LiabFlag = CType(QSSHPNET.VBStrToHPStr(LiabFlag.PadRight(2), 2), Char())
                        Else
                            .LiabFlag = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If PostingCtl IsNot Nothing Then
                            .PostingCtl = CType(QSSHPNET.VBStrToHPStr(PostingCtl.PadRight(6), 6), Char())
                        Else
                            .PostingCtl = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        .AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())
                        If AuditId IsNot Nothing Then
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
                    End With
                    returnString = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>PAY_DISTRIBUTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PAY_DISTRIBUTION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If

            Return returnString
        End Function 'AsString

    End Structure 'PAY_DISTRIBUTION

End Class 'GLDSYS
