' Converts PERPAY's ASN_STATUS record between its field values and fixed-width record text in one
' of two layouts, chosen by a format string that is trimmed and upper-cased. "QDBI" selects the
' QDBI layout, and any other value selects the HP layout. The public AsString fills a shared
' staging structure field by field through QSSHPNET converters, and that structure's own AsString
' then marshals it to unmanaged memory and reads it back one character per byte. The public
' FromString runs the reverse path: text is marshaled into the staging structure, and each column
' is converted back onto a new ASN_STATUS. The staging structures are Shared, so every call
' overwrites the one buffer that all instances use, while CODE_MSTR_NAME_HIST reports its layout
' widths through GetSize.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetShared.TELTANOR.BaseClass
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
     Partial Structure ASN_STATUS 
         Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' HP layout: each field marshals as an inline character array of its SizeConst, and with
        ''' no StructLayout attribute the structure marshals as sequential ANSI, one byte per
        ''' character, so field order here is the column order of the record text.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Two characters wide here against three in QDBIStruct, which is why the public
            ''' AsString and FromString handle the district differently for each layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AstDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend AstStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend AstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AstNameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AstAuditId() As Char
            ''' <summary>
            ''' The audit date and time columns are filled by numeric converters in the public
            ''' AsString, not by VBStrToHPStr like the text columns.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AstAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AstAuditTime() As Char

        
            <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214")> _
                Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf(Me) gives the unmanaged width of the layout, and the same
                    ' value sizes both the byte array and the allocation, so the copy covers
                    ' exactly one record.
                    Dim anInt As Integer = Marshal.SizeOf(Me), aByteArray(Marshal.SizeOf(Me) - 1) As Byte, ptr As IntPtr = Marshal.AllocHGlobal(anInt)
                    ' The marshaling sits in an inner Try so that the Finally frees the buffer
                    ' even when StructureToPtr or Copy throws; the outer Catch then reports the
                    ' error.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, aByteArray, 0, anInt)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the returned string is as long as the
                    ' layout's marshaled width.
                    Return ByteArrayToString(aByteArray)

                Catch ex As Exception
                    ' Every error path shows a message box and then throws an ApplicationException
                    ' that holds the message and stack trace as text; the caught exception is not
                    ' attached as InnerException, so callers see only this text.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214")> _
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim anInt As Integer, ptr As IntPtr
                    anInt = Marshal.SizeOf(Me)
                    ' A str longer than the record is not cut, because PadRight never shortens;
                    ' PtrToStructure reads only the record width from the front, so the extra
                    ' characters are ignored. Characters are converted through the system ANSI
                    ' code page.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(anInt)))
                    ' PtrToStructure reads a full record's width from the buffer, so a shorter str is
                    ' first padded with spaces to the layout: 70 characters for HP, 71 for QDBI.
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    ' When PtrToStructure yields no object, a default structure is returned, and
                    ' its character arrays are Nothing.
                    Dim structToRet As HPStruct = If(obj Is Nothing, New HPStruct(), CType(obj, HPStruct))
                    ' The values have already been copied into managed arrays, so the unmanaged
                    ' buffer can be released before returning.
                    Marshal.FreeHGlobal(ptr)
                    Return structToRet

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Builds the record text with Chr, which maps bytes above 127 through the current ANSI
            ''' code page. A Nothing array yields a string of spaces as wide as the shared HP
            ''' staging structure.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim len As Integer = Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then Return New String(CChar(Space(1)), len)
                    Dim result As String = ""
                    For Each item As Byte In byteArray
                        result &= Chr(item).ToString
                    Next
                    Return result

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try

            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian through UnicodeEncoding, which gives two bytes per
            ''' character and no byte-order mark. ByteArrayToString, by contrast, maps one byte to
            ''' one character.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As UnicodeEncoding = New UnicodeEncoding()
                    Return encoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI layout: the same columns in the same order as HPStruct, except that the district is
        ''' three characters wide, so the layout is one character wider.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend AstDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend AstStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend AstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AstNameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AstAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AstAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AstAuditTime() As Char

        
            <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214")> _
                Friend Function AsString() As String
                Try
                    ' Uses the same marshal-and-copy path as HPStruct.AsString, over this layout's
                    ' width.
                    Dim anInt As Integer = Marshal.SizeOf(Me), aByteArray(Marshal.SizeOf(Me) - 1) As Byte, ptr As IntPtr = Marshal.AllocHGlobal(anInt)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, aByteArray, 0, anInt)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(aByteArray)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214")> _
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim anInt As Integer, ptr As IntPtr
                    anInt = Marshal.SizeOf(Me)
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(anInt)))
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    Dim structToRet As QDBIStruct = If(obj Is Nothing, New QDBIStruct(), CType(obj, QDBIStruct))
                    Marshal.FreeHGlobal(ptr)
                    Return structToRet

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' The Nothing fallback uses the QDBI staging width, so it is one character
                    ' longer than the HP fallback.
                    Dim len As Integer = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then Return New String(CChar(Space(1)), len)
                    Dim result As String = ""
                    For Each item As Byte In byteArray
                        result &= Chr(item).ToString
                    Next
                    Return result

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try

            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As UnicodeEncoding = New UnicodeEncoding()
                    Return encoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Serializes this ASN_STATUS into record text. After trimming and upper-casing, "QDBI"
        ''' selects the QDBI layout, and every other value, including an empty string, selects the
        ''' HP layout. Text fields are padded to their column width before conversion, and a Nothing
        ''' field becomes spaces of that width, so every column keeps its width.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
                Dim DFS As String
                DFS = Trim(UCase(DataFormatString))
                Dim resultstr As String
                If DFS = "QDBI" Then
                    Try
                        ' With binds to the shared staging structure, so its earlier contents are
                        ' overwritten here. Lower-case names such as .astdist bind to the same
                        ' fields because VB names are case-insensitive.
                        With sQDBIInt
                    If Me.AstDist IsNot Nothing Then
                        ' The district goes through InflateString with width 3 and "0" rather than
                        ' VBStrToHPStr. FromString pairs this with DeflateString to width 2, so a
                        ' change here must be mirrored there.
                        .astdist = QSSHPNET.InflateString(Me.AstDist.PadRight(3),3,"0",False)
                    else
                        .astdist = QSSHPNET.InflateString(Space(3),3,"0",False)
                    End If
                    If Me.AstStatus IsNot Nothing Then
                        .aststatus = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AstStatus.PadRight(6),6)
                    else
                        .aststatus = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6),6)
                    End If
                    If Me.AstName IsNot Nothing Then
                        .astname = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AstName.PadRight(30),30)
                    else
                        .astname = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30),30)
                    End If
                    If Me.AstNameAbbr IsNot Nothing Then
                        .astnameabbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AstNameAbbr.PadRight(8),8)
                    else
                        .astnameabbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8),8)
                    End If
                    If Me.AstAuditId IsNot Nothing Then
                        .astauditid = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AstAuditId.PadRight(8),8)
                    else
                        .astauditid = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8),8)
                    End If
                    ' Date and time have no Nothing check and go through numeric converters; the 8
                    ' passed for the time matches its 8-character column.
                    .astauditdate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Me.AstAuditDate)
                    .astaudittime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.AstAuditTime,8,0)
                        End With

                        ' The staging structure's own AsString produces the text, so the result
                        ' length equals that layout's marshaled width.
                        resultstr = sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try

                else
                    ' HP branch: it keeps the same field order and converters, except that the
                    ' district is padded to 2 and passed through VBStrToHPStr like the other text
                    ' columns.
                    Try
                        With sHPInt
                    If Me.AstDist IsNot Nothing Then
                        .astdist = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AstDist.PadRight(2),2)
                    else
                        .astdist = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2),2)
                    End If
                    If Me.AstStatus IsNot Nothing Then
                        .aststatus = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AstStatus.PadRight(6),6)
                    else
                        .aststatus = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6),6)
                    End If
                    If Me.AstName IsNot Nothing Then
                        .astname = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AstName.PadRight(30),30)
                    else
                        .astname = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30),30)
                    End If
                    If Me.AstNameAbbr IsNot Nothing Then
                        .astnameabbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AstNameAbbr.PadRight(8),8)
                    else
                        .astnameabbr = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8),8)
                    End If
                    If Me.AstAuditId IsNot Nothing Then
                        .astauditid = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AstAuditId.PadRight(8),8)
                    else
                        .astauditid = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8),8)
                    End If
                    .astauditdate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Me.AstAuditDate)
                    .astaudittime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.AstAuditTime,8,0)
                        End With

                        resultstr = sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    End Try

                End If
                ' resultstr is set on both branches; any failure throws an ApplicationException
                ' before this point.
                Return resultstr
        End Function

        ''' <summary>
        ''' Parses record text into a new ASN_STATUS. This instance's fields are not read, only the
        ''' shared staging structures, which still hold the parsed columns after the call. Format
        ''' selection works as in AsString.
        ''' </summary>
        Public Function FromString(str as String, DataFormatString as string) As ASN_STATUS
                Try
                    Dim returnStruct As New ASN_STATUS(Nothing)
                    Dim DFS As String
                    DFS = Trim(UCase(DataFormatString))
                    If DFS = "QDBI" Then
                        ' The parsed value is stored back into the shared staging field before its
                        ' columns are read.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DeflateString takes the 3-character QDBI district down to width 2 with
                        ' "0" and True, paired with the InflateString call in AsString.
                        returnStruct.AstDist = QSSHPNET.DeflateString(new String(sQDBIInt.astdist),2,"0",true)
                        returnStruct.AstStatus = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.aststatus))
                        returnStruct.AstName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.astname))
                        returnStruct.AstNameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.astnameabbr))
                        returnStruct.AstAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.astauditid))
                        returnStruct.AstAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.astauditdate)) 
                        ' CInt rounds the converted time to the nearest integer and throws
                        ' OverflowException outside the Integer range; the Catch below rethrows
                        ' that as an ApplicationException.
                        returnStruct.AstAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.astaudittime),0))

                    Else
                        sHPInt = sHPInt.FromString(str)
                        ' The HP district is already two characters wide, so it goes through
                        ' HPStrToVBStr like the other text columns.
                        returnStruct.AstDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.astdist))
                        returnStruct.AstStatus = QSSHPNET.HPStrToVBStr(New String(sHPInt.aststatus))
                        returnStruct.AstName = QSSHPNET.HPStrToVBStr(New String(sHPInt.astname))
                        returnStruct.AstNameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.astnameabbr))
                        returnStruct.AstAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.astauditid))
                        returnStruct.AstAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sHPInt.astauditdate)) 
                        returnStruct.AstAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.astaudittime),0))

                    End If
                Return returnStruct
                Catch ex As Exception
                    MsgBox("Error in Public FromString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>ASN_STATUS.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try

            End Function

            ''' <summary>
            ''' The obj argument is ignored: the text always comes from this instance through
            ''' AsString.
            ''' </summary>
            Public Function ObjectToString(obj As IMasterfileRetriever,DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
            End Function

            ''' <summary>
            ''' Returns the parsed ASN_STATUS boxed as IMasterfileRetriever; this instance's fields
            ''' are left as they were.
            ''' </summary>
            Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str,DataFormatString)
            End Function
    End Structure
    Partial Structure CODE_MSTR_NAME_HIST 
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are created only by the Sub New(dummy) constructor, so a structure
        ''' made by Dim or by New without arguments has both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        
       Public IsDirty As Boolean 
        ''' <summary>
        ''' Members declared with Dim in a VB structure are Public, so these fields are as visible
        ''' as Tag and ExtraData.
        ''' </summary>
        Dim CmnhDiNo as String
        Dim CmnhCodeType as String
        Dim CmnhCodeValue as String
        Dim CmnhName as String
        Dim CmnhAbbr as String
        ''' <summary>
        ''' An unset DateTime field holds DateTime.MinValue, since structure fields start zeroed.
        ''' </summary>
        Dim CmnhDateStart as DateTime
        Dim CmnhDateEnd as DateTime
        Dim CmnhActiveFlag as String
        Dim CmnhFlag02 as String
        Dim CmnhFlag03 as String
        Dim CmnhFlag04 as String
        Dim CmnhFlag05 as String
        Dim CmnhFlag06 as String
        Dim CmnhFlag07 as String
        Dim CmnhFlag08 as String
        Dim CmnhFlag09 as String
        Dim CmnhFlag10 as String
        Dim CmnhAuditId as String
        Dim CmnhAuditDate as DateTime
        Dim CmnhAuditTime as integer

            ''' <summary>
            ''' These shared staging structures, one per layout, serve all CODE_MSTR_NAME_HIST
            ''' values, and GetSize measures them.
            ''' </summary>
            Private Shared sHPInt As New HPStruct
            Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' VB does not allow a structure to declare a parameterless Sub New, so this constructor
        ''' takes a parameter and ignores it; its only work is creating Tag and ExtraData.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
          
        ''' <summary>
        ''' Returns the marshaled width in bytes of the staging structure for the chosen layout,
        ''' which is the length of one record in that format.
        ''' </summary>
        public Shared Function GetSize(DataFormatString as String) As Integer
            dim Result as integer 
                ' This check trims and upper-cases before matching "QDBI", as AsString and
                ' FromString do. " qdbi" therefore returns the QDBI size here.
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Result = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The label reads GetSizeQDBI and the other branch reads GetSizeMPE, so an
                    ' error report shows which layout failed to measure.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  " & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
            Try
                Result = Marshal.SizeOf(sHPInt)
            Catch ex As Exception
                MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  " & "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
            End If
            Return Result
        End Function
        
    End Structure
    
End Class
