' Converts a conversion header record between its public fields and two fixed-width text layouts:
' QDBI, and an HP layout used for any other format name. It also holds the parsing helpers of a
' nested layout structure inside D_CONVERSION_DET. AsString converts and pads each field into a
' shared static layout buffer, then serializes that buffer. FromString parses text into the same
' shared buffer and converts its fields back into a new record. GetSize reports the marshalled
' size of the chosen buffer, and the IMasterfileRetriever members route to AsString and
' FromString. Every caught failure first shows a message box and then throws an
' ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class GLDSYS
    'Inner Structures

    Partial Public Structure D_CONVERSION_HDR
        Implements IMasterfileRetriever
#Region "Data Declarations"

        Public Tag As Object 'Use this Object to Assign any extra runtime needed data.
        ''' <summary>
        ''' Only the String constructor creates this dictionary, so a default-constructed value
        ''' leaves it Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' The widths in the trailing comments are the HP widths; AsString pads to them, and the
        ''' QDBI layout uses different widths for some fields.
        ''' </summary>
        Public DchDistNo As String 'Was VBFixString(2)
        Public DchYearNo As String 'Was VBFixString(2)
        Public DchDiNo As String 'Was VBFixString(2)
        Public DchYrNo As String 'Was VBFixString(2)
        Public DchCnvId As String 'Was VBFixString(6)
        Public DchName As String 'Was VBFixString(30)
        Public DchRfuFlag1 As String 'Was VBFixString(2)
        Public DchRfuFlag2 As String 'Was VBFixString(2)
        Public DchLastUsedId As String 'Was VBFixString(4)
        Public DchLastUsedDate As Date
        Public DchLastUsedTime As Integer '8.0
        Public DchAuditId As String 'Was VBFixString(4)
        Public DchAuditDate As Date
        Public DchAuditTime As Integer '8.0

        ''' <summary>
        ''' Both layout buffers are Shared, so every instance reuses them; after any AsString or
        ''' FromString call they hold the values of that last conversion.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

