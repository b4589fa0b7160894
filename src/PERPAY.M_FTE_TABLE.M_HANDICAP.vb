' Converts records between public .NET fields and fixed-width character strings in two layouts:
' the HP layout of 56 characters and the QDBI layout of 69. For the handicap code record, AsString
' copies each field through a QSSHPNET conversion into a shared layout instance. It then marshals
' that instance to unmanaged memory and maps each byte to one character. FromString pads the text,
' marshals it back into the shared instance and converts each field into a new record. A
' DataFormatString that trims and upper-cases to "QDBI" picks the QDBI layout, and every other
' value picks the HP one.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Text

Partial Public Class PERPAY

    ''' <summary>QDBI/QTP Structure for Table FTE_TABLE (FTE Table)</summary>
    Partial Public Structure M_FTE_TABLE
        Implements IMasterfileRetriever

        ''' <summary>QDBI/QTP structure for table M_FTE_TABLE (FTE Table) fields </summary>
        ''' <remarks>adjust LENGTH of Table for PERPAY database (based on REVISON E.1.0A)</remarks>
        Partial Private Structure QDBIStruct
            ' FTE Table
            ' Length of Table FTE_TABLE
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' Any failure in the marshaling or cast below is shown in a message box, then
                ' rethrown as an ApplicationException that carries the original message and stack
                ' trace text, so callers only ever see that wrapper type.
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads the full size of this layout from the ANSI copy, so a
                    ' shorter str is first padded with spaces to that many characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure copies the bytes at ptr into a new boxed instance of this
                    ' layout, in field declaration order; Me supplies only the type and size, and
                    ' its own field values are not read.
                    Dim retval As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim m_qdbi As QDBIStruct = CType(retval, QDBIStruct)
                    ' The unmanaged copy is released only after PtrToStructure has finished
                    ' reading it, since the returned structure holds its own managed arrays.
                    Marshal.FreeHGlobal(ptr)
                    Return m_qdbi
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_FTE_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_FTE_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' As String

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size of the shared sQDBIInt layout sets how many spaces stand in for a
                    ' missing byte array.
                    Dim variableLength As Integer = Marshal.SizeOf(sQDBIInt)

                    ' Nothing yields a string of spaces of the layout width rather than Nothing.
                    If byteArray Is Nothing Then Return New String(Chr(32), variableLength)

                    Dim sBuilder As New StringBuilder()
                    ' Each byte becomes exactly one character, so the string is as long as the
                    ' byte array and field offsets in the text match offsets in the marshaled
                    ' memory.
                    For Each b As Byte In byteArray
                        sBuilder.Append(Chr(b))
                    Next b
                    Return sBuilder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_FTE_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_FTE_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' As String

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character, unlike the
                    ' one-byte-per-character ANSI path that FromString uses.
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_FTE_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_FTE_TABLE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' As Byte()
        End Structure
        ' QDBIStruct

    End Structure
    ' M_FTE_TABLE

#Region "M_HANDICAP"

    ''' <summary>QDBI/QTP Structure for Table M_HANDICAP (Handicap Reason Code)</summary>
    <System.Serializable()> _
    Partial Public Structure M_HANDICAP
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty belong to neither layout: AsString never writes them, and
        ''' FromString leaves Tag and ExtraData as the constructor made them and IsDirty False.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' ExtraData stays Nothing on a record made with the implicit parameterless structure
        ''' constructor; only New M_HANDICAP(dummy) creates the empty dictionary.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>Dist field </summary>
        Public Dist As String
        ''' <summary>Code field </summary>
        Public Code As String
        ''' <summary>Name field </summary>
        Public Name As String
        ''' <summary>NameAbbr field </summary>
        Public NameAbbr As String
        ''' <summary>AuditId field </summary>
        Public AuditId As String
        ''' <summary>AuditDate field </summary>
        Public AuditDate As Date
        ''' <summary>AuditTime field </summary>
        Public AuditTime As Integer

        ''' <summary>
        ''' Shared scratch layouts: each AsString call overwrites sHPInt or sQDBIInt with the
        ''' current record's fields before serializing, and each FromString call replaces one of
        ''' them with the parsed text.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' GetSize reads sQDBIInt only for its marshaled size, which depends on the declared
        ''' SizeConst values and not on the array contents.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>Default constructor</summary>
        ''' <param name="dummy">required to overload the constructor.  The value is ignored.</param>
        ''' <remarks></remarks>
        Public Sub New(dummy As String)

            ' A Visual Basic structure cannot declare a parameterless constructor, so the dummy
            ' argument only selects this initializing one; FromString passes Nothing for it.
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)

        End Sub
        ''' <summary>Designed to be implemented in each CLASS that inherit IMasterfileRetriever member was declared</summary>
        ''' <param name="DataFormatString">specifies which function to return.</param>
        ''' <returns></returns>
        ''' <remarks>Returns the structure size for a given format.</remarks>
        Public Shared Function GetSize(DataFormatString As String) As Integer

            ' Ret is set in one of the two branches below; an exception in either leaves through
            ' the rethrow, so Ret is never returned unset.
            Dim Ret As Integer

            ' This comparison trims and upper-cases, as AsString and FromString do. So "qdbi" or
            ' " QDBI" returns the QDBI size, 69, instead of the HP size, 56.
            If Trim(UCase(DataFormatString)) = "QDBI" Then  ' We want the QDBI size
                Try
                    ' Pack:=1 and CharSet.Ansi make each Char one byte with no padding, so the
                    ' size is the sum of the SizeConst values: 3+4+30+8+8+8+8 = 69.
                    Ret = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else
                Try
                    ' The same rule gives the HP size: 2+4+30+8+4+4+4 = 56.
                    Ret = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return Ret

        End Function

        ''' <summary>Returns the record as a string in the given format.</summary>
        ''' <param name="DataFormatString">"QDBI" for the QDBI layout, anything else for the HP layout.</param>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim Ret As String
            ' Normalizing once here means "qdbi", " QDBI " and "Qdbi" all select the QDBI layout;
            ' an empty or null string falls to the HP branch.
            Dim fmt As String = Trim(UCase(DataFormatString))

            If fmt = "QDBI" Then
                Try
                    ' With works on the Shared field sQDBIInt itself, so the assignments below
                    ' change the instance that sQDBIInt.AsString later marshals.
                    With sQDBIInt
                        ' Each text field is padded to its layout width before conversion, and a
                        ' Nothing field is replaced by that many spaces before it reaches the
                        ' converter.
                        If Dist IsNot Nothing Then
                            ' Dist is 3 characters wide in the QDBI layout but 2 in the HP one;
                            ' here it goes through InflateString with a "0" argument, and
                            ' FromString pairs this with DeflateString to width 2.
                            .Dist = CType(QSSHPNET.InflateString(Dist.PadRight(3), 3, "0", False), Char())
                        Else
                            .Dist = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If Code IsNot Nothing Then
                            ' PadRight only lengthens, so a Code longer than 4 reaches
                            ' VBStrToHPStr at full length together with the width 4; CType then
                            ' turns the returned string into a Char array of the same length.
                            .Code = CType(QSSHPNET.VBStrToHPStr(Code.PadRight(4), 4), Char())
                        Else
                            .Code = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If Name IsNot Nothing Then
                            .Name = CType(QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30), Char())
                        Else
                            .Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8), Char())
                        Else
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If AuditId IsNot Nothing Then
                            ' The QDBI layout keeps 8 characters for AuditId against 4 in the HP
                            ' branch.
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' Date and time go through unsigned-number conversions in this layout,
                        ' each into an 8-character field, while the HP branch uses COMP
                        ' conversions into 4-character fields.
                        .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                        .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                    End With
                    ' Only after all seven fields are set is the shared layout marshaled, giving
                    ' one character per byte, 69 characters for the whole layout.
                    Ret = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP branch fills sHPInt by the same pattern, with widths 2, 4, 30, 8 and
                    ' 4 for the text fields.
                    With sHPInt
                        If Dist IsNot Nothing Then
                            .Dist = CType(QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2), Char())
                        Else
                            .Dist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Code IsNot Nothing Then
                            .Code = CType(QSSHPNET.VBStrToHPStr(Code.PadRight(4), 4), Char())
                        Else
                            .Code = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If Name IsNot Nothing Then
                            .Name = CType(QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30), Char())
                        Else
                            .Name = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If NameAbbr IsNot Nothing Then
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8), Char())
                        Else
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If AuditId IsNot Nothing Then
                            ' The HP layout keeps 4 characters for AuditId.
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                        Else
                            .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' COMP conversions fill the two 4-character audit fields at offsets 48 and
                        ' 52 of the 56-character record.
                        .AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())
                        .AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
                    End With
                    ' Marshals sHPInt and returns it as 56 characters, one per byte.
                    Ret = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            ' Ret holds the string from whichever branch ran; a failure never reaches here because
            ' both catches rethrow.
            Return Ret

        End Function
        ' AsString

        ''' <summary>Builds a record from a string in the given format.</summary>
        ''' <param name="str">the record data.</param>
        ''' <param name="DataFormatString">"QDBI" for the QDBI layout, anything else for the HP layout.</param>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_HANDICAP
            ' FromString is an instance method but reads none of this record's fields; it builds
            ' and returns a new record and leaves Me unchanged.
            Dim Ret As M_HANDICAP

            Try
                ' Passing Nothing selects the initializing constructor, so the returned record has
                ' a new Tag and an empty ExtraData.
                Dim rec As New M_HANDICAP(Nothing)
                Dim fmt As String = Trim(UCase(DataFormatString))

                If fmt = "QDBI" Then
                    ' The parsed text is stored in the shared sQDBIInt and the fields below are
                    ' read from it; in a 69-character record Dist is characters 0-2, Code 3-6,
                    ' Name 7-36, NameAbbr 37-44, AuditId 45-52, AuditDate 53-60 and AuditTime
                    ' 61-68.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' DeflateString brings the 3-character QDBI Dist down to width 2, the width
                    ' the HP layout holds, paired with the InflateString call in AsString.
                    rec.Dist = QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                    rec.Code = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Code))
                    rec.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                    rec.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                    rec.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    ' Date and time are read back with the unsigned-number converters that match
                    ' the ones AsString uses for this layout.
                    rec.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    ' A result outside the Integer range makes CInt throw an OverflowException,
                    ' which the catch below reports and wraps.
                    rec.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                Else
                    ' In a 56-character HP record Dist is characters 0-1, Code 2-5, Name 6-35,
                    ' NameAbbr 36-43, AuditId 44-47, AuditDate 48-51 and AuditTime 52-55.
                    sHPInt = sHPInt.FromString(str)
                    ' Dist needs no width change here because the HP layout already holds 2
                    ' characters.
                    rec.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                    rec.Code = QSSHPNET.HPStrToVBStr(New String(sHPInt.Code))
                    rec.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                    rec.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                    rec.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                    ' COMP converters read the two 4-character audit fields back, matching
                    ' VBDateToCOMP and VarToCOMP in AsString.
                    rec.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                    rec.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                End If
                ' Ret is assigned only on success; on failure the catch rethrows, so the return
                ' below never sees an unset record.
                Ret = rec
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

            Return Ret

        End Function
        ' FromString

        ''' <summary>Designed to be implemented in each MEMBER that inherit IMasterfileRetriever Interface was declared</summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The obj argument is not used; the string comes from this record's own fields.
            Return AsString(DataFormatString)
        End Function

        ''' <summary>Designed to be implemented in each MEMBER that inherit IMasterfileRetriever Interface was declared</summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The new record is boxed because a structure is converted to the interface type; the
            ' current record is not changed.
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>HP (Internal)  structure for table M_HANDICAP fields. </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1), Serializable()>
        Private Structure HPStruct
            ' <summary>Dist field </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            ' <summary>Code field </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Code() As Char
            ' <summary>Name field </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            ' <summary>NameAbbr field </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            ' <summary>AuditId field </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            ' <summary>AuditDate field </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            ' <summary>AuditTime field </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            ''' <summary>Designed to be implemented in each MEMBER that inherit IMasterfileRetriever Interface was declared</summary>
            ''' <returns></returns>
            ''' <remarks>Returns a string formated for Hewlett-Packard system</remarks>
            Friend Function AsString() As String
                Dim Ret As String


                Try
                    ' With Pack:=1 and CharSet.Ansi each Char element takes one byte, so size is
                    ' 56 and bytes has indexes 0 through 55.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte

                    ' The unmanaged buffer is freed in Finally, so it is released even when
                    ' StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        ' StructureToPtr writes each Char array as one ANSI byte per element, in
                        ' field order.
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' Copying into a managed array lets the buffer be freed before the string
                        ' is built.
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' ByteArrayToString turns the 56 bytes into 56 characters, one per byte.
                    Ret = ByteArrayToString(bytes)


                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return Ret

            End Function
            ' AsString

            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' Me is used only for its type and size; the parsed values come from str.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character plus a terminating zero,
                    ' and PtrToStructure then reads SizeOf(HPStruct) bytes, 56 here. So a shorter
                    ' str is first padded with spaces to 56 characters. Characters beyond 56 are
                    ' ignored.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads the first 56 bytes of the ANSI copy into a new
                    ' HPStruct, so character 0 lands in Dist(0) and character 55 in AuditTime(3).
                    Dim retval As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim m_hp As HPStruct = CType(retval, HPStruct)
                    ' The ANSI buffer is freed once the new structure holds its own arrays.
                    Marshal.FreeHGlobal(ptr)
                    Return m_hp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' As String

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' A missing byte array yields 56 spaces, the HP record width.
                    Dim variableLength As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then Return New String(Chr(32), variableLength)

                    Dim sBuilder As New StringBuilder()
                    ' One character per byte keeps the string length equal to the byte count, 56
                    ' for a full HP layout.
                    For Each b As Byte In byteArray
                        sBuilder.Append(Chr(b))
                    Next b
                    Return sBuilder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' As String

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces two bytes per character, so a 56-character string
                    ' would give 112 bytes, unlike the one-byte-per-character path of AsString and
                    ' FromString.
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' As Byte()
        End Structure
        ' HPStruct
        ''' <summary>QDBI/QTP structure for table M_HANDICAP fields </summary>
        ''' <remarks>adjust LENGTH of Table for PERPAY database (based on REVISON E.1.0A)</remarks>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1), Serializable()>
        Partial Private Structure QDBIStruct
            ' HandicapCodeTable
            ' <summary>Dist field </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Dist() As Char
            ' <summary>Code field </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Code() As Char
            ' <summary>Name field </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
            ' <summary>NameAbbr field </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
            ' <summary>AuditId field </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            ' <summary>AuditDate field </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            ' <summary>AuditTime field </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            ''' <summary>Designed to be implemented in each MEMBER that inherit IMasterfileRetriever Interface was declared</summary>
            ''' <returns></returns>
            ''' <remarks>Returns a string formated for a specific system</remarks>
            Friend Function AsString() As String
                Dim Ret As String


                Try
                    ' Here size is 69, the sum of the QDBI SizeConst values, and bytes spans
                    ' indexes 0 through 68.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte

                    ' Freed in Finally as in the HP layout, so the buffer is released when
                    ' StructureToPtr or Copy fails.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' Produces the 69-character QDBI record, one character per byte.
                    Ret = ByteArrayToString(bytes)


                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return Ret

            End Function
            ' AsString

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' As in the HP layout, PtrToStructure reads SizeOf(QDBIStruct) bytes, 69 here,
                    ' so a shorter str is first padded with spaces to 69 characters. Characters beyond
                    ' 69 are ignored.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Character 0 of the padded text lands in Dist(0) and character 68 in
                    ' AuditTime(7).
                    Dim retval As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim m_qdbi As QDBIStruct = CType(retval, QDBIStruct)
                    ' Freed only after the new structure holds its own arrays.
                    Marshal.FreeHGlobal(ptr)
                    Return m_qdbi
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' As String

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' A missing byte array yields 69 spaces, the QDBI record width.
                    Dim variableLength As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then Return New String(Chr(32), variableLength)

                    Dim sBuilder As New StringBuilder()
                    ' As in the HP layout, one character per byte keeps text offsets equal to byte
                    ' offsets.
                    For Each b As Byte In byteArray
                        sBuilder.Append(Chr(b))
                    Next b
                    Return sBuilder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_HANDICAP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' As String

        End Structure
        ' QDBIStruct

    End Structure
    ' M_HANDICAP

#End Region

End Class
' PERPAY
