' Converts one personnel transaction record between a fixed-width text buffer and the D_PERS_TRANS
' structure, in one of two record layouts chosen by a format name. FromString picks the layout,
' marshals the text into the matching layout structure (HP or QDBI), then decodes each field with
' TELTANORNetBase.QSSHPNET helpers into a fresh D_PERS_TRANS. StringToObject exposes that parse
' through IMasterfileRetriever, and ObjectToString goes the other way through this structure's
' AsString overload. HPStruct holds the HP layout and turns it to and from text by copying its
' marshalled ANSI bytes, one character per byte. QDBIStruct declares the wider QDBI layout. Each
' Try block shows a message box and then throws an ApplicationException carrying the original
' message and stack trace.
Imports System.Runtime.InteropServices

Partial Public Class RETSYS
    Partial Structure D_PERS_TRANS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " Instance Variables "
#End Region

#Region " IMasterfileRetriever interface "
        ''' <summary>
        ''' Builds and returns a new record, not this instance. The text is first cut into
        ''' fixed-width character arrays by the chosen layout's FromString, and each array is then
        ''' decoded by a QSSHPNET helper. Money fields become Double, sequence number and audit time
        ''' become Integer, and the begin, end and audit dates go through the date helpers. The
        ''' parsed layout is kept in sQDBIInt or sHPInt, so the last record parsed stays there until
        ''' the next call. sHPInt is also read by the Shared ByteArrayToString, which means it is a
        ''' Shared member and every instance sees that same value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PERS_TRANS
            Try
                ' Fields that the chosen branch does not assign keep whatever this constructor
                ' leaves in them. The QDBI branch never sets DptSsn0 or DptSsn02, and the HP
                ' branch never sets DptApptId.
                Dim aRec As New D_PERS_TRANS(Nothing)

                ' The match is case- and space-insensitive, so " qdbi " picks the QDBI layout.
                ' Every other value, including an empty string or a misspelt name, falls to Case
                ' Else and is parsed as an HP record.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Convert the QDBI string to the QDBI structure
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' Populate our structure with the data from the buffer
                        aRec.DptSsn = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptSsn))
                        ' The QDBI layout declares a single nine-character DptSsn field, so
                        ' DptSsn2 is filled from that same field and ends up equal to DptSsn.
                        aRec.DptSsn2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptSsn))
                        ' In the QDBI layout both years are four characters wide. The report year
                        ' is passed with the two-character pattern "XX", while the service year
                        ' below is passed with "XXXX" and then through getFullYear.
                        aRec.DptRepYear = TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.DptRepYear), "XX")
                        aRec.DptRepMonth = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptRepMonth))
                        aRec.DptWrNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptWrNo))
                        aRec.DptWrNo2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptWrNo2))
                        ' The QDBI DptDiNo field is three characters, but the HP field is two. The
                        ' helper is therefore given 2 and "0" rather than a plain string
                        ' conversion.
                        aRec.DptDiNo = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.DptDiNo), 2, "0", True)
                        ' The QDBI sequence number occupies four characters and is read as an
                        ' unsigned number with 0 decimals before CInt narrows it. The HP branch
                        ' reads a two-character field with COMPToVar instead.
                        aRec.DptSeqNo = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DptSeqNo), 0))
                        aRec.DptStatus = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptStatus))
                        aRec.DptPersCoverageCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptPersCoverageCode))
                        aRec.DptServMonth = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptServMonth))
                        aRec.DptServYear = TELTANORNetBase.QSSHPNET.getFullYear(TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.DptServYear), "XXXX"))
                        aRec.DptRetPayCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptRetPayCode))
                        ' Every QDBI money field is eight characters wide and is read as a signed
                        ' number with 2 decimals, then converted to Double. The HP branch reads
                        ' the same values from four-character packed fields.
                        aRec.DptRetBaseSalary = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DptRetBaseSalary), 2))
                        aRec.DptRetGross = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DptRetGross), 2))
                        aRec.DptRetRate = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DptRetRate), 2))
                        aRec.DptUnits = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DptUnits), 2))
                        aRec.DptRetContCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptRetContCode))
                        aRec.DptRetContAmt = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DptRetContAmt), 2))
                        aRec.DptSurvBen = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DptSurvBen), 2))
                        aRec.DptBoContCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptBoContCode))
                        aRec.DptBoContAmt = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DptBoContAmt), 2))
                        aRec.DptWorkSched = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptWorkSched))
                        aRec.DptAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptAuditId))
                        ' The QDBI audit date and audit time are eight characters each, read as
                        ' unsigned numbers. The HP branch holds them in four-character fields
                        ' decoded by COMPToVBDate and COMPToVar.
                        aRec.DptAuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DptAuditDate))
                        aRec.DptAuditTime = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DptAuditTime), 0))
                        aRec.DptExtValidFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptExtValidFlag))
                        ' Service begin and end dates are eight characters in both layouts and use
                        ' the same HPStrToVBDate helper in each branch.
                        aRec.DptServBegDate = TELTANORNetBase.QSSHPNET.HPStrToVBDate(New String(sQDBIInt.DptServBegDate))
                        aRec.DptServEndDate = TELTANORNetBase.QSSHPNET.HPStrToVBDate(New String(sQDBIInt.DptServEndDate))
                        aRec.DptPuContAmt = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.DptPuContAmt), 2))
                        aRec.DptScType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptScType))
                        aRec.DptScCat = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptScCat))
                        aRec.DptMiscFlags = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptMiscFlags))
                        aRec.DptApptId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DptApptId))
                    Case Else
                        ' Convert the HP string to the HP structure
                        sHPInt = sHPInt.FromString(str)

                        ' Populate our structure with the data from the buffer
                        aRec.DptSsn0 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptSsn0))
                        ' In the HP layout each of the two nine-character SSN fields is preceded
                        ' by its own one-character field, DptSsn0 and DptSsn02. All four are
                        ' copied separately.
                        aRec.DptSsn = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptSsn))
                        aRec.DptSsn02 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptSsn02))
                        aRec.DptSsn2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptSsn2))
                        ' HP years are two characters and are copied as plain strings. Unlike the
                        ' QDBI branch, no year helper or getFullYear is applied.
                        aRec.DptRepYear = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptRepYear))
                        aRec.DptRepMonth = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptRepMonth))
                        aRec.DptWrNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptWrNo))
                        aRec.DptWrNo2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptWrNo2))
                        aRec.DptDiNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptDiNo))
                        aRec.DptSeqNo = CInt(TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.DptSeqNo), 0))
                        aRec.DptStatus = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptStatus))
                        aRec.DptPersCoverageCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptPersCoverageCode))
                        aRec.DptServMonth = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptServMonth))
                        aRec.DptServYear = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptServYear))
                        aRec.DptRetPayCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptRetPayCode))
                        ' DptRetBaseSalary sits at HP offsets 58 to 61. That is 58 characters
                        ' after the SSN, report, number, status, coverage, service date and
                        ' pay-code fields, and those four bytes are handed to COMP3ToVar with the
                        ' arguments 5 and 2.
                        aRec.DptRetBaseSalary = TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DptRetBaseSalary), 5, 2)
                        aRec.DptRetGross = TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DptRetGross), 5, 2)
                        aRec.DptRetRate = TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DptRetRate), 5, 2)
                        aRec.DptUnits = TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DptUnits), 5, 2)
                        aRec.DptRetContCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptRetContCode))
                        aRec.DptRetContAmt = TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DptRetContAmt), 5, 2)
                        aRec.DptSurvBen = TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DptSurvBen), 5, 2)
                        aRec.DptBoContCode = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptBoContCode))
                        aRec.DptBoContAmt = TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DptBoContAmt), 5, 2)
                        aRec.DptWorkSched = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptWorkSched))
                        aRec.DptAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptAuditId))
                        aRec.DptAuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.DptAuditDate))
                        aRec.DptAuditTime = CInt(TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.DptAuditTime), 0))
                        aRec.DptExtValidFlag = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptExtValidFlag))
                        aRec.DptServBegDate = TELTANORNetBase.QSSHPNET.HPStrToVBDate(New String(sHPInt.DptServBegDate))
                        aRec.DptServEndDate = TELTANORNetBase.QSSHPNET.HPStrToVBDate(New String(sHPInt.DptServEndDate))
                        aRec.DptPuContAmt = TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.DptPuContAmt), 5, 2)
                        aRec.DptScType = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptScType))
                        aRec.DptScCat = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptScCat))
                        aRec.DptMiscFlags = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.DptMiscFlags))
                End Select

                ' Reached from either branch. A record whose text parses in every field comes back
                ' here.
                Return aRec

            Catch ex As System.Exception
                ' The message box is shown before the rethrow, so an interactive session sees the
                ' failure even when the caller catches the exception. The new exception holds only
                ' the text of the original, not the original exception object.
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Serialises this instance through its AsString overload for the given format name, so the
        ''' result depends only on Me.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns the D_PERS_TRANS built by FromString, boxed as the interface type. Callers cast
        ''' it back to read the fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
