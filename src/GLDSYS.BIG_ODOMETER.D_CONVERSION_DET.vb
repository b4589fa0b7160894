' Converts a GLDSYS BIG_ODOMETER record between its public string, date and integer fields and a
' fixed-width text record, and holds the public fields and size lookup of D_CONVERSION_DET. The
' format name picks the layout: QDBI selects QDBIStruct, which is wider, with a 3-character
' division number, a 4-character year and an 8-character audit id; any other name selects
' HPStruct. When writing, AsString fills the shared layout instance field by field through
' QSSHPNET converters, marshals it to unmanaged memory, and turns each byte into one character.
' FromString runs the same path in reverse. Both directions overwrite the shared sHPInt or
' sQDBIInt, so each call replaces the layout state left by the previous call.
Option Strict Off
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices


Partial Public Class GLDSYS

    Partial Public Structure BIG_ODOMETER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        'Declare Variables---------------------------------------------------------------
        Public BodDiNo As String
        ''' <summary>
        ''' Year text. The QDBI layout stores it as 4 characters through a year converter, and the
        ''' byte layout stores it as plain 2-character text.
        ''' </summary>
        Public BodYrNo As String
        Public BodType As String
        Public BodNextNo As String 'x10
        ''' <summary>
        ''' Date is a value type, so unlike the string fields it needs no Nothing check. An unset
        ''' record passes the default Date to the converter.
        ''' </summary>
        Public BodAuditDate As Date
        ''' <summary>
        ''' Passed to an 8-digit converter with 0 decimals, which matches the 8-character
        ''' BodAuditTime slot in both layouts.
        ''' </summary>
        Public BodAuditTime As Integer
        ''' <summary>
        ''' The QDBI layout reserves 8 characters for this value, but the byte layout reserves only
        ''' 4.
        ''' </summary>
        Public BodAuditId As String 'x8
        ''' <summary>
        ''' Builds the record text for the chosen layout. Every string field is padded with spaces
        ''' to its slot width, or replaced by spaces when it is Nothing, before the converter
        ''' receives it with that width. The filled shared layout then serializes itself.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Try
                ' Only the exact text QDBI, after trimming and upper-casing, takes this branch.
                ' Any other value, including an empty string or Nothing, falls through to the byte
                ' layout.
                If (Trim(UCase(DataFormatString)) = "QDBI") Then
                    'assuming this will be in a unicode(2) environment
                    With sQDBIInt
                        ' PadRight only lengthens, so a value longer than its slot reaches the
                        ' converter unchanged. A shorter value such as "7" becomes "7  " for a
                        ' width of 3.
                        If BodDiNo IsNot Nothing Then
                            ' In the QDBI layout the division number fills 3 characters through
                            ' InflateString with "0" as the fill character, while the byte layout
                            ' keeps it at 2. FromString deflates it back to 2.
                            .BodDiNo = QSSHPNET.InflateString(BodDiNo.PadRight(3), 3, "0", False)
                        Else
                            .BodDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If BodYrNo IsNot Nothing Then
                            ' The year goes through the QDBI year converter with a 4-character
                            ' "XXXX" pattern. FromString reads it back with the 2-character "XX"
                            ' pattern.
                            .BodYrNo = QSSHPNET.VBStrToQDBIYear(BodYrNo.PadRight(4), "XXXX")
                        Else
                            .BodYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If BodType IsNot Nothing Then
                            .BodType = QSSHPNET.VBStrToHPStr(BodType.PadRight(4), 4)
                        Else
                            .BodType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If BodNextNo IsNot Nothing Then
                            .BodNextNo = QSSHPNET.VBStrToHPStr(BodNextNo.PadRight(10), 10)
                        Else
                            .BodNextNo = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        End If
                        .BodAuditDate = QSSHPNET.VBDateToHPUnsignedNum(BodAuditDate)
                        .BodAuditTime = QSSHPNET.VarToHPUnsignedNum(BodAuditTime, 8, 0)
                        If BodAuditId IsNot Nothing Then
                            .BodAuditId = QSSHPNET.VBStrToHPStr(BodAuditId.PadRight(8), 8)
                        Else
                            .BodAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' The shared QDBI instance now holds every field and turns itself into
                        ' text, so this call's values replace whatever the previous call left in
                        ' it.
                        Return sQDBIInt.AsString
                    End With
                Else
                    'assuming this will be in a byte(1) environment
                    With sHPInt
                        If BodDiNo IsNot Nothing Then
                            ' The byte layout has no inflation step: the division number is plain
                            ' 2-character text, padded with spaces.
                            .BodDiNo = QSSHPNET.VBStrToHPStr(BodDiNo.PadRight(2), 2)
                        Else
                            .BodDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BodYrNo IsNot Nothing Then
                            .BodYrNo = QSSHPNET.VBStrToHPStr(BodYrNo.PadRight(2), 2)
                        Else
                            .BodYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BodType IsNot Nothing Then
                            .BodType = QSSHPNET.VBStrToHPStr(BodType.PadRight(4), 4)
                        Else
                            .BodType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If BodNextNo IsNot Nothing Then
                            .BodNextNo = QSSHPNET.VBStrToHPStr(BodNextNo.PadRight(10), 10)
                        Else
                            .BodNextNo = QSSHPNET.VBStrToHPStr(Space(10), 10)
                        End If
                        .BodAuditDate = QSSHPNET.VBDateToHPUnsignedNum(BodAuditDate)
                        .BodAuditTime = QSSHPNET.VarToHPUnsignedNum(BodAuditTime, 8, 0)
                        If BodAuditId IsNot Nothing Then
                            ' The padding width is 4 here, matching the 4-character BodAuditId
                            ' slot in HPStruct, against 8 in QDBIStruct.
                            .BodAuditId = QSSHPNET.VBStrToHPStr(BodAuditId.PadRight(4), 4)
                        Else
                            .BodAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' The shared HPStruct instance serializes itself, one character per
                        ' marshaled byte.
                        Return sHPInt.AsString
                    End With
                End If
            Catch ex As Exception
                ' A message box is shown first, and then a new ApplicationException carries the
                ' original message and stack trace as text. A caller therefore sees the dialog and
                ' still has to handle the exception.
                MsgBox("Error in public AsString.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Parses record text in the chosen layout into a new BIG_ODOMETER and returns it. The
        ''' parsed layout is first stored in the shared instance, and each field is then converted
        ''' back to its .NET type from that instance.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As BIG_ODOMETER
            Try
                ' The result starts as a fresh instance built through the constructor that takes
                ' an argument, so the fields of the receiving instance are neither read nor
                ' changed.
                Dim i As New BIG_ODOMETER(Nothing)
                If (Trim(UCase(DataFormatString)) = "QDBI") Then
                    ' Overwrites the shared QDBI layout with the parsed record, and the With block
                    ' below reads from that instance.
                    sQDBIInt = sQDBIInt.FromString(str)
                    'assuming the socket will run in unicode(2)
                    With sQDBIInt
                        ' Deflated to 2 characters with "0", so the division number is 2
                        ' characters long after a QDBI round trip, just as it is after a
                        ' byte-layout round trip.
                        i.BodDiNo = QSSHPNET.DeflateString(.BodDiNo, 2, "0", True)
                        ' The year comes back in the 2-character "XX" form, not the 4 characters
                        ' written.
                        i.BodYrNo = QSSHPNET.QDBIYearToVBStr(.BodYrNo, "XX") 'bodyrno is dbi here, not byte(1)
                        i.BodType = QSSHPNET.HPStrToVBStr(.BodType)
                        i.BodNextNo = QSSHPNET.HPStrToVBStr(.BodNextNo)
                        i.BodAuditDate = QSSHPNET.HPUnsignedNumToVBDate(.BodAuditDate)
                        i.BodAuditTime = QSSHPNET.HPUnsignedNumToVar(.BodAuditTime, 0)
                        i.BodAuditId = QSSHPNET.HPStrToVBStr(.BodAuditId)
                    End With
                Else
                    ' Overwrites the shared byte layout with the parsed record before the fields
                    ' are read from it.
                    sHPInt = sHPInt.FromString(str)
                    'assuming sockets version mpe in byte(1)
                    With sHPInt
                        ' In the byte layout every text field is converted straight back, with no
                        ' inflation or year handling.
                        i.BodDiNo = QSSHPNET.HPStrToVBStr(.BodDiNo)
                        i.BodYrNo = QSSHPNET.HPStrToVBStr(.BodYrNo)
                        i.BodType = QSSHPNET.HPStrToVBStr(.BodType)
                        i.BodNextNo = QSSHPNET.HPStrToVBStr(.BodNextNo)
                        i.BodAuditDate = QSSHPNET.HPUnsignedNumToVBDate(.BodAuditDate)
                        i.BodAuditTime = QSSHPNET.HPUnsignedNumToVar(.BodAuditTime, 0)
                        i.BodAuditId = QSSHPNET.HPStrToVBStr(.BodAuditId)
                    End With
                End If
                ' Returned by value as a structure, so the caller gets its own copy.
                Return i
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Delegates to AsString, so the text always comes from this instance's fields in the
        ''' requested layout.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Delegates to FromString. The BIG_ODOMETER structure it returns is boxed as the interface
        ''' type.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
#Region " Private Member Variables "
        'Declare Variables---------------------------------------------------------------
        Private Structure HPStruct
            ''' <summary>
            ''' Each Char array is marshaled as a fixed block of sizeconst characters. A VB
            ''' structure is laid out sequentially by default, so the declaration order is the order
            ''' of the fields in the record. Adding up the widths gives the record length.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend BodDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend BodYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BodType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend BodNextNo() As Char 'x10
            ''' <summary>
            ''' 8 characters, the width that matches the 8-digit numeric text used for the audit
            ''' date and time.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend BodAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend BodAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BodAuditId() As Char 'x8

            ''' <summary>
            ''' Copies this layout into unmanaged memory with StructureToPtr, then into a managed
            ''' byte buffer, and finally maps each byte to one character. The result therefore has
            ''' exactly Marshal.SizeOf characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim lBuflen As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The buffer is sized from the same Marshal.SizeOf value as the unmanaged
                    ' block, so Copy transfers the whole record.
                    Dim lBuf(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(lBuflen)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, lBuf, 0, lBuflen)
                    Finally
                        ' Freed in a Finally block, so the unmanaged block is released even when
                        ' marshaling or copying throws.
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return LorroZo.Databases.GLDSYS.BIG_ODOMETER.HPStruct.ByteArrayToString(lBuf)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Copies the text into unmanaged memory as ANSI, one byte per character, and marshals
            ''' it back into a new HPStruct. The shared instance is changed only when the caller
            ''' assigns the return value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim lBuffLen As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lBuffLen)))
                    ' PtrToStructure reads Marshal.SizeOf bytes from the copied text. A shorter
                    ' str is first padded with spaces to the whole record: 38 characters for this
                    ' layout and 45 for QDBI.
                    Dim temp As HPStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, (Me.GetType)), HPStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return temp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds the text by turning each byte into one character, so the length equals the
            ''' byte count. A Nothing array instead yields a string of spaces as long as the
            ''' HPStruct record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim buflen As Integer = Runtime.InteropServices.Marshal.SizeOf(GLDSYS.BIG_ODOMETER.sHPInt) 'using gldsys.  the p_struct is mapped over to facilitate consistant building of all the layers
                    ' With Option Strict Off, Space(1) converts to a single space Char, so this
                    ' becomes buflen spaces.
                    If byteArray Is Nothing Then Return New String(Space(1), buflen)
                    Dim s As String = ""
                    For Each b As Byte In byteArray
                        s = s & Chr(b).ToString
                    Next
                    Return s
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian bytes, two per character, so 38
            ''' characters become 76 bytes. The marshaled records use one byte per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Same field order as HPStruct, but wider: 3 characters for the division number, 4 for the
        ''' year and 8 for the audit id. That gives 45 characters against HPStruct's 38.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend BodDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BodYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BodType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend BodNextNo() As Char 'x10
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend BodAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend BodAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend BodAuditId() As Char 'x8

            ''' <summary>
            ''' Same marshal, copy and map-to-characters path as HPStruct.AsString, sized to this
            ''' wider layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim lBuflen As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim lBuf(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(lBuflen)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, lBuf, 0, lBuflen)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return LorroZo.Databases.GLDSYS.BIG_ODOMETER.QDBIStruct.ByteArrayToString(lBuf)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Same path as HPStruct.FromString, except that the input is padded to the QDBI record
            ''' length before the ANSI copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim lBuffLen As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lBuffLen)))
                    Dim temp As QDBIStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, (Me.GetType)), QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return temp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Each byte becomes one character. A Nothing array yields spaces to the length of the
            ''' QDBI record, which is measured from the shared sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim buflen As Integer = Runtime.InteropServices.Marshal.SizeOf(GLDSYS.BIG_ODOMETER.sQDBIInt) 'using gldsys.  the p_struct is mapped over to facilitate consistant building of all the layers
                    If byteArray Is Nothing Then Return New String(Space(1), buflen)
                    Dim s As String = ""
                    For Each b As Byte In byteArray
                        s = s & Chr(b).ToString
                    Next
                    Return s
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns UTF-16 bytes, two per character, as in HPStruct.StringToByteArray.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>BIG_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
    End Structure

    Partial Public Structure D_CONVERSION_DET
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        'Declare Variables---------------------------------------------------------------
        Public Tag As Object
        ''' <summary>
        ''' Set to an empty dictionary only by the constructor that takes an argument. A
        ''' default-initialized structure leaves this Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        'dop271.begin.dig.adipt

        Public DcdDiNo As String 'x3
        Public DcdYrNo As String 'x4
        Public DcdCnvId As String 'x8
        Public DcdDistNo As String 'x8
        Public DcdYearNo As String 'x4
        Public DcdConvId As String 'x8
        Public DcdAcctclass As String 'x8
        Public DcdAction As String
        Public DcdAmtRule As String
        Public DcdRfuFlag2 As String
        ''' <summary>
        ''' ArraySize(5) accompanies each of the three parallel arrays below. The constructor
        ''' allocates each of them with ReDim.
        ''' </summary>
        <ArraySize(5)>
        Public DcdToAcctclass() As String
        <ArraySize(5)>
        Public DcdToPercent() As Double
        <ArraySize(5)>
        Public DcdToRfuFlag() As String
        Public DcdAuditId As String 'x8
        Public DcdAuditDate As Date
        Public DcdAuditTime As Integer
        'dop271.end.diag.adipt
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct
        ''' <summary>
        ''' VB structures cannot declare a constructor without parameters, so a dummy argument is
        ''' needed to run this setup. The argument is never read. Declaring a D_CONVERSION_DET
        ''' without calling this constructor leaves Tag, ExtraData and the three arrays Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with an upper bound of 5 gives indices 0 to 5, which is six elements. The same
            ' holds for the next two arrays.
            ReDim DcdToAcctclass(5)
            ReDim DcdToPercent(5)
            ReDim DcdToRfuFlag(5)
        End Sub
        ''' <summary>
        ''' Returns the marshaled length of the shared layout instance for the chosen format,
        ''' without building or parsing any record.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' As in BIG_ODOMETER, the name is trimmed and upper-cased before this comparison.
            ' For example, "qdbi" returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Measured with Marshal.SizeOf from the shared QDBI instance's marshaling
                    ' layout, which depends on the fields declared in that structure.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Every format name other than QDBI, including an empty string, is measured
                    ' against the shared sHPInt layout.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_CONVERSION_DET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure

End Class
