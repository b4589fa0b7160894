' Converts one fixed-length payroll payment record between its raw character form and the typed
' fields of the D_PAY_PAYMENT structure. A nested HPStruct fixes the record layout as a sequence
' of fixed-size character arrays; its FromString copies a string's characters byte for byte into
' that layout, and its AsString does the reverse. The public FromString picks a decoding by the
' data-format name, parses the string into one of two shared parse buffers, sHPInt or sQDBIInt,
' and then converts each raw field into the returned structure with a QSSHPNET helper.
' ObjectToString and StringToObject expose this through IMasterfileRetriever. Each Try block here
' shows a message box and then throws an ApplicationException carrying the original message and
' stack trace.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Partial Public Class PERPAY
#Region "      D_PAY_PAYMENT"
    ''' <summary>
    ''' payroll schema for Pay.  XX
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Structure D_PAY_PAYMENT
        Implements IMasterfileRetriever

#Region "structure declarations"
        Private Partial Structure HPStruct
            ''' <summary>
            ''' Fields are laid out in declaration order, and each SizeConst sets a field's width,
            ''' so order and sizes together define the record: PppDiSsn takes offsets 0 to 1,
            ''' PppSsn0 takes offset 2, PppSsn takes offsets 3 to 11 and PppYrNo starts at 12.
            ''' Inserting, removing or resizing any field shifts every later offset and changes the
            ''' structure size that both string conversions depend on.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PppDiSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PppSsn0() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend PppSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PppYrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PppAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PppAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PppAuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PppPosition() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PppContractType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PppContractNum() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PppContractEvent() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PppSeqNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PppRate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PppUnits() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PppRateType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PppUnitType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PppPayType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PppStaDedProfile() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PppPaySchedule() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PppPayrollBeg() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PppPayrollEnd() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PppRetBase() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PppRetCodes() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PppDateBegin() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PppDateEnd() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PppContractPay() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PppControlCtrl() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PppContractAdj() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PppWorkSched() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PppUserField() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PppOvertimeRate1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PppOvertimeRate2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PppActive() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PppDisposition() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PppSui() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PppBen() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PppFicaGroup() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PppPosFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PppOvertimeType() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PppPU() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PppSource() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PppCopied() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PppRetOverAdj() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PppPppcalcOverride() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PppMf() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PppStateMinSalary() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PppFtdAccruedAmount() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PppFtdEarnedAmount() As Char
            ''' <summary>
            ''' Serializes this record back to a string as long as the structure. The fields are
            ''' marshalled into a temporary unmanaged buffer and copied out as bytes, and
            ''' ByteArrayToString then turns each byte into one character.
            ''' </summary>
            Friend Function AsString() As String
                Dim strReturn As String
                Try
                    Dim intLen As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    ' The buffer is sized to exactly the marshalled structure, so StructureToPtr
                    ' writes the whole record and Marshal.Copy reads back the same intLen bytes.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(intLen)
                    Try
                        ' StructureToPtr places each character array at its fixed offset in the
                        ' buffer, following the layout declared above.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, intLen)
                        ' The Finally frees it after Marshal.Copy has filled the byte array from
                        ' this buffer, and also when marshalling throws.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The conversion runs after the buffer has been freed, and it works only on
                    ' the managed byte copy.
                    strReturn = ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' The message box blocks until it is dismissed. The rethrown
                    ' ApplicationException carries the original message and stack trace only as
                    ' text, not as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                ' This line is reached only on success, because the Catch block always rethrows.
                Return strReturn
            End Function
            ''' <summary>
            ''' Parses str into a new HPStruct and returns it. The instance it is called on supplies
            ''' only the size and the type and is left unchanged, so callers must assign the result,
            ''' as in sHPInt = sHPInt.FromString(str).
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim strct As HPStruct
                Try
                    ' myLen is the marshalled structure size, which is both the padding target and
                    ' the number of bytes PtrToStructure reads.
                    Dim myLen As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character, so str must already carry
                    ' the record's raw bytes as characters. A shorter str is padded with spaces to
                    ' 156 characters, because PtrToStructure reads the full structure size from this
                    ' buffer.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myLen)))
                    ' PtrToStructure reads exactly the structure's size from the buffer, so any
                    ' characters of str beyond that length are ignored.
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    strct = CType(obj, HPStruct)
                    ' The buffer is released only after PtrToStructure has copied its bytes into
                    ' the managed object.
                    Marshal.FreeHGlobal(ptr)
                    FromString = strct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Because this method is Shared, it cannot measure Me. It measures the shared sHPInt
            ''' instead, which has the same layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Dim retVal As String
                Try
                    Dim intLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a string of spaces as long as the structure
                        ' rather than an empty string, so callers still get a full-width record.
                        Return New String(CType(Space(1), Char), intLen)
                    End If
                    Dim aString As New System.Text.StringBuilder
                    ' Chr appends exactly one character per byte, so the result is as long as the
                    ' array and every field keeps its offset.
                    For Each b As Byte In byteArray
                        aString.Append(Chr(b))
                    Next
                    retVal = aString.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return retVal
            End Function
        End Structure
