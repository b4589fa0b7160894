' Converts the structure's fields to and from a fixed-width character record in one of two
' layouts: QDBI, which is 167 characters, or HP, which is 166, chosen by a format name. AsString
' fills the scratch record sQDBIInt or sHPInt slot by slot through QSSHPNET converters, marshals
' it to unmanaged memory and reads each byte back as one character. FromString takes the reverse
' path: it parses the string into the scratch record and converts each slot into a new
' PO_REQ_EXTENSION. ObjectToString and StringToObject expose these two through
' IMasterfileRetriever. The scratch records are shared members (a Shared function reads them), so
' every call overwrites the same storage.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS


    Partial Public Structure PO_REQ_EXTENSION
        Implements TELTANORNetBase.IMasterfileRetriever

        'The procedure for mapping takes in the DataFormatString.  This describes
        'whether the caller wants the data formatted for the QDBI(using Ints) or
        'HP (using shorts)(or whatever other flavors are implemented in the future)

        'Certain fields must be forced to integer size in the MarshalByValue class,otherwise
        'they take up more room than you would want ( 4 bytes lets call Integers 2 )
        'Certain other fields must be forced to short size in the QDBI interfaces,
        'Otherwise they take up too much room.
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Case and surrounding spaces are ignored, so " qdbi " selects the QDBI layout; any
            ' other text, including an unknown name, falls through to the HP layout.
            Dim DFS = Trim(UCase(DataFormatString))

            If DFS = "QDBI" Then
                'WE use the QDBIStruct for these formats
                Try

                    ' The QDBI record has no slots for ReqxRefDiNo, ReqxRefYrNo or ReqxNo2, so
                    ' those three fields are not written in this layout.
                    With sQDBIInt
                        If Not ReqxRefDist Is Nothing Then
                            ' PadRight only lengthens, so "5" becomes "5  " before inflating to
                            ' the 3-character slot with "0" as the fill argument; Nothing is sent
                            ' as three spaces instead of failing on the call.
                            .ReqxRefDist = QSSHPNET.InflateString(ReqxRefDist.PadRight(3), 3, "0", False)
                        Else
                            .ReqxRefDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If Not ReqxRefYear Is Nothing Then
                            ' The year gets a 4-character slot here, against 2 characters in the
                            ' HP layout.
                            .ReqxRefYear = QSSHPNET.VBStrToQDBIYear(ReqxRefYear.PadRight(4), "XXXX")
                        Else
                            .ReqxRefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If Not ReqxNo Is Nothing Then
                            ' Text fields follow one pattern: for example "42" is padded to "42
                            ' " for the 6-character slot. A longer value reaches the converter
                            ' unchanged, with the width passed alongside.
                            .ReqxNo = QSSHPNET.VBStrToHPStr(ReqxNo.PadRight(6), 6)
                        Else
                            .ReqxNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not ReqxType Is Nothing Then
                            .ReqxType = QSSHPNET.VBStrToHPStr(ReqxType.PadRight(6), 6)
                        Else
                            .ReqxType = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not ReqxAuditId Is Nothing Then
                            .ReqxAuditId = QSSHPNET.VBStrToHPStr(ReqxAuditId.PadRight(4), 4)
                        Else
                            .ReqxAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' Date and time have no Nothing check and are passed as they are, each
                        ' into an 8-character unsigned numeric slot.
                        .ReqxAuditDate = QSSHPNET.VBDateToHPUnsignedNum(ReqxAuditDate)
                        .ReqxAuditTime = QSSHPNET.VarToHPUnsignedNum(ReqxAuditTime, 8, 0)
                        If Not ReqxData Is Nothing Then
                            .ReqxData = QSSHPNET.VBStrToHPStr(ReqxData.PadRight(128), 128)
                        Else
                            .ReqxData = QSSHPNET.VBStrToHPStr(Space(128), 128)
                        End If
                    End With
                    ' Serialises the record just filled, not the fields of Me directly, so each
                    ' slot must be assigned above first.
                    AsString = sQDBIInt.AsString

                Catch ex As Exception
                    ' The error text is shown in a message box and then rethrown without the
                    ' original exception attached. A failure inside the nested AsString therefore
                    ' shows two boxes, and the outer message wraps the inner one.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            Else                'Use The HP Structure
                Try
                    ' The HP layout carries all eleven fields, including the three that the QDBI
                    ' layout drops.
                    With sHPInt
                        If Not ReqxRefDist Is Nothing Then
                            .ReqxRefDist = QSSHPNET.VBStrToHPStr(ReqxRefDist.PadRight(2), 2)
                        Else
                            .ReqxRefDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not ReqxRefYear Is Nothing Then
                            .ReqxRefYear = QSSHPNET.VBStrToHPStr(ReqxRefYear.PadRight(2), 2)
                        Else
                            .ReqxRefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not ReqxNo Is Nothing Then
                            .ReqxNo = QSSHPNET.VBStrToHPStr(ReqxNo.PadRight(6), 6)
                        Else
                            .ReqxNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not ReqxRefDiNo Is Nothing Then
                            .ReqxRefDiNo = QSSHPNET.VBStrToHPStr(ReqxRefDiNo.PadRight(2), 2)
                        Else
                            .ReqxRefDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not ReqxRefYrNo Is Nothing Then
                            .ReqxRefYrNo = QSSHPNET.VBStrToHPStr(ReqxRefYrNo.PadRight(2), 2)
                        Else
                            .ReqxRefYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not ReqxNo2 Is Nothing Then
                            .ReqxNo2 = QSSHPNET.VBStrToHPStr(ReqxNo2.PadRight(6), 6)
                        Else
                            .ReqxNo2 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not ReqxType Is Nothing Then
                            .ReqxType = QSSHPNET.VBStrToHPStr(ReqxType.PadRight(6), 6)
                        Else
                            .ReqxType = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Not ReqxAuditId Is Nothing Then
                            .ReqxAuditId = QSSHPNET.VBStrToHPStr(ReqxAuditId.PadRight(4), 4)

                        Else
                            .ReqxAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' In this layout, date and time are converted to COMP form to fit the
                        ' 4-character slots declared in HPStruct.
                        .ReqxAuditDate = QSSHPNET.VBDateToCOMP(ReqxAuditDate)
                        .ReqxAuditTime = QSSHPNET.VarToCOMP(ReqxAuditTime, 8, 0)
                        If Not ReqxData Is Nothing Then
                            .ReqxData = QSSHPNET.VBStrToHPStr(ReqxData.PadRight(128), 128)
                        Else
                            .ReqxData = QSSHPNET.VBStrToHPStr(Space(128), 128)
                        End If
                    End With

                    ' Yields 166 characters, one per marshalled byte.
                    AsString = sHPInt.AsString


                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End If

        End Function


        ''' <summary>
        ''' Parses a record string in the named layout into a new structure. The fields of Me are
        ''' left untouched, but the shared scratch record is replaced by the parsed one.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As PO_REQ_EXTENSION

            Try
                Dim result As New PO_REQ_EXTENSION(Nothing)
                ' Uses the same normalisation as AsString, so a string written as "QDBI" must be
                ' read back with a name that also normalises to "QDBI".
                Dim DFS = Trim(UCase(DataFormatString))
                If DFS = "QDBI" Then
                    ' FromString on the scratch record uses it only for its type and size; the
                    ' parsed result replaces it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Deflating to width 2 is the counterpart of inflating to 3 on write, so the
                    ' field returns to its 2-character form.
                    result.ReqxRefDist = QSSHPNET.DeflateString(CStr(sQDBIInt.ReqxRefDist), 2, "0")
                    result.ReqxRefYear = QSSHPNET.QDBIYearToVBStr(CStr(sQDBIInt.ReqxRefYear))
                    result.ReqxNo = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.ReqxNo))
                    ' The QDBI record has no slots of its own for these three fields, so they are
                    ' filled from the same slots as ReqxRefDist, ReqxRefYear and ReqxNo.
                    result.ReqxRefDiNo = QSSHPNET.DeflateString(CStr(sQDBIInt.ReqxRefDist), 2, "0")
                    result.ReqxRefYrNo = QSSHPNET.QDBIYearToVBStr(CStr(sQDBIInt.ReqxRefYear))
                    result.ReqxNo2 = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.ReqxNo))
                    result.ReqxType = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.ReqxType))
                    result.ReqxAuditId = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.ReqxAuditId))
                    ' Reverses the 8-character unsigned numeric encoding of date and time used by
                    ' the QDBI write path.
                    result.ReqxAuditDate = QSSHPNET.HPUnsignedNumToVBDate(CStr(sQDBIInt.ReqxAuditDate))
                    result.ReqxAuditTime = QSSHPNET.HPUnsignedNumToVar(CStr(sQDBIInt.ReqxAuditTime), 0)
                    result.ReqxData = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.ReqxData))
                Else
                    ' In the HP layout every field has its own slot, so each result field maps one
                    ' to one.
                    sHPInt = sHPInt.FromString(str)
                    result.ReqxRefDist = QSSHPNET.HPStrToVBStr(CStr(sHPInt.ReqxRefDist))
                    result.ReqxRefYear = QSSHPNET.HPStrToVBStr(CStr(sHPInt.ReqxRefYear))
                    result.ReqxNo = QSSHPNET.HPStrToVBStr(CStr(sHPInt.ReqxNo))
                    result.ReqxRefDiNo = QSSHPNET.HPStrToVBStr(CStr(sHPInt.ReqxRefDiNo))
                    result.ReqxRefYrNo = QSSHPNET.HPStrToVBStr(CStr(sHPInt.ReqxRefYrNo))
                    result.ReqxNo2 = QSSHPNET.HPStrToVBStr(CStr(sHPInt.ReqxNo2))
                    result.ReqxType = QSSHPNET.HPStrToVBStr(CStr(sHPInt.ReqxType))
                    result.ReqxAuditId = QSSHPNET.HPStrToVBStr(CStr(sHPInt.ReqxAuditId))
                    ' Reverses the COMP encoding of date and time written by the HP branch of
                    ' AsString.
                    result.ReqxAuditDate = QSSHPNET.COMPToVBDate(CStr(sHPInt.ReqxAuditDate))
                    result.ReqxAuditTime = QSSHPNET.COMPToVar(CStr(sHPInt.ReqxAuditTime), 0)
                    result.ReqxData = QSSHPNET.HPStrToVBStr(CStr(sHPInt.ReqxData))
                End If
                Return result

            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' The obj argument is not read: the record produced is always that of Me.
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Returns a new instance rather than loading the string into Me.
            Return FromString(str, DataFormatString)
        End Function

        Partial Private Structure QDBIStruct
            ' ReqxData is a 128 char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend ReqxRefDist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ReqxRefYear() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend ReqxNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend ReqxType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ReqxAuditId() As Char
            ''' <summary>
            ''' The 8-character date and time slots hold the unsigned numeric text from
            ''' VBDateToHPUnsignedNum and VarToHPUnsignedNum.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ReqxAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ReqxAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=128)> _
            Friend ReqxData() As Char

            ''' <summary>
            ''' Builds the record text: the structure is laid out in unmanaged memory, the raw bytes
            ''' are copied out, and each byte is turned into one character.
            ''' </summary>
            Friend Function AsString() As String

                Dim myByteArray() As Byte
                Dim myPointer As IntPtr

                Try
                    'Set into Memory
                    Dim MarshalSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' ReDim takes an upper bound, hence the size minus 1, giving exactly
                    ' MarshalSize bytes.
                    ReDim myByteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    myPointer = Runtime.InteropServices.Marshal.AllocHGlobal(MarshalSize)
                    Try
                        ' Each ByValArray Char slot is written at its SizeConst width; a shorter
                        ' array leaves the rest of its slot as marshalled padding.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, myPointer, True)
                        Runtime.InteropServices.Marshal.Copy(myPointer, myByteArray, 0, MarshalSize)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when marshalling or
                        ' copying throws.
                        Runtime.InteropServices.Marshal.FreeHGlobal(myPointer)
                    End Try

                    'Return as string
                    AsString = ByteArrayToString(myByteArray)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Friend Function FromString(str As String) As QDBIStruct

                Dim myStruct As QDBIStruct
                Dim myPointer As IntPtr

                Try
                    'Marshall String into myStruct
                    Dim MarshalSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PtrToStructure reads the full record size from this ANSI copy, one byte per
                    ' character, so a shorter str is first padded with spaces to a whole record:
                    ' 167 characters for QDBI, 166 for HP.
                    myPointer = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(MarshalSize)))
                    ' [GetType]() yields the runtime type of Me, which is QDBIStruct, so
                    ' PtrToStructure reads the slots in declared order at their SizeConst widths.
                    myStruct = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(myPointer, [GetType]()), QDBIStruct)
                    ' The block from StringToHGlobalAnsi is freed once the copy into myStruct is
                    ' complete.
                    Runtime.InteropServices.Marshal.FreeHGlobal(myPointer)

                    FromString = myStruct

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Turns each byte into one character, so the string length equals the byte count: 167
            ''' for a QDBI record.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String

                Try
                    ' The record width is used only when no array is given, to return a
                    ' record-width string of spaces.
                    Dim len As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), len)
                    Else
                        Dim builder As New System.Text.StringBuilder()
                        For Each item In byteArray
                            ' Chr maps each byte to a single character. This matches the
                            ' one-byte-per-character reading done by StringToHGlobalAnsi in
                            ' FromString, so the text round-trips through the two.
                            builder.Append(Chr(item))
                        Next
                        ByteArrayToString = builder.ToString

                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' HP record layout of 166 characters, with the same marshalling scheme as QDBIStruct but
        ''' separate slots for ReqxRefDiNo, ReqxRefYrNo and ReqxNo2.
        ''' </summary>
        Private Structure HPStruct
            'ReqxAuditDate is a 4 num
            'ReqxAuditTime is a 4 num
            'ReqxData is char 128
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend ReqxRefDist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend ReqxRefYear() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend ReqxNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend ReqxRefDiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend ReqxRefYrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend ReqxNo2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend ReqxType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ReqxAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ReqxAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ReqxAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=128)> _
            Friend ReqxData() As Char

            ''' <summary>
            ''' Same allocate, marshal, copy and free sequence as the QDBI version, giving 166 bytes
            ''' and therefore 166 characters.
            ''' </summary>
            Friend Function AsString() As String

                Dim myByteArray() As Byte
                Dim myPointer As IntPtr

                Try
                    'Set into Memory
                    Dim MarshalSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim myByteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    myPointer = Runtime.InteropServices.Marshal.AllocHGlobal(MarshalSize)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, myPointer, True)
                        Runtime.InteropServices.Marshal.Copy(myPointer, myByteArray, 0, MarshalSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(myPointer)
                    End Try

                    'Return as string
                    AsString = ByteArrayToString(myByteArray)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function


            ''' <summary>
            ''' Reads an HP record back into an HPStruct. Like the QDBI reader, it uses Me only for
            ''' its type and size.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct

                Dim myStruct As HPStruct
                Dim myPointer As IntPtr

                Try
                    'Marshall String into myStruct
                    Dim MarshalSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The padding target here is the HP size, so a QDBI-length string would supply
                    ' one character too many for this layout.
                    myPointer = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(MarshalSize)))
                    myStruct = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(myPointer, [GetType]()), HPStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(myPointer)

                    FromString = myStruct

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' The blank-record width comes from sHPInt, so the Nothing case yields 166 spaces
            ''' rather than the QDBI 167.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String

                Try
                    Dim len As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), len)
                    Else
                        Dim builder As New System.Text.StringBuilder()
                        For Each item In byteArray
                            builder.Append(Chr(item))
                        Next
                        ByteArrayToString = builder.ToString

                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()

                Try
                    ' UnicodeEncoding produces two bytes per character in UTF-16 little-endian,
                    ' unlike the one byte per character used by the marshalling paths above.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

    End Structure


End Class
