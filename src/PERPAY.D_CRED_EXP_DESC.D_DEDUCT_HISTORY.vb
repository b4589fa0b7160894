' Converts the public fields of a D_DEDUCT_HISTORY record into one of two fixed-width string
' layouts, chosen by a format name: "QDBI", or the HP layout for any other name. Each field is
' padded or blanked to a set width, handed to a QSSHPNET converter, and the result is stored in a
' shared staging structure, sQDBIInt or sHPInt, whose own AsString builds the final text. GetSize
' applies the same format-name test and reports the marshaled size of the matching staging
' structure. Failures in these steps are shown in a message box and then rethrown as
' ApplicationException. D_CRED_EXP_DESC contributes only a private helper that turns a string into
' UTF-16 bytes.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports LorroZo.TELTANORNetBase



Partial Public Class PERPAY

#Region " Datafile Structures "

    Partial Public Structure D_CRED_EXP_DESC
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' UnicodeEncoding with default settings gives little-endian UTF-16 with no byte-order
            ''' mark from GetBytes, so each character becomes two bytes; "AB" yields a 4-byte array.
            ''' A Nothing argument makes GetBytes throw, and that lands in the Catch like any other
            ''' failure.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch libException As Exception
                    ' The message box is shown before the rethrow, so the user sees the error even
                    ' if a caller later handles the ApplicationException. The original exception
                    ' is not attached as InnerException; only its message and stack trace text are
                    ' carried forward.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & libException.Message.ToString & "<stacktrace>" & libException.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_CRED_EXP_DESC.  message>" & libException.Message.ToString & "<stacktrace>" & libException.StackTrace.ToString)
                End Try
            End Function

        End Structure


    End Structure


    Partial Public Structure D_DEDUCT_HISTORY
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are created only by the String constructor. A record made with the
        ''' default structure initializer leaves both as Nothing. AsString never reads or writes
        ''' either of them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' The two layouts encode this field differently. QDBI sends it through InflateString at
        ''' width 3 with "0", while HP uses VBStrToHPStr at width 2.
        ''' </summary>
        Public DuhDiSsn As String
        ''' <summary>
        ''' Only the HP branch writes this value, at width 1. The QDBI layout has no counterpart and
        ''' ignores it.
        ''' </summary>
        Public DuhSsn0 As Integer
        Public DuhSsn As Integer
        Public DuhWrNo As Integer
        ''' <summary>
        ''' If a date field is never assigned, it holds the Date default of 1/1/0001, and that value
        ''' goes to the converters unchanged.
        ''' </summary>
        Public DuhDatePaid As Date
        Public DuhDatePerStart As Date
        Public DuhDatePerEnd As Date
        Public DuhSeq As String
        Public DuhDedSched As String
        Public DuhDedCode As String
        ''' <summary>
        ''' Both layouts pass the same argument pairs to their converters: (5, 2) for every amount
        ''' field and (3, 4) for the two percentage fields. Switching formats changes only which
        ''' converter receives those arguments.
        ''' </summary>
        Public DuhEmpeAmt As Double
        Public DuhEmprAmt As Double
        Public DuhSubj As String
        Public DuhType As String
        Public DuhIdentNo As String
        Public DuhBalAmt As Double
        Public DuhLimitAmt As Double
        Public DuhEmpePct As Double
        Public DuhEmprPct As Double
        Public DuhRule As String
        Public DuhDecBal As String
        Public DuhFlagRfu As String
        Public DuhMinAmount As Double
        Public DuhMaxAmount As Double
        Public DuhPlan As String
        Public DuhRfu As String
        ''' <summary>
        ''' The width differs by layout: 8 characters in QDBI and 4 in HP.
        ''' </summary>
        Public DuhAuditId As String
        Public DuhAuditDate As Date
        Public DuhAuditTime As Integer

        ''' <summary>
        ''' These staging structures are Shared, so every D_DEDUCT_HISTORY instance fills the same
        ''' two values. Each AsString call overwrites what the previous call left and reads the
        ''' result back within the same call. GetSize measures these same instances.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' A Visual Basic Structure cannot declare a parameterless Sub New, so this constructor
        ''' takes an argument that is never read. Its only effect is to create Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The name is trimmed and upper-cased, and then only "QDBI" selects the QDBI size; any
        ''' other string returns the HP size. AsString trims and uppercases its argument the same
        ''' way, so the size matches the layout AsString produces.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim Size As Integer

            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on a structure instance returns the size in bytes of its
                    ' unmanaged, marshaled layout, as set by the structure's field declarations
                    ' and attributes. A type that cannot be marshaled makes SizeOf throw, which
                    ' reaches the Catch below.
                    Size = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch libException As Exception
                    ' This uses the same report-then-rethrow pattern as the other handlers. The
                    ' text names the failing method, so the two branches of GetSize can be told
                    ' apart in the message.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" & libException.Message.ToString & "<stacktrace>" & libException.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" & libException.Message.ToString & "<stacktrace>" & libException.StackTrace.ToString)
                End Try
            Else
                Try
                    Size = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch libException As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" & libException.Message.ToString & "<stacktrace>" & libException.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" & libException.Message.ToString & "<stacktrace>" & libException.StackTrace.ToString)
                End Try
            End If

            ' If either SizeOf call fails, the exception is rethrown and this Return is never
            ' reached, so Size is returned only after a successful measurement.
            Return Size
        End Function

        ''' <summary>
        ''' Copies every field into the staging structure for the chosen layout, in declaration
        ''' order, and then asks that structure for its string form. Nothing in the record itself is
        ''' changed by this call.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim TempString As String

            ' Case and surrounding blanks do not matter: " qdbi " becomes "QDBI" and takes the
            ' first branch. "HP", an empty string or any other text falls to Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' With sQDBIInt writes into the Shared instance, not a copy. The fields
                        ' filled here stay in place until the next QDBI call replaces them.
                        With sQDBIInt
                            '****************************************
                            '* Convert variables of different types
                            '* to a common string format QDBI
                            '* Note that these MUST be in same order
                            '* as structure
                            '****************************************
                            If (DuhDiSsn IsNot Nothing) Then
                                ' This is the only field handled by InflateString rather than
                                ' VBStrToHPStr. A Nothing value is replaced by three spaces before
                                ' the call, so the converter always receives a string.
                                .DuhDiSsn = CType(QSSHPNET.InflateString(DuhDiSsn.PadRight(3), 3, "0", False), Char())
                            Else
                                .DuhDiSsn = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            End If
                            ' The Integer is passed with 9 and 0 to VarToHPUnsignedNum in both
                            ' layouts. Only the HP layout adds the separate DuhSsn0 value in front
                            ' of it.
                            .DuhSsn = CType(QSSHPNET.VarToHPUnsignedNum(DuhSsn, 9, 0), Char())
                            .DuhWrNo = CType(QSSHPNET.VarToHPUnsignedNum(DuhWrNo, 8, 0), Char())
                            ' QDBI dates use VBDateToHPUnsignedNum, while the HP branch uses
                            ' VBDateToCOMP for the same three period dates and for the audit date.
                            .DuhDatePaid = CType(QSSHPNET.VBDateToHPUnsignedNum(DuhDatePaid), Char())
                            .DuhDatePerStart = CType(QSSHPNET.VBDateToHPUnsignedNum(DuhDatePerStart), Char())
                            .DuhDatePerEnd = CType(QSSHPNET.VBDateToHPUnsignedNum(DuhDatePerEnd), Char())
                            ' Every string field follows this pattern. Nothing becomes Space(n);
                            ' otherwise PadRight(n) lengthens a short value, so "A" becomes "A ".
                            ' PadRight never shortens, so a 3-character value such as "ABC" still
                            ' reaches VBStrToHPStr as 3 characters along with the width of 2.
                            If (DuhSeq IsNot Nothing) Then
                                .DuhSeq = CType(QSSHPNET.VBStrToHPStr(DuhSeq.PadRight(2), 2), Char())
                            Else
                                .DuhSeq = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If (DuhDedSched IsNot Nothing) Then
                                .DuhDedSched = CType(QSSHPNET.VBStrToHPStr(DuhDedSched.PadRight(2), 2), Char())
                            Else
                                .DuhDedSched = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If (DuhDedCode IsNot Nothing) Then
                                .DuhDedCode = CType(QSSHPNET.VBStrToHPStr(DuhDedCode.PadRight(4), 4), Char())
                            Else
                                .DuhDedCode = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' Signed amounts go to VarToQDBISignedNum here. The HP branch sends
                            ' the same values to VarToCOMP3 instead.
                            .DuhEmpeAmt = CType(QSSHPNET.VarToQDBISignedNum(DuhEmpeAmt, 5, 2), Char())
                            .DuhEmprAmt = CType(QSSHPNET.VarToQDBISignedNum(DuhEmprAmt, 5, 2), Char())
                            If (DuhSubj IsNot Nothing) Then
                                .DuhSubj = CType(QSSHPNET.VBStrToHPStr(DuhSubj.PadRight(2), 2), Char())
                            Else
                                .DuhSubj = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If (DuhType IsNot Nothing) Then
                                .DuhType = CType(QSSHPNET.VBStrToHPStr(DuhType.PadRight(2), 2), Char())
                            Else
                                .DuhType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If (DuhIdentNo IsNot Nothing) Then
                                .DuhIdentNo = CType(QSSHPNET.VBStrToHPStr(DuhIdentNo.PadRight(4), 4), Char())
                            Else
                                .DuhIdentNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            .DuhBalAmt = CType(QSSHPNET.VarToQDBISignedNum(DuhBalAmt, 5, 2), Char())
                            .DuhLimitAmt = CType(QSSHPNET.VarToQDBISignedNum(DuhLimitAmt, 5, 2), Char())
                            ' The percentage fields use the pair (3, 4), unlike the (5, 2) pair
                            ' that every amount field uses.
                            .DuhEmpePct = CType(QSSHPNET.VarToQDBISignedNum(DuhEmpePct, 3, 4), Char())
                            .DuhEmprPct = CType(QSSHPNET.VarToQDBISignedNum(DuhEmprPct, 3, 4), Char())
                            If (DuhRule IsNot Nothing) Then
                                .DuhRule = CType(QSSHPNET.VBStrToHPStr(DuhRule.PadRight(2), 2), Char())
                            Else
                                .DuhRule = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If (DuhDecBal IsNot Nothing) Then
                                .DuhDecBal = CType(QSSHPNET.VBStrToHPStr(DuhDecBal.PadRight(1), 1), Char())
                            Else
                                .DuhDecBal = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If (DuhFlagRfu IsNot Nothing) Then
                                .DuhFlagRfu = CType(QSSHPNET.VBStrToHPStr(DuhFlagRfu.PadRight(1), 1), Char())
                            Else
                                .DuhFlagRfu = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            .DuhMinAmount = CType(QSSHPNET.VarToQDBISignedNum(DuhMinAmount, 5, 2), Char())
                            .DuhMaxAmount = CType(QSSHPNET.VarToQDBISignedNum(DuhMaxAmount, 5, 2), Char())
                            If (DuhPlan IsNot Nothing) Then
                                .DuhPlan = CType(QSSHPNET.VBStrToHPStr(DuhPlan.PadRight(4), 4), Char())
                            Else
                                .DuhPlan = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If (DuhRfu IsNot Nothing) Then
                                ' DuhRfu is the widest field in both layouts, at 46 characters. A
                                ' Nothing value becomes 46 spaces.
                                .DuhRfu = CType(QSSHPNET.VBStrToHPStr(DuhRfu.PadRight(46), 46), Char())
                            Else
                                .DuhRfu = CType(QSSHPNET.VBStrToHPStr(Space(46), 46), Char())
                            End If
                            If (DuhAuditId IsNot Nothing) Then
                                ' QDBI allows 8 characters here. The HP branch pads this field
                                ' only to 4.
                                .DuhAuditId = CType(QSSHPNET.VBStrToHPStr(DuhAuditId.PadRight(8), 8), Char())
                            Else
                                .DuhAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            .DuhAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(DuhAuditDate), Char())
                            ' The audit time goes to VarToHPUnsignedNum with (8, 0) in QDBI. The
                            ' HP branch passes the same pair to VarToCOMP.
                            .DuhAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(DuhAuditTime, 8, 0), Char())
                            ' This reads the structure's own AsString right after all fields above
                            ' are set, so the text reflects this record's values.
                            TempString = sQDBIInt.AsString
                        End With
                    Catch libException As Exception
                        ' Any converter failure in this branch ends here. The caller gets an
                        ' ApplicationException instead of a string.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" & libException.Message.ToString & "<stacktrace>" & libException.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" & libException.Message.ToString & "<stacktrace>" & libException.StackTrace.ToString)
                    End Try
                ' Any format name that is not "QDBI" after trimming and upper-casing reaches this
                ' HP layout. No name is rejected.
                Case Else
                    Try
                        With sHPInt
                            If (DuhDiSsn IsNot Nothing) Then
                                ' Here DuhDiSsn is a plain 2-character string, unlike the
                                ' 3-character InflateString field in QDBI.
                                .DuhDiSsn = CType(QSSHPNET.VBStrToHPStr(DuhDiSsn.PadRight(2), 2), Char())
                            Else
                                .DuhDiSsn = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' DuhSsn0 is passed with 1 and 0. This is its only use, so its value
                            ' affects HP output only.
                            .DuhSsn0 = CType(QSSHPNET.VarToHPUnsignedNum(DuhSsn0, 1, 0), Char())
                            .DuhSsn = CType(QSSHPNET.VarToHPUnsignedNum(DuhSsn, 9, 0), Char())
                            .DuhWrNo = CType(QSSHPNET.VarToHPUnsignedNum(DuhWrNo, 8, 0), Char())
                            ' The same Date values go to VBDateToCOMP here, where QDBI uses
                            ' VBDateToHPUnsignedNum.
                            .DuhDatePaid = CType(QSSHPNET.VBDateToCOMP(DuhDatePaid), Char())
                            .DuhDatePerStart = CType(QSSHPNET.VBDateToCOMP(DuhDatePerStart), Char())
                            .DuhDatePerEnd = CType(QSSHPNET.VBDateToCOMP(DuhDatePerEnd), Char())
                            If (DuhSeq IsNot Nothing) Then
                                .DuhSeq = CType(QSSHPNET.VBStrToHPStr(DuhSeq.PadRight(2), 2), Char())
                            Else
                                .DuhSeq = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If (DuhDedSched IsNot Nothing) Then
                                .DuhDedSched = CType(QSSHPNET.VBStrToHPStr(DuhDedSched.PadRight(2), 2), Char())
                            Else
                                .DuhDedSched = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If (DuhDedCode IsNot Nothing) Then
                                .DuhDedCode = CType(QSSHPNET.VBStrToHPStr(DuhDedCode.PadRight(4), 4), Char())
                            Else
                                .DuhDedCode = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' HP amounts go to VarToCOMP3 with the same (5, 2) pair that QDBI
                            ' passes to VarToQDBISignedNum.
                            .DuhEmpeAmt = CType(QSSHPNET.VarToCOMP3(DuhEmpeAmt, 5, 2), Char())
                            .DuhEmprAmt = CType(QSSHPNET.VarToCOMP3(DuhEmprAmt, 5, 2), Char())
                            If (DuhSubj IsNot Nothing) Then
                                .DuhSubj = CType(QSSHPNET.VBStrToHPStr(DuhSubj.PadRight(2), 2), Char())
                            Else
                                .DuhSubj = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If (DuhType IsNot Nothing) Then
                                .DuhType = CType(QSSHPNET.VBStrToHPStr(DuhType.PadRight(2), 2), Char())
                            Else
                                .DuhType = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If (DuhIdentNo IsNot Nothing) Then
                                .DuhIdentNo = CType(QSSHPNET.VBStrToHPStr(DuhIdentNo.PadRight(4), 4), Char())
                            Else
                                .DuhIdentNo = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            .DuhBalAmt = CType(QSSHPNET.VarToCOMP3(DuhBalAmt, 5, 2), Char())
                            .DuhLimitAmt = CType(QSSHPNET.VarToCOMP3(DuhLimitAmt, 5, 2), Char())
                            .DuhEmpePct = CType(QSSHPNET.VarToCOMP3(DuhEmpePct, 3, 4), Char())
                            .DuhEmprPct = CType(QSSHPNET.VarToCOMP3(DuhEmprPct, 3, 4), Char())
                            If (DuhRule IsNot Nothing) Then
                                .DuhRule = CType(QSSHPNET.VBStrToHPStr(DuhRule.PadRight(2), 2), Char())
                            Else
                                .DuhRule = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If (DuhDecBal IsNot Nothing) Then
                                .DuhDecBal = CType(QSSHPNET.VBStrToHPStr(DuhDecBal.PadRight(1), 1), Char())
                            Else
                                .DuhDecBal = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If (DuhFlagRfu IsNot Nothing) Then
                                .DuhFlagRfu = CType(QSSHPNET.VBStrToHPStr(DuhFlagRfu.PadRight(1), 1), Char())
                            Else
                                .DuhFlagRfu = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            .DuhMinAmount = CType(QSSHPNET.VarToCOMP3(DuhMinAmount, 5, 2), Char())
                            .DuhMaxAmount = CType(QSSHPNET.VarToCOMP3(DuhMaxAmount, 5, 2), Char())
                            If (DuhPlan IsNot Nothing) Then
                                .DuhPlan = CType(QSSHPNET.VBStrToHPStr(DuhPlan.PadRight(4), 4), Char())
                            Else
                                .DuhPlan = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If (DuhRfu IsNot Nothing) Then
                                .DuhRfu = CType(QSSHPNET.VBStrToHPStr(DuhRfu.PadRight(46), 46), Char())
                            Else
                                .DuhRfu = CType(QSSHPNET.VBStrToHPStr(Space(46), 46), Char())
                            End If
                            If (DuhAuditId IsNot Nothing) Then
                                ' The width here is 4, half the QDBI width. A 6-character audit id
                                ' is padded to 8 in QDBI but reaches this call still 6 characters
                                ' long.
                                .DuhAuditId = CType(QSSHPNET.VBStrToHPStr(DuhAuditId.PadRight(4), 4), Char())
                            Else
                                .DuhAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            .DuhAuditDate = CType(QSSHPNET.VBDateToCOMP(DuhAuditDate), Char())
                            ' The audit time goes to VarToCOMP, not VarToCOMP3 as the amounts do,
                            ' again with the pair (8, 0).
                            .DuhAuditTime = CType(QSSHPNET.VarToCOMP(DuhAuditTime, 8, 0), Char())
                            TempString = sHPInt.AsString
                        End With
                    Catch libException As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" & libException.Message.ToString & "<stacktrace>" & libException.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_DEDUCT_HISTORY.  message>" & libException.Message.ToString & "<stacktrace>" & libException.StackTrace.ToString)
                    End Try
            End Select

            ' Both Catch blocks rethrow, so TempString is always assigned by one of the two
            ' branches before this Return runs.
            Return TempString

        End Function

    End Structure


#End Region


End Class
