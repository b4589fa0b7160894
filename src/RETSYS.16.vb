' Converts a flat record string into the typed fields of D_PERS_RATES, and serves the
' IMasterfileRetriever contract for that structure. FromString parses the string into one of two
' fixed layouts, held in the shared fields sQDBIInt or sHPInt. It then converts each raw field
' with QSSHPNET helpers, chosen by the format name. HPStruct defines the HP layout and moves
' between that layout and a string by marshaling through unmanaged memory. Every method shows
' errors in a message box and then rethrows them as ApplicationException, so a failure produces
' both a dialog and an exception.
Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class RETSYS
    Partial Public Structure D_PERS_RATES
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds a new D_PERS_RATES from str. The format name is trimmed and upper-cased, so "
        ''' qdbi" picks the QDBI branch, and any other value, including an empty one, falls through
        ''' to the HP layout. The parsed raw record stays in sQDBIInt or sHPInt after the call.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PERS_RATES
            Dim ThisT As D_PERS_RATES
            Try
                ' The indexed assignments below need the constructor to have sized DprMaxRateType
                ' to at least 3 elements, DprRfuRates to 4 and DprRfuAmounts to 6; a shorter array
                ' raises an exception that the Catch turns into ApplicationException.
                ThisT = New D_PERS_RATES(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' sQDBIInt.FromString returns a new parsed value, and assigning it back to
                        ' the field is what makes the reads below see this record rather than the
                        ' previous one.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ThisT.DprDiNo = QSSHPNET.DeflateString(sQDBIInt.DprDiNo, 2, "0", True)
                        ThisT.DprDistNo = QSSHPNET.DeflateString(sQDBIInt.DprDiNo, 2, "0", True)
                        ThisT.DprRateId = QSSHPNET.HPStrToVBStr(sQDBIInt.DprRateId)
                        ThisT.DprRateIdType = QSSHPNET.HPStrToVBStr(sQDBIInt.DprRateIdType)
                        ThisT.DprBeginDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DprBeginDate)
                        ThisT.DprEndDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DprEndDate)
                        ' The second argument is 7 for EeRate, EeMinFactor, ErRate, the two
                        ' RevLimit rates and DprRfuRates. It is 2 for EeDeduct, EeMin, SurvBenRate
                        ' and the amount arrays. The HP branch passes the same 7 or 2 per field as
                        ' the last COMP3ToVar argument.
                        ThisT.DprEeRate = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprEeRate, 7)
                        ThisT.DprEeDeduct = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprEeDeduct, 2)
                        ThisT.DprEeMin = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprEeMin, 2)
                        ThisT.DprEeMinFactor = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprEeMinFactor, 7)
                        ThisT.DprSurvBenRate = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprSurvBenRate, 2)
                        ThisT.DprErRate = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprErRate, 7)
                        ' Each raw field numbered _1, _2, _3 goes to array slot 0, 1, 2, so the
                        ' slot is always the suffix minus one. DprMaxAmount, DprRfuRates and
                        ' DprRfuAmounts follow the same mapping.
                        ThisT.DprMaxRateType(0) = QSSHPNET.HPStrToVBStr(sQDBIInt.DprMaxRateType_1)
                        ThisT.DprMaxRateType(1) = QSSHPNET.HPStrToVBStr(sQDBIInt.DprMaxRateType_2)
                        ThisT.DprMaxRateType(2) = QSSHPNET.HPStrToVBStr(sQDBIInt.DprMaxRateType_3)
                        ThisT.DprMaxAmount(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprMaxAmount_1, 2)
                        ThisT.DprMaxAmount(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprMaxAmount_2, 2)
                        ThisT.DprMaxAmount(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprMaxAmount_3, 2)
                        ThisT.DprRfuX36 = QSSHPNET.HPStrToVBStr(sQDBIInt.DprRfuX36)
                        ThisT.DprRevLimitRate = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprRevLimitRate, 7)
                        ThisT.DprRevLimitRedRate = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprRevLimitRedRate, 7)
                        ThisT.DprRfuRates(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprRfuRates_1, 7)
                        ThisT.DprRfuRates(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprRfuRates_2, 7)
                        ThisT.DprRfuRates(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprRfuRates_3, 7)
                        ThisT.DprRfuRates(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprRfuRates_4, 7)
                        ThisT.DprRfuAmounts(0) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprRfuAmounts_1, 2)
                        ThisT.DprRfuAmounts(1) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprRfuAmounts_2, 2)
                        ThisT.DprRfuAmounts(2) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprRfuAmounts_3, 2)
                        ThisT.DprRfuAmounts(3) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprRfuAmounts_4, 2)
                        ThisT.DprRfuAmounts(4) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprRfuAmounts_5, 2)
                        ThisT.DprRfuAmounts(5) = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DprRfuAmounts_6, 2)
                        ThisT.DprAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.DprAuditId)
                        ' Audit date and time use the unsigned converters, unlike the signed
                        ' converter used for rates and amounts; the time passes 0 as its second
                        ' argument.
                        ThisT.DprAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DprAuditDate)
                        ThisT.DprAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.DprAuditTime, 0)
                    Case Else
                        ' Any format name other than QDBI reads str through HPStruct, whose field
                        ' widths fix where each value starts; for example, DprRateId begins at
                        ' character 4, after the two 2-character number fields.
                        sHPInt = sHPInt.FromString(str)
                        ' In this branch both number fields are taken as plain strings with
                        ' HPStrToVBStr, rather than through DeflateString as in the QDBI branch.
                        ThisT.DprDiNo = QSSHPNET.HPStrToVBStr(sHPInt.DprDiNo)
                        ThisT.DprDistNo = QSSHPNET.HPStrToVBStr(sHPInt.DprDistNo)
                        ThisT.DprRateId = QSSHPNET.HPStrToVBStr(sHPInt.DprRateId)
                        ThisT.DprRateIdType = QSSHPNET.HPStrToVBStr(sHPInt.DprRateIdType)
                        ' Dates go through COMPToVBDate and packed numbers through COMP3ToVar,
                        ' whose middle argument is 0 for every rate field and 5 for every amount
                        ' field.
                        ThisT.DprBeginDate = QSSHPNET.COMPToVBDate(sHPInt.DprBeginDate)
                        ThisT.DprEndDate = QSSHPNET.COMPToVBDate(sHPInt.DprEndDate)
                        ThisT.DprEeRate = QSSHPNET.COMP3ToVar(sHPInt.DprEeRate, 0, 7)
                        ThisT.DprEeDeduct = QSSHPNET.COMP3ToVar(sHPInt.DprEeDeduct, 5, 2)
                        ThisT.DprEeMin = QSSHPNET.COMP3ToVar(sHPInt.DprEeMin, 5, 2)
                        ThisT.DprEeMinFactor = QSSHPNET.COMP3ToVar(sHPInt.DprEeMinFactor, 0, 7)
                        ThisT.DprSurvBenRate = QSSHPNET.COMP3ToVar(sHPInt.DprSurvBenRate, 5, 2)
                        ThisT.DprErRate = QSSHPNET.COMP3ToVar(sHPInt.DprErRate, 0, 7)
                        ThisT.DprMaxRateType(0) = QSSHPNET.HPStrToVBStr(sHPInt.DprMaxRateType_1)
                        ThisT.DprMaxRateType(1) = QSSHPNET.HPStrToVBStr(sHPInt.DprMaxRateType_2)
                        ThisT.DprMaxRateType(2) = QSSHPNET.HPStrToVBStr(sHPInt.DprMaxRateType_3)
                        ThisT.DprMaxAmount(0) = QSSHPNET.COMP3ToVar(sHPInt.DprMaxAmount_1, 5, 2)
                        ThisT.DprMaxAmount(1) = QSSHPNET.COMP3ToVar(sHPInt.DprMaxAmount_2, 5, 2)
                        ThisT.DprMaxAmount(2) = QSSHPNET.COMP3ToVar(sHPInt.DprMaxAmount_3, 5, 2)
                        ThisT.DprRfuX36 = QSSHPNET.HPStrToVBStr(sHPInt.DprRfuX36)
                        ThisT.DprRevLimitRate = QSSHPNET.COMP3ToVar(sHPInt.DprRevLimitRate, 0, 7)
                        ThisT.DprRevLimitRedRate = QSSHPNET.COMP3ToVar(sHPInt.DprRevLimitRedRate, 0, 7)
                        ThisT.DprRfuRates(0) = QSSHPNET.COMP3ToVar(sHPInt.DprRfuRates_1, 0, 7)
                        ThisT.DprRfuRates(1) = QSSHPNET.COMP3ToVar(sHPInt.DprRfuRates_2, 0, 7)
                        ThisT.DprRfuRates(2) = QSSHPNET.COMP3ToVar(sHPInt.DprRfuRates_3, 0, 7)
                        ThisT.DprRfuRates(3) = QSSHPNET.COMP3ToVar(sHPInt.DprRfuRates_4, 0, 7)
                        ThisT.DprRfuAmounts(0) = QSSHPNET.COMP3ToVar(sHPInt.DprRfuAmounts_1, 5, 2)
                        ThisT.DprRfuAmounts(1) = QSSHPNET.COMP3ToVar(sHPInt.DprRfuAmounts_2, 5, 2)
                        ThisT.DprRfuAmounts(2) = QSSHPNET.COMP3ToVar(sHPInt.DprRfuAmounts_3, 5, 2)
                        ThisT.DprRfuAmounts(3) = QSSHPNET.COMP3ToVar(sHPInt.DprRfuAmounts_4, 5, 2)
                        ThisT.DprRfuAmounts(4) = QSSHPNET.COMP3ToVar(sHPInt.DprRfuAmounts_5, 5, 2)
                        ThisT.DprRfuAmounts(5) = QSSHPNET.COMP3ToVar(sHPInt.DprRfuAmounts_6, 5, 2)
                        ThisT.DprAuditId = QSSHPNET.HPStrToVBStr(sHPInt.DprAuditId)
                        ThisT.DprAuditDate = QSSHPNET.COMPToVBDate(sHPInt.DprAuditDate)
                        ' DprAuditTime is read with COMPToVar, the same family as the dates, not
                        ' the COMP3ToVar used for rates and amounts.
                        ThisT.DprAuditTime = QSSHPNET.COMPToVar(sHPInt.DprAuditTime, 0)
                End Select
            Catch ex As Exception
                ' The message box blocks until it is dismissed. The rethrow then carries the
                ' original message and stack trace as text only; the original exception object is
                ' not attached as an inner exception.
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_PERS_RATES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>RETSYS and structure>D_PERS_RATES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
            ' Reached only when no exception was thrown, because the Catch always rethrows.
            FromString = ThisT
        End Function

        ''' <summary>
        ''' The obj argument is not read; the string comes from this instance's own AsString for the
        ''' given format.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Delegates to FromString, so the caller gets a newly built D_PERS_RATES boxed as the
        ''' interface, not this instance.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fixed-width record layout, read and written in declaration order. The SizeConst values
        ''' add up to 156, so changing any width, or the order of fields, shifts every later field
        ''' in both the strings produced and the strings parsed.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DprDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DprDistNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprRateId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DprRateIdType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprBeginDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprEndDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprEeRate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprEeDeduct As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprEeMin As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprEeMinFactor As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprSurvBenRate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprErRate As Char()


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DprMaxRateType_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DprMaxRateType_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DprMaxRateType_3 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprMaxAmount_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprMaxAmount_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprMaxAmount_3 As Char()

            ''' <summary>
            ''' This 36-character block starts at character position 60: 42 characters of leading
            ''' fields, then 6 of rate types, then 12 of maximum amounts.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)>
            Friend DprRfuX36 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprRevLimitRate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprRevLimitRedRate As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprRfuRates_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprRfuRates_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprRfuRates_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprRfuRates_4 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprRfuAmounts_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprRfuAmounts_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprRfuAmounts_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprRfuAmounts_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprRfuAmounts_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprRfuAmounts_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DprAuditTime As Char()

            ''' <summary>
            ''' Copies the marshaled bytes of this value into a buffer of Marshal.SizeOf bytes and
            ''' turns each byte into one character, so the string length equals the layout size.
            ''' </summary>
            Friend Function AsString() As String
                Dim n As Integer
                Dim bArray() As Byte
                Dim iPtr As IntPtr
                Try
                    n = Marshal.SizeOf(Me)
                    ReDim bArray(Marshal.SizeOf(Me) - 1)
                    iPtr = Marshal.AllocHGlobal(n)
                    Try
                        ' StructureToPtr lays out the fields in the sequential order declared
                        ' above, and the byte copy that follows preserves that order in the
                        ' string.
                        Marshal.StructureToPtr(Me, iPtr, True)
                        Marshal.Copy(iPtr, bArray, 0, n)
                    Finally
                        ' Freeing in the Finally releases the unmanaged buffer even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(iPtr)
                    End Try
                    AsString = ByteArrayToString(bArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_RATES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_PERS_RATES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses str by copying it into unmanaged memory and reading the layout back from that
            ''' buffer. Me supplies only the size and type; the result is a separate new value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim iPtr As IntPtr
                Dim tStruct As Object
                Dim n As Integer

                Try
                    n = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts through the system ANSI code page.
                    ' PtrToStructure then reads the whole HPStruct layout from that buffer, so a
                    ' shorter str is first padded with spaces to one character per record byte.
                    iPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(n)))
                    tStruct = Marshal.PtrToStructure(iPtr, Me.GetType)
                    ' An empty PtrToStructure result becomes a default HPStruct, whose array
                    ' fields are all Nothing.
                    FromString = If(tStruct Is Nothing, New HPStruct, CType(tStruct, HPStruct))
                    Marshal.FreeHGlobal(iPtr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_RATES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_PERS_RATES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Each byte becomes one character through Chr, so a 156-byte array gives a
            ''' 156-character string. A Nothing array instead gives a string of spaces as long as
            ''' the layout of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim returnStr As String
                Dim LenStructure As Integer
                Dim b As Byte

                Try
                    ' LenStructure is used only for the Nothing case below; non-empty input keeps
                    ' its own length.
                    LenStructure = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), LenStructure)
                        Exit Function
                    End If
                    returnStr = ""
                    For Each b In byteArray
                        returnStr = returnStr + Chr(b).ToString
                    Next b
                    Return returnStr
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_RATES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_PERS_RATES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes UTF-16, so each character yields two bytes, unlike the
            ''' one-byte-per-character mapping in ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    StringToByteArray = (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_RATES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_PERS_RATES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
End Class
