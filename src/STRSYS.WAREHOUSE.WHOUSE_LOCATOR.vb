' Converts warehouse-locator records between a .NET structure with named fields and fixed-width
' text records that use one character per byte, in one of two layouts chosen by a format string. A
' trimmed, case-insensitive "QDBI" selects the QDBI layout, and any other value selects the
' 112-byte HP layout. Writing passes each field through a QSSHPNET converter into a shared layout
' structure, which is then marshalled to unmanaged memory, copied out as bytes and turned into a
' string. Reading runs the reverse path: the padded ANSI string is marshalled back into that
' shared structure, and each field is converted out into a new record. Each Try block here shows
' the failure in a message box and then throws an ApplicationException that carries the message
' and stack-trace text.
Option Explicit On
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS

    Partial Public Structure WAREHOUSE
        Implements IMasterfileRetriever

        '---------------------------------------------------------------------
        ' The internal structure that holds the data in it's native form
        '---------------------------------------------------------------------
        <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)>
        Private Structure QDBIStruct

            ''' <summary>
            ''' Fields are fixed-size ANSI character arrays packed with no gaps, so the record is
            ''' 3+2+30+8+8+8+8+8+8 = 83 bytes. Each field starts at the sum of the sizes before it;
            ''' for example, Name starts at offset 5.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateAdded() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateChged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend OprIdAdd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend OprIdChg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TimeStamp() As Char

            ''' <summary>
            ''' The current field values are marshalled in declaration order into unmanaged memory,
            ''' copied into a managed byte array, and turned into a string with one character per
            ''' marshalled byte.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    ' create the byte array to put the data in and send it back
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' VB array bounds are inclusive, so an upper bound of SizeOf - 1 gives exactly
                    ' iSize elements, which is 83 for this layout.
                    Dim barr(Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged block must stay allocated until Marshal.Copy has read it. The
                    ' Finally below frees it after that, or when marshalling throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)

                    ' copy the structure to the byte array
                    Try
                        ' CharSet.Ansi makes each Char array element marshal as one byte, which is
                        ' why the byte count equals the character count.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, barr, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' convert the byte array to a string and send it back
                    AsString = ByteArrayToString(barr)
                Catch ex As Exception
                    ' The message box appears before the throw, so an interactive user sees the
                    ' failure even when a caller catches the ApplicationException. Only the
                    ' original message and stack-trace text travel in the new exception.
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>WAREHOUSE.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>WAREHOUSE.  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' The string is converted to ANSI bytes and the structure is read from the start of
            ''' that buffer, so a shorter str is padded with spaces to a full record (83 characters
            ''' for this layout). Any characters after the record are ignored.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' Padding makes the ANSI buffer at least iSize characters long before
                    ' PtrToStructure reads iSize bytes from it; for example, "01" becomes "01"
                    ' followed by 81 spaces. A Nothing str is passed through unpadded.
                    Dim ptr As System.IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' PtrToStructure fills new Char arrays from consecutive offsets: the first 3
                    ' bytes go to DiNo, the next 2 to No, and so on through TimeStamp.
                    Dim aStruct As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    ' The instance this is called on is left unchanged, so callers must assign the
                    ' returned structure to keep the parsed values.
                    FromString = aStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>WAREHOUSE.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>WAREHOUSE.  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            '----------------------------------------------------------------------------------
            ' Private helper functions used to translate the data types
            '----------------------------------------------------------------------------------
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' For a Nothing input, the width of the blank record comes from Marshal.SizeOf
                    ' of sQDBIInt.
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)

                    ' if there is no data, just pad the thing with blanks
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a full-width run of spaces rather than an empty
                        ' string, so the output still has record length.
                        ByteArrayToString = New String(CChar(Space(1)), iSize)
                        Return ByteArrayToString
                    End If

                    ' convert the byte array to a string and send it back
                    Dim s As New System.Text.StringBuilder

                    Dim b As Byte
                    ' Chr turns each byte into exactly one character, so the output length equals
                    ' the byte count. Bytes 0 to 127 keep their code, and higher bytes are mapped
                    ' through the system ANSI code page.
                    For Each b In byteArray
                        s.Append(Chr(b))
                    Next b
                    ByteArrayToString = s.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>WAREHOUSE.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>WAREHOUSE.  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian bytes, two per character with
                    ' no byte-order mark, so "ABC" gives 6 bytes. This is not the
                    ' one-byte-per-character form that ByteArrayToString reads.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    StringToByteArray = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>WAREHOUSE.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>WAREHOUSE.  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure ' internal QDBI structure

    End Structure ' WAREHOUSE

    Partial Public Structure WHOUSE_LOCATOR
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are in neither record layout: AsString ignores them, and FromString
        ''' gives each result fresh, empty instances.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Neither conversion sets or reads this flag, so a record returned by FromString starts
        ''' with it False.
        ''' </summary>
        Public IsDirty As Boolean
        Public DiNo As String
        Public WhNo As String
        Public No As String
        ''' <summary>
        ''' Only the HP layout writes Dist; a QDBI read fills it from the same DiNo characters that
        ''' DiNo comes from.
        ''' </summary>
        Public Dist As String
        Public Name As String
        Public NameAbbr As String
        Public DateAdded As Date
        Public DateChged As Date
        Public OprIdAdd As String
        Public OprIdChg As String
        ''' <summary>
        ''' Both formats write this as a numeric field. On reading, CInt throws OverflowException if
        ''' the decoded value is outside Integer range, which makes FromString fail.
        ''' </summary>
        Public TimeStamp As Integer
        ''' <summary>
        ''' Only the HP layout carries this 40-character field. QDBI output leaves it out, and QDBI
        ''' reads leave it Nothing.
        ''' </summary>
        Public Rfu As String

        ''' <summary>
        ''' These shared scratch layouts are common to every WHOUSE_LOCATOR value. AsString fills
        ''' one before serializing it, and FromString overwrites one with the parsed record, so each
        ''' holds only the data of the last call that used it.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A VB structure cannot declare a parameterless constructor, so this one takes an argument
        ''' it never uses in order to allocate Tag and ExtraData. A value made without it, such as a
        ''' plain Dim, has both set to Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' As in AsString and FromString, the format is trimmed and case-folded here. Any other
            ' value returns the HP layout size of 112 bytes, while "qdbi" gets the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' Marshal.SizeOf counts marshalled bytes from the ByValArray sizes rather than
                ' managed memory, so it matches the length of the strings that AsString produces
                ' for the same format.
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trimming and upper-casing make " qdbi " select the QDBI layout; every other value,
            ' including an empty string or Nothing, falls through to the HP layout.
            Dim sFormat As String = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        If DiNo IsNot Nothing Then
                            ' A Nothing value becomes spaces of the field width, so the converter
                            ' always receives a value of that width. Every string field in both
                            ' branches follows this rule with its own width. DiNo alone goes
                            ' through InflateString here rather than VBStrToHPStr.
                            .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False)
                        Else
                            .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If WhNo IsNot Nothing Then
                            .WhNo = QSSHPNET.VBStrToHPStr(WhNo.PadRight(2), 2)
                        Else
                            .WhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If No IsNot Nothing Then
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(3), 8)
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(3), 8)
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
                        ' Dates use VBDateToHPUnsignedNum here but VBDateToCOMP in the HP branch,
                        ' so the same Date is stored differently in each layout.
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
                        .TimeStamp = QSSHPNET.VarToHPUnsignedNum(TimeStamp, 8, 0)
                    End With
                    ' Dist and Rfu are never assigned in this branch, so their values have no
                    ' effect on QDBI output. Serialization runs only after every layout field has
                    ' been set from this record.
                    AsString = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' This is the HP branch: every field, including Dist and Rfu, is written into
                    ' the shared sHPInt before it is serialized to 112 characters.
                    With sHPInt
                        If DiNo IsNot Nothing Then
                            .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If WhNo IsNot Nothing Then
                            .WhNo = QSSHPNET.VBStrToHPStr(WhNo.PadRight(2), 2)
                        Else
                            .WhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If No IsNot Nothing Then
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(8), 8)
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(8), 8)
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
                        .DateAdded = QSSHPNET.VBDateToCOMP(DateAdded)
                        .DateChged = QSSHPNET.VBDateToCOMP(DateChged)
                        If OprIdAdd IsNot Nothing Then
                            ' Operator ids are padded to 4 characters here, compared with 8 in the
                            ' QDBI branch, because the HP layout gives them 4 bytes each.
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(4), 4)
                        Else
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If OprIdChg IsNot Nothing Then
                            .OprIdChg = QSSHPNET.VBStrToHPStr(OprIdChg.PadRight(4), 4)
                        Else
                            .OprIdChg = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' TimeStamp uses VarToCOMP here and VarToHPUnsignedNum in the QDBI branch;
                        ' both calls pass 8 and 0 as the further arguments.
                        .TimeStamp = QSSHPNET.VarToCOMP(TimeStamp, 8, 0)
                        If Rfu IsNot Nothing Then
                            .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(40), 40)
                        Else
                            .Rfu = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If
                    End With
                    ' The result depends only on the values just written, because every HPStruct
                    ' field was reassigned above.
                    AsString = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Builds and returns a new record rather than filling Me. The receiver's fields are
        ''' neither read nor changed; only the shared layout buffer for the chosen format is
        ''' overwritten.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As WHOUSE_LOCATOR
            Try
                ' The constructor allocates Tag and ExtraData for the result; its argument is
                ' ignored.
                Dim rec As New WHOUSE_LOCATOR(Nothing)
                Dim sFormat As String = Trim(UCase(DataFormatString))
                If sFormat = "QDBI" Then
                    ' QDBIStruct.FromString returns a new structure, so the result is stored back
                    ' in the shared field, and every field read below comes from that stored copy.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' DiNo is read back with DeflateString using 2, "0" and True, while AsString
                    ' writes it with InflateString using width 3, "0" and False.
                    rec.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                    rec.WhNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.WhNo))
                    rec.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
                    ' The QDBI layout has no Dist field, so Dist is built from the same DiNo
                    ' characters with the same arguments and always equals rec.DiNo.
                    rec.Dist = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                    rec.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                    rec.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                    rec.DateAdded = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateAdded))
                    rec.DateChged = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateChged))
                    rec.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OprIdAdd))
                    rec.OprIdChg = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OprIdChg))
                    ' CInt converts the value returned by HPUnsignedNumToVar and throws if it is
                    ' outside Integer range; the catch below then turns that into an
                    ' ApplicationException.
                    rec.TimeStamp = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TimeStamp), 0))
                Else
                    ' The HP path reads all twelve fields from the marshalled structure, including
                    ' Dist and Rfu, which the QDBI path does not read from their own bytes.
                    sHPInt = sHPInt.FromString(str)
                    rec.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                    rec.WhNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.WhNo))
                    rec.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
                    rec.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                    rec.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                    rec.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                    rec.DateAdded = QSSHPNET.COMPToVBDate(New String(sHPInt.DateAdded))
                    rec.DateChged = QSSHPNET.COMPToVBDate(New String(sHPInt.DateChged))
                    rec.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(sHPInt.OprIdAdd))
                    rec.OprIdChg = QSSHPNET.HPStrToVBStr(New String(sHPInt.OprIdChg))
                    ' TimeStamp is decoded with COMPToVar, the counterpart of the VarToCOMP call
                    ' in AsString, and then narrowed to Integer by CInt.
                    rec.TimeStamp = CInt(QSSHPNET.COMPToVar(New String(sHPInt.TimeStamp), 0))
                    rec.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                End If
                FromString = rec
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString &
                       "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString &
                                               "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored, so the value serialized is always Me; callers must call
        ''' this on the record they want written.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new record boxed as IMasterfileRetriever and leaves Me unchanged. Callers must
        ''' cast back to WHOUSE_LOCATOR to reach the fields.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        '---------------------------------------------------------------------
        ' The internal structure that holds the data in it's native form
        '---------------------------------------------------------------------
        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential,
        Pack:=1, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)>
        Partial Private Structure HPStruct

            ''' <summary>
            ''' The fields pack with no gaps to 2+2+8+2+30+8+4+4+4+4+4+40 = 112 bytes, the size
            ''' GetSize reports for any format other than QDBI. For example, Name starts at offset
            ''' 14 and Rfu at offset 72.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend WhNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateAdded() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateChged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend OprIdAdd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend OprIdChg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TimeStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)>
            Friend Rfu() As Char

            ''' <summary>
            ''' Follows the same marshalling path as QDBIStruct.AsString and passes the 112
            ''' marshalled bytes to ByteArrayToString.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    ' create the byte array to put the data in and send it back
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' With an inclusive upper bound of SizeOf - 1, the array holds exactly iSize
                    ' bytes, which is 112 here.
                    Dim barr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)

                    ' copy the structure to the byte array
                    Try
                        ' The unmanaged block must stay allocated until Marshal.Copy has read it,
                        ' so the Finally frees it only after the copy or after a marshalling
                        ' exception.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, barr, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' convert the byte array to a string and send it back
                    AsString = ByteArrayToString(barr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>WHOUSE_LOCATOR.  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure

End Class
