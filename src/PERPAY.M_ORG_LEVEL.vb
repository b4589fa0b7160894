' Holds one organisation-level masterfile record as public fields and converts it to and from a
' fixed-width string in one of two layouts. The format name picks the layout: "QDBI" after
' trimming and upper-casing, or the HP layout for any other value. AsString fills a shared layout
' structure field by field, padding each string and passing it through the imported conversion
' helpers, then has that structure marshal itself to a string. FromString parses a string into the
' same shared structure and copies each field back into a new record. ObjectToString and
' StringToObject expose these through IMasterfileRetriever, and GetSize reports the record length
' for a format. Both layout structures are Shared, so each call on any instance overwrites them,
' and one conversion must finish before the next begins.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class PERPAY


    Partial Public Structure M_ORG_LEVEL
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are set only by the String constructor. A record made from the default
        ''' structure value has both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' No conversion here sets IsDirty, so records returned by FromString have it False.
        ''' </summary>
        Public IsDirty As Boolean
        'DI-NO
        Public MolDiNo As String
        'ORG-LEVELS
        Public MolOrgLevels As String
        'NAME
        Public MolName As String
        'ABBR
        Public MolAbbr As String
        'RFU
        Public MolRfu As String
        'AUDIT-ID
        Public MolAuditId As String
        'AUDIT-DATE
        Public MolAuditDate As DateTime
        'AUDIT-TIME
        Public MolAuditTime As Integer

        ''' <summary>
        ''' These are shared scratch layouts. AsString writes the instance's fields into one of them
        ''' before serializing, and FromString replaces it with the parsed string, so after a call
        ''' they hold whatever record any instance converted last.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Default Constructor
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' The dummy argument is ignored. Calling this constructor is what creates Tag and
            ' ExtraData, which a Structure's default value leaves as Nothing, and FromString calls
            ' it with Nothing for each new record.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The format name is trimmed and upper-cased before the match, as AsString and
            ' FromString do, so lower-case qdbi also matches. Any other value gives the HP
            ' record size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The size is measured from the marshalled layout of the shared QDBI
                    ' structure, so it follows that structure's field widths.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP widths 2+20+30+8+50+4+4+4 add up to 122.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Only an exact "QDBI" after trimming and upper-casing picks the QDBI layout. Nothing,
            ' an empty string or any other name falls to the HP branch, so a misspelt format
            ' silently produces an HP record.
            Dim strFormat As String = Trim(UCase(DataFormatString))
            If strFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        If MolDiNo IsNot Nothing Then
                            ' DI-NO is padded to 3 characters and passed through InflateString
                            ' with "0" before it is stored, while the HP branch keeps it at 2
                            ' characters.
                            .MolDiNo = CType(InflateString(MolDiNo.PadRight(3), 3, "0", False), Char())
                        Else
                            ' A Nothing field is sent as spaces of its field width, so an absent
                            ' value still takes up its positions in the record.
                            .MolDiNo = CType(InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If MolOrgLevels IsNot Nothing Then
                            ' PadRight only lengthens: "SALES" becomes "SALES" followed by 15
                            ' spaces. A value longer than 20 characters reaches VBStrToHPStr at
                            ' its full length, with width 20.
                            .MolOrgLevels = CType(VBStrToHPStr(MolOrgLevels.PadRight(20), 20), Char())
                        Else
                            .MolOrgLevels = CType(VBStrToHPStr(Space(20), 20), Char())
                        End If
                        If MolName IsNot Nothing Then
                            .MolName = CType(VBStrToHPStr(MolName.PadRight(30), 30), Char())
                        Else
                            .MolName = CType(VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If MolAbbr IsNot Nothing Then
                            .MolAbbr = CType(VBStrToHPStr(MolAbbr.PadRight(8), 8), Char())
                        Else
                            .MolAbbr = CType(VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If MolRfu IsNot Nothing Then
                            .MolRfu = CType(VBStrToHPStr(MolRfu.PadRight(50), 50), Char())
                        Else
                            .MolRfu = CType(VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If MolAuditId IsNot Nothing Then
                            ' AUDIT-ID is 8 characters wide in this layout, against 4 in the HP
                            ' layout.
                            .MolAuditId = CType(VBStrToHPStr(MolAuditId.PadRight(8), 8), Char())
                        Else
                            .MolAuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' In this layout the date and time go through VBDateToHPUnsignedNum and
                        ' VarToHPUnsignedNum, whereas the HP branch uses the COMP converters.
                        ' FromString uses the matching reverse converter for each layout.
                        .MolAuditDate = CType(VBDateToHPUnsignedNum(MolAuditDate), Char())
                        .MolAuditTime = CType(VarToHPUnsignedNum(MolAuditTime, 8, 0), Char())
                    End With
                    ' By this point the With block has written every field of the shared
                    ' structure, so the result reflects this instance only if no other call
                    ' changes sQDBIInt in between.
                    AsString = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' In the HP layout each string is padded to its HPStruct SizeConst width
                    ' before conversion: 2, 20, 30, 8, 50 and 4.
                    With sHPInt
                        If MolDiNo IsNot Nothing Then
                            .MolDiNo = CType(VBStrToHPStr(MolDiNo.PadRight(2), 2), Char())
                        Else
                            .MolDiNo = CType(VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If MolOrgLevels IsNot Nothing Then
                            .MolOrgLevels = CType(VBStrToHPStr(MolOrgLevels.PadRight(20), 20), Char())
                        Else
                            .MolOrgLevels = CType(VBStrToHPStr(Space(20), 20), Char())
                        End If
                        If MolName IsNot Nothing Then
                            .MolName = CType(VBStrToHPStr(MolName.PadRight(30), 30), Char())
                        Else
                            .MolName = CType(VBStrToHPStr(Space(30), 30), Char())
                        End If
                        If MolAbbr IsNot Nothing Then
                            .MolAbbr = CType(VBStrToHPStr(MolAbbr.PadRight(8), 8), Char())
                        Else
                            .MolAbbr = CType(VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If MolRfu IsNot Nothing Then
                            .MolRfu = CType(VBStrToHPStr(MolRfu.PadRight(50), 50), Char())
                        Else
                            .MolRfu = CType(VBStrToHPStr(Space(50), 50), Char())
                        End If
                        If MolAuditId IsNot Nothing Then
                            .MolAuditId = CType(VBStrToHPStr(MolAuditId.PadRight(4), 4), Char())
                        Else
                            .MolAuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' AUDIT-DATE and AUDIT-TIME each occupy a 4-character field in HPStruct,
                        ' and the COMP converters produce their contents.
                        .MolAuditDate = CType(VBDateToCOMP(MolAuditDate), Char())
                        .MolAuditTime = CType(VarToCOMP(MolAuditTime, 8, 0), Char())
                    End With
                    AsString = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses str into a new record and returns it. This instance's own fields are neither read
        ''' nor changed.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_ORG_LEVEL
            Try
                ' Nothing is passed only to reach the constructor that creates Tag and ExtraData.
                Dim Rec As New M_ORG_LEVEL(Nothing)
                Dim strFormat As String = Trim(UCase(DataFormatString))
                If strFormat = "QDBI" Then
                    ' The parsed layout replaces the shared sQDBIInt, and the following lines read
                    ' from it, so its earlier contents are lost.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' DI-NO is read through DeflateString with width 2 and "0", whereas AsString
                    ' used InflateString with width 3. All other strings go through HPStrToVBStr.
                    Rec.MolDiNo = DeflateString(New String(sQDBIInt.MolDiNo), 2, "0", True)
                    Rec.MolOrgLevels = HPStrToVBStr(New String(sQDBIInt.MolOrgLevels))
                    Rec.MolName = HPStrToVBStr(New String(sQDBIInt.MolName))
                    Rec.MolAbbr = HPStrToVBStr(New String(sQDBIInt.MolAbbr))
                    Rec.MolRfu = HPStrToVBStr(New String(sQDBIInt.MolRfu))
                    Rec.MolAuditId = HPStrToVBStr(New String(sQDBIInt.MolAuditId))
                    Rec.MolAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.MolAuditDate))
                    ' CInt narrows the converted time. A value outside the Integer range makes it
                    ' throw, and the Catch below reports that error.
                    Rec.MolAuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.MolAuditTime), 0))
                Else
                    ' The HP branch likewise overwrites the shared sHPInt before reading each
                    ' field back out of it.
                    sHPInt = sHPInt.FromString(str)
                    Rec.MolDiNo = HPStrToVBStr(New String(sHPInt.MolDiNo))
                    Rec.MolOrgLevels = HPStrToVBStr(New String(sHPInt.MolOrgLevels))
                    Rec.MolName = HPStrToVBStr(New String(sHPInt.MolName))
                    Rec.MolAbbr = HPStrToVBStr(New String(sHPInt.MolAbbr))
                    Rec.MolRfu = HPStrToVBStr(New String(sHPInt.MolRfu))
                    Rec.MolAuditId = HPStrToVBStr(New String(sHPInt.MolAuditId))
                    Rec.MolAuditDate = COMPToVBDate(New String(sHPInt.MolAuditDate))
                    Rec.MolAuditTime = CInt(COMPToVar(New String(sHPInt.MolAuditTime), 0))
                End If
                FromString = Rec
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not used, so the string always comes from this instance's fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The returned M_ORG_LEVEL is boxed into the interface type, which makes it a copy
        ''' separate from any structure variable the caller holds.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Offsets follow the field order, one byte per character: DI-NO 0–1, ORG-LEVELS 2–21, NAME
        ''' 22–51, ABBR 52–59, RFU 60–109, AUDIT-ID 110–113, AUDIT-DATE 114–117 and AUDIT-TIME
        ''' 118–121.
        ''' </summary>
        Private Structure HPStruct
            'DI-NO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MolDiNo() As Char
            'ORG-LEVELS
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend MolOrgLevels() As Char
            'NAME
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend MolName() As Char
            'ABBR
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MolAbbr() As Char
            'RFU
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend MolRfu() As Char
            'AUDIT-ID
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MolAuditId() As Char
            'AUDIT-DATE
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MolAuditDate() As Char
            'AUDIT-TIME
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MolAuditTime() As Char

            'properties/methods
            Friend Function AsString() As String
                Try
                    Dim BufferSize As Integer = Marshal.SizeOf(Me)
                    Dim Buffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim RecordPtr As IntPtr = Marshal.AllocHGlobal(BufferSize)
                    Try
                        ' StructureToPtr lays the fields out at those offsets. The Finally frees
                        ' the unmanaged block whether or not marshalling throws, and does so only
                        ' after Buffer has its copy.
                        Marshal.StructureToPtr(Me, RecordPtr, True)
                        Marshal.Copy(RecordPtr, Buffer, 0, BufferSize)
                    Finally
                        Marshal.FreeHGlobal(RecordPtr)
                    End Try
                    ' The string is built from the managed copy, one character per byte, so it is
                    ' 122 characters long.
                    AsString = ByteArrayToString(Buffer)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' After ANSI conversion, PtrToStructure reads Marshal.SizeOf(Me) bytes, so a
                    ' shorter str is first padded with spaces to a full 122-character record.
                    ' Anything after that is ignored.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim buffer As HPStruct
                    ' A new HPStruct is built from the bytes and returned. Me supplies only the
                    ' type and size, so the caller must assign the result, as
                    ' M_ORG_LEVEL.FromString does with sHPInt.
                    buffer = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    FromString = buffer
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' When byteArray is Nothing, the result is 122 spaces (the size of sHPInt), so
                    ' callers still get a full-width record. Otherwise each byte becomes one
                    ' character through Chr.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CType(Space(1), Char), size)
                        Return ByteArrayToString
                    End If
                    Dim sb As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    ByteArrayToString = sb.ToString()
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character, unlike the one byte per
            ''' character that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ORG_LEVEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure



End Class
