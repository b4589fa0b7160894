Partial Public Class GLDSYS

#Region " D_REQ_APP_COMMNT "

    Partial Public Structure D_REQ_APP_COMMNT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " D_REQ_APP_COMMNT DEFINITION "
        ' RQAM-KEY.

        ' RQAM-COMMENT.

        ' RQAM-TRANS-AUDIT-INFO.

#End Region 'D_REQ_APP_COMMNT DEFINITION

        ' CONVERT TO STRING REPRESENTATION DATA FORMAT.
        Public Overloads Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Dim Result As String
            Dim TrimUCaseDFS As String

            ' Only "QDBI", ignoring case and surrounding spaces, selects the QDBI layout. Any
            ' other text, including an empty or missing format, produces the HP layout.
            Try
                ' NORMALIZE DATA FORMAT STRING.
                TrimUCaseDFS = Trim(UCase(DataFormatString))

                ' TEST FOR DEFAULT / HP BPACK DATA FORMAT.
                If TrimUCaseDFS = "QDBI" Then

                    ' QDBI BPACK DATA FORMAT.
                    With sQDBIInt
                        ' CONVERT OBJECT TO QDBI STRUCTURE.
                        If RqamDiNo IsNot Nothing Then
                            ' DI NO is 3 wide only in the QDBI layout. InflateString builds it
                            ' with fill "0", and FromString reads it back with DeflateString(…, 2,
                            ' "0"), matching the 2-wide DI NO of the HP layout.
                            .RqamDiNo = CType(TELTANORNetBase.QSSHPNET.InflateString(RqamDiNo.PadRight(3), 3, "0", False), Char()) 'DI NO.
                        Else
                            ' A Nothing field is written as spaces of the full field width, so the
                            ' record keeps its fixed length and later fields do not shift.
                            .RqamDiNo = CType(TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False), Char()) 'DI NO.
                        End If

                        If RqamYrNo IsNot Nothing Then
                            ' The year is written through the 4-character "XXXX" pattern but read
                            ' back with the 2-character "XX" pattern, matching the 2-wide YR NO of
                            ' the HP layout.
                            .RqamYrNo = CType(TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(RqamYrNo.PadRight(4), "XXXX"), Char()) 'YR NO.
                        Else
                            .RqamYrNo = CType(TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char()) 'YR NO.
                        End If

                        If RqamPrNo IsNot Nothing Then
                            .RqamPrNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqamPrNo.PadRight(6), 6), Char()) 'PR NO.
                        Else
                            .RqamPrNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char()) 'PR NO.
                        End If

                        If RqamSeries IsNot Nothing Then
                            .RqamSeries = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqamSeries.PadRight(2), 2), Char()) 'S/C SERIES.
                        Else
                            .RqamSeries = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char()) 'S/C SERIES.
                        End If

                        If RqamSeq IsNot Nothing Then
                            .RqamSeq = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqamSeq.PadRight(2), 2), Char()) 'SEQUENCE NO.
                        Else
                            .RqamSeq = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char()) 'SEQUENCE NO.
                        End If

                        If RqamSuffix IsNot Nothing Then
                            .RqamSuffix = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqamSuffix.PadRight(2), 2), Char()) 'SUFFIX.
                        Else
                            .RqamSuffix = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char()) 'SUFFIX.
                        End If

                        If RqamComSeq IsNot Nothing Then
                            .RqamComSeq = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqamComSeq.PadRight(2), 2), Char()) 'COMMENT LINE NO.
                        Else
                            .RqamComSeq = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char()) 'COMMENT LINE NO.
                        End If

                        ' RQAM-COMMENT.
                        If RqamComment IsNot Nothing Then
                            .RqamComment = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqamComment.PadRight(50), 50), Char()) 'REQUIREMENTS COMMENT.
                        Else
                            .RqamComment = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50), Char()) 'REQUIREMENTS COMMENT.
                        End If

                        ' RqamAuditDate is a DateTime value and can never be Nothing, so it has no
                        ' null branch. An unset date still goes through the conversion as
                        ' DateTime's default.
                        .RqamAuditDate = CType(TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(RqamAuditDate), Char()) 'DATE OF TRANSACTION.
                        ' The same 0 is passed to HPUnsignedNumToVar when the time is read back,
                        ' so the two calls must change together.
                        .RqamAuditTime = CType(TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(RqamAuditTime, 8, 0), Char()) 'TIME OF TRANSACTION.

                        If RqamAuditId IsNot Nothing Then
                            .RqamAuditId = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqamAuditId.PadRight(8), 8), Char()) 'USER WHO MADE TRANSACTION.
                        Else
                            .RqamAuditId = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char()) 'USER WHO MADE TRANSACTION.
                        End If

                    End With '  sQDBIInt

                    ' The result is the 95-character QDBI record.
                    Result = sQDBIInt.AsString()

                Else

                    ' HP BPACK DATA FORMAT.
                    With sHPInt
                        ' CONVERT OBJECT TO COMP STRUCTURE.
                        If RqamDiNo IsNot Nothing Then
                            .RqamDiNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqamDiNo.PadRight(2), 2), Char()) 'DI NO.
                        Else
                            .RqamDiNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char()) 'DI NO.
                        End If

                        If RqamYrNo IsNot Nothing Then
                            .RqamYrNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqamYrNo.PadRight(2), 2), Char()) 'YR NO.
                        Else
                            .RqamYrNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char()) 'YR NO.
                        End If

                        If RqamPrNo IsNot Nothing Then
                            .RqamPrNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqamPrNo.PadRight(6), 6), Char()) 'PR NO.
                        Else
                            .RqamPrNo = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6), Char()) 'PR NO.
                        End If

                        If RqamZero IsNot Nothing Then
                            ' RqamZero exists only in the HP layout. The QDBI branch never writes
                            ' it, so it cannot be stored or recovered there.
                            .RqamZero = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqamZero.PadRight(2), 2), Char()) 'ZERO LINE ITEM.
                        Else
                            .RqamZero = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char()) 'ZERO LINE ITEM.
                        End If

                        If RqamSeries IsNot Nothing Then
                            .RqamSeries = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqamSeries.PadRight(2), 2), Char()) 'S/C SERIES.
                        Else
                            .RqamSeries = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char()) 'S/C SERIES.
                        End If

                        If RqamSeq IsNot Nothing Then
                            .RqamSeq = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqamSeq.PadRight(2), 2), Char()) 'SEQUENCE NO.
                        Else
                            .RqamSeq = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char()) 'SEQUENCE NO.
                        End If

                        If RqamSuffix IsNot Nothing Then
                            .RqamSuffix = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqamSuffix.PadRight(2), 2), Char()) 'SUFFIX.
                        Else
                            .RqamSuffix = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char()) 'SUFFIX.
                        End If

                        If RqamComSeq IsNot Nothing Then
                            .RqamComSeq = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqamComSeq.PadRight(2), 2), Char()) 'COMMENT LINE NO.
                        Else
                            .RqamComSeq = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2), Char()) 'COMMENT LINE NO.
                        End If

                        ' RQAM-COMMENT.
                        If RqamComment IsNot Nothing Then
                            .RqamComment = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqamComment.PadRight(50), 50), Char()) 'REQUIREMENTS COMMENT.
                        Else
                            .RqamComment = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50), Char()) 'REQUIREMENTS COMMENT.
                        End If

                        .RqamAuditDate = CType(TELTANORNetBase.QSSHPNET.VBDateToCOMP(RqamAuditDate), Char()) 'DATE OF TRANSACTION.
                        ' VarToCOMP takes the same (8, 0) arguments as the QDBI branch, but the HP
                        ' field holds only 4 positions.
                        .RqamAuditTime = CType(TELTANORNetBase.QSSHPNET.VarToCOMP(RqamAuditTime, 8, 0), Char()) 'TIME OF TRANSACTION.

                        If RqamAuditId IsNot Nothing Then
                            ' The user id is 4 wide in the HP layout against 8 in QDBI, so the
                            ' same RqamAuditId is written at different widths depending on the
                            ' format.
                            .RqamAuditId = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(RqamAuditId.PadRight(4), 4), Char()) 'USER WHO MADE TRANSACTION.
                        Else
                            .RqamAuditId = CType(TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4), Char()) 'USER WHO MADE TRANSACTION.
                        End If

                    End With ' sHPInt

                    ' The result is the 82-character HP record.
                    Result = sHPInt.AsString()

                End If

                Return Result

            Catch ex As Exception

                ' MsgBox shows a modal dialog, so the rethrow waits until it is dismissed. Callers
                ' then receive an ApplicationException whose text carries the original message and
                ' stack trace.
                MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)

            End Try

        End Function

        'CONVERT FROM STRING REPRESENTATION DATA FORMAT.
        Public Overloads Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_REQ_APP_COMMNT

            ' FromString fills a new record and leaves the fields of this instance untouched.
            Dim RecordToReturn As New D_REQ_APP_COMMNT(Nothing)
            Dim TrimUCaseDFS As String

            Try
                ' NORMALIZE DATA FORMAT STRING.
                TrimUCaseDFS = Trim(UCase(DataFormatString))

                ' TEST FOR DEFAULT / HP BPACK DATA FORMAT.
                If TrimUCaseDFS = "QDBI" Then

                    ' QDBI BPACK DATA FORMAT.
                    ' CONVERT STRING TO QDBI STRUCTURE.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' RqamZero is not assigned on this path and keeps whatever the constructor
                    ' call above gave it.
                    With RecordToReturn
                        ' CONVERT COMP STRUCTURE TO OBJECT.
                        .RqamDiNo = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.RqamDiNo), 2, "0") 'DI NO.
                        ' QDBIYearToVBStr receives the full 4-character field and returns it
                        ' through the "XX" pattern.
                        .RqamYrNo = TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RqamYrNo), "XX") 'YR NO.
                        .RqamPrNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqamPrNo)) 'PR NO.
                        .RqamSeries = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqamSeries)) 'S/C SERIES.
                        .RqamSeq = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqamSeq)) 'SEQUENCE NO.
                        .RqamSuffix = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqamSuffix)) 'SUFFIX.
                        .RqamComSeq = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqamComSeq)) 'COMMENT LINE NO.
                        .RqamComment = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqamComment)) 'REQUIREMENTS COMMENT.
                        .RqamAuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.RqamAuditDate)) 'DATE OF TRANSACTION.
                        ' The trailing 0 matches the 0 passed to VarToHPUnsignedNum when the time
                        ' is written.
                        .RqamAuditTime = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.RqamAuditTime), 0) 'TIME OF TRANSACTION.
                        .RqamAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RqamAuditId)) 'USER WHO MADE TRANSACTION.
                    End With '  RecordToReturn

                Else

                    ' HP BPACK DATA FORMAT.
                    ' CONVERT STRING TO COMP STRUCTURE.
                    sHPInt = sHPInt.FromString(str)
                    With RecordToReturn
                        ' CONVERT COMP STRUCTURE TO OBJECT.
                        .RqamDiNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.RqamDiNo)) 'DI NO.
                        .RqamYrNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.RqamYrNo)) 'YR NO.
                        .RqamPrNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.RqamPrNo)) 'PR NO.
                        .RqamZero = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.RqamZero)) 'ZERO LINE ITEM.
                        .RqamSeries = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.RqamSeries)) 'S/C SERIES.
                        .RqamSeq = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.RqamSeq)) 'SEQUENCE NO.
                        .RqamSuffix = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.RqamSuffix)) 'SUFFIX.
                        .RqamComSeq = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.RqamComSeq)) 'COMMENT LINE NO.
                        .RqamComment = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.RqamComment)) 'REQUIREMENTS COMMENT.
                        .RqamAuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.RqamAuditDate)) 'DATE OF TRANSACTION.
                        ' The trailing 0 matches the 0 passed to VarToCOMP when the time is
                        ' written.
                        .RqamAuditTime = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.RqamAuditTime), 0) 'TIME OF TRANSACTION.
                        .RqamAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.RqamAuditId)) 'USER WHO MADE TRANSACTION.
                    End With ' RecordToReturn

                End If
                Return RecordToReturn

            Catch ex As Exception

                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)

            End Try

        End Function

        ' IMasterfileRetriever IMPLEMENTATION.
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' obj is not read. The record serialized is always this instance.
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' A new record is returned, and this instance keeps its own field values.
            Return FromString(str, DataFormatString)
        End Function

