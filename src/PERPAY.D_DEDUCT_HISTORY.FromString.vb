' Converts one deduction-history record between a fixed-width character string and the
' D_DEDUCT_HISTORY structure, using one of two record layouts picked by a format name: "QDBI"
' selects QDBIStruct and every other name selects HPStruct. FromString first marshals the raw
' string onto the chosen layout, keeping it in sQDBIInt or sHPInt, and then turns each fixed-width
' field into a typed member through QSSHPNET helpers. Each layout maps a string onto its fields,
' and back again in AsString, by copying through unmanaged memory with Marshal, so field order and
' SizeConst widths fix every character position. The IMasterfileRetriever members route through
' FromString and AsString, and each catch block here shows a message box and then rethrows as an
' ApplicationException naming the method.
Partial Public Class PERPAY
    Partial Structure D_DEDUCT_HISTORY
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds a new D_DEDUCT_HISTORY from a raw record in two stages: the string is first split
        ''' into fixed-width character fields by the layout structure's own FromString, then each
        ''' field is converted to its typed member. Both branches assign the same members in the
        ''' same order, apart from DuhSsn0, so a new member must be added to both branches.
        ''' </summary>
        Public Overloads Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_DEDUCT_HISTORY
            Try
                '---------------------------------------------
                'Return a D_DEDUCT_HISTORY Structure
                'filled in with the data from the given string
                '---------------------------------------------
                Dim obj As New D_DEDUCT_HISTORY(Nothing)
                ' Upper-casing and trimming make the match ignore case and surrounding blanks, so
                ' " qdbi " picks the QDBI branch; any other value, including an unknown name,
                ' falls through to the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is kept in sQDBIInt rather than in a local, so it
                        ' still holds this record's raw fields after the call returns and is
                        ' replaced by the next QDBI parse.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The QDBI field is 3 characters wide, unlike the 2-character HP field, so
                        ' it goes through DeflateString with 2 and "0" here, while the HP branch
                        ' reads its field directly with HPStrToVBStr.
                        obj.DuhDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(sQDBIInt.DuhDiSsn, 2, "0", True)
                        ' CInt raises an overflow error if the converted number exceeds the
                        ' Integer range; a 9-character field reaches at most 999,999,999, which
                        ' fits below 2,147,483,647, and any such error is caught below.
                        obj.DuhSsn = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.DuhSsn, 0))
                        obj.DuhWrNo = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.DuhWrNo, 0))
                        ' QDBI dates are 8-character fields read with HPUnsignedNumToVBDate,
                        ' whereas the HP branch reads 4-character dates with COMPToVBDate, so the
                        ' date helper must match the layout being parsed.
                        obj.DuhDatePaid = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DuhDatePaid)
                        obj.DuhDatePerStart = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DuhDatePerStart)
                        obj.DuhDatePerEnd = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DuhDatePerEnd)
                        obj.DuhSeq = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DuhSeq)
                        obj.DuhDedSched = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DuhDedSched)
                        obj.DuhDedCode = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DuhDedCode)
                        ' Money fields pass 2 to QDBISignedNumToVar and the two percentage fields
                        ' pass 4, so when a field changes kind this argument has to change with
                        ' it.
                        obj.DuhEmpeAmt = Convert.ToDouble(LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.DuhEmpeAmt, 2))
                        obj.DuhEmprAmt = Convert.ToDouble(LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.DuhEmprAmt, 2))
                        obj.DuhSubj = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DuhSubj)
                        obj.DuhType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DuhType)
                        obj.DuhIdentNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DuhIdentNo)
                        obj.DuhBalAmt = Convert.ToDouble(LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.DuhBalAmt, 2))
                        obj.DuhLimitAmt = Convert.ToDouble(LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.DuhLimitAmt, 2))
                        ' Percentages use 4 as the helper argument, where the amount fields above
                        ' and below use 2.
                        obj.DuhEmpePct = Convert.ToDouble(LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.DuhEmpePct, 4))
                        obj.DuhEmprPct = Convert.ToDouble(LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.DuhEmprPct, 4))
                        obj.DuhRule = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DuhRule)
                        obj.DuhDecBal = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DuhDecBal)
                        obj.DuhFlagRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DuhFlagRfu)
                        obj.DuhMinAmount = Convert.ToDouble(LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.DuhMinAmount, 2))
                        obj.DuhMaxAmount = Convert.ToDouble(LorroZo.TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(sQDBIInt.DuhMaxAmount, 2))
                        obj.DuhPlan = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DuhPlan)
                        obj.DuhRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DuhRfu)
                        obj.DuhAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sQDBIInt.DuhAuditId)
                        obj.DuhAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DuhAuditDate)
                        ' The audit time is read as an unsigned number and truncated to Integer,
                        ' unlike the audit date just above, which becomes a date.
                        obj.DuhAuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.DuhAuditTime, 0))
                    ' DuhSsn0 is set only in this branch; in the QDBI branch it keeps whatever the
                    ' constructor gave it, because QDBIStruct has no matching field.
                    Case Else
                        ' As in the QDBI branch, the parsed fields stay in sHPInt after the call
                        ' and are overwritten by the next HP parse.
                        sHPInt = sHPInt.FromString(str)
                        obj.DuhDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DuhDiSsn)
                        obj.DuhSsn0 = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.DuhSsn0, 0))
                        obj.DuhSsn = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.DuhSsn, 0))
                        obj.DuhWrNo = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(sHPInt.DuhWrNo, 0))
                        ' HP dates are 4-character fields turned into dates by COMPToVBDate; the
                        ' same helper is used for the audit date further down.
                        obj.DuhDatePaid = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.DuhDatePaid)
                        obj.DuhDatePerStart = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.DuhDatePerStart)
                        obj.DuhDatePerEnd = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.DuhDatePerEnd)
                        obj.DuhSeq = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DuhSeq)
                        obj.DuhDedSched = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DuhDedSched)
                        obj.DuhDedCode = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DuhDedCode)
                        ' Amount fields pass 5 and 2 to COMP3ToVar, while the two percentage
                        ' fields below pass 3 and 4, so these arguments must follow the field
                        ' kind.
                        obj.DuhEmpeAmt = CDbl(LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.DuhEmpeAmt, 5, 2))
                        obj.DuhEmprAmt = CDbl(LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.DuhEmprAmt, 5, 2))
                        obj.DuhSubj = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DuhSubj)
                        obj.DuhType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DuhType)
                        obj.DuhIdentNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DuhIdentNo)
                        obj.DuhBalAmt = CDbl(LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.DuhBalAmt, 5, 2))
                        obj.DuhLimitAmt = CDbl(LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.DuhLimitAmt, 5, 2))
                        ' The percentage fields differ from the amounts only in the arguments
                        ' passed to COMP3ToVar.
                        obj.DuhEmpePct = CDbl(LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.DuhEmpePct, 3, 4))
                        obj.DuhEmprPct = CDbl(LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.DuhEmprPct, 3, 4))
                        obj.DuhRule = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DuhRule)
                        obj.DuhDecBal = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DuhDecBal)
                        obj.DuhFlagRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DuhFlagRfu)
                        obj.DuhMinAmount = CDbl(LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.DuhMinAmount, 5, 2))
                        obj.DuhMaxAmount = CDbl(LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(sHPInt.DuhMaxAmount, 5, 2))
                        obj.DuhPlan = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DuhPlan)
                        obj.DuhRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DuhRfu)
                        obj.DuhAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(sHPInt.DuhAuditId)
                        obj.DuhAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(sHPInt.DuhAuditDate)
                        ' The audit time uses COMPToVar with 0 here, where the QDBI branch used
                        ' HPUnsignedNumToVar.
                        obj.DuhAuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(sHPInt.DuhAuditTime, 0))
                End Select
                ' The structure is returned by value, so later changes to the result do not touch
                ' sQDBIInt or sHPInt.
                Return obj
            Catch ex As Exception
                ' The modal message box blocks until it is dismissed before the error goes on to
                ' the caller, so callers running without a user interface still stop here.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" _
                           & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The original exception's message and stack trace survive only as text in the new
                ' ApplicationException's message.
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" _
                                           & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serializes this instance through its AsString with the same format name, so reading and
        ''' writing a record are chosen by the one format string.
        ''' </summary>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the result of FromString typed as the interface; the structure is boxed on the
        ''' way out, so the caller holds a copy.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

#Region "AsString Methods"
        '==================================
        ' <AsString> = LL formatted string
        '==================================
        '---------------------------------------
        'Private function (structure) as a string
        '---------------------------------------
        Private Structure HPStruct
            ''' <summary>
            ''' The fields are laid out in declaration order with the SizeConst widths, so each one
            ''' owns a fixed slice of the record: DuhDiSsn takes positions 0–1, DuhSsn0 position 2,
            ''' DuhSsn 3–11, DuhWrNo 12–19 and DuhDatePaid 20–23. Resizing or reordering any field
            ''' shifts every later field, and the declared widths here add up to 146 characters.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DuhDiSsn() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DuhSsn0() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DuhSsn() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DuhWrNo() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhDatePaid() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhDatePerStart() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhDatePerEnd() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DuhSeq() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DuhDedSched() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhDedCode() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhEmpeAmt() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhEmprAmt() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DuhSubj() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DuhType() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhIdentNo() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhBalAmt() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhLimitAmt() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhEmpePct() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhEmprPct() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DuhRule() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DuhDecBal() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DuhFlagRfu() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhMinAmount() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhMaxAmount() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhPlan() As Char
            ''' <summary>
            ''' The 46-character DuhRfu is the widest field; with the widths above it spans
            ''' positions 88–133, leaving 134–145 for the three audit fields.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=46)> Friend DuhRfu() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhAuditId() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhAuditTime() As Char

            ''' <summary>
            ''' Copies the structure into unmanaged memory sized by Marshal.SizeOf, copies those
            ''' bytes into a managed array and turns each byte into one character, so the resulting
            ''' string is as long as the marshaled layout.
            ''' </summary>
            Friend Function AsString() As String
                '--------------------------------------------
                'Return the structure/class as a string
                '<AsString> = C formatted string
                '--------------------------------------------
                Try
                    Dim mySize As Integer
                    mySize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim myOutput(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The block is allocated before the inner Try so that the Finally below frees
                    ' it on every path, including when StructureToPtr or Copy throws.
                    Dim iptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mySize)
                    Try
                        ' Passing True asks StructureToPtr to release any structure data already
                        ' held at the target before writing.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, iptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(iptr, myOutput, 0, mySize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(iptr)
                    End Try
                    ' The fully qualified name reaches this same structure's shared
                    ' ByteArrayToString.
                    Return (LorroZo.Databases.PERPAY.D_DEDUCT_HISTORY.HPStruct.ByteArrayToString(myOutput))
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" _
                               & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" _
                                           & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Fills a new HPStruct from a raw record string; Me supplies only the layout size and
            ''' type, and none of its field values reach the result.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As D_DEDUCT_HISTORY.HPStruct
                Try
                    '---------------------------------------------
                    'Return an HPStruct Structure
                    'filled in with the data from the given string
                    '---------------------------------------------
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PadRight extends a short string with spaces up to the layout size, so a
                    ' 100-character record fills its first 100 positions and the remaining fields
                    ' read as blanks; a longer string is not cut, and only the first size bytes
                    ' are read into the structure.
                    Dim pStr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure copies the ANSI bytes field by field into a fresh structure,
                    ' so the result no longer depends on the unmanaged block freed next.
                    Dim obj As D_DEDUCT_HISTORY.HPStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(pStr, Me.GetType()), D_DEDUCT_HISTORY.HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pStr)
                    Return obj
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" _
                               & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" _
                                           & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts marshaled bytes to a string by appending Chr of each byte in order, so the
            ''' string has exactly one character per byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The width is taken from sHPInt's layout and is used only to build the
                    ' all-space string for a Nothing input.
                    Dim l As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields a string of spaces as wide as the HP layout, so
                    ' callers always get a record-width string instead of Nothing.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), l)
                    End If
                    Dim _encoding As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        _encoding.Append(Chr(b))
                    Next
                    Return _encoding.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" _
                               & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" _
                                           & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses UnicodeEncoding, which produces two bytes per character, so "AB" becomes four
            ''' bytes; this differs from ByteArrayToString, which maps one byte to one character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim _encoding As New System.Text.UnicodeEncoding
                    Return _encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" _
                               & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" _
                                           & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The QDBI layout is wider than the HP one: DuhDiSsn takes 3 characters, there is no
            ''' DuhSsn0, and dates, amounts, percentages and audit fields take 8 characters each.
            ''' DuhSsn still lands on positions 3–11 and DuhWrNo on 12–19, but DuhDatePaid moves to
            ''' 20–27, and the widths listed here total 202 characters.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DuhDiSsn() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend DuhSsn() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DuhWrNo() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DuhDatePaid() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DuhDatePerStart() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DuhDatePerEnd() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DuhSeq() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DuhDedSched() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhDedCode() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DuhEmpeAmt() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DuhEmprAmt() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DuhSubj() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DuhType() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhIdentNo() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DuhBalAmt() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DuhLimitAmt() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DuhEmpePct() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DuhEmprPct() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DuhRule() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DuhDecBal() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend DuhFlagRfu() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DuhMinAmount() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DuhMaxAmount() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DuhPlan() As Char
            ''' <summary>
            ''' DuhRfu keeps the same 46-character width as in HPStruct, but with the wider fields
            ''' before it, it starts at position 132 instead of 88.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=46)> Friend DuhRfu() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DuhAuditId() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DuhAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DuhAuditTime() As Char

            ''' <summary>
            ''' Follows the same marshal, copy and free sequence as HPStruct.AsString, but its size
            ''' comes from this QDBI layout, so the output string is as wide as the QDBI fields.
            ''' </summary>
            Friend Function AsString() As String
                '--------------------------------------------
                'Return the structure/class as a string
                '<AsString> = C formatted string
                '--------------------------------------------
                Try
                    Dim mySize As Integer
                    mySize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim myOutput(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim iptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mySize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, iptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(iptr, myOutput, 0, mySize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(iptr)
                    End Try
                    Return (ByteArrayToString(myOutput))
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" _
                               & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" _
                                           & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses a raw QDBI record the same way HPStruct.FromString does, padding to this
            ''' layout's size, so a record shorter than the QDBI width reads its trailing fields as
            ''' spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                '---------------------------------------------
                'Fill the structure/class from a string.
                '---------------------------------------------
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Padding uses this structure's size, not the HP size, so a string sized for
                    ' the HP layout comes out with blank trailing QDBI fields.
                    Dim p As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Me is used only for its type, so the returned structure holds only what was
                    ' read from the string.
                    Dim obj As QDBIStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(p, Me.GetType()), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(p)
                    Return obj
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" _
                               & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" _
                                           & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
#End Region

        '=====================
        ' <FromString>(<Type>)
        '=====================
    End Structure
End Class
