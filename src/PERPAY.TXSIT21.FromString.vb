Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY
    Partial Structure TXSIT21
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Used only to name the class in the error text.
        ''' </summary>
        Const ProgramName As String = "PERPAY"

        ''' <summary>
        ''' Builds a new TXSIT21 from one stored record in QDBI or HP layout. The value this is
        ''' called on is left unchanged, and any conversion error is shown and then raised again.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As TXSIT21
            Try
                ' The indexed writes below need the four arrays to be allocated. A default TXSIT21
                ' leaves them Nothing, and the first write would then end up in the Catch.
                Dim item As New TXSIT21(Nothing)
                ' Matching ignores case and surrounding spaces. Every value other than QDBI falls
                ' through to the HP layout, so an unknown format name is never rejected.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record is stored back into the shared buffer and read through
                        ' With. The converted values go only into item.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            item.Txsit21EffDate = QSSHPNET.HPUnsignedNumToVBDate(.Txsit21EffDate)
                            item.Txsit21AuditDate = QSSHPNET.HPUnsignedNumToVBDate(.Txsit21AuditDate)
                            item.Txsit21AuditId = QSSHPNET.HPStrToVBStr(.Txsit21AuditId)
                            item.Txsit21Comment = QSSHPNET.HPStrToVBStr(.Txsit21Comment)
                            ' Rates use scale 4 here and in the HP branch. Exemption and deduction
                            ' limits use 2, and only the money fields are read as signed.
                            item.Txsit21SupRate = QSSHPNET.HPUnsignedNumToVar(.Txsit21SupRate, 4)
                            item.Txsit21Exemption = QSSHPNET.QDBISignedNumToVar(.Txsit21Exemption, 2)
                            item.Txsit21DeductRate = QSSHPNET.HPUnsignedNumToVar(.Txsit21DeductRate, 4)
                            item.Txsit21DeductMin = QSSHPNET.QDBISignedNumToVar(.Txsit21DeductMin, 2)
                            item.Txsit21DeductMax = QSSHPNET.QDBISignedNumToVar(.Txsit21DeductMax, 2)
                            item.Txsit21Over(0) = QSSHPNET.QDBISignedNumToVar(.Txsit21Over_1, 2) 'parse numeric array QDBI e
                            item.Txsit21Over(1) = QSSHPNET.QDBISignedNumToVar(.Txsit21Over_2, 2) 'parse numeric array QDBI e
                            item.Txsit21Over(2) = QSSHPNET.QDBISignedNumToVar(.Txsit21Over_3, 2) 'parse numeric array QDBI e
                            item.Txsit21Over(3) = QSSHPNET.QDBISignedNumToVar(.Txsit21Over_4, 2) 'parse numeric array QDBI e
                            item.Txsit21Over(4) = QSSHPNET.QDBISignedNumToVar(.Txsit21Over_5, 2) 'parse numeric array QDBI e
                            item.Txsit21Over(5) = QSSHPNET.QDBISignedNumToVar(.Txsit21Over_6, 2) 'parse numeric array QDBI e
                            item.Txsit21Over(6) = QSSHPNET.QDBISignedNumToVar(.Txsit21Over_7, 2) 'parse numeric array QDBI e
                            item.Txsit21Over(7) = QSSHPNET.QDBISignedNumToVar(.Txsit21Over_8, 2) 'parse numeric array QDBI e
                            item.Txsit21Over(8) = QSSHPNET.QDBISignedNumToVar(.Txsit21Over_9, 2) 'parse numeric array QDBI e
                            item.Txsit21Over(9) = QSSHPNET.QDBISignedNumToVar(.Txsit21Over_10, 2) 'parse numeric array QDBI e
                            item.Txsit21NotOver(0) = QSSHPNET.QDBISignedNumToVar(.Txsit21NotOver_1, 2) 'parse numeric array QDBI e
                            item.Txsit21NotOver(1) = QSSHPNET.QDBISignedNumToVar(.Txsit21NotOver_2, 2) 'parse numeric array QDBI e
                            item.Txsit21NotOver(2) = QSSHPNET.QDBISignedNumToVar(.Txsit21NotOver_3, 2) 'parse numeric array QDBI e
                            item.Txsit21NotOver(3) = QSSHPNET.QDBISignedNumToVar(.Txsit21NotOver_4, 2) 'parse numeric array QDBI e
                            item.Txsit21NotOver(4) = QSSHPNET.QDBISignedNumToVar(.Txsit21NotOver_5, 2) 'parse numeric array QDBI e
                            item.Txsit21NotOver(5) = QSSHPNET.QDBISignedNumToVar(.Txsit21NotOver_6, 2) 'parse numeric array QDBI e
                            item.Txsit21NotOver(6) = QSSHPNET.QDBISignedNumToVar(.Txsit21NotOver_7, 2) 'parse numeric array QDBI e
                            item.Txsit21NotOver(7) = QSSHPNET.QDBISignedNumToVar(.Txsit21NotOver_8, 2) 'parse numeric array QDBI e
                            item.Txsit21NotOver(8) = QSSHPNET.QDBISignedNumToVar(.Txsit21NotOver_9, 2) 'parse numeric array QDBI e
                            item.Txsit21NotOver(9) = QSSHPNET.QDBISignedNumToVar(.Txsit21NotOver_10, 2) 'parse numeric array QDBI e
                            item.Txsit21TaxBase(0) = QSSHPNET.QDBISignedNumToVar(.Txsit21TaxBase_1, 2) 'parse numeric array QDBI e
                            item.Txsit21TaxBase(1) = QSSHPNET.QDBISignedNumToVar(.Txsit21TaxBase_2, 2) 'parse numeric array QDBI e
                            item.Txsit21TaxBase(2) = QSSHPNET.QDBISignedNumToVar(.Txsit21TaxBase_3, 2) 'parse numeric array QDBI e
                            item.Txsit21TaxBase(3) = QSSHPNET.QDBISignedNumToVar(.Txsit21TaxBase_4, 2) 'parse numeric array QDBI e
                            item.Txsit21TaxBase(4) = QSSHPNET.QDBISignedNumToVar(.Txsit21TaxBase_5, 2) 'parse numeric array QDBI e
                            item.Txsit21TaxBase(5) = QSSHPNET.QDBISignedNumToVar(.Txsit21TaxBase_6, 2) 'parse numeric array QDBI e
                            item.Txsit21TaxBase(6) = QSSHPNET.QDBISignedNumToVar(.Txsit21TaxBase_7, 2) 'parse numeric array QDBI e
                            item.Txsit21TaxBase(7) = QSSHPNET.QDBISignedNumToVar(.Txsit21TaxBase_8, 2) 'parse numeric array QDBI e
                            item.Txsit21TaxBase(8) = QSSHPNET.QDBISignedNumToVar(.Txsit21TaxBase_9, 2) 'parse numeric array QDBI e
                            item.Txsit21TaxBase(9) = QSSHPNET.QDBISignedNumToVar(.Txsit21TaxBase_10, 2) 'parse numeric array QDBI e
                            ' Tax percentages use scale 6 in both layouts, while the bracket money
                            ' fields use 2, so keep each pair of branches in step when a scale
                            ' changes.
                            item.Txsit21TaxPct(0) = QSSHPNET.HPUnsignedNumToVar(.Txsit21TaxPct_1, 6) 'parse numeric array QDBI d
                            item.Txsit21TaxPct(1) = QSSHPNET.HPUnsignedNumToVar(.Txsit21TaxPct_2, 6) 'parse numeric array QDBI d
                            item.Txsit21TaxPct(2) = QSSHPNET.HPUnsignedNumToVar(.Txsit21TaxPct_3, 6) 'parse numeric array QDBI d
                            item.Txsit21TaxPct(3) = QSSHPNET.HPUnsignedNumToVar(.Txsit21TaxPct_4, 6) 'parse numeric array QDBI d
                            item.Txsit21TaxPct(4) = QSSHPNET.HPUnsignedNumToVar(.Txsit21TaxPct_5, 6) 'parse numeric array QDBI d
                            item.Txsit21TaxPct(5) = QSSHPNET.HPUnsignedNumToVar(.Txsit21TaxPct_6, 6) 'parse numeric array QDBI d
                            item.Txsit21TaxPct(6) = QSSHPNET.HPUnsignedNumToVar(.Txsit21TaxPct_7, 6) 'parse numeric array QDBI d
                            item.Txsit21TaxPct(7) = QSSHPNET.HPUnsignedNumToVar(.Txsit21TaxPct_8, 6) 'parse numeric array QDBI d
                            item.Txsit21TaxPct(8) = QSSHPNET.HPUnsignedNumToVar(.Txsit21TaxPct_9, 6) 'parse numeric array QDBI d
                            item.Txsit21TaxPct(9) = QSSHPNET.HPUnsignedNumToVar(.Txsit21TaxPct_10, 6) 'parse numeric array QDBI d
                        End With
                        Return item
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            ' HP dates go through COMPToVBDate, whereas QDBI dates are unsigned
                            ' numbers, so the date converters cannot be swapped between branches.
                            item.Txsit21EffDate = QSSHPNET.COMPToVBDate(.Txsit21EffDate)
                            item.Txsit21AuditDate = QSSHPNET.COMPToVBDate(.Txsit21AuditDate)
                            item.Txsit21AuditId = QSSHPNET.HPStrToVBStr(.Txsit21AuditId)
                            item.Txsit21Comment = QSSHPNET.HPStrToVBStr(.Txsit21Comment)
                            item.Txsit21SupRate = QSSHPNET.COMPToVar(.Txsit21SupRate, 4)
                            item.Txsit21Exemption = QSSHPNET.COMP3ToVar(.Txsit21Exemption, 5, 2)
                            item.Txsit21DeductRate = QSSHPNET.COMPToVar(.Txsit21DeductRate, 4)
                            item.Txsit21DeductMin = QSSHPNET.COMP3ToVar(.Txsit21DeductMin, 5, 2)
                            item.Txsit21DeductMax = QSSHPNET.COMP3ToVar(.Txsit21DeductMax, 5, 2)
                            ' The first argument is 6 for Over and NotOver but 5 for TaxBase,
                            ' Exemption and the deduction limits. Each value must match its
                            ' field's HP layout.
                            item.Txsit21Over(0) = QSSHPNET.COMP3ToVar(.Txsit21Over_1, 6, 2) 'parse numeric array HP e
                            item.Txsit21Over(1) = QSSHPNET.COMP3ToVar(.Txsit21Over_2, 6, 2) 'parse numeric array HP e
                            item.Txsit21Over(2) = QSSHPNET.COMP3ToVar(.Txsit21Over_3, 6, 2) 'parse numeric array HP e
                            item.Txsit21Over(3) = QSSHPNET.COMP3ToVar(.Txsit21Over_4, 6, 2) 'parse numeric array HP e
                            item.Txsit21Over(4) = QSSHPNET.COMP3ToVar(.Txsit21Over_5, 6, 2) 'parse numeric array HP e
                            item.Txsit21Over(5) = QSSHPNET.COMP3ToVar(.Txsit21Over_6, 6, 2) 'parse numeric array HP e
                            item.Txsit21Over(6) = QSSHPNET.COMP3ToVar(.Txsit21Over_7, 6, 2) 'parse numeric array HP e
                            item.Txsit21Over(7) = QSSHPNET.COMP3ToVar(.Txsit21Over_8, 6, 2) 'parse numeric array HP e
                            item.Txsit21Over(8) = QSSHPNET.COMP3ToVar(.Txsit21Over_9, 6, 2) 'parse numeric array HP e
                            item.Txsit21Over(9) = QSSHPNET.COMP3ToVar(.Txsit21Over_10, 6, 2) 'parse numeric array HP e
                            item.Txsit21NotOver(0) = QSSHPNET.COMP3ToVar(.Txsit21NotOver_1, 6, 2) 'parse numeric array HP e
                            item.Txsit21NotOver(1) = QSSHPNET.COMP3ToVar(.Txsit21NotOver_2, 6, 2) 'parse numeric array HP e
                            item.Txsit21NotOver(2) = QSSHPNET.COMP3ToVar(.Txsit21NotOver_3, 6, 2) 'parse numeric array HP e
                            item.Txsit21NotOver(3) = QSSHPNET.COMP3ToVar(.Txsit21NotOver_4, 6, 2) 'parse numeric array HP e
                            item.Txsit21NotOver(4) = QSSHPNET.COMP3ToVar(.Txsit21NotOver_5, 6, 2) 'parse numeric array HP e
                            item.Txsit21NotOver(5) = QSSHPNET.COMP3ToVar(.Txsit21NotOver_6, 6, 2) 'parse numeric array HP e
                            item.Txsit21NotOver(6) = QSSHPNET.COMP3ToVar(.Txsit21NotOver_7, 6, 2) 'parse numeric array HP e
                            item.Txsit21NotOver(7) = QSSHPNET.COMP3ToVar(.Txsit21NotOver_8, 6, 2) 'parse numeric array HP e
                            item.Txsit21NotOver(8) = QSSHPNET.COMP3ToVar(.Txsit21NotOver_9, 6, 2) 'parse numeric array HP e
                            item.Txsit21NotOver(9) = QSSHPNET.COMP3ToVar(.Txsit21NotOver_10, 6, 2) 'parse numeric array HP e
                            item.Txsit21TaxBase(0) = QSSHPNET.COMP3ToVar(.Txsit21TaxBase_1, 5, 2) 'parse numeric array HP e
                            item.Txsit21TaxBase(1) = QSSHPNET.COMP3ToVar(.Txsit21TaxBase_2, 5, 2) 'parse numeric array HP e
                            item.Txsit21TaxBase(2) = QSSHPNET.COMP3ToVar(.Txsit21TaxBase_3, 5, 2) 'parse numeric array HP e
                            item.Txsit21TaxBase(3) = QSSHPNET.COMP3ToVar(.Txsit21TaxBase_4, 5, 2) 'parse numeric array HP e
                            item.Txsit21TaxBase(4) = QSSHPNET.COMP3ToVar(.Txsit21TaxBase_5, 5, 2) 'parse numeric array HP e
                            item.Txsit21TaxBase(5) = QSSHPNET.COMP3ToVar(.Txsit21TaxBase_6, 5, 2) 'parse numeric array HP e
                            item.Txsit21TaxBase(6) = QSSHPNET.COMP3ToVar(.Txsit21TaxBase_7, 5, 2) 'parse numeric array HP e
                            item.Txsit21TaxBase(7) = QSSHPNET.COMP3ToVar(.Txsit21TaxBase_8, 5, 2) 'parse numeric array HP e
                            item.Txsit21TaxBase(8) = QSSHPNET.COMP3ToVar(.Txsit21TaxBase_9, 5, 2) 'parse numeric array HP e
                            item.Txsit21TaxBase(9) = QSSHPNET.COMP3ToVar(.Txsit21TaxBase_10, 5, 2) 'parse numeric array HP e
                            item.Txsit21TaxPct(0) = QSSHPNET.COMPToVar(.Txsit21TaxPct_1, 6) 'parse numeric array HP d
                            item.Txsit21TaxPct(1) = QSSHPNET.COMPToVar(.Txsit21TaxPct_2, 6) 'parse numeric array HP d
                            item.Txsit21TaxPct(2) = QSSHPNET.COMPToVar(.Txsit21TaxPct_3, 6) 'parse numeric array HP d
                            item.Txsit21TaxPct(3) = QSSHPNET.COMPToVar(.Txsit21TaxPct_4, 6) 'parse numeric array HP d
                            item.Txsit21TaxPct(4) = QSSHPNET.COMPToVar(.Txsit21TaxPct_5, 6) 'parse numeric array HP d
                            item.Txsit21TaxPct(5) = QSSHPNET.COMPToVar(.Txsit21TaxPct_6, 6) 'parse numeric array HP d
                            item.Txsit21TaxPct(6) = QSSHPNET.COMPToVar(.Txsit21TaxPct_7, 6) 'parse numeric array HP d
                            item.Txsit21TaxPct(7) = QSSHPNET.COMPToVar(.Txsit21TaxPct_8, 6) 'parse numeric array HP d
                            item.Txsit21TaxPct(8) = QSSHPNET.COMPToVar(.Txsit21TaxPct_9, 6) 'parse numeric array HP d
                            item.Txsit21TaxPct(9) = QSSHPNET.COMPToVar(.Txsit21TaxPct_10, 6) 'parse numeric array HP d
                        End With
                        Return item
                End Select
            Catch ex As Exception
                ' The message box holds the call until the user dismisses it, and only then is the
                ' exception raised again.
                MsgBox("Error in Public FromString.  Class>" & ProgramName & " and structure>" & "TXSIT21" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' Callers only ever see ApplicationException here; the original exception type
                ' survives only as text in the message, along with its stack trace.
                Throw New ApplicationException($"Error in Public FromString.  Class>{ProgramName} and structure>{ "TXSIT21" }.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serialises this value with AsString in the requested layout.
        ''' </summary>
        Public Overloads Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new boxed TXSIT21 parsed from str, and leaves the value this is called on
        ''' unchanged.
        ''' </summary>
        Public Overloads Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
End Class
