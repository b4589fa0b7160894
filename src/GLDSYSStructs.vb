' Converts between .NET field values and fixed-width character records in two layouts, chosen by a
' format name: "QDBI", or any other value for the HP layout. PO_REQ_DEF_SPLIT.AsString fills a
' shared layout structure field by field through QSSHPNET converters. It then marshals that
' structure into unmanaged memory and reads the bytes back as a string, one character per byte.
' FromString goes the other way: the record string is copied into ANSI memory, marshalled into the
' layout structure, and each character array is converted back into the public fields. Failures
' are shown in a message box and rethrown as an ApplicationException that carries the original
' message and stack trace only as text, not as an inner exception.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

Partial Public Structure PO_REQ_CONTROL
        Implements IMasterfileRetriever

    Partial Private Structure HPStruct
        'Structure containing HP data types.
        'HP Name c COMMENT=a |REFDIST=m3RZ2 |PRREFYEAR=V2Y4 |PRNO=m6RZ4 |BOARDDATE=D1 |BOARDAGENDA=x8 |BOARDWHO=a4 |FINAPPDATE=D1 |FINAPPREASON=x30 |FINAPPWHO=a4 |HELDUNAPPROVEDDATE=D1 |HELDUNAPPROVEDREASON=x30 |HELDUNAPPROVEDWHO=a4 |REAPPDATE=D1 |REAPPREASON=x30 |REAPPWHO=a4 |@-;
        'Passed Immed Status record:'-- 375 bytes
        'Passed Immed Status record:7/1/2016 4:00:21 PM

        'Structure containing VBNET data types.
        Friend Function FromString(ByVal str As String) As HPStruct


            Try
                Dim size As Integer

                ' Marshal.SizeOf(Me) measures only the layout, and Me's field values play no part.
                ' A Nothing str skips padding, so StringToHGlobalAnsi returns IntPtr.Zero and
                ' PtrToStructure then returns Nothing, which the check below handles.
                size = Marshal.SizeOf(Me)

                'Marshall the array in the structure.

                Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                Dim strct As Object
                strct = Marshal.PtrToStructure(ptr, Me.GetType)
                Dim retVal As HPStruct
                ' A Nothing result only follows from a Nothing str, and the caller then gets a
                ' default HPStruct.
                If strct Is Nothing Then
                    retVal = New HPStruct
                Else
                    retVal = DirectCast(strct, HPStruct)
                End If
                ' The unmanaged copy is released only after PtrToStructure has copied its contents
                ' into the managed value; FreeHGlobal does nothing for IntPtr.Zero.
                Marshal.FreeHGlobal(ptr)
                FromString = retVal
            Catch e As Exception
                ' The message box blocks until the user closes it, and only then is the error
                ' rethrown to the caller.
                MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try

        End Function

        'ByteArrayToString and StringToByteArray is used because unicodeencoding 
        'is needed (marshal.ptrtostructure does not like ansi).

        Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
            Try
                Dim Size As Integer
                ' With Nothing input the result is a run of spaces as long as the marshalled size
                ' of sHPInt, not as long as the input.
                Size = Marshal.SizeOf(sHPInt)
                If byteArray Is Nothing Then
                    ByteArrayToString = New String(Space(1), Size)
                    Exit Function
                End If
                Dim str As New System.Text.StringBuilder()
                Dim element As Byte
                'For each loop used so that arrays of any size can be marshalled.
                For Each element In byteArray
                    ' Chr maps each byte to one character through the current ANSI code page, so
                    ' the string has exactly one character per byte; for example, bytes 65 and 66
                    ' give "AB".
                    str.Append(Chr(CInt(element)))
                Next
                ByteArrayToString = str.ToString
            Catch e As Exception
                MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
                Dim encoding As System.Text.UnicodeEncoding
                encoding = New System.Text.UnicodeEncoding()
                ' UnicodeEncoding.GetBytes writes two little-endian bytes per character and no
                ' byte-order mark, so "AB" becomes 65, 0, 66, 0.
                Return encoding.GetBytes(str)
            Catch e As Exception
                MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_CONTROL.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_CONTROL.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

    End Structure

    ''' <summary>
    ''' Fields are laid out in declaration order as fixed-length character arrays, one byte per
    ''' character under the structure's ANSI character set. Marshal.SizeOf is therefore
    ''' 3+4+6+9*8+3*30 = 175 bytes, and every string this layout reads or writes is that long.
    ''' </summary>
    Private Structure QDBIStruct
        'Structure containing QDBI HP data types.  
        'This structure is an array that matches the structure above.  It only contains pic x records 
        'that should be captured in one array.
        'Structure containing VBNET data types.
        'HP Name c COMMENT=a |REFDIST=m3RZ2 |PRREFYEAR=V2Y4 |PRNO=m6RZ4 |BOARDDATE=D1 |BOARDAGENDA=x8 |BOARDWHO=a4 |FINAPPDATE=D1 |FINAPPREASON=x30 |FINAPPWHO=a4 |HELDUNAPPROVEDDATE=D1 |HELDUNAPPROVEDREASON=x30 |HELDUNAPPROVEDWHO=a4 |REAPPDATE=D1 |REAPPREASON=x30 |REAPPWHO=a4 |@-;
        'Passed Immed Status record:'-- 375 bytes
        'Passed Immed Status record:7/1/2016 4:00:21 PM

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PrRefYear As Char()
        ''' <summary>
        ''' Offsets follow from the widths above: RefDist fills bytes 0-2, PrRefYear 3-6, and PrNo
        ''' 7-12.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PrNo As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BoardDate As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BoardAgenda As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BoardWho As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FinAppDate As Char()
        ''' <summary>
        ''' FinAppReason starts at byte 45 (3+4+6 plus four 8-byte fields) and runs 30 bytes, up to
        ''' byte 74.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend FinAppReason As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FinAppWho As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HeldUnapprovedDate As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend HeldUnapprovedReason As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HeldUnapprovedWho As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ReAppDate As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend ReAppReason As Char()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ReAppWho As Char()


        Friend Function AsString() As String
            Try
                'Marshall the structure as an array of bytes.

                Dim Size As Integer
                ' StructureToPtr writes the fields into the new unmanaged buffer, the bytes are
                ' copied into holder, and ByteArrayToString turns them into a string of the same
                ' length, 175 characters here.
                Size = Marshal.SizeOf(Me)
                Dim holder(Marshal.SizeOf(Me) - 1) As Byte
                Dim ptr As IntPtr = Marshal.AllocHGlobal(Size)
                Try
                    Marshal.StructureToPtr(Me, ptr, True)
                    Marshal.Copy(ptr, holder, 0, Size)
                Finally
                    ' Freeing in Finally releases the buffer even when StructureToPtr or Copy
                    ' throws.
                    Marshal.FreeHGlobal(ptr)
                End Try
                AsString = ByteArrayToString(holder)
            Catch e As Exception
                MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Returns a new QDBIStruct parsed from str; Me supplies only its type and size.
        ''' </summary>
        Friend Function FromString(ByVal str As String) As QDBIStruct

            Try
                Dim size As Integer

                size = Marshal.SizeOf(Me)

                'Marshall the array in the structure.

                Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                Dim strct As Object
                ' PtrToStructure reads Marshal.SizeOf(Me) bytes from the ANSI copy, so a
                ' shorter str is first padded with spaces to that many single-byte characters.
                strct = Marshal.PtrToStructure(ptr, Me.GetType)
                Dim retVal As QDBIStruct
                ' A Nothing str leads to IntPtr.Zero and a Nothing result, so a default QDBIStruct
                ' with Nothing arrays is returned.
                If strct Is Nothing Then
                    retVal = New QDBIStruct
                Else
                    retVal = DirectCast(strct, QDBIStruct)
                End If
                Marshal.FreeHGlobal(ptr)
                FromString = retVal
            Catch e As Exception
                MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try

        End Function

        'ByteArrayToString and StringToByteArray is used because unicodeencoding 
        'is needed (marshal.ptrtostructure does not like ansi).

        Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
            Try
                Dim Size As Integer
                ' With Nothing input the result is spaces as long as the marshalled size of
                ' sQDBIInt.
                Size = Marshal.SizeOf(sQDBIInt)
                If byteArray Is Nothing Then
                    ByteArrayToString = New String(Space(1), Size)
                    Exit Function
                End If
                Dim str As New System.Text.StringBuilder()
                Dim element As Byte
                'For each loop used so that arrays of any size can be marshalled.
                For Each element In byteArray
                    str.Append(Chr(CInt(element)))
                Next
                ByteArrayToString = str.ToString
            Catch e As Exception
                MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
                Dim encoding As System.Text.UnicodeEncoding
                encoding = New System.Text.UnicodeEncoding()
                Return encoding.GetBytes(str)
            Catch e As Exception
                MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_CONTROL.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_CONTROL.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

    End Structure

