' Converts stock-description records to and from fixed-width text in one of two byte layouts,
' chosen on each call by a format string: "QDBI" after trimming and upper-casing, or the HP layout
' for every other value. Public AsString pads each record field to its width and converts it into
' a shared layout structure. That structure is then marshaled into unmanaged memory, and each
' resulting byte becomes one character. FromString runs the reverse path: it reads padded text
' through unmanaged memory into a layout structure, stores that in the shared field and converts
' each field into a new record. The stock-class part holds the same marshaling helpers for a wider
' QDBI layout. On failure, each method shows a message box with the error text and stack trace,
' then throws an ApplicationException carrying the same text.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class STRSYS
    Partial Public Structure STOCK_CLASS
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Appends one character per byte through Chr, so n bytes always give a string of
            ''' exactly n characters and field offsets carry over unchanged from buffer to text.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' A null array yields a run of spaces as long as sHPInt marshals to, so
                    ' callers still receive a full-width blank record instead of an empty string.
                    Dim len As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New [String](Space(1), len)
                    End If
                    Dim builder As New System.Text.StringBuilder()
                    For Each tmpByte As Byte In byteArray
                        builder.Append(Chr(tmpByte))
                    Next
                    Return builder.ToString()
                Catch ex As Exception
                    ' The message box waits for the user before the rethrow, and the new
                    ' ApplicationException carries only the text, not the original exception as
                    ' its inner exception.
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding produces UTF-16, two bytes per character, unlike the one byte per
            ''' character that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Fixed-width QDBI layout for a stock class; under the default ANSI character set each
        ''' Char element marshals to one byte, so the layout totals 205 bytes
        ''' (3+2+2+30+8+2+8+50+8+2+50+8+8+8+8+8).
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WhNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AddSurcharge() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SurchgPer() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend ScAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RestockFee() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RestockFeeInd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend RfAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateAdded() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OprIdAdd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OprIdChg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TimeStamp() As Char
            ''' <summary>
            ''' Marshals the structure into a buffer of exactly Marshal.SizeOf(Me) bytes and passes
            ''' those bytes to ByteArrayToString, so the text is always the layout's full width
            ''' whatever the field contents.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim len As Integer = Marshal.SizeOf(Me)
                    Dim vals(Marshal.SizeOf(Me) - 1) As Byte

                    ' We need some memory
                    Dim buff As IntPtr = Marshal.AllocHGlobal(len)

                    ' Copy the struct to unmanaged memory.
                    Try
                        Marshal.StructureToPtr(Me, buff, True)

                        ' And copy the unmanaged memory to our byte array
                        Marshal.Copy(buff, vals, 0, len)

                        ' Now we release the memory we just used
                    Finally
                        ' Running in Finally, the free happens even when StructureToPtr or Copy
                        ' throws, before the outer Catch reports the error.
                        Marshal.FreeHGlobal(buff)
                    End Try
                    Return ByteArrayToString(vals)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Returns a new structure parsed from str and leaves this one unchanged, so a caller
            ''' must assign the result to keep it.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    ' The text is padded to the layout size before its ANSI conversion, so a short
                    ' string fills every remaining field with spaces. PadRight never shortens, and
                    ' PtrToStructure reads only the first len bytes, so text beyond the layout
                    ' width is ignored. For example, "12" becomes 205 characters and DiNo receives
                    ' "12 ".
                    Dim len As Integer = Marshal.SizeOf(Me)
                    ' We need some memory
                    Dim buff As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
                    ' Use PtrToStructure to create a struct whose members
                    ' point into that memory.
                    Dim retStruct As QDBIStruct = DirectCast(Marshal.PtrToStructure(buff, Me.[GetType]()), QDBIStruct)
                    ' Now we release the memory we just used
                    Marshal.FreeHGlobal(buff)
                    Return retStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Same byte-per-character conversion as the HP helper, but a null array yields spaces
            ''' as long as sQDBIInt marshals to.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim len As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New [String](Space(1), len)
                    End If
                    Dim builder As New System.Text.StringBuilder()
                    For Each tmpByte As Byte In byteArray
                        builder.Append(Chr(tmpByte))
                    Next
                    Return builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Same UTF-16 encoding, two bytes per character, as the HP helper's StringToByteArray.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure STOCK_DESC
        Implements IMasterfileRetriever

        'This 'New' required in order for the initialization of an object property of a structure to work.
        Public Sub New(dummy As String)
            ' Tag and ExtraData are only created here; a record made with the default
            ' parameterless form keeps both as Nothing. FromString builds its result through this
            ' constructor, so records it returns have both set. The argument is not read.
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
        End Sub
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' Only these five fields travel through the fixed-width text; Tag, ExtraData and IsDirty
        ''' are not part of either layout.
        ''' </summary>
        Public DiNo As String
        Public WhNo As String
        Public SkNo As String
        Public Desc As String
        Public SeqNo As Integer
        ''' <summary>
        ''' Gives the byte width of one record: 45 for QDBI (3+2+6+30+4) and 42 for HP (2+2+6+30+2),
        ''' at one byte per Char under the default ANSI marshaling. In the HP case, AsString returns
        ''' text of exactly this length.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' Only "QDBI" selects the QDBI size, after the same Trim and UCase as in AsString and
            ' FromString, so " qdbi" gets the QDBI size too. Every other value falls through to the
            ' HP layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    Return Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function

        ''' <summary>
        ''' Serializes this record by padding each field to its width, converting it with a format
        ''' helper into the shared layout structure, then letting that structure marshal itself to
        ''' text. For HP, DiNo "1", SkNo "A" and Desc "BOLT" reach the helpers as "1 ", "A" plus
        ''' five spaces, and "BOLT" plus 26 spaces.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As [String] Implements IMasterfileRetriever.AsString
            ' Normalizing here means " qdbi " and "Qdbi" both select the QDBI branch, while any
            ' other text, including an empty string, selects HP.
            DataFormatString = Trim(UCase(DataFormatString))
            If DataFormatString = "QDBI" Then
                Try
                    ' With writes into the shared sQDBIInt, so these values replace whatever the
                    ' previous conversion from any instance left there.
                    With sQDBIInt
                        ' A null field is sent as spaces of the full width, so the helper always
                        ' receives a string at least as long as the width argument.
                        If Me.DiNo Is Nothing Then
                            .DiNo = InflateString(Space(3), 3, "0", False)
                        Else
                            ' DiNo is three wide here but two in HP, and only this branch converts
                            ' it through InflateString with "0" and False rather than
                            ' VBStrToHPStr.
                            .DiNo = InflateString(Me.DiNo.PadRight(3), 3, "0", False)
                        End If

                        If Me.WhNo Is Nothing Then
                            .WhNo = VBStrToHPStr(Space(2), 2)
                        Else
                            ' PadRight only lengthens, so a value longer than its width reaches
                            ' the helper unchanged, together with the width argument.
                            .WhNo = VBStrToHPStr(Me.WhNo.PadRight(2), 2)
                        End If

                        If Me.SkNo Is Nothing Then
                            .SkNo = VBStrToHPStr(Space(6), 6)
                        Else
                            .SkNo = VBStrToHPStr(Me.SkNo.PadRight(6), 6)
                        End If

                        If Me.Desc Is Nothing Then
                            .Desc = VBStrToHPStr(Space(30), 30)
                        Else
                            .Desc = VBStrToHPStr(Me.Desc.PadRight(30), 30)
                        End If

                        ' SeqNo is the only numeric field; here it fills a four-character QDBI
                        ' field, while the HP branch converts it with VarToCOMP into a
                        ' two-character field, both calls passing 4 and 0.
                        .SeqNo = VarToHPUnsignedNum(Me.SeqNo, 4, 0)

                    End With

                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' HP branch: the same null-to-spaces and padding rules as above, written into
                    ' the shared sHPInt with a two-character DiNo.
                    With sHPInt
                        If Me.DiNo Is Nothing Then
                            .DiNo = VBStrToHPStr(Space(2), 2)
                        Else
                            .DiNo = VBStrToHPStr(Me.DiNo.PadRight(2), 2)
                        End If

                        If Me.WhNo Is Nothing Then
                            .WhNo = VBStrToHPStr(Space(2), 2)
                        Else
                            .WhNo = VBStrToHPStr(Me.WhNo.PadRight(2), 2)
                        End If

                        If Me.SkNo Is Nothing Then
                            .SkNo = VBStrToHPStr(Space(6), 6)
                        Else
                            .SkNo = VBStrToHPStr(Me.SkNo.PadRight(6), 6)
                        End If

                        If Me.Desc Is Nothing Then
                            .Desc = VBStrToHPStr(Space(30), 30)
                        Else
                            .Desc = VBStrToHPStr(Me.Desc.PadRight(30), 30)
                        End If

                        .SeqNo = VarToCOMP(Me.SeqNo, 4, 0)

                    End With

                    ' HPStruct.AsString marshals these five fields to exactly 42 characters.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function
        ''' <summary>
        ''' Parses str into a new record without reading or changing this one, picking the layout
        ''' exactly as AsString does. The parsed layout is stored back into the shared sQDBIInt or
        ''' sHPInt, so the next AsString on any instance overwrites it.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As STOCK_DESC
            Try
                Dim b As New STOCK_DESC(Nothing)
                Dim DFString As String = Trim(UCase(DataFormatString))
                If DFString = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Only this DiNo read passes True as the second argument to HPStrToVBStr.
                    b.DiNo = HPStrToVBStr(New String(sQDBIInt.DiNo), True)
                    b.WhNo = HPStrToVBStr(New String(sQDBIInt.WhNo))
                    b.SkNo = HPStrToVBStr(New String(sQDBIInt.SkNo))
                    b.Desc = HPStrToVBStr(New String(sQDBIInt.Desc))
                    ' SeqNo is read with HPUnsignedNumToVar here and COMPToVar in the HP branch,
                    ' matching VarToHPUnsignedNum and VarToCOMP on the write side.
                    b.SeqNo = HPUnsignedNumToVar(New String(sQDBIInt.SeqNo))
                Else
                    sHPInt = sHPInt.FromString(str)
                    b.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
                    b.WhNo = HPStrToVBStr(New String(sHPInt.WhNo))
                    b.SkNo = HPStrToVBStr(New String(sHPInt.SkNo))
                    b.Desc = HPStrToVBStr(New String(sHPInt.Desc))
                    b.SeqNo = COMPToVar(New String(sHPInt.SeqNo))
                End If
                Return b
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function
        ' accepts an derived class instance of a base class implementing the class IMasterfileRetriever 
        '   in the TELTANORNetBase assembly
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The obj argument is not read; the text always comes from this instance, so the
            ' record to serialize must be the one the call is made on.
            Return Me.AsString(DataFormatString)
        End Function
        ' retrieves a derived class instance of a base class implementing the class IMasterfileRetriever 
        '   in the TELTANORNetBase assembly

        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' Returns a new STOCK_DESC boxed as IMasterfileRetriever; this instance's own fields
            ' stay as they were.
            Return Me.FromString(str, DataFormatString)
        End Function
        ''' <summary>
        ''' HP layout of 42 bytes in declaration order: DiNo occupies bytes 0-1, WhNo 2-3, SkNo 4-9,
        ''' Desc 10-39 and SeqNo 40-41.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WhNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SkNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeqNo() As Char
            Friend Function AsString() As String
                Try
                    Dim len As Integer = Marshal.SizeOf(Me)
                    Dim vals(Marshal.SizeOf(Me) - 1) As Byte

                    ' We need some memory
                    Dim buff As IntPtr = Marshal.AllocHGlobal(len)

                    ' Copy the struct to unmanaged memory.
                    Try
                        ' Copies the five fields into the buffer in declaration order, at the
                        ' offsets listed for this layout.
                        Marshal.StructureToPtr(Me, buff, True)

                        ' And copy the unmanaged memory to our byte array
                        Marshal.Copy(buff, vals, 0, len)

                        ' Now we release the memory we just used
                    Finally
                        Marshal.FreeHGlobal(buff)
                    End Try
                    Return ByteArrayToString(vals)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Accepts text from AsString or any text of the same layout; for example "0102" pads
            ''' to 42 characters and yields DiNo "01", WhNo "02" and spaces in SkNo, Desc and SeqNo.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim len As Integer = Marshal.SizeOf(Me)
                    ' We need some memory
                    Dim buff As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))
                    ' Use PtrToStructure to create a struct whose members
                    ' point into that memory.
                    Dim retStruct As HPStruct = DirectCast(Marshal.PtrToStructure(buff, Me.[GetType]()), HPStruct)
                    ' Now we release the memory we just used
                    Marshal.FreeHGlobal(buff)
                    Return retStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' A null array gives 42 spaces, the marshaled size of sHPInt, so a blank record still
            ''' has full width.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim len As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New [String](Space(1), len)
                    End If
                    Dim builder As New System.Text.StringBuilder()
                    For Each tmpByte As Byte In byteArray
                        builder.Append(Chr(tmpByte))
                    Next
                    Return builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' With UTF-16, 42 characters become 84 bytes, twice the width ByteArrayToString works
            ''' with for this layout.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>STOCK_DESC.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI layout for a stock description: 45 bytes, with a three-character DiNo and a
            ''' four-character SeqNo where HP uses two of each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WhNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SkNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SeqNo() As Char
        End Structure
        ''' <summary>
        ''' Both layout instances are shared by every STOCK_DESC. AsString fills one of them, and
        ''' FromString stores its parsed copy in one, so each call overwrites the values left by the
        ''' previous call on any instance.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
    End Structure

End Class
