' Converts records between string fields and fixed-width text in two layouts: an "HP" layout and a
' "QDBI" layout, chosen by a format string. Each layout is a private structure of fixed-length
' char arrays. It is marshalled into unmanaged memory and read back, so the field order and
' SizeConst values set the text positions. For COUNTY_FUND, AsString fills a shared scratch layout
' from the string fields through QSSHPNET conversions and renders it. FromString parses text into
' that shared scratch layout and builds a new COUNTY_FUND from it. Any format string other than
' "QDBI", after trimming and upper-casing, selects the HP layout.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
    Partial Structure CONTROL
        Implements IMasterfileRetriever

        ''' <summary>
        ''' QDBI layout for CONTROL: sixteen char fields laid end to end. Each Pos is the previous
        ''' Pos plus the previous len, for example RefYear at 3 = 1 + 2. Widening any SizeConst
        ''' shifts every later field and the total size.
        ''' </summary>
        Private Structure QDBIStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RefType() As Char 'Pos: 1 len: 2 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear() As Char 'Pos: 3 len: 4 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char 'Pos: 7 len: 6 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char 'Pos: 13 len: 3 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo() As Char 'Pos: 16 len: 4 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DatePaid() As Char 'Pos: 20 len: 8 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char 'Pos: 28 len: 30 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass() As Char 'Pos: 58 len: 50 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount() As Char 'Pos: 108 len: 16 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend LiabFlag() As Char 'Pos: 124 len: 2 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RecType() As Char 'Pos: 126 len: 2 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PostingCtl() As Char 'Pos: 128 len: 6 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend ActualDatePaid() As Char 'Pos: 134 len: 8 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char 'Pos: 142 len: 8 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char 'Pos: 150 len: 8 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char 'Pos: 158 len: 8 

            Friend Function AsString() As String
                Try
                    ' SizeOf(Me) is the sum of the SizeConst widths at one byte per char, 165 for
                    ' this layout, which matches the last field ending at position 165.
                    Dim theSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim theBytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged buffer is freed in the Finally block, so it is released even
                    ' when StructureToPtr or Copy throws.
                    Dim thePtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(theSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, thePtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(thePtr, theBytes, 0, theSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(thePtr)
                    End Try
                    ' Each byte becomes exactly one character, so the returned string is theSize
                    ' characters long and lines up with the Pos/len comments.
                    AsString = ByteArrayToString(theBytes)
                Catch ex As Exception
                    ' Every failure in these methods shows a message box and then rethrows as
                    ' ApplicationException, with the original message and stack trace folded into
                    ' its text. Callers therefore catch ApplicationException rather than the
                    ' original exception type.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' StringToHGlobalAnsi copies str as ANSI bytes plus a terminating null, and
            ''' PtrToStructure reads SizeOf bytes from that copy. A shorter str is therefore first
            ''' padded with spaces to the full 165-character layout. The instance this is called
            ''' on supplies only the type, and its fields are not read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim theSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A null str is passed through unpadded. A str longer than theSize is not cut
                    ' here, but PtrToStructure below reads only theSize bytes, so any characters
                    ' past the layout are ignored.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(theSize)))
                    Dim rv As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    ' The ANSI copy may only be freed after PtrToStructure, because the structure
                    ' is read directly from that memory.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = rv
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' A null array yields a string of spaces as long as the shared sQDBIInt layout.
            ''' Otherwise each byte goes through Chr, where values above 127 are mapped via the ANSI
            ''' code page, the same family of encoding that StringToHGlobalAnsi uses in FromString.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim thesize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        ByteArrayToString = New String(CChar(Space(1)), thesize)
                    Else
                        Dim sb As New System.Text.StringBuilder()
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next b
                        ByteArrayToString = sb.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' UnicodeEncoding emits two bytes per character, so this output is twice as long as
            ''' the one-byte-per-character strings that ByteArrayToString produces.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
        End Structure
    End Structure

    Partial Structure COUNTY_FUND
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are created only by the New(dummy) constructor; a default COUNTY_FUND
        ''' value leaves both Nothing.
        ''' </summary>
        Dim Tag As Object
        Dim ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        ''' <summary>
        ''' No method in this structure sets IsDirty, so values built by FromString start with it
        ''' False.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' These four strings hold the record's values. AsString writes a Nothing field as spaces
        ''' of the field's width in whichever layout is chosen.
        ''' </summary>
        Dim DiNo As String
        Dim FuNo As String
        Dim FuNo1 As String
        Dim FuNo2 As String

        ''' <summary>
        ''' HP layout, 22 chars in all. DiNo is 2 wide here against 3 in QDBI, while the other three
        ''' fields keep the same widths, so every later QDBI field sits one position further on.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char 'Pos: 1 len: 2 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend FuNo() As Char 'Pos: 3 len: 8 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend FuNo1() As Char 'Pos: 11 len: 6 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend FuNo2() As Char 'Pos: 17 len: 6 

            ''' <summary>
            ''' Same marshalling as the CONTROL layout, giving a 22-character string whose positions
            ''' match the Pos/len comments.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim theSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim theBytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim thePtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(theSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, thePtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(thePtr, theBytes, 0, theSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(thePtr)
                    End Try
                    AsString = ByteArrayToString(theBytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Same conversion as in the other layouts, so a shorter str is padded with spaces to
            ''' the 22-character HP layout. The result is a new value and the instance called on is
            ''' left unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim theSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Example: str "AB" is padded to "AB" plus 20 spaces. DiNo becomes "AB" and
                    ' FuNo, FuNo1 and FuNo2 are all spaces.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(theSize)))
                    Dim rv As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = rv
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Because this Shared helper belongs to HPStruct, its null-array fallback is 22
            ''' spaces, the size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim thesize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        ByteArrayToString = New String(CChar(Space(1)), thesize)
                    Else
                        Dim sb As New System.Text.StringBuilder()
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next b
                        ByteArrayToString = sb.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Same UTF-16 encoding as the CONTROL helper, two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI layout for COUNTY_FUND, 23 chars in all; only DiNo differs in width from the HP
            ''' layout.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char 'Pos: 1 len: 3 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend FuNo() As Char 'Pos: 4 len: 8 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend FuNo1() As Char 'Pos: 12 len: 6 
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend FuNo2() As Char 'Pos: 18 len: 6 

            Friend Function AsString() As String
                Try
                    Dim theSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim theBytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim thePtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(theSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, thePtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(thePtr, theBytes, 0, theSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(thePtr)
                    End Try
                    AsString = ByteArrayToString(theBytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Pads a shorter str with spaces to the 23-character QDBI layout.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' Example: a 25-character str is left as is by PadRight, and only its first 23
                ' characters fill the four fields.
                Try
                    Dim theSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(theSize)))
                    Dim rv As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = rv
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
        End Structure

        ''' <summary>
        ''' A VB structure cannot declare a parameterless constructor, so this one takes a dummy
        ''' argument it never reads; FromString passes Nothing. It is needed to give Tag and
        ''' ExtraData real instances.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' One scratch value per layout, shared by every COUNTY_FUND value. AsString overwrites all
        ''' four fields before rendering, and FromString replaces the whole value, so no field
        ''' carries over from an earlier call. GetSize and ByteArrayToString also read them for
        ''' their sizes.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' Example: "qdbi " trims and upper-cases to "QDBI" and returns 23. Any other text, "" or
        ''' Nothing returns 22, since VB string comparison treats Nothing as empty.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            'function to return the exact size in bytes of the structure for the current database.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Exit Function
            Else
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If
        End Function

        ''' <summary>
        ''' Each field is right-padded to its width, so "12" for FuNo becomes "12" plus six spaces
        ''' before VBStrToHPStr with width 8. PadRight never shortens a value that is already longer
        ''' than the width. The returned string reflects only this value's four fields.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Dim fString As String
            fString = Trim(UCase(DataFormatString))
            If fString = "QDBI" Then
                Try
                    ' The With block targets the Shared field itself, so the assignments change
                    ' the stored scratch value that AsString renders next. Through a property or a
                    ' local copy the assignments would be lost.
                    With sQDBIInt
                        If Not (DiNo Is Nothing) Then
                            ' DiNo alone is 3 wide in QDBI and goes through InflateString with "0"
                            ' rather than VBStrToHPStr. FromString reads it back with
                            ' DeflateString and width 2, the HP DiNo width, so keep these widths
                            ' in step with the layouts.
                            .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False).ToCharArray
                        Else
                            ' A null DiNo is sent as three spaces through the same InflateString
                            ' call, so the null and non-null paths convert alike.
                            .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                        End If
                        If Not (FuNo Is Nothing) Then
                            .FuNo = QSSHPNET.VBStrToHPStr(FuNo.PadRight(8), 8).ToCharArray
                        Else
                            .FuNo = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If Not (FuNo1 Is Nothing) Then
                            .FuNo1 = QSSHPNET.VBStrToHPStr(FuNo1.PadRight(6), 6).ToCharArray
                        Else
                            .FuNo1 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If Not (FuNo2 Is Nothing) Then
                            .FuNo2 = QSSHPNET.VBStrToHPStr(FuNo2.PadRight(6), 6).ToCharArray
                        Else
                            .FuNo2 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                    End With
                    ' Renders the 23-character QDBI text from the scratch value just filled.
                    AsString = sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else
                Try
                    ' HP path: the same steps, but DiNo is 2 wide and converted like the other
                    ' fields with VBStrToHPStr.
                    With sHPInt
                        If Not (DiNo Is Nothing) Then
                            .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2).ToCharArray
                        Else
                            .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                        End If
                        If Not (FuNo Is Nothing) Then
                            .FuNo = QSSHPNET.VBStrToHPStr(FuNo.PadRight(8), 8).ToCharArray
                        Else
                            .FuNo = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                        End If
                        If Not (FuNo1 Is Nothing) Then
                            .FuNo1 = QSSHPNET.VBStrToHPStr(FuNo1.PadRight(6), 6).ToCharArray
                        Else
                            .FuNo1 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                        If Not (FuNo2 Is Nothing) Then
                            .FuNo2 = QSSHPNET.VBStrToHPStr(FuNo2.PadRight(6), 6).ToCharArray
                        Else
                            .FuNo2 = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                        End If
                    End With
                    ' Renders the 22-character HP text.
                    AsString = sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If
        End Function

        ''' <summary>
        ''' Reads only str and DataFormatString, never this instance's fields. The result is a new
        ''' value with a fresh Tag and ExtraData and IsDirty False.
        ''' </summary>
        Public Function FromString(ByVal str As String, DataFormatString As String) As COUNTY_FUND
            Try
                Dim rVal As New COUNTY_FUND(Nothing)
                Dim fString As String
                fString = Trim(UCase(DataFormatString))
                If fString = "QDBI" Then
                    ' Replaces the shared scratch value with the parsed text. The instance
                    ' FromString is called on supplies only the layout type.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The 3-character QDBI DiNo is turned into a value of HP width 2 by
                    ' DeflateString with "0" and True, matching the InflateString call in
                    ' AsString.
                    rVal.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                    rVal.FuNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FuNo))
                    rVal.FuNo1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FuNo1))
                    rVal.FuNo2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FuNo2))
                Else
                    ' In the HP layout, all four fields go through HPStrToVBStr with no width
                    ' argument, since their widths already match the string fields' HP widths.
                    sHPInt = sHPInt.FromString(str)
                    rVal.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                    rVal.FuNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.FuNo))
                    rVal.FuNo1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.FuNo1))
                    rVal.FuNo2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.FuNo2))
                End If
                FromString = rVal
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>COUNTY_FUND.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' The obj parameter is not read. The text is always built from the instance this method is
        ''' called on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Parses str into a new COUNTY_FUND and returns it boxed as IMasterfileRetriever, leaving
        ''' this instance unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            StringToObject = FromString(str, DataFormatString)
        End Function
    End Structure

End Class
