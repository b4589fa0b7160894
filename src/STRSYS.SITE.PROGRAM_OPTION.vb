' Converts a site master record between its public fields and two fixed-width text layouts, chosen
' by a format string: "QDBI" (85 characters) or, for any other value, the HP layout (106
' characters). Public AsString copies each field into a shared layout buffer through QSSHPNET
' conversions, marshals that buffer to unmanaged memory and turns the bytes back into text.
' FromString runs the reverse: the text is copied to unmanaged memory as ANSI, marshalled into a
' layout structure, and each part is converted into a new SITE built with the one-argument
' constructor. Both layout buffers are Shared by every SITE value, so each call overwrites them,
' and GetSize reads their marshalled sizes. Every error is shown in a message box and then
' rethrown as an ApplicationException carrying the message and stack trace as text.
Option Strict Off
Option Explicit On

Imports LorroZo.Databases.clsHandleDB
Imports LorroZo.Memory.clsMemory
Imports LorroZo.TextFiles
Imports LorroZo.TELTANORNetBase


Partial Public Class STRSYS


    Partial Public Structure SITE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Set to a new Object by the one-argument constructor; neither serialization path reads or
        ''' writes it.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Created empty by the one-argument constructor; it is not part of either text layout, so
        ''' a round trip through AsString and FromString does not carry its entries.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' No method in this structure sets or reads it, so values built by FromString have it
        ''' False.
        ''' </summary>
        Public IsDirty As Boolean

        ''' <summary>
        ''' Written as 2 characters in the HP layout and through InflateString into 3 in QDBI; a
        ''' QDBI read passes it to DeflateString with 2.
        ''' </summary>
        Public DiNo As String
        Public No As String
        ''' <summary>
        ''' Only the HP layout has a Dist slot (2 characters), so QDBI output drops it.
        ''' </summary>
        Public Dist As String
        Public Name As String
        Public NameAbbr As String
        ''' <summary>
        ''' Stored in 4 characters by VBDateToCOMP in HP, and in 8 by VBDateToHPUnsignedNum in QDBI.
        ''' </summary>
        Public DateAdded As Date
        Public DateChged As Date
        ''' <summary>
        ''' 4 characters in the HP layout, 8 in QDBI; the same widths apply to OprIdChg.
        ''' </summary>
        Public OprIdAdd As String
        Public OprIdChg As String
        ''' <summary>
        ''' Written through VarToCOMP into a 4-character HP slot or VarToHPUnsignedNum into an
        ''' 8-character QDBI slot, and read back through CInt.
        ''' </summary>
        Public TimeStamp As Integer
        ''' <summary>
        ''' Only in the HP layout (40 characters); a QDBI read leaves it Nothing.
        ''' </summary>
        Public Rfu As String

        'begin HP declares

        Private Structure HPStruct
            ''' <summary>
            ''' HP record: with the structure's default ANSI marshalling each Char array takes one
            ''' byte per element, in declaration order, so 2+4+2+30+8+4+4+4+4+4+40 gives the 106
            ''' bytes; for example Name sits at offsets 8 to 37.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DiNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend No() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Dist() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)>
            Friend Name() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend NameAbbr() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DateAdded() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DateChged() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend OprIdAdd() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend OprIdChg() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend TimeStamp() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=40)>
            Friend Rfu() As Char

            Friend Function AsString() As String
                Try
                    ' Size of the marshalled record, 106 bytes for this layout; the byte array and
                    ' the unmanaged block are both sized from it.
                    Dim recordSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ByteStruct(0 To Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The block is released in the Finally, so it is freed even when
                    ' StructureToPtr or Copy throws.
                    Dim StructPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(recordSize)
                    Try
                        ' Writes every Char array into its fixed slot as one ANSI byte per
                        ' character.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, StructPtr, True)
                        Runtime.InteropServices.Marshal.Copy(StructPtr, ByteStruct, 0, recordSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(StructPtr)
                    End Try
                    ' One character per byte, so the text is as long as the record.
                    Return STRSYS.SITE.HPStruct.ByteArrayToString(ByteStruct)
                Catch e As Exception
                    ' The message box appears before the rethrow, so a caller that catches the
                    ' ApplicationException has already had the error shown; the new exception
                    ' keeps the original only as message text, with no inner exception.
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & _
                        "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' A shorter str is padded with spaces to SizeOf(Me) characters (106 here), because
            ''' PtrToStructure reads that many bytes from the copy made by StringToHGlobalAnsi.
            ''' Characters past the record are ignored, and Me is not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As SITE.HPStruct
                Try
                    Dim StructSize As Integer
                    StructSize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim strPtr As IntPtr
                    ' StringToHGlobalAnsi writes the padded text plus a terminating zero byte, so
                    ' the block holds at least StructSize bytes when each character becomes one
                    ' byte.
                    strPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(StructSize)))
                    Dim ts As New SITE.HPStruct
                    ' PtrToStructure builds new arrays from the fixed slots; for example, Dist
                    ' comes from offsets 6 and 7.
                    ts = CType(Runtime.InteropServices.Marshal.PtrToStructure(strPtr, Me.GetType), SITE.HPStruct)
                    ' The returned structure holds only managed arrays, so the block can be freed
                    ' here.
                    Runtime.InteropServices.Marshal.FreeHGlobal(strPtr)
                    FromString = ts
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & _
                        "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Always the HP size; it is used only to build the blank result for a Nothing
                    ' array.
                    Dim ArraySize As Integer = Runtime.InteropServices.Marshal.SizeOf(SITE.sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields 106 spaces, a blank HP record.
                        ByteArrayToString = New String(CChar(Space(1)), ArraySize)
                        Exit Function
                    End If

                    Dim mySB As New System.Text.StringBuilder()
                    ' Each byte becomes one character through Chr, so 106 bytes give a
                    ' 106-character string.
                    For Each b As Byte In byteArray
                        mySB.Append(Chr(b))
                    Next
                    Return mySB.ToString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & _
                        "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian, two bytes per character, so
                    ' "AB" gives 4 bytes, unlike the one byte per character that ByteArrayToString
                    ' reads back.
                    Dim Encoder As New System.Text.UnicodeEncoding
                    Return Encoder.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & _
                        "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure
        'end HP declares

        'begin pocket access declares

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI record: 3+4+30+8+8+8+8+8+8 one-byte slots give 85 bytes, with DiNo at offsets 0
            ''' to 2, Name at 7 to 36 and TimeStamp at 77 to 84; it has no Dist or Rfu slot.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)>
            Friend DiNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend No() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)>
            Friend Name() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend NameAbbr() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DateAdded() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DateChged() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend OprIdAdd() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend OprIdChg() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend TimeStamp() As Char

            Friend Function AsString() As String
                Try
                    Dim recordSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ByteStruct(0 To Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' Freed in the Finally below, as in the HP AsString, so an exception does not
                    ' leave the block allocated.
                    Dim StructPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(recordSize)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, StructPtr, True)
                        Runtime.InteropServices.Marshal.Copy(StructPtr, ByteStruct, 0, recordSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(StructPtr)
                    End Try
                    ' The 85 bytes just copied are handed to ByteArrayToString to build the text.
                    Return ByteArrayToString(ByteStruct)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & _
                        "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' A shorter str is padded with spaces to 85 characters. PtrToStructure reads SizeOf(Me)
            ''' bytes from the ANSI copy of str.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As SITE.QDBIStruct
                Try
                    Dim StructSize As Integer
                    StructSize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim strPtr As IntPtr
                    ' PadRight pads but never cuts, so a longer str keeps its extra characters;
                    ' PtrToStructure reads only the first 85 bytes.
                    strPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(StructSize)))
                    Dim ts As New SITE.QDBIStruct
                    ' For example, NameAbbr is taken from offsets 37 to 44 of the text.
                    ts = CType(Runtime.InteropServices.Marshal.PtrToStructure(strPtr, Me.GetType), SITE.QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(strPtr)
                    FromString = ts
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & _
                        "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure
        'end pocket access declares

        Private Shared sQDBIInt As SITE.QDBIStruct
        ''' <summary>
        ''' Shared scratch buffer for the HP layout, used the same way; HPStruct.ByteArrayToString
        ''' also measures it for its blank result.
        ''' </summary>
        Private Shared sHPInt As SITE.HPStruct

        ''' <summary>
        ''' "QDBI" returns the QDBI size (85). The name is trimmed and case folded first, as in
        ''' AsString and FromString, so "qdbi" or " QDBI " also returns the QDBI size. Anything
        ''' else returns the HP size (106).
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    ' The two catch blocks report different method names, so the message tells
                    ' which layout's size failed.
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & _
                        "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & _
                        "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If

        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trimmed and upper-cased first, so "qdbi" selects QDBI, while an empty or Nothing
            ' format string falls to the HP layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' Inside the With, bare names such as DiNo read this SITE's fields and
                        ' dotted names write the shared buffer; every QDBI slot is assigned, so no
                        ' value from an earlier call remains.
                        With sQDBIInt
                            ' A Nothing field is written as blanks of the slot width, here 3
                            ' spaces; the other string fields follow the same rule.
                            If DiNo IsNot Nothing Then
                                .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False)
                            Else
                                .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If No IsNot Nothing Then
                                .No = QSSHPNET.VBStrToHPStr(No.PadRight(3), 4)
                            Else
                                .No = QSSHPNET.VBStrToHPStr(Space(3), 4)
                            End If
                            If Name IsNot Nothing Then
                                ' PadRight only lengthens, so a Name longer than 30 reaches
                                ' VBStrToHPStr whole, with 30 as the width argument.
                                .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                            Else
                                .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If NameAbbr IsNot Nothing Then
                                .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                            Else
                                .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' Dates go into the 8-character QDBI slots through
                            ' VBDateToHPUnsignedNum.
                            .DateAdded = QSSHPNET.VBDateToHPUnsignedNum(DateAdded)
                            .DateChged = QSSHPNET.VBDateToHPUnsignedNum(DateChged)

                            If OprIdAdd IsNot Nothing Then
                                .OprIdAdd = QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(8), 8)
                            Else
                                .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If OprIdChg IsNot Nothing Then
                                .OprIdChg = QSSHPNET.VBStrToHPStr(OprIdChg.PadRight(8), 8)
                            Else
                                .OprIdChg = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If

                            ' TimeStamp fills the last 8 QDBI characters.
                            .TimeStamp = QSSHPNET.VarToHPUnsignedNum(TimeStamp, 8, 0)
                        End With
                        ' Marshals the buffer just filled, giving the 85-character QDBI text.
                        AsString = sQDBIInt.AsString
                    Catch e As Exception
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & _
                            "<stacktrace>" & e.StackTrace.ToString)
                    End Try

                ' Every format other than "QDBI" uses the HP layout, including empty and Nothing.
                Case Else
                    Try
                        With sHPInt
                            'begin translation code
                            If DiNo IsNot Nothing Then
                                ' Widths here follow HPStruct: 2 for DiNo, 4 for No, 2 for Dist.
                                .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                            Else
                                .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If No IsNot Nothing Then
                                .No = QSSHPNET.VBStrToHPStr(No.PadRight(4), 4)
                            Else
                                .No = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If Dist IsNot Nothing Then
                                .Dist = QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2)
                            Else
                                .Dist = QSSHPNET.VBStrToHPStr(Space(2), 2)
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
                            ' HP dates use VBDateToCOMP and fill 4-character slots, half the QDBI
                            ' width.
                            .DateAdded = QSSHPNET.VBDateToCOMP(DateAdded)
                            .DateChged = QSSHPNET.VBDateToCOMP(DateChged)
                            If OprIdAdd IsNot Nothing Then
                                ' Operator ids take 4 characters in HP against 8 in QDBI.
                                .OprIdAdd = QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(4), 4)
                            Else
                                .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If OprIdChg IsNot Nothing Then
                                .OprIdChg = QSSHPNET.VBStrToHPStr(OprIdChg.PadRight(4), 4)
                            Else
                                .OprIdChg = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' TimeStamp goes into a 4-character slot through VarToCOMP.
                            .TimeStamp = QSSHPNET.VarToCOMP(TimeStamp, 8, 0)
                            ' Rfu is written only in the HP layout, padded to 40.
                            If Rfu IsNot Nothing Then
                                .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(40), 40)
                            Else
                                .Rfu = QSSHPNET.VBStrToHPStr(Space(40), 40)
                            End If
                            'end translation code
                        End With
                        ' Marshals the filled buffer into the 106-character HP text.
                        AsString = sHPInt.AsString
                    Catch e As Exception
                        MsgBox("Error in public AsString.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & _
                            "<stacktrace>" & e.StackTrace.ToString)
                    End Try
            End Select
        End Function

        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As SITE
            Try
                ' Built with the one-argument constructor so Tag and ExtraData exist on the
                ' result; the argument is ignored. Me is not changed; only the shared buffers are.
                FromString = New SITE(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parse result replaces the shared QDBI buffer, and the fields below
                        ' are read from it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            'begin translation code 
                            FromString.DiNo = QSSHPNET.DeflateString(New String(.DiNo), 2, "0", True)
                            FromString.No = QSSHPNET.HPStrToVBStr(New String(.No))
                            ' QDBI has no Dist slot, so Dist is taken from the same DiNo
                            ' characters, without DeflateString.
                            FromString.Dist = QSSHPNET.HPStrToVBStr(New String(.DiNo))
                            FromString.Name = QSSHPNET.HPStrToVBStr(New String(.Name))
                            FromString.NameAbbr = QSSHPNET.HPStrToVBStr(New String(.NameAbbr))
                            ' The 8-character QDBI dates are read with HPUnsignedNumToVBDate, the
                            ' counterpart of the writer in AsString.
                            FromString.DateAdded = QSSHPNET.HPUnsignedNumToVBDate(New String(.DateAdded))
                            FromString.DateChged = QSSHPNET.HPUnsignedNumToVBDate(New String(.DateChged))
                            FromString.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(.OprIdAdd))
                            FromString.OprIdChg = QSSHPNET.HPStrToVBStr(New String(.OprIdChg))
                            ' If the converted number does not fit an Integer, CInt throws and the
                            ' catch below reports it.
                            FromString.TimeStamp = CInt(QSSHPNET.HPUnsignedNumToVar(New String(.TimeStamp), 0))
                            'end translation code            
                        End With

                    Case Else
                        ' The parse result replaces the shared HP buffer, and each of the 11 slots
                        ' is read from it.
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            'begin translation code 
                            FromString.DiNo = QSSHPNET.HPStrToVBStr(New String(.DiNo))
                            FromString.No = QSSHPNET.HPStrToVBStr(New String(.No))
                            FromString.Dist = QSSHPNET.HPStrToVBStr(New String(.Dist))
                            FromString.Name = QSSHPNET.HPStrToVBStr(New String(.Name))
                            FromString.NameAbbr = QSSHPNET.HPStrToVBStr(New String(.NameAbbr))
                            ' The 4-character HP dates are read back through COMPToVBDate.
                            FromString.DateAdded = QSSHPNET.COMPToVBDate(New String(.DateAdded))
                            FromString.DateChged = QSSHPNET.COMPToVBDate(New String(.DateChged))
                            FromString.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(.OprIdAdd))
                            FromString.OprIdChg = QSSHPNET.HPStrToVBStr(New String(.OprIdChg))
                            FromString.TimeStamp = CInt(QSSHPNET.COMPToVar(New String(.TimeStamp), 0))
                            ' Rfu is filled only on this path.
                            FromString.Rfu = QSSHPNET.HPStrToVBStr(New String(.Rfu))
                            'end translation code            
                        End With
                End Select
            Catch e As Exception
                ' Any failure in either branch, including those already reported by the inner
                ' methods, is shown again and wrapped once more.
                MsgBox("Error in Public FromString.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>STRSYS and structure>SITE.  message>" & e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not used; the text always comes from Me.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new SITE boxed as the interface; Me keeps its values.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' The unused string lets a SITE be created with Tag and ExtraData set, since a default
        ''' SITE value leaves both Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

    End Structure

    Partial Public Structure PROGRAM_OPTION

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Same UTF-16 conversion as the SITE version, two bytes per character, with errors
            ''' naming PROGRAM_OPTION.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim Encoder As New System.Text.UnicodeEncoding
                    Return Encoder.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>PROGRAM_OPTION.  message>" & e.Message.ToString & _
                        "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

End Class