#Region " D_REQ_APP_COMMNT PRIVATE STRUCT DEFINITIONS "
        ' D_REQ_APP_COMMNT defintion for data layer to isolate calls using a data format string.
        Private Structure HPStruct

            ''' <summary>
            ''' Declaration order is the byte order of the HP record, and each SizeConst is that
            ''' field's width. The widths add up to 82: 2+2+6+2+2+2+2+2+50+4+4+4. Reordering or
            ''' resizing a field moves every field after it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RqamDiNo As Char() '      PIC XX.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RqamYrNo As Char() '      PIC XX.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend RqamPrNo As Char() '      PIC X(6).
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RqamZero As Char() '      PIC XX.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RqamSeries As Char() '     PIC XX.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RqamSeq As Char() '        PIC XX.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RqamSuffix As Char() '     PIC XX.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RqamComSeq As Char() '     PIC XX.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend RqamComment As Char() '    PIC X(50).
            ''' <summary>
            ''' These are binary PIC S9(9) COMP values held in 4 positions. They are written by
            ''' VBDateToCOMP/VarToCOMP and read by COMPToVBDate/COMPToVar, not as text.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend RqamAuditDate As Char() '  PIC S9(9) COMP.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend RqamAuditTime As Char() '  PIC S9(9) COMP.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend RqamAuditId As Char() '    PIC X(4).

            ' CONVERT TO STRING REPRESENTATION BPACK DATA FORMAT.
            Friend Function AsString() As String

                Dim ByteArray() As Byte
                Dim StringSize As Integer
                Dim Result As String
                Dim Ptr As IntPtr

                ' SizeOf is taken from the MarshalAs widths, not from the current array lengths.
                ' The byte array and the returned string always span the full record.
                Try
                    ' STRUCTURE TO BYTE ARRAY.
                    StringSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Array for byte data
                    ReDim ByteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    ' ALLOCATE SOME HGLOBAL MEMORY, AND POINT TO IT.
                    Ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(StringSize)
                    ' COPY THE STRUCTURE INTO MEMORY.
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, Ptr, True)
                        ' COPY THE BYTES FROM MEMORY INTO THE BYTE ARRAY CALLED ByteArray.
                        System.Runtime.InteropServices.Marshal.Copy(Ptr, ByteArray, 0, StringSize)
                        ' FREE THE HGLOBAL MEMORY.
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(Ptr)
                    End Try
                    ' byte array to string.
                    Result = ByteArrayToString(ByteArray)

                    Return Result

                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)

                End Try

            End Function

            ' CONVERT FROM STRING REPRESENTATION BPACK DATA FORMAT.
            Friend Function FromString(ByVal str As String) As HPStruct

                Dim TempHPStruct As HPStruct
                Dim TempIntPtr As IntPtr
                Dim StringSize As Integer

                Try
                    ' PtrToStructure reads SizeOf(Me) bytes, 82 for this layout, from the start of
                    ' the ANSI copy of str. A shorter str is first padded with spaces to the whole
                    ' fixed-width record.
                    StringSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' ALLOCATE MEMORY, AND POINT TO IT.
                    TempIntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(StringSize)))
                    ' COPY THE BYTES FROM MEMORY INTO THE STRUCTURE.
                    TempHPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(TempIntPtr, Me.GetType), HPStruct)
                    ' FREE THE HGLOBAL MEMORY.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(TempIntPtr)
                    Return TempHPStruct

                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)

                End Try

            End Function

            ' MARSHALLING HELPER FUNCTIONS.
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Dim Result As String
                Dim b As Byte
                Dim sb As System.Text.StringBuilder
                Dim StructSize As Integer

                Try
                    StructSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    ' For a Nothing array the result is a string of spaces as wide as the HP
                    ' record, 82 characters, taken from sHPInt.
                    If byteArray Is Nothing Then
                        ' EXIT VERY EARLY.
                        Result = New String(Space(1), StructSize)
                        Return Result
                    End If
                    sb = New System.Text.StringBuilder()
                    ' Chr maps each byte above 127 through the system ANSI code page. FromString
                    ' reads the record back with StringToHGlobalAnsi, so both directions must use
                    ' the same code page for the binary COMP bytes to come back unchanged.
                    For Each b In byteArray
                        sb.Append(Chr(b))
                    Next b ' EACH BYTE.

                    Return sb.ToString()

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)

                End Try

            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    ' UnicodeEncoding gives two bytes per character (UTF-16 little-endian), not
                    ' the one-byte ANSI form that AsString and FromString use for the record.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)

                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)

                End Try

            End Function
        End Structure

        ' D_REQ_APP_COMMNT defintion for data layer to isolate calls using a data format string.
        Partial Private Structure QDBIStruct


            ''' <summary>
            ''' The QDBI record has no RqamZero field and uses wider DI NO, year, audit and user
            ''' fields. Its widths add up to 95: 3+4+6+2+2+2+2+50+8+8+8.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend RqamDiNo As Char() '     PIC XXX.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend RqamYrNo As Char() '     PIC XXXX.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend RqamPrNo As Char() '     PIC X(6).
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RqamSeries As Char() '  PIC XX.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RqamSeq As Char() '     PIC XX.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RqamSuffix As Char() '  PIC XX.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RqamComSeq As Char() '  PIC XX.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend RqamComment As Char() '  PIC X(50).
            ''' <summary>
            ''' Date and time take 8 positions here against 4 in the HP layout. They are written as
            ''' unsigned numbers by VBDateToHPUnsignedNum/VarToHPUnsignedNum.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RqamAuditDate As Char() '  PIC S9(11) COMP.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RqamAuditTime As Char() '  PIC S9(11) COMP.
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RqamAuditId As Char() '     PIC X(8).

            ' CONVERT TO STRING REPRESENTATION QDBI BPACK DATA FORMAT.
            Friend Function AsString() As String

                Dim ByteArray() As Byte
                Dim StringSize As Integer
                Dim Result As String
                Dim Ptr As IntPtr

                Try
                    ' STRUCTURE TO BYTE ARRAY.
                    StringSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Array for byte data
                    ReDim ByteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    ' ALLOCATE SOME HGLOBAL MEMORY, AND POINT TO IT.
                    Ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(StringSize)
                    ' COPY THE STRUCTURE INTO MEMORY.
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, Ptr, True)
                        ' COPY THE BYTES FROM MEMORY INTO THE BYTE ARRAY CALLED ByteArray.
                        System.Runtime.InteropServices.Marshal.Copy(Ptr, ByteArray, 0, StringSize)
                        ' FREE THE HGLOBAL MEMORY.
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(Ptr)
                    End Try
                    ' byte array to string.
                    Result = ByteArrayToString(ByteArray)

                    Return Result

                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_REQ_APP_COMMNT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)

                End Try

            End Function

        End Structure

        ' D_REQ_APP_COMMNT defintions for data layer to isolate calls.

#End Region 'D_REQ_APP_COMMNT PRIVATE STRUCT DEFINITIONS

    End Structure

#End Region ' D_REQ_APP_COMMNT

End Class
