' Converts PO_REQ_MSG values to and from fixed-width text records in one of two layouts, chosen by
' a format name. "QDBI" selects a 53-character layout and any other name selects a 38-character
' one. The public AsString converts each field with helper functions and copies it into the
' matching private layout held in the shared sQDBIInt or sHPInt. That layout then marshals itself
' to unmanaged memory and reads the bytes back as one character each. FromString runs the same
' path backwards into a new PO_REQ_MSG, and ObjectToString and StringToObject expose both
' directions through IMasterfileRetriever.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure PROGRAM_OPTION
        Implements IMasterfileRetriever

        ' This public, nonpersisted member is some extra information that a program can manage
        ' and invisibly persist for its own purposes.
        Public Tag As Object
        ' This public, nonpersisted member is provided as a place for programs to put another 
        ' table of information they may need during the program's use.  The number of items
        ' could be zero or more.
        Public ExtraData As Dictionary(Of String, Object)
        ' This public, nonpersisted flag is set when the object has changed from what it was read as from
        ' the database (i.e. when any value has been set from its constructed value); you are 
        ' responsible for setting it dirty and clearing it clean.  It is not set just by constructing the
        ' object (starting it out nondirty), or by loading it.
        Public IsDirty As Boolean
        ''' <summary>
        ''' The fields from here down are typed members, unlike the three members above that the
        ''' program manages for itself; the date and time of the audit are kept apart, as a Date and
        ''' an Integer.
        ''' </summary>
        Public DiNo As String
        Public PgName As String
        Public Data As String
        Public AuditDate As Date
        Public AuditTime As Integer
        Public AuditId As String

    End Structure

    Partial Public Structure PO_REQ_MSG
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width layout used for every format name other than QDBI. Its fields marshal in
        ''' declaration order as one byte per character, so the record is 2+2+6+4+2+8+2+4+4+4 = 38
        ''' characters wide, and reordering or resizing a field moves every later field in the text.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LineNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Kind() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MsgId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend SeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId() As Char

            ''' <summary>
            ''' Produces the record text by letting the marshaller lay the structure out in
            ''' unmanaged memory and then copying those bytes back. The public AsString fills every
            ''' field before calling this.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    ' The byte buffer and the unmanaged block both take their size from the
                    ' layout, so the copy below moves exactly the record width: 38 bytes here.
                    Dim myStrBytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim myPtr As IntPtr
                    Dim size As Integer = Marshal.SizeOf(Me)

                    myPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, myPtr, True)
                        Marshal.Copy(myPtr, myStrBytes, 0, size)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when StructureToPtr
                        ' or Copy throws.
                        Marshal.FreeHGlobal(myPtr)
                    End Try

                    ' Each byte becomes one character, so the returned string is as long as the
                    ' layout.
                    Return ByteArrayToString(myStrBytes)

                Catch ex As Exception
                    ' The error is shown to the user and then rethrown wrapped in an
                    ' ApplicationException, so callers still see the failure; the same pattern
                    ' repeats in every method of this file.
                    MsgBox("Error in Internal AsString.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw (New ApplicationException("Error in Internal AsString.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString()))
                End Try

            End Function

            ''' <summary>
            ''' Parses record text into a new layout value; Me is used only for its size and type. A
            ''' Nothing string skips the padding, and StringToHGlobalAnsi then returns a zero
            ''' pointer, for which PtrToStructure returns Nothing.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim obj2 As HPStruct
                    Dim iHPLen As Int32 = Marshal.SizeOf(Me)
                    Dim i As Object
                    ' PtrToStructure reads the full layout width from this buffer, so the string
                    ' passed in is space-padded to at least that wide (38 here). Characters past
                    ' the width are not read.
                    Dim myPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iHPLen)))

                    i = Marshal.PtrToStructure(myPtr, Me.GetType)
                    ' Covers the Nothing case above: the result is a default value whose arrays
                    ' are all Nothing.
                    If i Is Nothing Then obj2 = New HPStruct Else obj2 = CType(i, HPStruct)
                    ' The unmanaged copy is no longer needed once PtrToStructure has built the
                    ' managed value.
                    Marshal.FreeHGlobal(myPtr)

                    Return obj2

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw (New ApplicationException("Error in Internal FromString.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString()))
                End Try

            End Function

            ''' <summary>
            ''' Turns the marshalled bytes into text one character per byte. A Nothing array yields
            ''' a string of spaces as wide as the layout, which reads the width from the shared
            ''' sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    Dim iHPSize As Int32 = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then Return (New String(Space(1), iHPSize))

                    Dim sBuilder As New System.Text.StringBuilder()

                    For Each b As Byte In byteArray
                        sBuilder.Append(Chr(b))
                    Next

                    Return sBuilder.ToString()

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw (New ApplicationException("Error in ByteArrayToString.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString()))
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 with two bytes per character and no byte-order mark, so "AB" gives
            ''' four bytes; a Nothing string raises an error, which is reported and rethrown.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim UE As UnicodeEncoding = New UnicodeEncoding()
                    Dim byteArray() As Byte = UE.GetBytes(str)
                    Return byteArray

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw (New ApplicationException("Error in StringToByteArray.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString()))
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Layout selected when the format name is QDBI. Widths are 3+4+6+4+2+8+2+8+8+8 = 53
        ''' characters, so RefDist, RefYear, AuditDate, AuditTime and AuditId are each wider here
        ''' than in HPStruct.
        ''' </summary>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend RefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LineNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Kind() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MsgId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend SeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId() As Char

            ''' <summary>
            ''' Works the same way as HPStruct.AsString, except that the record is 53 characters
            ''' wide.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim myStrBytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim myPtr As IntPtr
                    Dim size As Integer = Marshal.SizeOf(Me)

                    myPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, myPtr, True)
                        Marshal.Copy(myPtr, myStrBytes, 0, size)
                    Finally
                        Marshal.FreeHGlobal(myPtr)
                    End Try

                    Return ByteArrayToString(myStrBytes)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw (New ApplicationException("Error in Internal AsString.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString()))
                End Try

            End Function

            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim obj2 As QDBIStruct
                    Dim iHPLen As Int32 = Marshal.SizeOf(Me)
                    Dim i As Object
                    ' The text is padded to 53 characters so that PtrToStructure always has the
                    ' full width to read; a Nothing string gives the default value, as in
                    ' HPStruct.
                    Dim myPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iHPLen)))

                    i = Marshal.PtrToStructure(myPtr, Me.GetType)
                    If i Is Nothing Then obj2 = New QDBIStruct Else obj2 = CType(i, QDBIStruct)
                    Marshal.FreeHGlobal(myPtr)

                    Return obj2

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw (New ApplicationException("Error in Internal FromString.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString()))
                End Try

            End Function

            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    ' The width for the Nothing case comes from the shared sQDBIInt, so it is 53
                    ' spaces here.
                    Dim iHPSize As Int32 = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return (New String(Space(1), iHPSize))

                    Dim sBuilder As New System.Text.StringBuilder()

                    For Each b As Byte In byteArray
                        sBuilder.Append(Chr(b))
                    Next

                    Return sBuilder.ToString()

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw (New ApplicationException("Error in ByteArrayToString.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString()))
                End Try
            End Function

            ''' <summary>
            ''' Uses the same UTF-16 encoding as the HPStruct copy.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim UE As UnicodeEncoding = New UnicodeEncoding()
                    Dim byteArray() As Byte = UE.GetBytes(str)
                    Return byteArray

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw (New ApplicationException("Error in StringToByteArray.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString()))
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' The format name is trimmed and upper-cased before the comparison, so " qdbi" also
        ''' selects QDBI. Any other text, including an empty name, falls to the HP layout.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try

                    ' Writes into the shared sQDBIInt, so every PO_REQ_MSG value uses the same
                    ' buffer and each call overwrites what the last one left there.
                    With sQDBIInt

                        ' A Nothing field is replaced by spaces of the field width, so every
                        ' helper receives text. PadRight only lengthens, so a value longer than
                        ' the width reaches the helper at its full length.
                        If RefDist IsNot Nothing Then .RefDist = InflateString(RefDist.PadRight(3), 3, "0", False) _
                        Else .RefDist = InflateString(Space(3), 3, "0", False)
                        ' The year goes through its own conversion with a four-character marker
                        ' rather than the plain string conversion used for most fields.
                        If RefYear IsNot Nothing Then .RefYear = VBStrToQDBIYear(RefYear.PadRight(4), "XXXX") _
                        Else .RefYear = VBStrToQDBIYear(Space(4), "XXXX")
                        If PrNo IsNot Nothing Then .PrNo = VBStrToHPStr(PrNo.PadRight(6), 6) _
                        Else .PrNo = VBStrToHPStr(Space(6), 6)
                        If LineNo IsNot Nothing Then .LineNo = VBStrToHPStr(LineNo.PadRight(4), 4) _
                        Else .LineNo = VBStrToHPStr(Space(4), 4)
                        If Kind IsNot Nothing Then .Kind = VBStrToHPStr(Kind.PadRight(2), 2) _
                        Else .Kind = VBStrToHPStr(Space(2), 2)
                        If MsgId IsNot Nothing Then .MsgId = VBStrToHPStr(MsgId.PadRight(8), 8) _
                        Else .MsgId = VBStrToHPStr(Space(8), 8)
                        If SeqNo IsNot Nothing Then .SeqNo = VBStrToHPStr(SeqNo.PadRight(2), 2) _
                        Else .SeqNo = VBStrToHPStr(Space(2), 2)
                        ' AuditDate and AuditTime are value types, so they need no Nothing check
                        ' and are always converted.
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                        If AuditId IsNot Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8) _
                        Else .AuditId = VBStrToHPStr(Space(8), 8)
                    End With
                    ' The record is produced from the shared buffer, which still holds these
                    ' values after the call returns.
                    Return sQDBIInt.AsString()

                Catch ex As Exception
                    MsgBox("Error in public AsString.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw (New ApplicationException("Error in public AsString.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString()))
                End Try
            Else
                Try

                    ' The HP layout is narrower: RefDist and RefYear are 2 characters wide and
                    ' AuditId is 4, against 3, 4 and 8 for QDBI.
                    With sHPInt

                        If RefDist IsNot Nothing Then .RefDist = VBStrToHPStr(RefDist.PadRight(2), 2) _
                        Else .RefDist = VBStrToHPStr(Space(2), 2)
                        If RefYear IsNot Nothing Then .RefYear = VBStrToHPStr(RefYear.PadRight(2), 2) _
                        Else .RefYear = VBStrToHPStr(Space(2), 2)
                        If PrNo IsNot Nothing Then .PrNo = VBStrToHPStr(PrNo.PadRight(6), 6) _
                        Else .PrNo = VBStrToHPStr(Space(6), 6)
                        If LineNo IsNot Nothing Then .LineNo = VBStrToHPStr(LineNo.PadRight(4), 4) _
                        Else .LineNo = VBStrToHPStr(Space(4), 4)
                        If Kind IsNot Nothing Then .Kind = VBStrToHPStr(Kind.PadRight(2), 2) _
                        Else .Kind = VBStrToHPStr(Space(2), 2)
                        If MsgId IsNot Nothing Then .MsgId = VBStrToHPStr(MsgId.PadRight(8), 8) _
                        Else .MsgId = VBStrToHPStr(Space(8), 8)
                        If SeqNo IsNot Nothing Then .SeqNo = VBStrToHPStr(SeqNo.PadRight(2), 2) _
                        Else .SeqNo = VBStrToHPStr(Space(2), 2)
                        ' HP audit values use the COMP conversions instead of the unsigned-number
                        ' ones used for QDBI.
                        .AuditDate = VBDateToCOMP(AuditDate)
                        .AuditTime = VarToCOMP(AuditTime, 8, 0)
                        ' AuditId is padded to 4 here. An id such as "ABCDEFGH" keeps all eight
                        ' characters when it is handed to VBStrToHPStr.
                        If AuditId IsNot Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4) _
                        Else .AuditId = VBStrToHPStr(Space(4), 4)
                    End With
                    Return sHPInt.AsString()

                Catch ex As Exception
                    MsgBox("Error in public AsString.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw (New ApplicationException("Error in public AsString.  " &
                        "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                        "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString()))
                End Try
            End If

        End Function

        ''' <summary>
        ''' Builds and returns a new value from record text and leaves Me unchanged. The parsed
        ''' record stays in the shared buffer until the next call replaces it.
        ''' </summary>
        Public Shadows Function FromString(str As String, DataFormatString As String) As PO_REQ_MSG
            Try
                Dim myObj As New PO_REQ_MSG(Nothing)

                ' The format name is matched the same way as in AsString, so text written as QDBI
                ' must be read back with QDBI.
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    ' The buffer is replaced by the parsed value, since the layout's FromString
                    ' returns a new value instead of filling itself.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ' The three-character QDBI district goes back through DeflateString with width
                    ' 2, the reverse of the width-3 InflateString call in AsString.
                    myObj.RefDist = DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                    ' The four-character QDBI year is converted with a two-character marker, so it
                    ' comes back in the two-character form the HP layout stores.
                    myObj.RefYear = QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                    myObj.PrNo = HPStrToVBStr(New String(sQDBIInt.PrNo))
                    myObj.LineNo = HPStrToVBStr(New String(sQDBIInt.LineNo))
                    myObj.Kind = HPStrToVBStr(New String(sQDBIInt.Kind))
                    myObj.MsgId = HPStrToVBStr(New String(sQDBIInt.MsgId))
                    myObj.SeqNo = HPStrToVBStr(New String(sQDBIInt.SeqNo))
                    ' The audit values use the unsigned-number readers that mirror the QDBI
                    ' writers in AsString.
                    myObj.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    myObj.AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                    myObj.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))

                Else
                    sHPInt = sHPInt.FromString(str)

                    myObj.RefDist = HPStrToVBStr(New String(sHPInt.RefDist))
                    myObj.RefYear = HPStrToVBStr(New String(sHPInt.RefYear))
                    myObj.PrNo = HPStrToVBStr(New String(sHPInt.PrNo))
                    myObj.LineNo = HPStrToVBStr(New String(sHPInt.LineNo))
                    myObj.Kind = HPStrToVBStr(New String(sHPInt.Kind))
                    myObj.MsgId = HPStrToVBStr(New String(sHPInt.MsgId))
                    myObj.SeqNo = HPStrToVBStr(New String(sHPInt.SeqNo))
                    ' The HP audit values use the COMP readers that mirror the COMP writers in
                    ' AsString.
                    myObj.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                    myObj.AuditTime = COMPToVar(New String(sHPInt.AuditTime), 0)
                    myObj.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))

                End If

                Return myObj

            Catch ex As Exception
                MsgBox("Error in Public FromString.  " &
                    "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                    "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw (New ApplicationException("Error in Public FromString.  " &
                    "Class>GLDSYS and structure>PO_REQ_MSG.  " &
                    "message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString()))
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used; the text always describes Me.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new PO_REQ_MSG boxed as the interface; Me keeps its own field values.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