#End Region

        ''' <summary>
        ''' Field order here is byte order in the record, and each sizeconst is a field's width in
        ''' characters. Changing a width or inserting a field moves every later offset and the total
        ''' record length, which both FromString branches and ByteArrayToString depend on. The
        ''' four-character money fields and the two- or four-character sequence, audit date and
        ''' audit time fields hold packed binary values. Those values are why the text must map one
        ''' byte per character.
        ''' </summary>
        Private Structure HPStruct ' Internal, used for IO
            ''' <summary>
            ''' The first byte of the record, followed by the nine-character DptSsn at offsets 1 to
            ''' 9.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend DptSsn0() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)>
            Friend DptSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend DptSsn02() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)>
            Friend DptSsn2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptRepYear() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptRepMonth() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptWrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptWrNo2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptDiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptSeqNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptStatus() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)>
            Friend DptPersCoverageCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptServMonth() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptServYear() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptRetPayCode() As Char
            ''' <summary>
            ''' The first packed money field, at offsets 58 to 61. The six money fields that follow
            ''' it share the same four-character width.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptRetBaseSalary() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptRetGross() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptRetRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptUnits() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptRetContCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptRetContAmt() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptSurvBen() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptBoContCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptBoContAmt() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptWorkSched() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptAuditId() As Char
            ''' <summary>
            ''' Offsets 98 to 101, decoded by COMPToVBDate. DptAuditTime follows at 102 to 105.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptExtValidFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptServBegDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptServEndDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptPuContAmt() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptScType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptScCat() As Char
            ''' <summary>
            ''' The last HP field, at offsets 136 to 155. It closes the 156-character record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=20)>
            Friend DptMiscFlags() As Char

            ''' <summary>
            ''' Produces the inverse of FromString below. It marshals this layout into unmanaged
            ''' memory, where each Char array is written as ANSI bytes at its declared width. It
            ''' then copies those bytes out and turns each byte back into one character, so the
            ''' result is one character per record byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' The byte array is sized to the marshalled structure, 156 bytes for this
                    ' layout, so Marshal.Copy fills it exactly.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        ' StructureToPtr lays the fields out in declaration order at their
                        ' sizeconst widths, which is what gives the copied bytes the record
                        ' format.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, iSize)
                    Finally
                        ' Placed in Finally so the unmanaged block is released even when
                        ' marshalling or copying throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Hands the raw bytes to ByteArrayToString, whose per-byte Chr mapping mirrors
                    ' the ANSI conversion used when the text is read back in FromString.
                    Return ByteArrayToString(arr)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' str is space-padded to one full HP record of 156 characters. StringToHGlobalAnsi
            ''' turns each character into one byte in the system ANSI code page, and PtrToStructure
            ''' then cuts those bytes at the sizeconst widths. Packed fields only land where
            ''' expected when the text came from the same byte-to-character mapping.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' iSize is the marshalled record length. The input is padded to it so that a
                    ' short string still yields a full block, and characters past it are never
                    ' read by PtrToStructure. A Nothing input is passed through unpadded.
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' Create a new intptr and allocate the necessary memory.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' Convert the Ptr to the structure.
                    Dim tmp As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' Free that memory!
                    Marshal.FreeHGlobal(ptr)
                    ' Return the structure!
                    Return tmp
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Reads the size from the shared sHPInt layout rather than from the array. It
                    ' is used only when no array is given.
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a blank record of iSize spaces, 156 for this
                        ' layout, instead of an empty string.
                        Return New String(CChar(Space(1)), iSize)
                    End If
                    Dim tmp As String = ""
                    ' Each byte becomes exactly one character, so the output length equals the
                    ' array length. For example, byte 65 becomes "A". Bytes above 127 go through
                    ' Chr's ANSI code-page mapping, and that matches how StringToHGlobalAnsi turns
                    ' the characters back into bytes.
                    For Each i As Byte In byteArray
                        tmp = tmp & Chr(i).ToString
                    Next
                    Return tmp
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes with UTF-16 little-endian, two bytes per character. "AB", for instance,
            ''' becomes the four bytes 65, 0, 66, 0, which is a different byte layout from the
            ''' one-byte-per-character scheme used by AsString and FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_TRANS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Declares the QDBI layout that FromString reads when the format name is QDBI. The
            ''' fields declared here total 206 characters. Compared with HP, the years, sequence
            ''' number, money fields, audit date and audit time are wider, there are no DptSsn0 or
            ''' DptSsn02 fields, and a ten-character DptApptId closes the record. DptRetBaseSalary,
            ''' for example, sits at offsets 54 to 61.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)>
            Friend DptSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptRepYear() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptRepMonth() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptWrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptWrNo2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)>
            Friend DptDiNo() As Char
            ''' <summary>
            ''' Four characters, read in FromString as an unsigned number with no decimals before
            ''' conversion to Integer.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptSeqNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptStatus() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)>
            Friend DptPersCoverageCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptServMonth() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptServYear() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptRetPayCode() As Char
            ''' <summary>
            ''' Eight characters, read in FromString as a signed number with 2 decimals. Every other
            ''' eight-character money field in this layout is read the same way.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptRetBaseSalary() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptRetGross() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptRetRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptUnits() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptRetContCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptRetContAmt() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptSurvBen() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptBoContCode() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptBoContAmt() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptWorkSched() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DptExtValidFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptServBegDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptServEndDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DptPuContAmt() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptScType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DptScCat() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=20)>
            Friend DptMiscFlags() As Char
            ''' <summary>
            ''' Copied into DptApptId only on the QDBI path, since the HP layout has no matching
            ''' field.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=10)>
            Friend DptApptId() As Char
        End Structure
    End Structure 'D_PERS_TRANS
End Class 'RETSYS
