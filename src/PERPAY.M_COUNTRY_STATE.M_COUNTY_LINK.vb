' Converts county-link records between public text, date and integer fields and fixed-width
' character strings in two layouts, chosen by a format string: "QDBI", or any other value, which
' selects the HP layout. AsString fills the shared internal structure for the chosen layout from
' the public fields through QSSHPNET helpers. It then marshals that structure to unmanaged memory
' and turns each byte into one character. FromString reverses this: it pads the text to the
' layout's size, reads it back into the shared structure, and converts each field into a new
' record. Every failure shows a message box and then throws an ApplicationException carrying the
' message and stack trace as text.
Option Strict Off
Option Explicit On

Imports System
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure M_COUNTRY_STATE
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Writes the structure to a freshly allocated unmanaged block of exactly its marshaled
            ''' size, copies that block into a byte array and turns it into a string of one
            ''' character per byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Char arrays in a structure without a layout attribute marshal as one ANSI
                    ' byte each, so the size is the sum of the SizeConst values with no padding
                    ' between fields.
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim Arr(Marshal.SizeOf(Me) - 1) As [Byte]

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(Size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, Arr, 0, Size)
                    Finally
                        ' Freeing in Finally releases the block even when StructureToPtr or Copy
                        ' throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Chr maps each byte through the system code page, which matches the ANSI
                    ' conversion FromString uses, so a string made here can be read back.
                    Return ByteArrayToString(Arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  " & _
                    "Class>PERPAY and structure>M_COUNTRY_STATE.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  " & _
                    "Class>PERPAY and structure>M_COUNTRY_STATE.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    ' A Nothing string is passed on unpadded; any other string is padded with
                    ' spaces so the buffer holds at least Size bytes for PtrToStructure to read.
                    Dim strPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    ' Only the first Size bytes are read, so characters past the structure's
                    ' length are dropped.
                    Dim tmp As QDBIStruct = Marshal.PtrToStructure(strPtr, Me.GetType())
                    Marshal.FreeHGlobal(strPtr)
                    Return tmp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  " & _
                    "Class>PERPAY and structure>M_COUNTRY_STATE.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  " & _
                    "Class>PERPAY and structure>M_COUNTRY_STATE.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A Nothing array yields a string of spaces as long as the shared structure's
            ''' marshaled size; otherwise each byte becomes one character in array order.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim Size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(Space(1), Size)
                    Dim sb As New System.Text.StringBuilder
                    For Each bPart As Byte In byteArray
                        sb.Append(Chr(bPart))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " & _
                    "Class>PERPAY and structure>M_COUNTRY_STATE.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  " & _
                    "Class>PERPAY and structure>M_COUNTRY_STATE.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, unlike the one-byte-per-character ANSI
            ''' path that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " & _
                    "Class>PERPAY and structure>M_COUNTRY_STATE.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  " & _
                    "Class>PERPAY and structure>M_COUNTRY_STATE.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure M_COUNTY_LINK
        Implements IMasterfileRetriever

        ''' <summary>
        ''' One shared buffer per layout serves every call on every record: each AsString or
        ''' FromString overwrites its fields before reading them, so its contents belong to the most
        ''' recent call.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' A structure can't declare a parameterless constructor, so a dummy argument is taken and
        ''' ignored; this gives Tag and ExtraData fresh objects, which a default-initialised record
        ''' leaves as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New System.Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' As in AsString and FromString, the text is trimmed and upper-cased first, so
            ' "QDBI" in any case and with surrounding spaces returns the QDBI size; anything
            ' else returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' With the QDBI widths 3+4+2+8+8+8+8 this is 41.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  " & _
                    "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  " & _
                    "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' With the HP widths 2+2+2+8+4+4+4 this is 26.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  " & _
                    "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  " & _
                    "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Builds the fixed-width text for this record in the requested layout; only the seven data
        ''' fields are written, while Tag, ExtraData and IsDirty are not part of either layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' UCase and Trim make the match ignore case and surrounding spaces; a Nothing or empty
            ' format doesn't equal "QDBI" and falls to Case Else.
            Select Case Trim(UCase(DataFormatString))

                Case "QDBI"

                    Try
                        With sQDBIInt
                            ' Each text field is padded to its layout width, or replaced by spaces
                            ' when Nothing, before conversion; PadRight never shortens, so a
                            ' longer value reaches the helper whole along with the width. DiNo is
                            ' 3 wide here with "0" as fill, against 2 wide in the HP layout.
                            .DiNo = QSSHPNET.InflateString(If(DiNo IsNot Nothing, DiNo.PadRight(3), Space(3)), 3, "0", False)
                            ' QDBI keeps the year in 4 characters with a "XXXX" argument, where
                            ' the HP layout keeps 2 characters.
                            .YrNo = QSSHPNET.VBStrToQDBIYear(If(YrNo IsNot Nothing, YrNo.PadRight(4), Space(4)), "XXXX")
                            .RecId = QSSHPNET.VBStrToHPStr(If(RecId IsNot Nothing, RecId.PadRight(2), Space(2)), 2)
                            .XxNo = QSSHPNET.VBStrToHPStr(If(XxNo IsNot Nothing, XxNo.PadRight(8), Space(8)), 8)
                            .AuditId = QSSHPNET.VBStrToHPStr(If(AuditId IsNot Nothing, AuditId.PadRight(8), Space(8)), 8)
                            ' Date and time are stored as 8-character unsigned numbers here,
                            ' against 4-character COMP values in the HP layout.
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                        End With
                        ' Returns the 41-character QDBI image built from the fields just written
                        ' into the shared buffer.
                        Return sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  " & _
                        "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                        "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  " & _
                        "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                        "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                ' Any format other than QDBI uses the narrower HP layout, where DiNo and YrNo each
                ' take 2 characters and AuditId takes 4.
                Case Else

                    Try
                        With sHPInt
                            .DiNo = QSSHPNET.VBStrToHPStr(If(DiNo IsNot Nothing, DiNo.PadRight(2), Space(2)), 2)
                            .YrNo = QSSHPNET.VBStrToHPStr(If(YrNo IsNot Nothing, YrNo.PadRight(2), Space(2)), 2)
                            .RecId = QSSHPNET.VBStrToHPStr(If(RecId IsNot Nothing, RecId.PadRight(2), Space(2)), 2)
                            .XxNo = QSSHPNET.VBStrToHPStr(If(XxNo IsNot Nothing, XxNo.PadRight(8), Space(8)), 8)
                            ' AuditId is padded to 4 here, half its QDBI width of 8.
                            .AuditId = QSSHPNET.VBStrToHPStr(If(AuditId IsNot Nothing, AuditId.PadRight(4), Space(4)), 4)
                            .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                            .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                        End With
                        ' Returns the 26-character HP image.
                        Return sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  " & _
                        "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                        "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  " & _
                        "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                        "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

            End Select

        End Function

        ''' <summary>
        ''' Decodes text in the given layout into a new record; the record this is called on is
        ''' neither read nor changed, and the decoded buffer stays in the shared field afterwards.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_COUNTY_LINK
            Try
                ' Using the dummy constructor gives the result its own Tag and ExtraData, and
                ' IsDirty starts False.
                Dim tmp As M_COUNTY_LINK = New M_COUNTY_LINK(Nothing)

                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"

                        ' The parse goes through the shared buffer, so a later call on any record
                        ' overwrites it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Reverses AsString's widening: the 3-character QDBI value is narrowed to
                        ' 2 with "0" as the fill character.
                        tmp.DiNo = QSSHPNET.DeflateString(sQDBIInt.DiNo, 2, "0", True)
                        ' The 4-character QDBI year is turned back into text with a "XX" argument,
                        ' matching the 2-character HP year.
                        tmp.YrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.YrNo, "XX")
                        tmp.RecId = QSSHPNET.HPStrToVBStr(sQDBIInt.RecId)
                        tmp.XxNo = QSSHPNET.HPStrToVBStr(sQDBIInt.XxNo)
                        tmp.AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                        tmp.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        tmp.AuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)

                    Case Else

                        ' In the HP layout the text fields come straight back through
                        ' HPStrToVBStr, with no width changes.
                        sHPInt = sHPInt.FromString(str)
                        tmp.DiNo = QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
                        tmp.YrNo = QSSHPNET.HPStrToVBStr(sHPInt.YrNo)
                        tmp.RecId = QSSHPNET.HPStrToVBStr(sHPInt.RecId)
                        tmp.XxNo = QSSHPNET.HPStrToVBStr(sHPInt.XxNo)
                        tmp.AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                        tmp.AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                        tmp.AuditTime = QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)

                End Select
                Return tmp
            Catch ex As Exception
                MsgBox("Error in Public FromString.  " & _
                "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  " & _
                "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored; the record this is called on is serialised.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The new record is returned boxed as the interface, so later changes to it don't reach
        ''' the caller's own variables.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return CType(FromString(str, DataFormatString), TELTANORNetBase.IMasterfileRetriever)
        End Function

        'MPE Internal Structure --- begin
        Private Structure HPStruct

            ''' <summary>
            ''' Field order fixes the byte offsets: DiNo 0–1, YrNo 2–3, RecId 4–5, XxNo 6–13,
            ''' AuditId 14–17, AuditDate 18–21, AuditTime 22–25; reordering or resizing a field
            ''' moves every later offset and changes the 26-character image.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RecId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend XxNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' Same marshal-and-copy path as the QDBI structure, producing 26 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim Arr(Marshal.SizeOf(Me) - 1) As [Byte]

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(Size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, Arr, 0, Size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(Arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  " & _
                    "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  " & _
                    "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    ' Each character becomes one ANSI byte in the system code page. PtrToStructure
                    ' then reads the structure's full size from this buffer, so str supplies its
                    ' characters in field order and a shorter str is first padded with spaces to
                    ' that size.
                    Dim strPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    ' The character arrays in the result are filled from consecutive slices of the
                    ' buffer in the offsets listed for the fields.
                    Dim tmp As HPStruct = Marshal.PtrToStructure(strPtr, Me.GetType())
                    Marshal.FreeHGlobal(strPtr)
                    Return tmp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  " & _
                    "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  " & _
                    "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Null input gives spaces sized from the shared HP buffer; otherwise one character per
            ''' byte, mapped through the system code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim Size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return New String(Space(1), Size)
                    Dim sb As New System.Text.StringBuilder
                    For Each bPart As Byte In byteArray
                        sb.Append(Chr(bPart))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " & _
                    "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  " & _
                    "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Produces UTF-16 bytes, two per character, so its output length doesn't match the
            ''' one-byte-per-character layout size.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " & _
                    "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  " & _
                    "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        'QDBI Internal Structure --- begin
        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Field order fixes the byte offsets: DiNo 0–2, YrNo 3–6, RecId 7–8, XxNo 9–16,
            ''' AuditId 17–24, AuditDate 25–32, AuditTime 33–40, 41 characters in all.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RecId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend XxNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Marshals this layout to unmanaged memory and back into a 41-character string, in the
            ''' same steps as the HP version.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim Arr(Marshal.SizeOf(Me) - 1) As [Byte]

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(Size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, Arr, 0, Size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(Arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  " & _
                    "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  " & _
                    "Class>PERPAY and structure>M_COUNTY_LINK.  " & _
                    "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#Region "Public Members"
        ''' <summary>
        ''' Tag, ExtraData and IsDirty sit outside both layouts, so AsString and FromString neither
        ''' write nor restore them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        'MPE Public Structure
        Public DiNo As String
        ''' <summary>
        ''' Padded to 4 for QDBI or 2 for HP when serialised, and read back as 2 characters in both
        ''' cases.
        ''' </summary>
        Public YrNo As String
        ''' <summary>
        ''' Two characters in both layouts.
        ''' </summary>
        Public RecId As String
        ''' <summary>
        ''' Eight characters in both layouts.
        ''' </summary>
        Public XxNo As String
        ''' <summary>
        ''' Eight characters for QDBI and four for HP; PadRight doesn't cut a longer value before it
        ''' reaches the helper.
        ''' </summary>
        Public AuditId As String

        '(CCYYMMDD), (HP/qPoint), (Audit Date), (*)
        Public AuditDate As Date
        '(9999999999), (HP/qPoint), (Audit Time), (*)
        Public AuditTime As Integer

#End Region

    End Structure

End Class
