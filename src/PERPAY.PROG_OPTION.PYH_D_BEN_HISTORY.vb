' Converts PROG_OPTION values to and from fixed-width text records in two layouts: a 58-character
' layout, and an 83-character one that adds audit fields when the format name is QDBI. Public
' AsString pads each field, converts it through QSSHPNET helpers and stores it in a shared scratch
' record. That record's private AsString then marshals it to unmanaged memory and reads the bytes
' back as one character each. FromString runs the same path in reverse, marshalling a padded ANSI
' copy of the text into the record and turning each char array back into a string, and
' ObjectToString and StringToObject expose both through IMasterfileRetriever. PYH_D_BEN_HISTORY
' declares shared records of the two layouts and reports their marshalled size through GetSize,
' and Option Strict Off lets calls such as New String(Space(1), n) pass a String where a Char is
' expected.
Option Strict Off
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY
    Partial Public Structure PROG_OPTION
        Implements IMasterfileRetriever

        ' If you add anything to these structures you must also add it to the As String
        ' and From String functions.  Also, be very careful about the string buffer sizes.
        ' You may need to use Unicode(or whatever MS calls UTF-8) instead of
        ' CreateCharBytes or ValToCBytes in your structure as well if you have non-
        ' compatable characters.  Watch the study group for the Where's Waldo program
        ' for examples of handeling this since many of the characters in the class
        ' names have no correlation to English characters.

        Private Structure HPStruct
            ''' <summary>
            ''' SizeConst fixes each field's width. Structures marshal Char as ANSI by default, one
            ''' byte per character, so this record is 2 + 6 + 50 = 58 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ProgName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend ParmData() As Char

            ''' <summary>
            ''' Serialises the record by marshalling it into an unmanaged block of its own
            ''' marshalled size, copying that block into a byte array and turning each byte into one
            ''' character. The result is always as long as the record, 58 characters for this
            ''' layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim ByteCnt As Integer = Marshal.SizeOf(Me)
                    Dim TempBytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim AllocArea As IntPtr = Marshal.AllocHGlobal(ByteCnt)

                    Try
                        ' StructureToPtr writes each Char array as ANSI bytes into the block. The
                        ' Finally frees the block whether or not the copy succeeds.
                        Marshal.StructureToPtr(CType(Me, HPStruct), AllocArea, True)
                        Marshal.Copy(AllocArea, TempBytes, 0, ByteCnt)
                    Finally
                        Marshal.FreeHGlobal(AllocArea)
                    End Try
                    Return ByteArrayToString(TempBytes)
                Catch e As Exception
                    ' Each failure is first shown in a message box and then rethrown as an
                    ' ApplicationException. Only the original message and stack trace text is
                    ' carried over, not the exception itself, so callers cannot catch the original
                    ' exception type.
                    MsgBox("Error in Internal " & "AsString.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal " & "AsString.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses text into a new record and leaves Me unchanged. The text is copied to
            ''' unmanaged memory as ANSI bytes, and PtrToStructure reads the first 58 bytes into the
            ''' char arrays, so any characters beyond that width are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim ByteCnt As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts the text to the ANSI code page and appends a
                    ' terminating null. PtrToStructure then reads a full record from that buffer, so
                    ' a shorter str is first padded with spaces to 58 characters.
                    Dim AllocArea As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(ByteCnt)))
                    Dim obj As Object = Marshal.PtrToStructure(AllocArea, Me.GetType)
                    ' If PtrToStructure yields Nothing, a default record whose arrays are Nothing
                    ' is returned instead.
                    Dim temp As HPStruct = If(obj Is Nothing, New HPStruct(), CType(obj, HPStruct))
                    Marshal.FreeHGlobal(AllocArea)
                    Return temp
                Catch e As Exception
                    MsgBox("Error in Internal " & "FromString.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & (e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString))
                    Throw New ApplicationException("Error in Internal " & "FromString.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & (e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString))
                End Try
            End Function


            ''' <summary>
            ''' Chr maps each byte to exactly one character, with bytes above 127 going through the
            ''' current ANSI code page, so the string length equals the byte count. A Nothing array
            ''' yields a run of spaces as long as the marshalled size of sHPInt, 58.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim ByteCnt As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), ByteCnt)
                        Exit Function
                    End If
                    Dim byteString As New System.Text.StringBuilder
                    For Each byt As Byte In byteArray
                        byteString.Append(Chr(byt))
                    Next

                    Return byteString.ToString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & (e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString))
                    Throw New ApplicationException("Error in ByteArrayToString.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & (e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString))
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian, two bytes per character, so "AB"
            ''' becomes 4 bytes. That is not the one-byte-per-character form used by AsString and
            ''' ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & (e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString))
                    Throw New ApplicationException("Error in StringToByteArray.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & (e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString))
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' The QDBI layout widens DiNo to three characters and adds three 8-character audit fields,
        ''' giving 3 + 6 + 50 + 8 + 8 + 8 = 83 bytes.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ProgName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend ParmData() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Works like HPStruct.AsString: marshal, copy, then one character per byte, giving an
            ''' 83-character string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim ByteCnt As Integer = Marshal.SizeOf(Me)
                    Dim TempBytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim AllocArea As IntPtr = Marshal.AllocHGlobal(ByteCnt)

                    Try
                        Marshal.StructureToPtr(CType(Me, QDBIStruct), AllocArea, True)
                        Marshal.Copy(AllocArea, TempBytes, 0, ByteCnt)
                    Finally
                        Marshal.FreeHGlobal(AllocArea)
                    End Try
                    Return ByteArrayToString(TempBytes)
                Catch e As Exception
                    MsgBox("Error in Internal " & "AsString.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal " & "AsString.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Works like HPStruct.FromString, but reads an 83-byte record; characters past the
            ''' 83rd are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim ByteCnt As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads a full 83-byte record here, so a shorter str is padded
                    ' with spaces to 83 characters.
                    Dim AllocArea As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(ByteCnt)))
                    Dim obj As Object = Marshal.PtrToStructure(AllocArea, Me.GetType)
                    Dim temp As QDBIStruct = If(obj Is Nothing, New QDBIStruct(), CType(obj, QDBIStruct))
                    Marshal.FreeHGlobal(AllocArea)
                    Return temp
                Catch e As Exception
                    MsgBox("Error in Internal " & "FromString.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & (e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString))
                    Throw New ApplicationException("Error in Internal " & "FromString.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & (e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString))
                End Try
            End Function

            ''' <summary>
            ''' Same mapping as HPStruct's helper, except that a Nothing array gives spaces sized
            ''' from sQDBIInt, 83.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim ByteCnt As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), ByteCnt)
                        Exit Function
                    End If
                    Dim byteString As New System.Text.StringBuilder
                    For Each byt As Byte In byteArray
                        byteString.Append(Chr(byt))
                    Next

                    Return byteString.ToString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & (e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString))
                    Throw New ApplicationException("Error in ByteArrayToString.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & (e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString))
                End Try
            End Function

            ''' <summary>
            ''' UTF-16 little-endian, two bytes per character, as in HPStruct's copy of this helper.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & (e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString))
                    Throw New ApplicationException("Error in StringToByteArray.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & (e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString))
                End Try
            End Function

        End Structure


        ''' <summary>
        ''' The format name is trimmed and upper-cased, so "qdbi " selects the 83-character layout.
        ''' Any other value, including an empty one, selects the 58-character layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            Dim InDataFormatString As String = Trim(UCase(DataFormatString))
            If InDataFormatString = "QDBI" Then
                Try
                    ' Every field of the shared sQDBIInt is overwritten before it is serialised,
                    ' so nothing from an earlier call leaks into this record. The record keeps
                    ' this call's values until the next AsString or FromString.
                    With sQDBIInt
                        ' Only DiNo goes through InflateString with a "0" argument instead of
                        ' VBStrToHPStr. It is 3 wide here but 2 wide in the other layout, and
                        ' FromString deflates it back to 2.
                        .DiNo = If(DiNo IsNot Nothing, QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False), QSSHPNET.InflateString(Space(3), 3, "0", False))
                        ' A Nothing value is replaced by spaces of the field width, and a shorter
                        ' one is padded with PadRight, so ProgName "PAY" becomes "PAY" plus three
                        ' spaces before conversion.
                        .ProgName = If(ProgName IsNot Nothing, QSSHPNET.VBStrToHPStr(ProgName.PadRight(6), 6), QSSHPNET.VBStrToHPStr(Space(6), 6))
                        .ParmData = If(ParmData IsNot Nothing, QSSHPNET.VBStrToHPStr(ParmData.PadRight(50), 50), QSSHPNET.VBStrToHPStr(Space(50), 50))
                        .AuditId = If(AuditId IsNot Nothing, QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), QSSHPNET.VBStrToHPStr(Space(8), 8))
                        ' Unlike the string fields, the audit date and time are handed to the
                        ' numeric converters without a Nothing check. The time is given a width of
                        ' 8, matching its 8-character field.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                        Return sQDBIInt.AsString
                    End With
                Catch e As Exception
                    MsgBox("Error in " & "public AsString.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                "message>" & e.Message.ToString & _
                "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in " & "public AsString.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' This layout has no audit fields, so only DiNo, ProgName and ParmData are
                        ' set. DiNo is two characters here, converted with VBStrToHPStr like the
                        ' other strings.
                        .DiNo = If(DiNo IsNot Nothing, QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), QSSHPNET.VBStrToHPStr(Space(2), 2))
                        .ProgName = If(ProgName IsNot Nothing, QSSHPNET.VBStrToHPStr(ProgName.PadRight(6), 6), QSSHPNET.VBStrToHPStr(Space(6), 6))
                        .ParmData = If(ParmData IsNot Nothing, QSSHPNET.VBStrToHPStr(ParmData.PadRight(50), 50), QSSHPNET.VBStrToHPStr(Space(50), 50))
                        Return sHPInt.AsString
                    End With
                Catch e As Exception
                    MsgBox("Error in " & "public AsString.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                "message>" & e.Message.ToString & _
                "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in " & "public AsString.  " & _
                    "Class>PERPAY and structure>PROG_OPTION.  " & _
                    "message>" & e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Builds a new PROG_OPTION from text rather than changing Me, choosing the layout the same
        ''' way AsString does. The text is parsed into the shared record of that layout, and each
        ''' char array is then converted back to a string.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PROG_OPTION
            Try
                Dim temp As PROG_OPTION = New PROG_OPTION(Nothing)
                Dim InDataFormatString As String = Trim(UCase(DataFormatString))
                If InDataFormatString = "QDBI" Then
                    ' The parsed record is stored back into the shared field, replacing whatever
                    ' the last AsString or FromString left there.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With temp
                        ' The three-character DiNo is deflated to two characters with "0", the
                        ' counterpart of the InflateString call in AsString.
                        .DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                        .ProgName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ProgName))
                        .ParmData = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ParmData))
                        .AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        ' CType converts the numeric result to Integer. A value that cannot be
                        ' converted raises an exception, which the Catch below reports and
                        ' rethrows.
                        .AuditTime = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0), Integer)
                    End With
                Else
                    ' In this layout only DiNo, ProgName and ParmData are filled in; the audit
                    ' fields keep whatever New PROG_OPTION(Nothing) gave them.
                    sHPInt = sHPInt.FromString(str)
                    With temp
                        .DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                        .ProgName = QSSHPNET.HPStrToVBStr(New String(sHPInt.ProgName))
                        .ParmData = QSSHPNET.HPStrToVBStr(New String(sHPInt.ParmData))
                    End With
                End If
                Return temp
            Catch e As Exception
                MsgBox("Error in " & "Public FromString.  " & _
                "Class>PERPAY and structure>PROG_OPTION.  " & _
                "message>" & e.Message.ToString & _
                "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in " & "Public FromString.  " & _
                "Class>PERPAY and structure>PROG_OPTION.  " & _
                "message>" & e.Message.ToString & _
                "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function


        ''' <summary>
        ''' The obj argument is not read: the string always comes from this instance through
        ''' AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Because PROG_OPTION is a structure, the returned interface holds a boxed copy, so
            ' changes made through it do not reach the caller's variables.
            Return FromString(str, DataFormatString)
        End Function


    End Structure

    Partial Public Structure PYH_D_BEN_HISTORY
        Implements IMasterfileRetriever


        Public Tag As Object
        ' Used for storing data that is associated with a particular instance of an object
        ' but is not part of the object.

        Public ExtraData As Dictionary(Of String, Object)
        ' used for multi-threaded applications..keep ONLY thread specific data here. 
        '  instantiate it in the constructor so it will not be nothing.
        Public IsDirty As Boolean
        ''' <summary>
        ''' Apart from DbhSsn0, DbhSsn and DbhAuditTime (Integer), DbhAuditDate (DateTime) and
        ''' DbhBenefitAmt (Double), every field is a String. A default value of this structure
        ''' therefore has Nothing strings, zero numbers and DateTime.MinValue as its audit date.
        ''' </summary>
        Dim DbhDiSsn As String
        Dim DbhSsn0 As Integer
        Dim DbhSsn As Integer
        Dim DbhYearNo As String
        Dim DbhDiNo As String
        Dim DbhYrNo As String
        Dim DbhWrNoKey As String
        Dim DbhDist As String
        Dim DbhYear As String
        Dim DbhAcctclass As String
        Dim DbhWrNo As String
        Dim DbhPlSeqNo As String
        Dim DbhAcSeqNo As String
        Dim DbhClassDiNo As String
        Dim DbhClassYrNo As String
        Dim DbhClassNo As String
        Dim DbhAuditId As String
        Dim DbhAuditDate As DateTime
        Dim DbhAuditTime As Integer
        Dim DbhVdNo As String
        Dim DbhBenefitAmt As Double
        Dim DbhGrossType As String
        Dim DbhRfu50 As String


        ' If you add anything to these structures you must also add it to the As String
        ' and From String functions.  Also, be very careful about the string buffer sizes.
        ' You may need to use Unicode(or whatever MS calls UTF-8) instead of
        ' CreateCharBytes or ValToCBytes in your structure as well if you have non-
        ' compatable characters.  Watch the study group for the Where's Waldo program
        ' for examples of handeling this since many of the characters in the class
        ' names have no correlation to English characters.

        Public Sub New(ByVal dummy As String)
            ' The dummy argument is not read. This constructor creates Tag and ExtraData, whereas
            ' a default PYH_D_BEN_HISTORY value leaves both Nothing.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshalled byte count of the chosen layout: 83 for QDBI and 58 for any other
        ''' name. This matches the string length AsString produces for that layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim InDataFormatString As String = Trim(UCase(DataFormatString))
            ' As in PROG_OPTION.AsString, the name is trimmed and upper-cased before it is compared,
            ' so " QDBI" selects the QDBI size.
            If InDataFormatString = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    ' The GetSizeQDBI and GetSizeMPE labels in the two handlers show which branch
                    ' failed.
                    MsgBox("Error in GetSizeQDBI.  " & _
                    "Class>PERPAY and structure>PYH_D_BEN_HISTORY.  " & _
                    "message>" & e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  " & _
                    "Class>PERPAY and structure>PYH_D_BEN_HISTORY.  " & _
                    "message>" & e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  " & _
                    "Class>PERPAY and structure>PYH_D_BEN_HISTORY.  " & _
                    "message>" & e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  " & _
                    "Class>PERPAY and structure>PYH_D_BEN_HISTORY.  " & _
                    "message>" & e.Message.ToString & _
                    "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function


        ''' <summary>
        ''' Shared declarations exist once per type, not per value, so every PYH_D_BEN_HISTORY
        ''' instance and GetSize measure the same two records.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct
        Private Shared sHPInt As New HPStruct
    End Structure
End Class
