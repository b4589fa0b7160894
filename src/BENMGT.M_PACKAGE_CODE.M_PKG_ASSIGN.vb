' Converts records between .NET structures and fixed-width character strings in one of two
' layouts, chosen by a format string: "QDBI" (after trimming and upper-casing) or anything else,
' which is handled as the HP layout. M_PKG_ASSIGN.AsString converts each public field through
' QSSHPNET helpers into the char arrays of a layout structure. That structure then marshals itself
' to unmanaged memory and reads the bytes back as one character per byte. FromString runs the
' other way: the string is marshalled into the layout structure, and each field is converted back
' into a new M_PKG_ASSIGN. The layout structures live in Shared fields, so every call reuses and
' overwrites the same buffer for all instances.
Imports LorroZo.TELTANORNetBase

Partial Public Class BENMGT

    Partial Public Structure M_PACKAGE_CODE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width QDBI record layout for M_PACKAGE_CODE, with fields laid out in declaration
        ''' order. Under default ANSI marshalling each Char takes one byte, so the record is 197
        ''' bytes: 93 for the name and default fields, 80 for the twenty plan slots and 24 for the
        ''' three audit fields.
        ''' </summary>
        Private Structure QDBIStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend BpkDist() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BpkPackage() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend BpkName() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BpkNameAbbr() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkDftLevel() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BpkDftFteCalc() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BpkDftFteLock() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BpkDftEmpxRule() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BpkDftSection125() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BpkDftPrimary() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BpkDftCobra() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BpkDftUserFieldM() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BpkDftUserFieldD() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BpkDftSalCalc() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BpkDftSalLock() As Char
            ''' <summary>
            ''' A 32-character block that the code here fills and reads only as a whole.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=32)> Friend BpkDftRfu() As Char
            ''' <summary>
            ''' Twenty consecutive four-character plan slots, numbered 1 to 20; their positions
            ''' follow directly after BpkDftRfu.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_1() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_2() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_3() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_4() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_5() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_6() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_7() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_8() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_9() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_10() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_11() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_12() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_13() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_14() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_15() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_16() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_17() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_18() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_19() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_20() As Char
            ''' <summary>
            ''' Audit date, time and id each take eight characters in this layout.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BpkAuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BpkAuditTime() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BpkAuditId() As Char

            ''' <summary>
            ''' Serializes the structure by marshalling it into a freshly allocated unmanaged block
            ''' and copying that block back into a byte array of the same size. The array is then
            ''' turned into a string with one character per byte, so the result length equals the
            ''' marshalled size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iLen As Integer
                    ' SizeOf measures the marshalled (unmanaged) size set by the SizeConst values,
                    ' not the managed size of the array references.
                    iLen = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(iLen)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, iLen)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when the marshal or
                        ' copy step throws.
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return (ByteArrayToString(byteArray))
                Catch ex As Exception
                    ' Shows the error in a message box, then rethrows it as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace; the original exception is not attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses a record string into a new QDBIStruct and returns it; Me is used only for its
            ''' marshalled size and its type, and its fields are left untouched.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim iLen As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character plus a terminator, and
                    ' PtrToStructure then reads a full record from that memory. So a shorter str
                    ' is first padded with spaces to the full record length.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    ' PtrToStructure reads exactly iLen bytes. If str is longer than the record,
                    ' the extra characters are ignored; for example, a 200-character string
                    ' against a 197-byte record loses its last 3 characters.
                    Dim retStruct As QDBIStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return (retStruct)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a string with one character per byte, the inverse of the byte layout that the
            ''' marshalling in AsString produces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    ' A Nothing array yields a string of spaces as long as the marshalled size of
                    ' sQDBIInt, so callers still get a full-width blank record.
                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), iLen)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    Dim thisByte As Byte
                    For Each thisByte In byteArray
                        ' Chr maps each byte value to a single character, so a record of 197 bytes
                        ' becomes a string of 197 characters.
                        sb.Append(Chr(thisByte))
                    Next
                    Return (sb.ToString)
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses UTF-16, so each character becomes two bytes; "AB" gives 4 bytes. This does not
            ''' match the one-byte-per-character form that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure M_PKG_ASSIGN
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        Public Tag As Object
        ''' <summary>
        ''' Caller-owned extra values. The constructor creates an empty dictionary, and the
        ''' conversions in this code neither read nor copy it.
        ''' </summary>
        Public ExtraData As Generic.Dictionary(Of String, Object)
        ''' <summary>
        ''' None of the conversions here set or read this flag; a struct returned by FromString
        ''' starts with it False.
        ''' </summary>
        Public IsDirty As Boolean
        Public BpaDiNo As String
        Public BpaSsNo As String
        Public BpaPackage As String
        Public BpaRfu As String
        ''' <summary>
        ''' Stored as an unsigned number in QDBI and as COMP in HP; see AsString and FromString.
        ''' </summary>
        Public BpaAuditDate As Date
        Public BpaAuditTime As Integer '  VarToHPUnsignedNum/HPUnsignedNumToVar
        Public BpaAuditId As String

        ''' <summary>
        ''' Shared buffers used by every instance for serializing and parsing. Each AsString or
        ''' FromString call overwrites the one it uses, so the contents reflect only the most recent
        ''' call.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is ignored. Calling this constructor, unlike the implicit default one,
        ''' leaves Tag and ExtraData non-Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Generic.Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the record length in bytes for the chosen layout, measured from the marshalled
        ''' size of the shared layout structure. For HP this is 2+2+2+50+4+4+4 = 68 bytes under one
        ''' byte per character.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' As in AsString and FromString, this trims and upper-cases the format before
            ' comparing. So "qdbi" or " QDBI" gets the QDBI size here, matching the layout
            ' those methods would use.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any format other than QDBI, including an empty or Nothing string, is
                    ' measured with the HP layout.
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Serializes this instance into a fixed-width record. Each string field is padded,
        ''' converted and stored in the shared layout structure, and that structure then marshals
        ''' itself to the final string.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim sFormat As String = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    ' The With block writes straight into the Shared field, so these assignments
                    ' replace whatever an earlier call left there.
                    With sQDBIInt
                        If BpaDiNo IsNot Nothing Then
                            ' QDBI stores the first field three wide through InflateString with
                            ' "0", while HP stores it two wide; FromString maps the QDBI form back
                            ' to width 2 with DeflateString.
                            .BpaDiNo = CType(QSSHPNET.InflateString(BpaDiNo.PadRight(3), 3, "0", False), Char())
                        Else
                            ' A Nothing field is replaced by spaces of the field width, so the
                            ' record keeps its full length instead of marshalling a missing array.
                            .BpaDiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If BpaSsNo IsNot Nothing Then
                            ' PadRight only lengthens: a short value is filled with trailing
                            ' spaces to the width, while a longer value reaches VBStrToHPStr
                            ' unchanged, with the width as its second argument.
                            .BpaSsNo = CType(QSSHPNET.VBStrToHPStr(BpaSsNo.PadRight(2), 2), Char())
                        Else
                            .BpaSsNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If BpaPackage IsNot Nothing Then
                            .BpaPackage = CType(QSSHPNET.VBStrToHPStr(BpaPackage.PadRight(2), 2), Char())
                        Else
                            .BpaPackage = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If BpaRfu IsNot Nothing Then
                            ' The 50-character RFU field has the same width in both layouts.
                            .BpaRfu = CType(QSSHPNET.VBStrToHPStr(BpaRfu.PadRight(50), 50), Char())
                        Else
                            .BpaRfu = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        ' In QDBI the date is stored as an unsigned number; the HP branch uses
                        ' COMP for the same field.
                        .BpaAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(BpaAuditDate), Char())
                        ' Audit time is written with 8 digits and 0 decimals here, against 6
                        ' digits in the HP branch.
                        .BpaAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(BpaAuditTime, 8, 0), Char())
                        If BpaAuditId IsNot Nothing Then
                            ' The audit id is eight characters in QDBI but four in HP. The same id
                            ' therefore round-trips fully only in QDBI when it is longer than four
                            ' characters.
                            .BpaAuditId = CType(QSSHPNET.VBStrToHPStr(BpaAuditId.PadRight(8), 8), Char())
                        Else
                            .BpaAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                    End With
                    ' The shared structure now holds every field, so its own AsString produces the
                    ' record bytes as one string.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' HP layout path, taken for every format other than QDBI; it uses COMP
                    ' conversions for the date and time fields.
                    With sHPInt
                        If BpaDiNo IsNot Nothing Then
                            ' Unlike the QDBI branch, the first field is two wide and is not
                            ' inflated with "0".
                            .BpaDiNo = CType(QSSHPNET.VBStrToHPStr(BpaDiNo.PadRight(2), 2), Char())
                        Else
                            .BpaDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If BpaSsNo IsNot Nothing Then
                            .BpaSsNo = CType(QSSHPNET.VBStrToHPStr(BpaSsNo.PadRight(2), 2), Char())
                        Else
                            .BpaSsNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If BpaPackage IsNot Nothing Then
                            .BpaPackage = CType(QSSHPNET.VBStrToHPStr(BpaPackage.PadRight(2), 2), Char())
                        Else
                            .BpaPackage = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If BpaRfu IsNot Nothing Then
                            .BpaRfu = CType(QSSHPNET.VBStrToHPStr(BpaRfu.PadRight(50), 50), Char())
                        Else
                            .BpaRfu = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        End If
                        ' COMP encoding for the date, which FromString reverses with COMPToVBDate.
                        .BpaAuditDate = CType(QSSHPNET.VBDateToCOMP(BpaAuditDate), Char())
                        ' Time is written with 6 digits and 0 decimals, to be read back by
                        ' COMPToVar.
                        .BpaAuditTime = CType(QSSHPNET.VarToCOMP(BpaAuditTime, 6, 0), Char())
                        If BpaAuditId IsNot Nothing Then
                            ' Four-character audit id in the HP layout; see the QDBI branch for
                            ' the eight-character width.
                            .BpaAuditId = CType(QSSHPNET.VBStrToHPStr(BpaAuditId.PadRight(4), 4), Char())
                        Else
                            .BpaAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                    End With
                    ' The HP record is 68 characters long, one for each marshalled byte of
                    ' HPStruct.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses a record string into a new M_PKG_ASSIGN without reading or changing this
        ''' instance's fields. Each field of the parsed layout is converted back with the inverse of
        ''' the helper used in AsString.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_PKG_ASSIGN
            Try
                ' The constructor is used so that the returned struct has Tag and ExtraData set;
                ' IsDirty stays False.
                Dim retStruct As New M_PKG_ASSIGN(Nothing)
                Dim sFormat As String = Trim(UCase(DataFormatString))
                If sFormat = "QDBI" Then
                    ' The parsed record replaces the shared buffer, and the fields below are read
                    ' from it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Reverses the QDBI three-wide form of the first field back to a width of 2,
                    ' using the same "0" fill character that AsString used with InflateString.
                    retStruct.BpaDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.BpaDiNo), 2, "0", True)
                    retStruct.BpaSsNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpaSsNo))
                    retStruct.BpaPackage = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpaPackage))
                    retStruct.BpaRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpaRfu))
                    retStruct.BpaAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BpaAuditDate))
                    ' The numeric value comes back with 0 decimals and is narrowed to Integer with
                    ' CInt.
                    retStruct.BpaAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BpaAuditTime), 0))
                    retStruct.BpaAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpaAuditId))
                Else
                    ' Non-QDBI formats are parsed with the HP layout, mirroring the branch choice
                    ' in AsString.
                    sHPInt = sHPInt.FromString(str)
                    retStruct.BpaDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BpaDiNo))
                    retStruct.BpaSsNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BpaSsNo))
                    retStruct.BpaPackage = QSSHPNET.HPStrToVBStr(New String(sHPInt.BpaPackage))
                    retStruct.BpaRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.BpaRfu))
                    ' COMP decoding, matching VBDateToCOMP in the HP branch of AsString.
                    retStruct.BpaAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.BpaAuditDate))
                    retStruct.BpaAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.BpaAuditTime), 0))
                    retStruct.BpaAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.BpaAuditId))
                End If
                Return retStruct
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored; the record always comes from this instance's own fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the newly parsed struct, boxed through the interface; this instance is not
        ''' modified.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        Partial Private Structure HPStruct
            ''' <summary>
            ''' HP record layout in declaration order: three two-character fields, a 50-character
            ''' RFU field and three four-character fields, for 68 bytes in all.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BpaDiNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BpaSsNo() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BpaPackage() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend BpaRfu() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpaAuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpaAuditTime() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpaAuditId() As Char
            ''' <summary>
            ''' Same marshal-to-unmanaged-and-copy-back sequence as the QDBI layout's AsString,
            ''' giving a 68-character string for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iLen As Integer
                    iLen = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(iLen)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, iLen)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return (ByteArrayToString(byteArray))
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>M_PKG_ASSIGN.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

End Class