#End Region

        ''' <summary>
        ''' The argument is never read; calling this constructor is what creates Tag and ExtraData,
        ''' which New D_CONVERSION_HDR() without arguments would leave as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Like AsString and FromString, this trims and uppercases the format name before
        ''' comparing it, so " qdbi" gets the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Any other value, including Nothing or an empty string, falls through to the HP
            ' layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf measures the unmanaged, marshalled size set by the ByValArray
                    ' widths, not the managed size of the structure.
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The modal message box blocks until the user dismisses it. The
                    ' ApplicationException that follows carries the original message and stack
                    ' trace as text, not as an inner exception.
                    MsgBox("Error in GetSizeQDBI.  " & "Class>GLDSYS and structure>D_CONVERSION_HDR." & "  " & "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  " & "Class>GLDSYS and structure>D_CONVERSION_HDR." & "  " & "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  " & "Class>GLDSYS and structure>D_CONVERSION_HDR." & "  " & "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  " & "Class>GLDSYS and structure>D_CONVERSION_HDR." & "  " & "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Builds the text form by first writing every field into the shared layout buffer for the
        ''' chosen format, then letting that buffer serialize itself.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Only the exact name QDBI, after trimming and uppercasing, selects the QDBI layout;
            ' every other name, including MPE or an empty value, takes Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' In QDBI the district number is three characters wide. It is
                            ' right-padded to three and handed to InflateString with a "0" fill,
                            ' while the HP branch keeps it at two.
                            If DchDistNo IsNot Nothing Then .DchDistNo = QSSHPNET.InflateString(DchDistNo.PadRight(3), 3, "0", False) Else .DchDistNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            ' The year is padded to four characters and converted with the "XXXX"
                            ' pattern; FromString reverses this with a two-character "XX" pattern.
                            If DchYearNo IsNot Nothing Then .DchYearNo = QSSHPNET.VBStrToQDBIYear(DchYearNo.PadRight(4), "XXXX") Else .DchYearNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            ' DchDiNo and DchYrNo are not written in this branch, so they do not
                            ' appear in the QDBI text.
                            If DchCnvId IsNot Nothing Then .DchCnvId = QSSHPNET.VBStrToHPStr(DchCnvId.PadRight(6), 6) Else .DchCnvId = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            If DchName IsNot Nothing Then .DchName = QSSHPNET.VBStrToHPStr(DchName.PadRight(30), 30) Else .DchName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If DchRfuFlag1 IsNot Nothing Then .DchRfuFlag1 = QSSHPNET.VBStrToHPStr(DchRfuFlag1.PadRight(2), 2) Else .DchRfuFlag1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If DchRfuFlag2 IsNot Nothing Then .DchRfuFlag2 = QSSHPNET.VBStrToHPStr(DchRfuFlag2.PadRight(2), 2) Else .DchRfuFlag2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            ' The QDBI layout gives the last-used id eight characters, against
                            ' four in the HP layout; a three-character id such as "ABC" is padded
                            ' to "ABC" plus five spaces here.
                            If DchLastUsedId IsNot Nothing Then .DchLastUsedId = QSSHPNET.VBStrToHPStr(DchLastUsedId.PadRight(8), 8) Else .DchLastUsedId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            ' Dates become unsigned numeric text, and times are formatted as eight
                            ' digits with zero decimals, matching the 8.0 notes on the fields.
                            .DchLastUsedDate = QSSHPNET.VBDateToHPUnsignedNum(DchLastUsedDate)
                            .DchLastUsedTime = QSSHPNET.VarToHPUnsignedNum(DchLastUsedTime, 8, 0)
                            If DchAuditId IsNot Nothing Then .DchAuditId = QSSHPNET.VBStrToHPStr(DchAuditId.PadRight(8), 8) Else .DchAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            .DchAuditDate = QSSHPNET.VBDateToHPUnsignedNum(DchAuditDate)
                            .DchAuditTime = QSSHPNET.VarToHPUnsignedNum(DchAuditTime, 8, 0)
                        End With
                        ' The shared buffer keeps these converted values after the call returns.
                        Return sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  " & "Class>GLDSYS and structure>D_CONVERSION_HDR." & "  " & "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  " & "Class>GLDSYS and structure>D_CONVERSION_HDR." & "  " & "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        With sHPInt
                            ' A Nothing field becomes all spaces of its width; for example, a
                            ' Nothing DchName becomes 30 spaces. PadRight never shortens, so a
                            ' value longer than its width reaches VBStrToHPStr unchanged.
                            If DchDistNo IsNot Nothing Then .DchDistNo = QSSHPNET.VBStrToHPStr(DchDistNo.PadRight(2), 2) Else .DchDistNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If DchYearNo IsNot Nothing Then .DchYearNo = QSSHPNET.VBStrToHPStr(DchYearNo.PadRight(2), 2) Else .DchYearNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If DchDiNo IsNot Nothing Then .DchDiNo = QSSHPNET.VBStrToHPStr(DchDiNo.PadRight(2), 2) Else .DchDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If DchYrNo IsNot Nothing Then .DchYrNo = QSSHPNET.VBStrToHPStr(DchYrNo.PadRight(2), 2) Else .DchYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If DchCnvId IsNot Nothing Then .DchCnvId = QSSHPNET.VBStrToHPStr(DchCnvId.PadRight(6), 6) Else .DchCnvId = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            If DchName IsNot Nothing Then .DchName = QSSHPNET.VBStrToHPStr(DchName.PadRight(30), 30) Else .DchName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            If DchRfuFlag1 IsNot Nothing Then .DchRfuFlag1 = QSSHPNET.VBStrToHPStr(DchRfuFlag1.PadRight(2), 2) Else .DchRfuFlag1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If DchRfuFlag2 IsNot Nothing Then .DchRfuFlag2 = QSSHPNET.VBStrToHPStr(DchRfuFlag2.PadRight(2), 2) Else .DchRfuFlag2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If DchLastUsedId IsNot Nothing Then .DchLastUsedId = QSSHPNET.VBStrToHPStr(DchLastUsedId.PadRight(4), 4) Else .DchLastUsedId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            ' In the HP layout, dates and times are converted with the COMP
                            ' helpers instead of the unsigned numeric ones used for QDBI.
                            .DchLastUsedDate = QSSHPNET.VBDateToCOMP(DchLastUsedDate)
                            .DchLastUsedTime = QSSHPNET.VarToCOMP(DchLastUsedTime, 8, 0)
                            If DchAuditId IsNot Nothing Then .DchAuditId = QSSHPNET.VBStrToHPStr(DchAuditId.PadRight(4), 4) Else .DchAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            .DchAuditDate = QSSHPNET.VBDateToCOMP(DchAuditDate)
                            .DchAuditTime = QSSHPNET.VarToCOMP(DchAuditTime, 8, 0)
                        End With
                        Return sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  " & "Class>GLDSYS and structure>D_CONVERSION_HDR." & "  " & "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  " & "Class>GLDSYS and structure>D_CONVERSION_HDR." & "  " & "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Reads no fields of the instance it is called on. It parses str into the shared buffer
        ''' and returns a fresh record, so the caller must use the return value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_CONVERSION_HDR
            Try
                ' Going through the String constructor gives the result a live Tag and ExtraData
                ' dictionary.
                Dim retVal As New D_CONVERSION_HDR(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Replaces the shared QDBI buffer with the parsed text, overwriting
                        ' whatever an earlier AsString left there.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With retVal
                            ' Deflating to two characters with a "0" fill reverses the
                            ' three-character inflation done by AsString.
                            .DchDistNo = QSSHPNET.DeflateString(New String(sQDBIInt.DchDistNo), 2, "0", True)
                            ' DchDiNo and DchYrNo are not set in this branch, so a record read
                            ' from QDBI text has them as Nothing.
                            .DchYearNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.DchYearNo), "XX")
                            ' Each layout field is a Char array; New String joins it into text
                            ' before the HP string conversion.
                            .DchCnvId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DchCnvId))
                            .DchName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DchName))
                            .DchRfuFlag1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DchRfuFlag1))
                            .DchRfuFlag2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DchRfuFlag2))
                            .DchLastUsedId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DchLastUsedId))
                            .DchLastUsedDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DchLastUsedDate))
                            ' The zero argument asks for no decimal places, matching the 8,0 used
                            ' when writing.
                            .DchLastUsedTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DchLastUsedTime), 0)
                            .DchAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DchAuditId))
                            .DchAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DchAuditDate))
                            .DchAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DchAuditTime), 0)
                        End With
                    Case Else
                        ' The HP branch fills all fourteen data fields, including DchDiNo and
                        ' DchYrNo.
                        sHPInt = sHPInt.FromString(str)
                        With retVal
                            .DchDistNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DchDistNo))
                            .DchYearNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DchYearNo))
                            .DchDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DchDiNo))
                            .DchYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DchYrNo))
                            .DchCnvId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DchCnvId))
                            .DchName = QSSHPNET.HPStrToVBStr(New String(sHPInt.DchName))
                            .DchRfuFlag1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.DchRfuFlag1))
                            .DchRfuFlag2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.DchRfuFlag2))
                            .DchLastUsedId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DchLastUsedId))
                            ' COMPToVBDate and COMPToVar reverse the VBDateToCOMP and VarToCOMP
                            ' conversions done by AsString.
                            .DchLastUsedDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DchLastUsedDate))
                            .DchLastUsedTime = QSSHPNET.COMPToVar(New String(sHPInt.DchLastUsedTime), 0)
                            .DchAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DchAuditId))
                            .DchAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DchAuditDate))
                            .DchAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.DchAuditTime), 0)
                        End With
                End Select
                Return retVal
            Catch ex As Exception
                MsgBox("Error in Public FromString.  " & "Class>GLDSYS and structure>D_CONVERSION_HDR." & "  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  " & "Class>GLDSYS and structure>D_CONVERSION_HDR." & "  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The text comes from this instance's own fields through AsString; only the format name
        ''' affects the result.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The returned record is boxed as IMasterfileRetriever, so callers cast it back to
        ''' D_CONVERSION_HDR to reach the fields.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Declaration order fixes the layout order, and each ByValArray SizeConst fixes a
            ''' field's width; the widths declared here add up to 72 characters.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DchDistNo As Char() 'MPE  @,2   Char(2) LJ SPACE      N2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DchYearNo As Char() 'MPE  @,2   Char(2) LJ SPACE      N2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DchDiNo As Char() 'MPE  @,2   Char(2) LJ SPACE      N2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DchYrNo As Char() 'MPE  @,2   Char(2) LJ SPACE      N2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend DchCnvId As Char() 'MPE  @,3   Char(6) LJ SPACE      N6
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend DchName As Char() 'MPE  @,15  Char(30) LJ SPACE      N30
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DchRfuFlag1 As Char() 'MPE  @,1   Char(2) LJ SPACE      N2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DchRfuFlag2 As Char() 'MPE  @,1   Char(2) LJ SPACE      N2
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DchLastUsedId As Char() 'MPE  @,2   Char(4) LJ SPACE      N4
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DchLastUsedDate As Char() 'MPE  @,2   Number
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DchLastUsedTime As Char() 'MPE  @,4   Number
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DchAuditId As Char() 'MPE  @,2   Char(4) LJ SPACE      N4
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DchAuditDate As Char() 'MPE  @,2   Number
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DchAuditTime As Char() 'MPE  @,4   Number
        End Structure

    End Structure


    'AddCode:D_CONVERSION_DET

    Partial Public Structure D_CONVERSION_DET
        Implements IMasterfileRetriever
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Turns a fixed-width string into a layout value by copying it into unmanaged memory
            ''' and marshalling that memory back into a structure.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    ' The marshalled size of the structure is the number of bytes PtrToStructure
                    ' will read.
                    Dim szStruct As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character under the system ANSI code
                    ' page. A Nothing str is passed on unpadded, while a str longer than the
                    ' structure is passed whole.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(szStruct)))
                    ' PtrToStructure reads the structure's full marshalled size from the buffer, so
                    ' a shorter str was first padded with spaces to that length.
                    Dim retSt As QDBIStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    ' PtrToStructure has already copied the data into retSt, so the unmanaged
                    ' buffer can be released before returning.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return retSt
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  " & "Class>GLDSYS and structure>D_CONVERSION_DET." & "  " & "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  " & "Class>GLDSYS and structure>D_CONVERSION_DET." & "  " & "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character of text, the reverse direction of the ANSI copy used
            ''' by FromString.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The size of the shared QDBI buffer sets the length of the blank string
                    ' returned for a Nothing array.
                    Dim szStruct As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' With Option Strict Off, the one-space string converts to a Char, so this
                        ' yields szStruct spaces.
                        Return New String(Space(1), szStruct)
                    End If
                    Dim retVal As String = ""
                    ' Chr maps each byte through the current code page; for example, the bytes
                    ' 72,80 give "HP". A non-empty array is not padded to the structure size.
                    For Each b As Byte In byteArray
                        retVal += Chr(b).ToString
                    Next
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " & "Class>GLDSYS and structure>D_CONVERSION_DET." & "  " & "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  " & "Class>GLDSYS and structure>D_CONVERSION_DET." & "  " & "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian with two bytes per character
                    ' and no byte order mark, so "AB" gives 65,0,66,0. A Nothing str makes
                    ' GetBytes throw, which the catch below reports.
                    Dim encoding As New Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " & "Class>GLDSYS and structure>D_CONVERSION_DET." & "  " & "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  " & "Class>GLDSYS and structure>D_CONVERSION_DET." & "  " & "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure


    'End of AddCode:D_CONVERSION_DET

End Class
