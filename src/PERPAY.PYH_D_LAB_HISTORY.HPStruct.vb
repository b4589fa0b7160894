' Converts between a fixed-width text record and PYH_D_LAB_HISTORY, a structure of typed fields,
' through the IMasterfileRetriever members. StringToObject calls FromString, which picks the QDBI
' layout or, for any other format string, the HPStruct layout. The text is laid over that layout
' by writing it to unmanaged memory as ANSI bytes and reading it back as a structure of
' fixed-length character arrays. A QSSHPNET helper then decodes each array into a String, Integer,
' Date or Double. The raw layout read last stays in sHPInt or sQDBIInt, which each call
' overwrites.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY

#Region "Structures"
    ''' <summary>
    ''' PYH-D-LAB-HISTORY Structure
    ''' </summary>
    Partial Public Structure PYH_D_LAB_HISTORY

        Implements IMasterfileRetriever


#Region "Delclarations"
        ''' <summary>
        ''' Decoded form of one record, filled field by field by the public FromString; Integer,
        ''' Date and Double fields hold values already converted from their raw character form.
        ''' </summary>
        Public DlhDiSsn As String
        Public DlhSsn0 As Integer
        Public DlhSsn As Integer
        Public DlhYearNo As String
        Public DlhDiNo As String
        Public DlhYrNo As String
        Public DlhWrNoKey As String
        Public DlhDist As String
        Public DlhYear As String
        Public DlhAcctclass As String
        Public DlhWrNo As String
        Public DlhPlSeqNo As String
        Public DlhAcSeqNo As String
        Public DlhAuditId As String
        Public DlhAuditDate As Date
        Public DlhAuditTime As Integer
        Public DlhRetSystem As String
        Public DlhPcNo As String
        Public DlhBankTrType As String
        Public DlhDatePaid As Date
        Public DlhDatePerEnd As Date
        Public DlhPayName As String
        Public DlhPosition As String
        Public DlhRate As Double
        Public DlhUnits As Double
        Public DlhRateType As String
        Public DlhUnitType As String
        Public DlhPayType As String
        Public DlhStaDedProfile As String
        Public DlhPaySchedule As String
        Public DlhRetBase As Double
        Public DlhRetCodes As String
        Public DlhAdjGross As Double
        Public DlhFte As Double
        Public DlhGrossType As String
        Public DlhRfu46 As String
#End Region

#Region "Structures"
        ''' <summary>
        ''' Raw record layout: field order and each SizeConst fix where a field starts, so
        ''' DlhAcctclass begins after 30 positions (2+1+9+2+2+2+8+2+2) and spans 40. Inserting,
        ''' removing or resizing a field shifts every later field. The SizeConst values add up to
        ''' 218.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DlhDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DlhSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend DlhSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DlhYearNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DlhDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DlhYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DlhWrNoKey() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DlhDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DlhYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend DlhAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DlhWrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DlhPlSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DlhAcSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DlhAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DlhAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DlhAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DlhRetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DlhPcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DlhBankTrType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DlhDatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DlhDatePerEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DlhPayName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DlhPosition() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DlhRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DlhUnits() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DlhRateType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DlhUnitType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DlhPayType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DlhStaDedProfile() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DlhPaySchedule() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DlhRetBase() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DlhRetCodes() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DlhRetAdj() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DlhAdjGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DlhFte() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DlhGrossType() As Char
            ''' <summary>
            ''' Last field of the layout; its 44 positions bring the SizeConst total to 218.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=44)> Friend DlhRfu46() As Char

            ''' <summary>
            ''' Serialises the raw layout by marshalling the structure into unmanaged memory,
            ''' copying those bytes out and turning each byte into one character.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    Dim Size As Integer
                    Dim cReturn As String
                    Dim bytArray() As Byte

                    ' The marshalled size drives both the managed buffer and the unmanaged block,
                    ' so the copy below moves exactly one whole record.
                    Size = Marshal.SizeOf(Me)
                    ReDim bytArray(Marshal.SizeOf(Me) - 1)

                    ' The block is freed in the Finally below, so a failure in StructureToPtr or
                    ' Copy does not leave it allocated.
                    Dim nPtr As IntPtr = Marshal.AllocHGlobal(Size)

                    Try
                        Marshal.StructureToPtr(Me, nPtr, True)
                        Marshal.Copy(nPtr, bytArray, 0, Size)
                    Finally
                        Marshal.FreeHGlobal(nPtr)
                    End Try

                    ' The byte count equals the character count of the result, since
                    ' ByteArrayToString maps one byte to one character.
                    cReturn = ByteArrayToString(bytArray)

                    Return cReturn

                Catch ex As Exception
                    ' Shows the error in a message box, which waits for the user, then throws an
                    ' ApplicationException that carries the message and stack trace only as text.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & _
                            ex.Message.ToString & "<stacktrace>" & _
                            ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & _
                            ex.Message.ToString & "<stacktrace>" & _
                            ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses a record string into a new HPStruct. It reads only this instance's type and
            ''' marshalled size, so the value it is called on is not changed; callers assign the
            ''' result.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try
                    Dim Size As Integer

                    Size = Marshal.SizeOf(Me)

                    Dim oTemp As Object
                    ' A shorter str is first padded with spaces to the full record, because
                    ' PtrToStructure reads the structure's whole size from this buffer.
                    Dim nPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))

                    ' PtrToStructure copies Size bytes from the ANSI buffer into the character
                    ' arrays in layout order. A padded 10-character input therefore fills the
                    ' first fields and leaves spaces in the rest.
                    oTemp = Marshal.PtrToStructure(nPtr, Me.GetType)

                    ' A Nothing result is replaced by a default HPStruct, whose arrays are all
                    ' Nothing.
                    FromString = If(oTemp Is Nothing, New HPStruct, CType(oTemp, HPStruct))

                    ' Frees the block from StringToHGlobalAnsi. It runs only when the steps above
                    ' succeed.
                    Marshal.FreeHGlobal(nPtr)

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & _
                            ex.Message.ToString & "<stacktrace>" & _
                            ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & _
                            ex.Message.ToString & "<stacktrace>" & _
                            ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into the character Chr gives for its code. Codes 0 to 127 map to the
            ''' same character code, and higher codes go through the current code page. A 218-byte
            ''' array gives a 218-character string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    Dim Size As Integer = Marshal.SizeOf(sHPInt)

                    ' With no array, returns spaces as long as the marshalled size of sHPInt: a
                    ' blank record of full width.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), Size)
                    Else
                        Dim sEncoding As String = ""
                        For Each b As Byte In byteArray
                            sEncoding += Chr(b).ToString
                        Next
                        Return (sEncoding)
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & _
                            ex.Message.ToString & "<stacktrace>" & _
                            ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & _
                            ex.Message.ToString & "<stacktrace>" & _
                            ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 through UnicodeEncoding, two bytes per character with no preamble,
            ''' so a 218-character string becomes 436 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & _
                            ex.Message.ToString & "<stacktrace>" & _
                            ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & _
                            ex.Message.ToString & "<stacktrace>" & _
                            ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region

