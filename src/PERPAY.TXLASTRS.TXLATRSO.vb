' Converts one TXLASTRS record between its .NET fields and a fixed-width character string, in one
' of two layouts picked by a format name: "QDBI", or a default layout for any other name. The
' public AsString encodes each field into the matching nested layout structure, and that structure
' marshals itself to unmanaged memory and reads the bytes back as one character per byte.
' FromString runs the same path in reverse, and the IMasterfileRetriever methods only forward to
' these two. The TXLATRSO part holds caller bookkeeping fields, the record fields and shared
' layout instances, and GetSize reports a layout's byte length.
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.QSSVARHelpNET

Partial Public Class PERPAY
    ''' <summary>
    ''' defines structure for TXLASTRS data. 
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Structure TXLASTRS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' method to return structure of data as formatted string
        ''' </summary>
        ''' <param name="DataFormatString"></param>
        ''' <returns>structure of data as formatted string</returns>
        ''' <remarks></remarks>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim RtnStr As String
            ' The format name is trimmed and upper-cased before the comparison, so "qdbi" or "
            ' QDBI " picks the QDBI layout and every other value, including an empty string, falls
            ' through to Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' The QDBI layout gives 8 characters to each date and to the audit id, 30
                        ' to the comment and 4 to each rate, for a 62-character result.
                        With sQDBIInt
                            .TxlastrsEffDate = VBDateToHPUnsignedNum(TxlastrsEffDate)
                            .TxlastrsAuditDate = VBDateToHPUnsignedNum(TxlastrsAuditDate)
                            ' A Nothing id becomes 8 spaces, and PadRight fills a shorter id with
                            ' trailing spaces so the helper always gets at least 8 characters;
                            ' "AB" becomes "AB" followed by six spaces.
                            .TxlastrsAuditId = If(TxlastrsAuditId Is Nothing, VBStrToHPStr(Space(8), 8), VBStrToHPStr(TxlastrsAuditId.PadRight(8), 8))
                            .TxlastrsComment = If(TxlastrsComment Is Nothing, VBStrToHPStr(Space(30), 30), VBStrToHPStr(TxlastrsComment.PadRight(30), 30))
                            ' The read side in FromString passes the same 4 to HPUnsignedNumToVar,
                            ' so a rate written here decodes with the same setting.
                            .TxlastrsEeRate = VarToHPUnsignedNum(TxlastrsEeRate, 0, 4)
                            .TxlastrsErRate = VarToHPUnsignedNum(TxlastrsErRate, 0, 4)
                            ' The encoded fields go into sQDBIInt first, so the output reflects
                            ' only the values assigned in the lines above.
                            RtnStr = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' A message box is shown before the rethrow, so this runs as an
                        ' interactive step. The caller then gets an ApplicationException whose
                        ' text holds the message and stack trace, and the original exception is
                        ' not attached as its inner exception.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        With sHPInt
                            ' In the default layout each date takes only 4 characters, against 8
                            ' in the QDBI branch.
                            .TxlastrsEffDate = VBDateToCOMP(TxlastrsEffDate)
                            .TxlastrsAuditDate = VBDateToCOMP(TxlastrsAuditDate)
                            ' Only 4 positions are reserved for the audit id here, half the QDBI
                            ' width, and a Nothing id becomes 4 spaces.
                            .TxlastrsAuditId = If(TxlastrsAuditId Is Nothing, VBStrToHPStr(Space(4), 4), VBStrToHPStr(TxlastrsAuditId.PadRight(4), 4))
                            .TxlastrsComment = If(TxlastrsComment Is Nothing, VBStrToHPStr(Space(30), 30), VBStrToHPStr(TxlastrsComment.PadRight(30), 30))
                            ' Each rate has 2 characters here, so the whole default record is 46
                            ' characters long.
                            .TxlastrsEeRate = VarToCOMP(TxlastrsEeRate, 0, 4)
                            .TxlastrsErRate = VarToCOMP(TxlastrsErRate, 0, 4)
                            RtnStr = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

            ' RtnStr is always assigned when control reaches this line, because both branches
            ' either set it or throw.
            Return RtnStr
        End Function

        ''' <summary>
        ''' method to convert from string to structure
        ''' </summary>
        ''' <param name="str"></param>
        ''' <param name="DataFormatString"></param>
        ''' <returns>structure</returns>
        ''' <remarks></remarks>
        Public Function FromString(str As String, DataFormatString As String) As TXLASTRS
            ' RtnRec starts as a default structure, and both branches assign all six record fields
            ' before it is returned.
            Dim RtnRec As TXLASTRS, PrepStr As String
            Try
                ' The format name is normalized the same way as in AsString, so a string written
                ' with a given name is parsed with the matching layout.
                PrepStr = Trim(UCase(DataFormatString))

                Select Case PrepStr
                    Case "QDBI"
                        ' The parsed layout replaces sQDBIInt, and the fields below read from that
                        ' new value.
                        sQDBIInt = sQDBIInt.FromString(str)

                        With RtnRec
                            ' Each decoder mirrors the encoder used in the QDBI branch of
                            ' AsString, so an AsString then FromString with the same format name
                            ' should reproduce the fields.
                            .TxlastrsEffDate = HPUnsignedNumToVBDate(sQDBIInt.TxlastrsEffDate)
                            .TxlastrsAuditDate = HPUnsignedNumToVBDate(sQDBIInt.TxlastrsAuditDate)
                            .TxlastrsAuditId = HPStrToVBStr(sQDBIInt.TxlastrsAuditId)
                            .TxlastrsComment = HPStrToVBStr(sQDBIInt.TxlastrsComment)
                            .TxlastrsEeRate = HPUnsignedNumToVar(sQDBIInt.TxlastrsEeRate, 4)
                            .TxlastrsErRate = HPUnsignedNumToVar(sQDBIInt.TxlastrsErRate, 4)
                        End With
                    Case Else
                        ' Any name other than QDBI parses the 46-character layout, so passing a
                        ' QDBI string here with the wrong name gives misaligned fields and raises
                        ' no error.
                        sHPInt = sHPInt.FromString(str)

                        With RtnRec
                            .TxlastrsEffDate = COMPToVBDate(sHPInt.TxlastrsEffDate)
                            .TxlastrsAuditDate = COMPToVBDate(sHPInt.TxlastrsAuditDate)
                            .TxlastrsAuditId = HPStrToVBStr(sHPInt.TxlastrsAuditId)
                            .TxlastrsComment = HPStrToVBStr(sHPInt.TxlastrsComment)
                            ' COMPToVar is given 4, matching the 4 passed to VarToCOMP when
                            ' writing.
                            .TxlastrsEeRate = COMPToVar(sHPInt.TxlastrsEeRate, 4)
                            .TxlastrsErRate = COMPToVar(sHPInt.TxlastrsErRate, 4)
                        End With
                End Select

                Return RtnRec

            Catch ex As Exception
                ' Any failure in either branch, including inside the nested FromString, ends here
                ' and is shown and rethrown as an ApplicationException.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' method to form string from structure 
        ''' </summary>
        ''' <param name="obj"></param>
        ''' <param name="DataFormatString"></param>
        ''' <returns>structure of data as formatted string</returns>
        ''' <remarks></remarks>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString

            ' The obj argument is ignored, so the result is always this instance serialized in the
            ' given format.
            Return AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' method to fill structure
        ''' </summary>
        ''' <param name="str"></param>
        ''' <param name="DataFormatString"></param>
        ''' <returns>structure</returns>
        ''' <remarks></remarks>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject

            ' The returned TXLASTRS is boxed into the interface type, so callers must cast it back
            ' to reach the fields.
            Return FromString(str, DataFormatString)

        End Function

        ''' <summary>
        ''' Default-format record layout of six fixed-length character arrays, 4+4+4+30+2+2 = 46
        ''' characters, each marshalled as one byte, so field order and SizeConst values define the
        ''' record layout.
        ''' </summary>
        Private Structure HPStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlastrsEffDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlastrsAuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlastrsAuditId() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend TxlastrsComment() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend TxlastrsEeRate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend TxlastrsErRate() As Char

            Friend Function AsString() As String
                Dim RtnStr As String, Size As Integer
                Dim RecordAsBytes() As Byte, RecordPntr As IntPtr
                Try
                    ' Marshal.SizeOf reports the unmanaged size, 46 bytes, which sets both the
                    ' buffer and the unmanaged block.
                    Size = Runtime.interopservices.marshal.SizeOf(Me)
                    ReDim RecordAsBytes(Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    ' The unmanaged block exists only for this call, and the Finally below frees
                    ' it whether or not the copy succeeds.
                    RecordPntr = Runtime.InteropServices.Marshal.AllocHGlobal(Size)

                    Try
                        ' StructureToPtr writes each char array as SizeConst single bytes in
                        ' declaration order, giving the flat record image.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, RecordPntr, True)
                        Runtime.InteropServices.Marshal.Copy(RecordPntr, RecordAsBytes, 0, Size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(RecordPntr)
                    End Try

                    ' Each byte becomes one character, so the returned string is exactly 46
                    ' characters long.
                    RtnStr = ByteArrayToString(RecordAsBytes)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return RtnStr
            End Function
            ''' <summary>
            ''' Rebuilds a layout from a record string by copying it into unmanaged memory and
            ''' marshalling it back into the structure.
            ''' </summary>
            Friend Function FromString(str As String) As TXLASTRS.HPStruct
                Dim RtnRec As TXLASTRS.HPStruct, Size As Integer
                Dim RecordPntr As IntPtr
                Try
                    Size = Runtime.interopservices.marshal.SizeOf(Me)

                    ' PtrToStructure reads SizeOf(Me) bytes from this ANSI copy, which is 46 bytes
                    ' for this layout, so a shorter str is first padded with spaces to a full record.
                    RecordPntr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    ' PtrToStructure reads the first 46 bytes, so characters beyond the record
                    ' length in str are ignored.
                    RtnRec = CType(Runtime.InteropServices.Marshal.PtrToStructure(RecordPntr, Me.GetType), TXLASTRS.HPStruct)
                    ' The block is freed right after the copy, because the returned structure no
                    ' longer points into it.
                    Runtime.InteropServices.Marshal.FreeHGlobal(RecordPntr)

                    Return RtnRec
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns marshalled bytes back into a string using one character per byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Dim RtnStr As String

                Try
                    Dim Size As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a record-length string of spaces, sized from
                        ' sHPInt, instead of failing.
                        RtnStr = New String(CChar(Space(1)), Size)
                    Else
                        Dim builder As New System.Text.StringBuilder()
                        For Each value As Byte In byteArray
                            ' Chr maps each byte through the current ANSI code page, so bytes 0 to
                            ' 127 come back as the same ASCII characters.
                            builder.Append(Chr(value))
                        Next

                        RtnStr = builder.ToString()

                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return RtnStr
            End Function
            ''' <summary>
            ''' UnicodeEncoding produces UTF-16, two bytes per character, so a 46-character string
            ''' yields 92 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return (New Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' QDBI record layout with the same field order as HPStruct but wider fields, 8+8+8+30+4+4
        ''' = 62 characters.
        ''' </summary>
        Private Structure QDBIStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend TxlastrsEffDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend TxlastrsAuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend TxlastrsAuditId() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend TxlastrsComment() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlastrsEeRate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TxlastrsErRate() As Char

            ''' <summary>
            ''' Works the same way as HPStruct.AsString, here giving a 62-character string.
            ''' </summary>
            Friend Function AsString() As String
                Dim RtnStr As String, Size As Integer
                Dim RecordAsBytes() As Byte, RecordPntr As IntPtr
                Try
                    Size = Runtime.interopservices.marshal.SizeOf(Me)
                    ReDim RecordAsBytes(Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    RecordPntr = Runtime.InteropServices.Marshal.AllocHGlobal(Size)

                    Try
                        ' StructureToPtr writes the six arrays as 62 bytes in declaration order.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, RecordPntr, True)
                        Runtime.InteropServices.Marshal.Copy(RecordPntr, RecordAsBytes, 0, Size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(RecordPntr)
                    End Try

                    ' Each byte becomes one character, so the result length matches
                    ' GetSize("QDBI").
                    RtnStr = ByteArrayToString(RecordAsBytes)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return RtnStr
            End Function
            ''' <summary>
            ''' Parses a QDBI record string, and input longer than 62 characters has its surplus
            ''' ignored.
            ''' </summary>
            Friend Function FromString(str As String) As TXLASTRS.QDBIStruct
                Dim RtnRec As TXLASTRS.QDBIStruct, Size As Integer
                Dim RecordPntr As IntPtr
                Try
                    Size = Runtime.interopservices.marshal.SizeOf(Me)

                    ' PtrToStructure reads 62 bytes here, so a shorter str is first padded with
                    ' spaces to a full QDBI record.
                    RecordPntr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    ' Only the first 62 bytes of the ANSI copy are read into the six arrays.
                    RtnRec = CType(Runtime.InteropServices.Marshal.PtrToStructure(RecordPntr, Me.GetType), TXLASTRS.QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(RecordPntr)

                    Return RtnRec
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Dim RtnStr As String

                Try
                    ' The fallback length comes from sQDBIInt, so a Nothing array gives 62 spaces.
                    Dim Size As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        RtnStr = New String(CChar(Space(1)), Size)
                    Else
                        Dim builder As New System.Text.StringBuilder()
                        For Each value As Byte In byteArray
                            builder.Append(Chr(value))
                        Next

                        RtnStr = builder.ToString()

                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return RtnStr
            End Function
            ''' <summary>
            ''' UTF-16 encodes the string, two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return (New Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXLASTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure TXLATRSO
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object        'For caller to use in whatever way desired.  Not referenced or maintained in any way by FileIO.  
        ''' <summary>
        ''' A per-value dictionary the caller can fill with extra named values; the Sub New below
        ''' creates it empty.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Sub New leaves IsDirty at its default of False.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' declares time fields in structure
        ''' </summary>
        ''' <remarks></remarks>
        Public TxlatrsoEffDate As Date
        Public TxlatrsoAuditDate As Date
        ''' <summary>
        ''' In a default TXLATRSO value both string fields are Nothing, and the dates and rates hold
        ''' their type defaults.
        ''' </summary>
        Public TxlatrsoAuditId As String
        Public TxlatrsoComment As String
        Public TxlatrsoEeRate As Double
        Public TxlatrsoErRate As Double

        ''' <summary>
        ''' Declared Shared, so these layout instances belong to the type and are shared by every
        ''' TXLATRSO value; GetSize measures them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless Sub New, so this overload exists
        ''' to create Tag and ExtraData. Its argument is unused, and a value made without it has
        ''' both set to Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' returns length of masterfile record 
        ''' </summary>
        ''' <param name="DataFormatString"></param>
        ''' <returns>length of masterfile record</returns>
        ''' <remarks></remarks>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' RtnSize is set in whichever branch runs, or the function throws first.
            Dim RtnSize As Integer

            ' Like AsString and FromString, this compares after Trim and UCase. So "QDBI",
            ' "qdbi" or " QDBI" returns the QDBI size, and any other value returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on the shared instance gives the unmanaged byte length of the
                    ' QDBI layout, which is the record length callers must read or write.
                    RtnSize = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXLATRSO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXLATRSO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Every name other than QDBI is measured with the default layout.
                    RtnSize = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXLATRSO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXLATRSO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' The size is the byte count of one marshalled record, which equals its string length
            ' because each byte maps to one character.
            Return RtnSize
        End Function

    End Structure

End Class