End Structure

Partial Public Structure PO_REQ_DEF_SPLIT
        Implements IMasterfileRetriever

    ''' <summary>
    ''' Tag and ExtraData are created only by New(dummy); values made with New PO_REQ_DEF_SPLIT,
    ''' including those returned by FromString, leave both Nothing.
    ''' </summary>
    Public Tag As Object
    Public ExtraData As Dictionary(Of String, Object)
    ''' <summary>
    ''' Neither AsString nor FromString sets or reads IsDirty.
    ''' </summary>
    Public IsDirty As Boolean
    Public RefDist As String
    Public RefYear As String
    Public PrNo As String
    Public LineNo As String
    Public AcctLine As String
    Public Percent As Double
    ''' <summary>
    ''' Rfu is written and read only in the HP layout; a QDBI FromString leaves it Nothing.
    ''' </summary>
    Public Rfu As String
    Public AuditDate As Date
    Public AuditTime As Integer
    Public AuditId As String

    ''' <summary>
    ''' These two instances are shared by every PO_REQ_DEF_SPLIT value, so each AsString or
    ''' FromString call overwrites whatever the previous call on any value left in them.
    ''' </summary>
    Private Shared sHPInt As New HPStruct
    Private Shared sQDBIInt As New QDBIStruct

    ''' <summary>
    ''' A VB structure cannot declare a parameterless constructor, so the dummy argument, which is
    ''' never read, gives a constructor that creates Tag and ExtraData.
    ''' </summary>
    Public Sub New(ByVal dummy As String)
        Tag = New Object
        ExtraData = New Dictionary(Of String, Object)
    End Sub

    ''' <summary>
    ''' Any format name other than QDBI, including an empty one, returns the HP layout size.
    ''' </summary>
    Public Shared Shadows Function GetSize(ByVal DataFormatString As String) As Integer
        Dim retval As Integer
        Dim size As Integer
        ' As in AsString and FromString, the name is trimmed and upper-cased before this
        ' comparison, so "qdbi" or " QDBI" gets the QDBI size.
        If Trim(UCase(DataFormatString)) = "QDBI" Then
            Try
                size = Marshal.SizeOf(sQDBIInt)
                retval = size
            Catch e As Exception
                MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        Else
            Try
                size = Marshal.SizeOf(sHPInt)
                retval = size
            Catch e As Exception
                MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End If

        Return retval
    End Function

    'Structure containing public AsString methods.

    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
        Dim DPStr As String
        Dim retVal As String
        ' Only the trimmed, upper-cased name QDBI selects that layout, so "qdbi " also does;
        ' anything else, Nothing included, takes the HP branch.
        DPStr = Trim(UCase(DataFormatString))
        If DPStr = "QDBI" Then
            'QDBI
            'Load VBtypes into a QDBI structure Ascii structure.
            Try
                ' Writing through With sQDBIInt changes the shared instance itself, so its fields
                ' reflect this value until the next call on any instance.
                With sQDBIInt
                    If RefDist IsNot Nothing Then
                        ' RefDist is requested at width 3 here but width 2 in the HP branch, and
                        ' RefYear uses the pattern XXXX here against width 2 there. PadRight adds
                        ' spaces but never truncates, so a longer value reaches the converter
                        ' whole.
                        .RefDist = QSSHPNET.InflateString(RefDist.PadRight(3), 3, "0", False)
                    Else
                        .RefDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                    End If
                    If RefYear IsNot Nothing Then
                        .RefYear = QSSHPNET.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX")
                    Else
                        .RefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                    End If
                    If PrNo IsNot Nothing Then
                        .PrNo = QSSHPNET.VBStrToHPStr(PrNo.PadRight(6), 6)
                    Else
                        .PrNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                    End If
                    If LineNo IsNot Nothing Then
                        .LineNo = QSSHPNET.VBStrToHPStr(LineNo.PadRight(4), 4)
                    Else
                        .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    If AcctLine IsNot Nothing Then
                        .AcctLine = QSSHPNET.VBStrToHPStr(AcctLine.PadRight(4), 4)
                    Else
                        .AcctLine = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If

                    ' Percent and AuditTime pass the same width arguments in both layouts, (3, 4)
                    ' and (8, 0), though through different converters.
                    .Percent = QSSHPNET.VarToQDBISignedNum(Percent, 3, 4)

                    .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)

                    .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)

                    ' AuditId is padded to 8 characters here and to 4 in the HP layout.
                    If AuditId IsNot Nothing Then
                        .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                    Else
                        .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                    End If

                End With
                ' This branch never writes Rfu, so the QDBI record carries no Rfu value.
                retVal = sQDBIInt.AsString
            Catch e As Exception
                MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        Else
            'HP
            'Load VBtypes into an HP structure Ascii structure.
            Try
                With sHPInt
                    ' Each string field follows the same rule as in the QDBI branch: a Nothing
                    ' value becomes blanks of the field width, and anything else is space-padded
                    ' to at least that width.
                    If RefDist IsNot Nothing Then
                        .RefDist = QSSHPNET.VBStrToHPStr(RefDist.PadRight(2), 2)

                    Else
                        .RefDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If RefYear IsNot Nothing Then
                        .RefYear = QSSHPNET.VBStrToHPStr(RefYear.PadRight(2), 2)
                    Else
                        .RefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If PrNo IsNot Nothing Then
                        .PrNo = QSSHPNET.VBStrToHPStr(PrNo.PadRight(6), 6)
                    Else
                        .PrNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                    End If
                    If LineNo IsNot Nothing Then
                        .LineNo = QSSHPNET.VBStrToHPStr(LineNo.PadRight(4), 4)
                    Else
                        .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    If AcctLine IsNot Nothing Then
                        .AcctLine = QSSHPNET.VBStrToHPStr(AcctLine.PadRight(4), 4)
                    Else
                        .AcctLine = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If

                    .Percent = QSSHPNET.VarToCOMP3(Percent, 3, 4)

                    ' Rfu is the widest field, at 50 characters, and is written only in this
                    ' layout.
                    If Rfu IsNot Nothing Then
                        .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(50), 50)
                    Else
                        .Rfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                    End If

                    .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)

                    .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)

                    If AuditId IsNot Nothing Then
                        .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                    Else
                        .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If

                End With
                ' The string comes from the shared sHPInt just filled, so its length is the HP
                ' layout's marshalled size.
                retVal = sHPInt.AsString
            Catch e As Exception
                MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  " _
                & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End If

        ' This is reached only when no exception escaped, because every failure above is rethrown.
        Return retVal

    End Function

    ''' <summary>
    ''' Ignores Me's fields and returns a new value filled from str; as a side effect the shared
    ''' layout instance is replaced with the parsed record.
    ''' </summary>
    Public Shadows Function FromString(ByVal str As String, ByVal DataFormatString As String) As PO_REQ_DEF_SPLIT

        ' Created without the dummy constructor, so Tag and ExtraData stay Nothing in the result.
        Dim retVal As New PO_REQ_DEF_SPLIT
        Dim DPStr As String
        DPStr = Trim(UCase(DataFormatString))
        Try
            If DPStr = "QDBI" Then
                'QDBI
                sQDBIInt = sQDBIInt.FromString(str)
                'Translate QDBI HP types into VB Types

                retVal.RefDist = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True) 'for searching in QSSnet
                ' RefYear is read back with the pattern XX, while AsString wrote it with XXXX, so
                ' the two directions use different year widths.
                retVal.RefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX") 'for searching in QSSnet
                retVal.PrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PrNo))

                retVal.LineNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LineNo))

                retVal.AcctLine = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcctLine))

                ' CDbl and CInt throw when the converter's result cannot be converted; that
                ' exception is reported and wrapped like any other.
                retVal.Percent = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Percent), 4))

                retVal.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))

                retVal.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))

                retVal.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))

            Else
                'HP
                'Translate HP types into VB Types
                sHPInt = sHPInt.FromString(str)
                ' The HP branch reads every field as plain text except Percent, AuditDate and
                ' AuditTime, which go through their own converters.
                retVal.RefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDist))

                retVal.RefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYear))

                retVal.PrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PrNo))

                retVal.LineNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.LineNo))

                retVal.AcctLine = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcctLine))

                retVal.Percent = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.Percent), 3, 4))

                retVal.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))

                retVal.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))

                retVal.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))

                retVal.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))

            End If
            ' Returning inside Try means a failure in any field conversion discards the partly
            ' filled retVal.
            Return retVal
        Catch e As Exception
            MsgBox("Error in Public FromString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  " _
            & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  " _
            & "message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
        End Try
    End Function

    'Need to provide the below types of functions for each structure in order to satisfy the
    'IMasterfileRetriever interface.
    Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
        ' obj is not used; the string always comes from this value.
        Return AsString(DataFormatString)
    End Function

    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
        ' The returned structure is boxed into the interface type, so the caller holds a copy and
        ' casts back to PO_REQ_DEF_SPLIT to reach its fields.
        Return FromString(str, DataFormatString)
    End Function

End Structure


End Class
