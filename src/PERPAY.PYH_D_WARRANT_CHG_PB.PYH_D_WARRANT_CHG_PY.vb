Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure PYH_D_WARRANT_CHG_PB

        ''' <summary>
        ''' Fixed-width record image. Sequential layout with Pack 1 and ANSI chars makes each Char
        ''' marshal to one byte with no gaps between fields, so the record is 8+2+2048+8+8+8 = 2082
        ''' bytes, and the field order here is the byte order in the record string.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, pack:=1, CharSet:=CharSet.Ansi)> _
        Private Structure QDBIStruct
            ''' <summary>
            ''' Offsets follow from the widths: WcbWrNo 0-7, WcbSeqNo 8-9, WcbData 10-2057,
            ''' WcbAuditId 2058-2065, WcbAuditDate 2066-2073, WcbAuditTime 2074-2081.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend WcbWrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WcbSeqNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2048)> _
            Friend WcbData As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend WcbAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend WcbAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend WcbAuditTime As Char()

            ''' <summary>
            ''' Marshals the structure into a block of unmanaged memory, copies the raw bytes back
            ''' out and turns each byte into one character. With the 2082-byte layout the result is
            ''' a 2082-character string.
            ''' </summary>
            Friend Function AsString() As String
                Dim byteArray As Byte()
                Dim buffSize As Integer
                Dim returnMe As String
                Dim theStructPointer As IntPtr
                Try
                    ' The same size sets the managed array, the native block and the copy length,
                    ' so all three agree.
                    buffSize = Marshal.SizeOf(Me)
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)
                    theStructPointer = Marshal.AllocHGlobal(buffSize)
                    ' structure --> Pointer
                    Try
                        Marshal.StructureToPtr(Me, theStructPointer, True)
                        ' Pointer --> byte()
                        Marshal.Copy(theStructPointer, byteArray, 0, buffSize)
                        ' free memory
                    Finally
                        ' Freeing inside Finally releases the native block even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(theStructPointer)
                    End Try
                    returnMe = ByteArrayToString(byteArray)
                Catch er As Exception
                    ' Each catch in this file shows a modal message box with the message and stack
                    ' trace, then throws a new ApplicationException carrying the same text. The
                    ' original exception is not attached as InnerException, so callers receive
                    ' only the text.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                End Try
                Return returnMe
            End Function 'AsString

            ''' <summary>
            ''' Copies the record string to unmanaged memory as ANSI bytes and marshals those bytes
            ''' back into a new structure. Me supplies only the size and the type, and none of its
            ''' fields are read or changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim buffSize As Integer
                Dim pNativeData As IntPtr
                Dim structObj As Object
                Dim returnMe As QDBIStruct
                ' Input shorter than the record is padded with spaces to the structure size, so
                ' every byte the marshaller reads is initialized. Longer input is not cut, and
                ' only its first 2082 bytes reach the fields. A Nothing str is passed on without
                ' padding. The native copy is freed only after the structure has been read out of
                ' it.
                Try
                    'Get the size of the structure
                    buffSize = Marshal.SizeOf(Me)
                    'Memory allocation
                    pNativeData = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(buffSize)))
                    'Convert
                    structObj = Marshal.PtrToStructure(pNativeData, Me.GetType())
                    ' When no object comes back, a default structure is returned instead, and its
                    ' array fields are Nothing.
                    If structObj Is Nothing Then
                        returnMe = New QDBIStruct
                    Else
                        returnMe = CType(structObj, QDBIStruct)
                    End If
                    'Deallocate the pointer
                    Marshal.FreeHGlobal(pNativeData)
                Catch er As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                End Try
                Return returnMe
            End Function 'FromString

            ''' <summary>
            ''' Maps each byte to one Char through Chr, so the output length equals the input
            ''' length. Chr resolves values above 127 through the current ANSI code page. A Nothing
            ''' array yields a string of spaces as long as the sQDBIInt record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim structSize As Integer
                Dim sb As StringBuilder
                Dim returnMe As String
                Try
                    structSize = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return CType(New String(CType(Space(1), Char), structSize), String)
                    End If
                    ' Holds the result of the translate
                    sb = New StringBuilder
                    For Each a As Byte In byteArray
                        sb.Append(Chr(a))
                    Next
                    returnMe = sb.ToString()
                Catch er As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                End Try
                Return returnMe
            End Function

            ''' <summary>
            ''' Encodes as UTF-16, which gives two bytes per character. It is therefore not the
            ''' reverse of ByteArrayToString, which reads one byte per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch er As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PB.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                End Try

            End Function

        End Structure 'QDBIStruct
    End Structure


    <StructLayout(LayoutKind.Sequential)> _
    Partial Public Structure PYH_D_WARRANT_CHG_PY
        Implements IMasterfileRetriever

        ''' <summary>
        ''' AsString and FromString never read or write Tag, ExtraData or IsDirty. A FromString
        ''' result therefore carries the constructor's fresh Tag, an empty ExtraData and IsDirty
        ''' False.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' The Wcy fields hold the record values as .NET types. AsString encodes them into a
        ''' fixed-width layout and FromString decodes them back, so a field added here needs
        ''' handling in both methods and in both layouts.
        ''' </summary>
        Public WcyWrNo As String
        Public WcyWrNo2 As String
        Public WcySeqNo As String
        Public WcyPaylineNo As String
        Public WcyAcctSeqNo As String
        Public WcyAcctclass As String
        Public WcyAmount As Double
        Public WcyRfu As String
        Public WcyAuditId As String
        Public WcyAuditDate As Date
        Public WcyAuditTime As Integer
        ''' <summary>
        ''' These Shared buffers are used by every instance. Each conversion writes into the same
        ''' value, so the buffer keeps the last record converted, and conversions on different
        ''' instances must not overlap.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct


        ''' <summary>
        ''' The argument is ignored. The constructor exists so that Tag and ExtraData start out
        ''' non-Nothing, since a VB structure cannot declare a parameterless Sub New.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
        End Sub 'New

        ''' <summary>
        ''' Returns the byte length of one record. When the format, trimmed and upper-cased, is
        ''' QDBI, the length is the sQDBIInt size. Any other value gives the HPStruct size, which
        ''' works out to 130 bytes. AsString and FromString use the same test, so " qdbi " and
        ''' "QDBI" select the same layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim theTotalSize As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    theTotalSize = Marshal.SizeOf(sQDBIInt)
                Catch er As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                End Try
            Else
                Try
                    theTotalSize = Marshal.SizeOf(sHPInt)
                Catch er As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                End Try
            End If
            Return theTotalSize
        End Function 'GetSize

        ''' <summary>
        ''' Fills the shared buffer for the chosen format field by field and returns that buffer's
        ''' string form. Any format other than QDBI, including an empty one, falls to the HPStruct
        ''' layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Dim returnMe As String
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' Text fields follow one pattern. PadRight widens a short value to the
                            ' field width, Nothing becomes all spaces, and a value longer than the
                            ' width reaches VBStrToHPStr unpadded with the width passed alongside.
                            ' For example, WcySeqNo "7" is sent as "7 " with width 2.
                            If WcyWrNo IsNot Nothing Then
                                .WcyWrNo = VBStrToHPStr(WcyWrNo.PadRight(8), 8)
                            Else
                                .WcyWrNo = VBStrToHPStr(Space(8), 8)
                            End If
                            If WcySeqNo IsNot Nothing Then
                                .WcySeqNo = VBStrToHPStr(WcySeqNo.PadRight(2), 2)
                            Else
                                .WcySeqNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If WcyPaylineNo IsNot Nothing Then
                                .WcyPaylineNo = VBStrToHPStr(WcyPaylineNo.PadRight(2), 2)
                            Else
                                .WcyPaylineNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If WcyAcctSeqNo IsNot Nothing Then
                                .WcyAcctSeqNo = VBStrToHPStr(WcyAcctSeqNo.PadRight(2), 2)
                            Else
                                .WcyAcctSeqNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If WcyAcctclass IsNot Nothing Then
                                ' Widths differ between the formats. WcyAcctclass is 50 here but
                                ' 40 in HPStruct, and WcyAuditId is 8 here but 4 there, so a value
                                ' can fit one format and not the other.
                                .WcyAcctclass = VBStrToHPStr(WcyAcctclass.PadRight(50), 50)
                            Else
                                .WcyAcctclass = VBStrToHPStr(Space(50), 50)
                            End If
                            ' The amount, date and time are numeric fields. This branch uses the
                            ' QDBI and HP unsigned-number encoders, while the other branch uses
                            ' the COMP3 and COMP encoders on the same values.
                            .WcyAmount = VarToQDBISignedNum(WcyAmount, 9, 2)
                            If WcyRfu IsNot Nothing Then
                                .WcyRfu = VBStrToHPStr(WcyRfu.PadRight(50), 50)
                            Else
                                .WcyRfu = VBStrToHPStr(Space(50), 50)
                            End If
                            If WcyAuditId IsNot Nothing Then
                                .WcyAuditId = VBStrToHPStr(WcyAuditId.PadRight(8), 8)
                            Else
                                .WcyAuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            .WcyAuditDate = VBDateToHPUnsignedNum(WcyAuditDate)
                            .WcyAuditTime = VarToHPUnsignedNum(WcyAuditTime, 8, 0)
                        End With
                        ' The string is taken from the shared buffer that was just filled, so it
                        ' reflects this instance's values only if no other conversion ran in
                        ' between.
                        returnMe = sQDBIInt.AsString
                    Catch er As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        With sHPInt
                            ' All eleven HPStruct fields are assigned in this block, so nothing
                            ' from an earlier record survives into this one.
                            If WcyWrNo IsNot Nothing Then
                                .WcyWrNo = VBStrToHPStr(WcyWrNo.PadRight(8), 8)
                            Else
                                .WcyWrNo = VBStrToHPStr(Space(8), 8)
                            End If
                            If WcyWrNo2 IsNot Nothing Then
                                .WcyWrNo2 = VBStrToHPStr(WcyWrNo2.PadRight(8), 8)
                            Else
                                .WcyWrNo2 = VBStrToHPStr(Space(8), 8)
                            End If
                            If WcySeqNo IsNot Nothing Then
                                .WcySeqNo = VBStrToHPStr(WcySeqNo.PadRight(2), 2)
                            Else
                                .WcySeqNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If WcyPaylineNo IsNot Nothing Then
                                .WcyPaylineNo = VBStrToHPStr(WcyPaylineNo.PadRight(2), 2)
                            Else
                                .WcyPaylineNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If WcyAcctSeqNo IsNot Nothing Then
                                .WcyAcctSeqNo = VBStrToHPStr(WcyAcctSeqNo.PadRight(2), 2)
                            Else
                                .WcyAcctSeqNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If WcyAcctclass IsNot Nothing Then
                                .WcyAcctclass = VBStrToHPStr(WcyAcctclass.PadRight(40), 40)
                            Else
                                .WcyAcctclass = VBStrToHPStr(Space(40), 40)
                            End If
                            ' VarToCOMP3 fills the 6-character amount field. COMP-3 packs two
                            ' digits per byte and keeps the sign in the last nibble, so 6 bytes
                            ' hold at most 11 digits.
                            .WcyAmount = VarToCOMP3(WcyAmount, 9, 2)
                            If WcyRfu IsNot Nothing Then
                                .WcyRfu = VBStrToHPStr(WcyRfu.PadRight(50), 50)
                            Else
                                .WcyRfu = VBStrToHPStr(Space(50), 50)
                            End If
                            If WcyAuditId IsNot Nothing Then
                                .WcyAuditId = VBStrToHPStr(WcyAuditId.PadRight(4), 4)
                            Else
                                .WcyAuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            ' In this layout the date and the time each occupy a 4-character
                            ' field.
                            .WcyAuditDate = VBDateToCOMP(WcyAuditDate)
                            .WcyAuditTime = VarToCOMP(WcyAuditTime, 8, 0)
                        End With
                        returnMe = sHPInt.AsString
                    Catch er As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & er.Message.ToString & "<stacktrace>" & er.StackTrace.ToString)
                    End Try
            End Select
            Return returnMe
        End Function 'AsString

        ''' <summary>
        ''' Decodes a record string into a new structure and returns it. Me is left unchanged, but
        ''' the shared buffer for the format is replaced by the parsed record. Decoding mirrors
        ''' AsString field by field, using the reverse converter for each encoder.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PYH_D_WARRANT_CHG_PY
            Dim tempStruct As New PYH_D_WARRANT_CHG_PY(Nothing)
            Try
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record replaces the shared buffer, and the fields below are
                        ' read back out of it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            ' CStr turns each Char array into a String before it is handed to the
                            ' converter.
                            tempStruct.WcyWrNo = HPStrToVBStr(CStr(.WcyWrNo))
                            tempStruct.WcyWrNo2 = HPStrToVBStr(CStr(.WcyWrNo))
                            tempStruct.WcySeqNo = HPStrToVBStr(CStr(.WcySeqNo))
                            tempStruct.WcyPaylineNo = HPStrToVBStr(CStr(.WcyPaylineNo))
                            tempStruct.WcyAcctSeqNo = HPStrToVBStr(CStr(.WcyAcctSeqNo))
                            tempStruct.WcyAcctclass = HPStrToVBStr(CStr(.WcyAcctclass))
                            tempStruct.WcyAmount = QDBISignedNumToVar(CStr(.WcyAmount), 2)
                            tempStruct.WcyRfu = HPStrToVBStr(CStr(.WcyRfu))
                            tempStruct.WcyAuditId = HPStrToVBStr(CStr(.WcyAuditId))
                            tempStruct.WcyAuditDate = HPUnsignedNumToVBDate(CStr(.WcyAuditDate))
                            tempStruct.WcyAuditTime = HPUnsignedNumToVar(CStr(.WcyAuditTime), 0)
                        End With
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            tempStruct.WcyWrNo = HPStrToVBStr(CStr(.WcyWrNo))
                            tempStruct.WcyWrNo2 = HPStrToVBStr(CStr(.WcyWrNo2))
                            tempStruct.WcySeqNo = HPStrToVBStr(CStr(.WcySeqNo))
                            tempStruct.WcyPaylineNo = HPStrToVBStr(CStr(.WcyPaylineNo))
                            tempStruct.WcyAcctSeqNo = HPStrToVBStr(CStr(.WcyAcctSeqNo))
                            tempStruct.WcyAcctclass = HPStrToVBStr(CStr(.WcyAcctclass))
                            tempStruct.WcyAmount = COMP3ToVar(CStr(.WcyAmount), 9, 2)
                            tempStruct.WcyRfu = HPStrToVBStr(CStr(.WcyRfu))
                            tempStruct.WcyAuditId = HPStrToVBStr(CStr(.WcyAuditId))
                            tempStruct.WcyAuditDate = COMPToVBDate(CStr(.WcyAuditDate))
                            tempStruct.WcyAuditTime = COMPToVar(CStr(.WcyAuditTime), 0)
                        End With
                End Select
                ' Tag, ExtraData and IsDirty keep the values set by the constructor, as the
                ' decoding never sets them.
                Return tempStruct
            Catch er As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & er.Message.ToString _
                      & "<stacktrace>" & er.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PYH_D_WARRANT_CHG_PY.  message>" & er.Message.ToString _
                      & "<stacktrace>" & er.StackTrace.ToString)
            End Try
        End Function 'FromString

        ''' <summary>
        ''' obj is ignored and the record is always built from Me, so this must be called on the
        ''' instance to be serialized.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new boxed structure built by FromString. Me stays unchanged, so callers must
        ''' use the returned value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        <StructLayout(LayoutKind.Sequential, pack:=1, CharSet:=CharSet.Ansi)> _
        Partial Private Structure HPStruct

            ''' <summary>
            ''' Layout packed to 130 bytes: WcyWrNo 0-7, WcyWrNo2 8-15, WcySeqNo 16-17, WcyPaylineNo
            ''' 18-19, WcyAcctSeqNo 20-21, WcyAcctclass 22-61, WcyAmount 62-67, WcyRfu 68-117,
            ''' WcyAuditId 118-121, WcyAuditDate 122-125, WcyAuditTime 126-129.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend WcyWrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend WcyWrNo2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WcySeqNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WcyPaylineNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WcyAcctSeqNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend WcyAcctclass As Char()
            ''' <summary>
            ''' This 6-byte width must match what VarToCOMP3 and COMP3ToVar produce and read for the
            ''' amount.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend WcyAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend WcyRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend WcyAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend WcyAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend WcyAuditTime As Char()

        End Structure 'HPS

    End Structure 'PYH_D_WARRANT_CHG_PY

End Class