#End Region
        'sHPInt and sQDBIInt are static objects for the strings returned from the server.

        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PAY_PAYMENT
            ' The result starts as a default D_PAY_PAYMENT. Any field a branch does not assign
            ' keeps its default value, as PppSsn0 does in the QDBI branch.
            Dim rtnStructure As New D_PAY_PAYMENT
            Try
                ' The format name is upper-cased and trimmed before matching, so " qdbi " selects
                ' the QDBI branch. Every other value, including "HP" or an empty string, falls to
                ' Case Else and is decoded as HP data.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' sQDBIInt is a shared buffer that each QDBI parse overwrites, so after
                        ' the call it holds the raw fields of the most recently parsed record.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' In this branch the first field goes through DeflateString with width 2
                        ' and fill "0", while the HP branch copies it as plain text. The year goes
                        ' through QDBIYearToVBStr with "XX" instead of HPStrToVBStr.
                        rtnStructure.PppDiSsn = QSSHPNET.DeflateString(sQDBIInt.PppDiSsn, 2, "0", True)
                        rtnStructure.PppSsn = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PppSsn, 0)
                        rtnStructure.PppYrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.PppYrNo, "XX")
                        ' Dates in this branch use HPUnsignedNumToVBDate, whereas the HP branch
                        ' decodes the same fields with COMPToVBDate.
                        rtnStructure.PppAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PppAuditDate)
                        ' AuditTime, ContractNum and ContractEvent use HPUnsignedNumToVar here,
                        ' but COMPToVar in the HP branch.
                        rtnStructure.PppAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PppAuditTime, 0)
                        rtnStructure.PppAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.PppAuditId)
                        rtnStructure.PppPosition = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PppPosition, 0)
                        rtnStructure.PppContractType = QSSHPNET.HPStrToVBStr(sQDBIInt.PppContractType)
                        rtnStructure.PppContractNum = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PppContractNum, 0)
                        rtnStructure.PppContractEvent = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PppContractEvent, 0)
                        rtnStructure.PppSeqNo = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PppSeqNo, 0)
                        rtnStructure.PppRate = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PppRate, 2))
                        rtnStructure.PppUnits = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PppUnits, 2))
                        rtnStructure.PppRateType = QSSHPNET.HPStrToVBStr(sQDBIInt.PppRateType)
                        rtnStructure.PppUnitType = QSSHPNET.HPStrToVBStr(sQDBIInt.PppUnitType)
                        rtnStructure.PppPayType = QSSHPNET.HPStrToVBStr(sQDBIInt.PppPayType)
                        rtnStructure.PppStaDedProfile = QSSHPNET.HPStrToVBStr(sQDBIInt.PppStaDedProfile)
                        rtnStructure.PppPaySchedule = QSSHPNET.HPStrToVBStr(sQDBIInt.PppPaySchedule)
                        rtnStructure.PppPayrollBeg = QSSHPNET.HPStrToVBStr(sQDBIInt.PppPayrollBeg)
                        rtnStructure.PppPayrollEnd = QSSHPNET.HPStrToVBStr(sQDBIInt.PppPayrollEnd)
                        rtnStructure.PppRetBase = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PppRetBase, 2))
                        rtnStructure.PppRetCodes = QSSHPNET.HPStrToVBStr(sQDBIInt.PppRetCodes)
                        rtnStructure.PppDateBegin = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PppDateBegin)
                        rtnStructure.PppDateEnd = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PppDateEnd)
                        rtnStructure.PppContractPay = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PppContractPay, 2))
                        ' ControlCtrl is decoded by HPUnsignedNumToVar in both branches.
                        rtnStructure.PppControlCtrl = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PppControlCtrl, 0)
                        rtnStructure.PppContractAdj = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PppContractAdj, 2))
                        rtnStructure.PppWorkSched = QSSHPNET.HPStrToVBStr(sQDBIInt.PppWorkSched)
                        rtnStructure.PppUserField = QSSHPNET.HPStrToVBStr(sQDBIInt.PppUserField)
                        rtnStructure.PppOvertimeRate1 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PppOvertimeRate1, 2))
                        rtnStructure.PppOvertimeRate2 = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PppOvertimeRate2, 2))
                        rtnStructure.PppActive = QSSHPNET.HPStrToVBStr(sQDBIInt.PppActive)
                        rtnStructure.PppDisposition = QSSHPNET.HPStrToVBStr(sQDBIInt.PppDisposition)
                        rtnStructure.PppSui = QSSHPNET.HPStrToVBStr(sQDBIInt.PppSui)
                        rtnStructure.PppBen = QSSHPNET.HPStrToVBStr(sQDBIInt.PppBen)
                        rtnStructure.PppFicaGroup = QSSHPNET.HPStrToVBStr(sQDBIInt.PppFicaGroup)
                        rtnStructure.PppPosFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.PppPosFlag)
                        rtnStructure.PppOvertimeType = QSSHPNET.HPStrToVBStr(sQDBIInt.PppOvertimeType)
                        rtnStructure.PppPU = QSSHPNET.HPStrToVBStr(sQDBIInt.PppPU)
                        rtnStructure.PppSource = QSSHPNET.HPStrToVBStr(sQDBIInt.PppSource)
                        rtnStructure.PppCopied = QSSHPNET.HPStrToVBStr(sQDBIInt.PppCopied)
                        rtnStructure.PppRetOverAdj = QSSHPNET.HPStrToVBStr(sQDBIInt.PppRetOverAdj)
                        rtnStructure.PppPppcalcOverride = QSSHPNET.HPStrToVBStr(sQDBIInt.PppPppcalcOverride)
                        rtnStructure.PppMf = QSSHPNET.HPStrToVBStr(sQDBIInt.PppMf)
                        rtnStructure.PppStateMinSalary = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PppStateMinSalary, 2))
                        rtnStructure.PppFtdAccruedAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PppFtdAccruedAmount, 2))
                        rtnStructure.PppFtdEarnedAmount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(sQDBIInt.PppFtdEarnedAmount, 2))
                    Case Else
                        'Its data from the HP server.
                        sHPInt = sHPInt.FromString(str)
                        rtnStructure.PppDiSsn = QSSHPNET.HPStrToVBStr(sHPInt.PppDiSsn)
                        ' Only the HP branch fills PppSsn0.
                        rtnStructure.PppSsn0 = QSSHPNET.HPUnsignedNumToVar(sHPInt.PppSsn0, 0)
                        rtnStructure.PppSsn = QSSHPNET.HPUnsignedNumToVar(sHPInt.PppSsn, 0)
                        rtnStructure.PppYrNo = QSSHPNET.HPStrToVBStr(sHPInt.PppYrNo)
                        rtnStructure.PppAuditDate = QSSHPNET.COMPToVBDate(sHPInt.PppAuditDate)
                        ' AuditTime, ContractNum and ContractEvent are decoded with COMPToVar
                        ' here, unlike the unsigned-number helper the QDBI branch uses.
                        rtnStructure.PppAuditTime = QSSHPNET.COMPToVar(sHPInt.PppAuditTime, 0)
                        rtnStructure.PppAuditId = QSSHPNET.HPStrToVBStr(sHPInt.PppAuditId)
                        rtnStructure.PppPosition = QSSHPNET.HPUnsignedNumToVar(sHPInt.PppPosition, 0)
                        rtnStructure.PppContractType = QSSHPNET.HPStrToVBStr(sHPInt.PppContractType)
                        rtnStructure.PppContractNum = QSSHPNET.COMPToVar(sHPInt.PppContractNum, 0)
                        rtnStructure.PppContractEvent = QSSHPNET.COMPToVar(sHPInt.PppContractEvent, 0)
                        rtnStructure.PppSeqNo = QSSHPNET.HPUnsignedNumToVar(sHPInt.PppSeqNo, 0)
                        ' COMP3ToVar gets 5 as its second argument for the four-character amount
                        ' fields and 9 for the six-character ones, with 2 as the last argument
                        ' throughout. These pairings follow the SizeConst widths declared above.
                        rtnStructure.PppRate = QSSHPNET.COMP3ToVar(sHPInt.PppRate, 5, 2)
                        rtnStructure.PppUnits = QSSHPNET.COMP3ToVar(sHPInt.PppUnits, 5, 2)
                        rtnStructure.PppRateType = QSSHPNET.HPStrToVBStr(sHPInt.PppRateType)
                        rtnStructure.PppUnitType = QSSHPNET.HPStrToVBStr(sHPInt.PppUnitType)
                        rtnStructure.PppPayType = QSSHPNET.HPStrToVBStr(sHPInt.PppPayType)
                        rtnStructure.PppStaDedProfile = QSSHPNET.HPStrToVBStr(sHPInt.PppStaDedProfile)
                        rtnStructure.PppPaySchedule = QSSHPNET.HPStrToVBStr(sHPInt.PppPaySchedule)
                        rtnStructure.PppPayrollBeg = QSSHPNET.HPStrToVBStr(sHPInt.PppPayrollBeg)
                        rtnStructure.PppPayrollEnd = QSSHPNET.HPStrToVBStr(sHPInt.PppPayrollEnd)
                        ' RetBase, ContractPay and ContractAdj are six characters wide, hence 9
                        ' instead of 5.
                        rtnStructure.PppRetBase = QSSHPNET.COMP3ToVar(sHPInt.PppRetBase, 9, 2)
                        rtnStructure.PppRetCodes = QSSHPNET.HPStrToVBStr(sHPInt.PppRetCodes)
                        rtnStructure.PppDateBegin = QSSHPNET.COMPToVBDate(sHPInt.PppDateBegin)
                        rtnStructure.PppDateEnd = QSSHPNET.COMPToVBDate(sHPInt.PppDateEnd)
                        rtnStructure.PppContractPay = QSSHPNET.COMP3ToVar(sHPInt.PppContractPay, 9, 2)
                        rtnStructure.PppControlCtrl = QSSHPNET.HPUnsignedNumToVar(sHPInt.PppControlCtrl, 0)
                        rtnStructure.PppContractAdj = QSSHPNET.COMP3ToVar(sHPInt.PppContractAdj, 9, 2)
                        rtnStructure.PppWorkSched = QSSHPNET.HPStrToVBStr(sHPInt.PppWorkSched)
                        rtnStructure.PppUserField = QSSHPNET.HPStrToVBStr(sHPInt.PppUserField)
                        rtnStructure.PppOvertimeRate1 = QSSHPNET.COMP3ToVar(sHPInt.PppOvertimeRate1, 5, 2)
                        rtnStructure.PppOvertimeRate2 = QSSHPNET.COMP3ToVar(sHPInt.PppOvertimeRate2, 5, 2)
                        rtnStructure.PppActive = QSSHPNET.HPStrToVBStr(sHPInt.PppActive)
                        rtnStructure.PppDisposition = QSSHPNET.HPStrToVBStr(sHPInt.PppDisposition)
                        rtnStructure.PppSui = QSSHPNET.HPStrToVBStr(sHPInt.PppSui)
                        rtnStructure.PppBen = QSSHPNET.HPStrToVBStr(sHPInt.PppBen)
                        rtnStructure.PppFicaGroup = QSSHPNET.HPStrToVBStr(sHPInt.PppFicaGroup)
                        rtnStructure.PppPosFlag = QSSHPNET.HPStrToVBStr(sHPInt.PppPosFlag)
                        rtnStructure.PppOvertimeType = QSSHPNET.HPStrToVBStr(sHPInt.PppOvertimeType)
                        rtnStructure.PppPU = QSSHPNET.HPStrToVBStr(sHPInt.PppPU)
                        rtnStructure.PppSource = QSSHPNET.HPStrToVBStr(sHPInt.PppSource)
                        rtnStructure.PppCopied = QSSHPNET.HPStrToVBStr(sHPInt.PppCopied)
                        rtnStructure.PppRetOverAdj = QSSHPNET.HPStrToVBStr(sHPInt.PppRetOverAdj)
                        rtnStructure.PppPppcalcOverride = QSSHPNET.HPStrToVBStr(sHPInt.PppPppcalcOverride)
                        rtnStructure.PppMf = QSSHPNET.HPStrToVBStr(sHPInt.PppMf)
                        ' The remaining amount fields are four characters wide again, so the
                        ' second argument returns to 5.
                        rtnStructure.PppStateMinSalary = QSSHPNET.COMP3ToVar(sHPInt.PppStateMinSalary, 5, 2)
                        rtnStructure.PppFtdAccruedAmount = QSSHPNET.COMP3ToVar(sHPInt.PppFtdAccruedAmount, 5, 2)
                        rtnStructure.PppFtdEarnedAmount = QSSHPNET.COMP3ToVar(sHPInt.PppFtdEarnedAmount, 5, 2)
                End Select
            Catch ex As Exception
                ' A failing conversion in either branch lands here. The method then throws instead
                ' of returning a partly filled structure.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PAY_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
            ' The structure is returned by value, and StringToObject boxes it as an
            ' IMasterfileRetriever.
            Return rtnStructure
        End Function

        ''' <summary>
        ''' The obj argument is not used. The current instance is serialized through the AsString
        ''' overload that takes a format name.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a newly decoded structure, boxed as IMasterfileRetriever. The instance it is
        ''' called on is not changed, so callers must use the return value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure

#End Region

End Class