#Region "Private Declarations"
#End Region

        ''' <summary>
        ''' Builds a decoded PYH_D_LAB_HISTORY from a record string. The format string picks the raw
        ''' layout; the matching helpers turn each raw field into its typed value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PYH_D_LAB_HISTORY

            Try
                Dim LclInt As New PYH_D_LAB_HISTORY

                ' Trimmed and upper-cased before comparing, so " qdbi " still selects QDBI; any
                ' other value, including an empty one, falls to the HPStruct branch.
                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"
                        ' The parsed layout is stored in sQDBIInt before decoding, so it stays
                        ' available after the call and is overwritten by the next QDBI parse.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DeflateString is called with a width of 2 and a "0" fill, the same
                        ' arguments used for DlhDiNo and DlhDist below.
                        LclInt.DlhDiSsn = QSSHPNET.DeflateString(sQDBIInt.DlhDiSsn, 2, "0")
                        LclInt.DlhSsn = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.DlhSsn))
                        LclInt.DlhYearNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.DlhYearNo)
                        ' In this branch DlhDiNo and DlhDist are taken from sQDBIInt.DlhDiSsn,
                        ' DlhYrNo and DlhYear from DlhYearNo, and DlhWrNo from DlhWrNoKey. DlhSsn0
                        ' and DlhRfu46 are never set here and keep their defaults of 0 and
                        ' Nothing.
                        LclInt.DlhDiNo = QSSHPNET.DeflateString(sQDBIInt.DlhDiSsn, 2, "0")
                        LclInt.DlhYrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.DlhYearNo)
                        LclInt.DlhWrNoKey = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhWrNoKey)
                        LclInt.DlhDist = QSSHPNET.DeflateString(sQDBIInt.DlhDiSsn, 2, "0")
                        LclInt.DlhYear = QSSHPNET.QDBIYearToVBStr(sQDBIInt.DlhYearNo)
                        LclInt.DlhAcctclass = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhAcctclass)
                        LclInt.DlhWrNo = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhWrNoKey)
                        LclInt.DlhPlSeqNo = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhPlSeqNo)
                        LclInt.DlhAcSeqNo = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhAcSeqNo)
                        LclInt.DlhAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhAuditId)
                        ' QDBI dates and audit time go through the HPUnsigned helpers, while the
                        ' HPStruct branch uses the COMP helpers for the same fields.
                        LclInt.DlhAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DlhAuditDate)
                        LclInt.DlhAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.DlhAuditTime))
                        LclInt.DlhRetSystem = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhRetSystem)
                        LclInt.DlhPcNo = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhPcNo)
                        LclInt.DlhBankTrType = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhBankTrType)
                        LclInt.DlhDatePaid = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DlhDatePaid)
                        LclInt.DlhDatePerEnd = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DlhDatePerEnd)
                        LclInt.DlhPayName = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhPayName)
                        LclInt.DlhPosition = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhPosition)
                        ' Only a decimal count is passed here: 2 for rate, units, retirement base
                        ' and adjusted gross, 6 for DlhRetAdj and 4 for DlhFte. These are the same
                        ' decimal counts the HPStruct branch uses.
                        LclInt.DlhRate = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DlhRate, 2)
                        LclInt.DlhUnits = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DlhUnits, 2)
                        LclInt.DlhRateType = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhRateType)
                        LclInt.DlhUnitType = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhUnitType)
                        LclInt.DlhPayType = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhPayType)
                        LclInt.DlhStaDedProfile = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhStaDedProfile)
                        LclInt.DlhPaySchedule = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhPaySchedule)
                        LclInt.DlhRetBase = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DlhRetBase, 2)
                        LclInt.DlhRetCodes = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhRetCodes)
                        LclInt.DlhRetAdj = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DlhRetAdj, 6)
                        LclInt.DlhAdjGross = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DlhAdjGross, 2)
                        LclInt.DlhFte = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DlhFte, 4)
                        LclInt.DlhGrossType = QSSHPNET.HPStrToVBStr(sQDBIInt.DlhGrossType)

                    Case Else
                        ' The parsed layout replaces sHPInt, whose size ByteArrayToString also
                        ' uses for blank records.
                        sHPInt = sHPInt.FromString(str)
                        LclInt.DlhDiSsn = QSSHPNET.HPStrToVBStr(sHPInt.DlhDiSsn)
                        LclInt.DlhSsn0 = CInt(QSSHPNET.HPUnsignedNumToVar(sHPInt.DlhSsn0))
                        ' A nine-position field of decimal digits holds at most 999,999,999, which
                        ' is within the Integer range that CInt allows (up to 2,147,483,647).
                        LclInt.DlhSsn = CInt(QSSHPNET.HPUnsignedNumToVar(sHPInt.DlhSsn))
                        LclInt.DlhYearNo = QSSHPNET.HPStrToVBStr(sHPInt.DlhYearNo)
                        LclInt.DlhDiNo = QSSHPNET.HPStrToVBStr(sHPInt.DlhDiNo)
                        LclInt.DlhYrNo = QSSHPNET.HPStrToVBStr(sHPInt.DlhYrNo)
                        LclInt.DlhWrNoKey = QSSHPNET.HPStrToVBStr(sHPInt.DlhWrNoKey)
                        LclInt.DlhDist = QSSHPNET.HPStrToVBStr(sHPInt.DlhDist)
                        LclInt.DlhYear = QSSHPNET.HPStrToVBStr(sHPInt.DlhYear)
                        LclInt.DlhAcctclass = QSSHPNET.HPStrToVBStr(sHPInt.DlhAcctclass)
                        LclInt.DlhWrNo = QSSHPNET.HPStrToVBStr(sHPInt.DlhWrNo)
                        LclInt.DlhPlSeqNo = QSSHPNET.HPStrToVBStr(sHPInt.DlhPlSeqNo)
                        LclInt.DlhAcSeqNo = QSSHPNET.HPStrToVBStr(sHPInt.DlhAcSeqNo)
                        LclInt.DlhAuditId = QSSHPNET.HPStrToVBStr(sHPInt.DlhAuditId)
                        ' All three dates and the audit time are stored as four positions in
                        ' HPStruct and decoded by the COMP helpers.
                        LclInt.DlhAuditDate = QSSHPNET.COMPToVBDate(sHPInt.DlhAuditDate)
                        LclInt.DlhAuditTime = CInt(QSSHPNET.COMPToVar(sHPInt.DlhAuditTime))
                        LclInt.DlhRetSystem = QSSHPNET.HPStrToVBStr(sHPInt.DlhRetSystem)
                        LclInt.DlhPcNo = QSSHPNET.HPStrToVBStr(sHPInt.DlhPcNo)
                        LclInt.DlhBankTrType = QSSHPNET.HPStrToVBStr(sHPInt.DlhBankTrType)
                        LclInt.DlhDatePaid = QSSHPNET.COMPToVBDate(sHPInt.DlhDatePaid)
                        LclInt.DlhDatePerEnd = QSSHPNET.COMPToVBDate(sHPInt.DlhDatePerEnd)
                        LclInt.DlhPayName = QSSHPNET.HPStrToVBStr(sHPInt.DlhPayName)
                        LclInt.DlhPosition = QSSHPNET.HPStrToVBStr(sHPInt.DlhPosition)
                        ' In each COMP3ToVar call the two counts add up to twice the field's width
                        ' minus one. DlhRate is 4 wide, so 5+2=7; DlhRetBase is 6 wide, so 9+2=11;
                        ' DlhRetAdj and DlhFte are 4 wide, so 1+6=7 and 3+4=7.
                        LclInt.DlhRate = QSSHPNET.COMP3ToVar(sHPInt.DlhRate, 5, 2)
                        LclInt.DlhUnits = QSSHPNET.COMP3ToVar(sHPInt.DlhUnits, 5, 2)
                        LclInt.DlhRateType = QSSHPNET.HPStrToVBStr(sHPInt.DlhRateType)
                        LclInt.DlhUnitType = QSSHPNET.HPStrToVBStr(sHPInt.DlhUnitType)
                        LclInt.DlhPayType = QSSHPNET.HPStrToVBStr(sHPInt.DlhPayType)
                        LclInt.DlhStaDedProfile = QSSHPNET.HPStrToVBStr(sHPInt.DlhStaDedProfile)
                        LclInt.DlhPaySchedule = QSSHPNET.HPStrToVBStr(sHPInt.DlhPaySchedule)
                        LclInt.DlhRetBase = QSSHPNET.COMP3ToVar(sHPInt.DlhRetBase, 9, 2)
                        LclInt.DlhRetCodes = QSSHPNET.HPStrToVBStr(sHPInt.DlhRetCodes)
                        LclInt.DlhRetAdj = QSSHPNET.COMP3ToVar(sHPInt.DlhRetAdj, 1, 6)
                        LclInt.DlhAdjGross = QSSHPNET.COMP3ToVar(sHPInt.DlhAdjGross, 5, 2)
                        LclInt.DlhFte = QSSHPNET.COMP3ToVar(sHPInt.DlhFte, 3, 4)
                        LclInt.DlhGrossType = QSSHPNET.HPStrToVBStr(sHPInt.DlhGrossType)
                        LclInt.DlhRfu46 = QSSHPNET.HPStrToVBStr(sHPInt.DlhRfu46)
                End Select
                ' Returns a new value built from scratch; the instance this method is called on is
                ' not changed.
                Return (LclInt)

            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & _
                        ex.Message.ToString & "<stacktrace>" & _
                        ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PYH_D_LAB_HISTORY.  message>" & _
                        ex.Message.ToString & "<stacktrace>" & _
                        ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Interface entry for serialising; it hands the format string on to AsString, the
        ''' counterpart to StringToObject.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The decoded structure is boxed when returned as IMasterfileRetriever, so later changes
        ''' to the returned object do not reach the local copy built in FromString.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
#End Region

End Class
