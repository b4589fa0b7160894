' Converts a personnel master record between its public fields and fixed-width text records in two
' layouts, chosen by a format string: "QDBI" after trimming and upper-casing, or the HP layout for
' any other value. Each layout is a private sequential ANSI structure. Its AsString marshals it to
' unmanaged memory and reads the bytes back as one character per byte, and its FromString reads a
' padded ANSI copy of the text back into a new instance. The public AsString fills a shared
' scratch instance of the chosen structure from the fields through conversion helpers and then
' renders it. The public FromString parses text into that scratch instance and converts each slot
' into a new RET_MASTER, while the interface members forward to these two and GetSize reports a
' layout's record length.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class PERPAY


    Partial Public Structure RET_EDITS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Sequential layout with CharSet.Ansi makes each Char of a ByValArray one byte, so the
        ''' fields below total 2×4 + 4×7 + 2 + 8×3 = 62 bytes with no padding. Declaration order is
        ''' the byte order of the record, so moving or resizing a field shifts every field after it.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Charset:=CharSet.Ansi)> _
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Rs As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Ac As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Pc As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Cc As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Sd_1 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Sd_2 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Sd_3 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Sd_4 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Sd_5 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Sd_6 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Sd_7 As Char()

            ''' <summary>
            ''' Filler puts the three audit fields at offset 38 (8 for the four 2-byte codes, plus
            ''' 28 for the seven 4-byte slots, plus these 2).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Filler As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditTime As Char()

            ''' <summary>
            ''' Returns exactly SizeOf(Me) characters, 62 for this layout. The marshaler writes each
            ''' field to a temporary unmanaged block as ANSI bytes, and that block is copied into a
            ''' managed array. It is freed in Finally, so it is released even if the copy fails, and
            ''' each byte then becomes one character.
            ''' </summary>
            Friend Function AsString() As String
                Dim iSize As Integer
                Dim Bytes As Byte()
                Dim data As IntPtr

                Try
                    iSize = Marshal.SizeOf(Me)
                    ReDim Bytes(Marshal.SizeOf(Me) - 1)
                    data = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, data, True)
                        Marshal.Copy(data, Bytes, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(data)
                    End Try
                    AsString = ByteArrayToString(Bytes)
                Catch Exp As Exception
                    ' Every failure in these routines shows a message box and then throws a new
                    ' ApplicationException. Its text carries the original message and stack trace,
                    ' but the original exception is not attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>RET_EDITS.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>RET_EDITS.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new record from text and leaves Me unchanged: Me supplies only the size and
            ''' the type. The caller must keep the returned value, as RET_MASTER does with its
            ''' shared scratch record. Text longer than the record is not shortened, and only its
            ''' first SizeOf bytes are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim iSize As Integer
                Dim Retptr As IntPtr
                Dim data As Object
                Dim tmp As QDBIStruct

                Try
                    iSize = Marshal.SizeOf(Me)
                    ' The copy is ANSI, one byte per character plus a terminating null.
                    ' PtrToStructure then reads SizeOf bytes from it, so a shorter str is first
                    ' padded with spaces to a full record.
                    Retptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' Me.GetType is QDBIStruct, so the marshaler fills a fresh instance from the
                    ' first 62 bytes of the ANSI copy.
                    data = Marshal.PtrToStructure(Retptr, Me.GetType)
                    tmp = CType(data, QDBIStruct)
                    ' Freed only after PtrToStructure has copied the bytes into managed arrays, so
                    ' the returned structure does not depend on this block.
                    Marshal.FreeHGlobal(Retptr)
                    FromString = tmp
                Catch Exp As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>RET_EDITS.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>RET_EDITS.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Chr maps each byte to one character, so a 62-byte array gives a 62-character string.
            ''' A Nothing array yields a string of spaces as long as the sQDBIInt record instead of
            ''' failing.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim Length As Integer

                Try
                    Length = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), Length)
                        Exit Function
                    End If

                    Dim sBuilder As New StringBuilder
                    For Each byt As Byte In byteArray
                        sBuilder.Append(Chr(byt))
                    Next

                    ByteArrayToString = sBuilder.ToString
                Catch Exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>RET_EDITS.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>RET_EDITS.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian at two bytes per character, so this is
            ''' not the inverse of ByteArrayToString: a 62-character string would give 124 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New UnicodeEncoding()

                Try
                    Return encoding.GetBytes(str)
                Catch Exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>RET_EDITS.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>RET_EDITS.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure RET_MASTER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Only the String constructor creates Tag and ExtraData, so a RET_MASTER made with the
        ''' default structure constructor has both as Nothing. Neither value is written to or read
        ''' from either record layout.
        ''' </summary>
        Public Tag As Object, ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' Ssn0 exists only in the HP layout, as one digit. The QDBI path neither writes nor reads
        ''' it, so a record parsed from QDBI text always has Ssn0 = 0.
        ''' </summary>
        Public Ssn0 As Int32
        Public Ssn As Int32
        ''' <summary>
        ''' DiNo fills two characters in the HP layout. The QDBI path widens it to three on write
        ''' and narrows it back to two on read.
        ''' </summary>
        Public DiNo As String
        Public LastName As String
        Public FirstName As String
        Public MidInit As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Int32

        'this class handles all data in HP format. Must call this for HP conversions.
        <StructLayout(LayoutKind.Sequential, Charset:=CharSet.Ansi)> _
        Private Structure HPStruct

            ''' <summary>
            ''' The HP record is 1+9+2+10+8+2+4+4+4 = 44 bytes, one per ANSI character, in
            ''' declaration order. Ssn starts at offset 1, LastName at 12, and the audit fields at
            ''' 32.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Ssn0 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Ssn As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
            Friend LastName As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend FirstName As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend MidInit As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId As Char()

            ''' <summary>
            ''' AuditDate and AuditTime are filled by VBDateToCOMP and VarToCOMP and read back by
            ''' COMPToVBDate and COMPToVar. These four-character slots must stay paired with those
            ''' helpers.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime As Char()


            ''' <summary>
            ''' Uses the same marshal round trip as the QDBI record, giving one character per byte,
            ''' 44 in all for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Dim iSize As Integer
                Dim Bytes As Byte()
                Dim data As IntPtr

                Try
                    iSize = Marshal.SizeOf(Me)
                    ReDim Bytes(Marshal.SizeOf(Me) - 1)
                    data = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, data, True)
                        Marshal.Copy(data, Bytes, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(data)
                    End Try
                    AsString = ByteArrayToString(Bytes)
                Catch Exp As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' A short str is padded with spaces to the 44-byte record before the ANSI copy is read
            ''' into a new HPStruct. For example, a 30-character str gains 14 spaces, and Me is left
            ''' unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim iSize As Integer
                Dim Retptr As IntPtr
                Dim data As Object
                Dim tmp As HPStruct

                Try
                    iSize = Marshal.SizeOf(Me)
                    Retptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    data = Marshal.PtrToStructure(Retptr, Me.GetType)
                    tmp = CType(data, HPStruct)
                    Marshal.FreeHGlobal(Retptr)
                    FromString = tmp
                Catch Exp As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A Nothing array gives 44 spaces, the HP record length measured from sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim Length As Integer

                Try
                    Length = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), Length)
                        Exit Function
                    End If

                    Dim sBuilder As New StringBuilder
                    For Each byt As Byte In byteArray
                        sBuilder.Append(Chr(byt))
                    Next

                    ByteArrayToString = sBuilder.ToString
                Catch Exp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 at two bytes per character, so it does not undo
            ''' ByteArrayToString's one-byte-per-character mapping.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As New UnicodeEncoding()

                Try
                    Return encoding.GetBytes(str)
                Catch Exp As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' These scratch records are shared by every RET_MASTER value and by GetSize. Each public
        ''' AsString or FromString overwrites the chosen record and then reads it, so a call's
        ''' result depends on its own input only while calls do not overlap.
        ''' </summary>
        Private Shared sHPInt As HPStruct, sQDBIInt As QDBIStruct
        Public Sub New(ByVal dummy As String) ' dummy is used because VB.Net doesn't allow multiple parameterless constructors
            ' FromString calls this overload, so parsed records always carry a fresh Tag and an
            ' empty ExtraData.
            Tag = New Object : ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The format is trimmed and upper-cased here first. So "qdbi" returns the QDBI size here,
        ''' just as AsString and FromString treat it as QDBI.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on an instance measures the declared layout, so the shared
                    ' record need not hold any data.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch Exp As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any other format, including an empty or Nothing string, gets the HP record
                    ' size of 44 bytes.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch Exp As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Copies each public field into the shared record for the chosen layout and returns that
        ''' record's fixed-width text. String fields are padded to their slot width first, and
        ''' Nothing becomes that many spaces, so each helper gets at least the slot width. PadRight
        ''' never shortens a value, so overlong values reach the helpers unchanged.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim idfs As String
            idfs = Trim(UCase(DataFormatString))
            If idfs = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Ssn goes out as a nine-digit unsigned number with no decimals, and Ssn0
                        ' has no slot in this layout.
                        .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
                        If Not DiNo Is Nothing Then
                            ' DiNo is padded to three characters before InflateString with "0" and
                            ' width 3. For example, "7" becomes "7  " here, and FromString later
                            ' applies DeflateString with width 2.
                            .DiNo = InflateString(DiNo.PadRight(3), 3, "0", False)
                        Else
                            .DiNo = InflateString(Space(3), 3, "0", False)
                        End If
                        If Not LastName Is Nothing Then
                            .LastName = VBStrToHPStr(LastName.PadRight(10), 10)
                        Else
                            .LastName = VBStrToHPStr(Space(10), 10)
                        End If
                        If Not FirstName Is Nothing Then
                            .FirstName = VBStrToHPStr(FirstName.PadRight(8), 8)
                        Else
                            .FirstName = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not MidInit Is Nothing Then
                            .MidInit = VBStrToHPStr(MidInit.PadRight(2), 2)
                        Else
                            .MidInit = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not AuditId Is Nothing Then
                            ' QDBI allows eight characters for AuditId, while the HP branch below
                            ' allows four.
                            .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        ' Date and time go out as unsigned numbers, with AuditTime as eight digits
                        ' and no decimals, unlike the COMP encoding of the HP branch.
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                        ' The inner AsString marshals the record just filled, so it must come
                        ' after every assignment above.
                        AsString = sQDBIInt.AsString
                    End With
                Catch Exp As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' Ssn0 is written as one digit and Ssn as nine, matching the 1- and
                        ' 9-character slots of HPStruct.
                        .Ssn0 = VarToHPUnsignedNum(Ssn0, 1, 0)
                        .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
                        If Not DiNo Is Nothing Then
                            ' In this layout DiNo is plain two-character text, with no
                            ' InflateString step.
                            .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not LastName Is Nothing Then
                            .LastName = VBStrToHPStr(LastName.PadRight(10), 10)
                        Else
                            .LastName = VBStrToHPStr(Space(10), 10)
                        End If
                        If Not FirstName Is Nothing Then
                            .FirstName = VBStrToHPStr(FirstName.PadRight(8), 8)
                        Else
                            .FirstName = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not MidInit Is Nothing Then
                            .MidInit = VBStrToHPStr(MidInit.PadRight(2), 2)
                        Else
                            .MidInit = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not AuditId Is Nothing Then
                            ' Padding to 4 only lengthens, so an eight-character AuditId reaches
                            ' VBStrToHPStr unchanged with width 4.
                            .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        ' AuditDate and AuditTime are written as COMP values for the
                        ' four-character slots, and FromString decodes them with COMPToVBDate and
                        ' COMPToVar.
                        .AuditDate = VBDateToCOMP(AuditDate)
                        .AuditTime = VarToCOMP(AuditTime, 8, 0)
                        AsString = sHPInt.AsString
                    End With
                Catch Exp As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses str in the chosen layout into the shared scratch record and builds a new
        ''' RET_MASTER from it. Me is not modified, so callers must use the returned value. Fields
        ''' the layout lacks keep their defaults, so in QDBI form Ssn0 stays 0, and IsDirty is False
        ''' in both layouts.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As RET_MASTER
            Try
                ' Nothing is passed only to select the String constructor, which creates Tag and
                ' ExtraData.
                Dim retVal As New RET_MASTER(Nothing)
                Dim idfs As String
                idfs = Trim(UCase(DataFormatString))
                If idfs = "QDBI" Then
                    ' The scratch record is replaced by the parsed one before any slot is read, so
                    ' the With block below sees only this str.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With sQDBIInt
                        ' Each Char-array slot is turned into a String of its full width before it
                        ' is converted.
                        retVal.Ssn = HPUnsignedNumToVar(New String(.Ssn), 0)
                        ' DeflateString with width 2 is paired with the three-character
                        ' InflateString in AsString.
                        retVal.DiNo = DeflateString(New String(.DiNo), 2, "0", True)
                        retVal.LastName = HPStrToVBStr(New String(.LastName))
                        retVal.FirstName = HPStrToVBStr(New String(.FirstName))
                        retVal.MidInit = HPStrToVBStr(New String(.MidInit))
                        retVal.AuditId = HPStrToVBStr(New String(.AuditId))
                        retVal.AuditDate = HPUnsignedNumToVBDate(New String(.AuditDate))
                        retVal.AuditTime = HPUnsignedNumToVar(New String(.AuditTime), 0)
                    End With
                Else
                    sHPInt = sHPInt.FromString(str)
                    With sHPInt
                        retVal.Ssn0 = HPUnsignedNumToVar(New String(.Ssn0), 0)
                        retVal.Ssn = HPUnsignedNumToVar(New String(.Ssn), 0)
                        retVal.DiNo = HPStrToVBStr(New String(.DiNo))
                        retVal.LastName = HPStrToVBStr(New String(.LastName))
                        retVal.FirstName = HPStrToVBStr(New String(.FirstName))
                        retVal.MidInit = HPStrToVBStr(New String(.MidInit))
                        retVal.AuditId = HPStrToVBStr(New String(.AuditId))
                        ' The four-character COMP slots are decoded back into a Date and an Int32.
                        retVal.AuditDate = COMPToVBDate(New String(.AuditDate))
                        retVal.AuditTime = COMPToVar(New String(.AuditTime), 0)
                    End With
                End If
                ' Returns the structure by value, and it holds converted strings and numbers
                ' rather than the scratch record's arrays.
                Return retVal
            Catch Exp As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>RET_MASTER.  message>" & Exp.Message.ToString & "<stacktrace>" & Exp.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes this value's own fields through AsString, so the format string follows the
        ''' same QDBI-or-HP rule.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Delegates to FromString. The RET_MASTER result is boxed into the interface type, so the
        ''' caller gets a copy independent of any local value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure


End Class
