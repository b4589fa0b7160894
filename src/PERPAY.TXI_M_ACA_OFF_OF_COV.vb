' Converts an offer-of-coverage record between its field values and a fixed-width text form, in
' one of two layouts picked by a format code. AsString copies the seventeen fields into an
' internal buffer (sQDBIInt for "QDBI", sHPInt for any other code) and asks that buffer for its
' text. FromString runs the other way: it parses the text into the same buffer, then copies the
' converted values into a new structure. ObjectToString and StringToObject expose this pair
' through IMasterfileRetriever. Both directions overwrite the buffer held by the instance they run
' on, so that buffer always reflects the most recent call.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

#Region "Get records"

    Partial Public Structure TXI_M_ACA_OFF_OF_COV
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Serializes this instance's fields. The format code is upper-cased and trimmed before
        ''' matching, so " qdbi " still selects the QDBI layout. Any code other than QDBI falls
        ''' through to the sHPInt layout, with no error raised.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim strValue As String
            'Fill string with fields
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' Each text field is right-padded with spaces to its fixed width, and
                            ' a field that is Nothing becomes all spaces of that width. For
                            ' example, a tax year of "24" is passed on as "24  ". The widths are
                            ' 4, 2, 60, 16, 1 for each of the ten flags, and 8 for each audit
                            ' field, totalling 116. PadRight never shortens a value that is
                            ' already longer than its width.
                            If AcaOcTaxYear IsNot Nothing Then .AcaOcTaxYear = VBStrToHPStr(AcaOcTaxYear.PadRight(4), 4) Else .AcaOcTaxYear = VBStrToHPStr(Space(4), 4)
                            If AcaOcOfferOfCov IsNot Nothing Then .AcaOcOfferOfCov = VBStrToHPStr(AcaOcOfferOfCov.PadRight(2), 2) Else .AcaOcOfferOfCov = VBStrToHPStr(Space(2), 2)
                            If AcaOcName IsNot Nothing Then .AcaOcName = VBStrToHPStr(AcaOcName.PadRight(60), 60) Else .AcaOcName = VBStrToHPStr(Space(60), 60)
                            If AcaOcAbbr IsNot Nothing Then .AcaOcAbbr = VBStrToHPStr(AcaOcAbbr.PadRight(16), 16) Else .AcaOcAbbr = VBStrToHPStr(Space(16), 16)
                            If AcaOcFlag01 IsNot Nothing Then .AcaOcFlag01 = VBStrToHPStr(AcaOcFlag01.PadRight(1), 1) Else .AcaOcFlag01 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag02 IsNot Nothing Then .AcaOcFlag02 = VBStrToHPStr(AcaOcFlag02.PadRight(1), 1) Else .AcaOcFlag02 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag03 IsNot Nothing Then .AcaOcFlag03 = VBStrToHPStr(AcaOcFlag03.PadRight(1), 1) Else .AcaOcFlag03 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag04 IsNot Nothing Then .AcaOcFlag04 = VBStrToHPStr(AcaOcFlag04.PadRight(1), 1) Else .AcaOcFlag04 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag05 IsNot Nothing Then .AcaOcFlag05 = VBStrToHPStr(AcaOcFlag05.PadRight(1), 1) Else .AcaOcFlag05 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag06 IsNot Nothing Then .AcaOcFlag06 = VBStrToHPStr(AcaOcFlag06.PadRight(1), 1) Else .AcaOcFlag06 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag07 IsNot Nothing Then .AcaOcFlag07 = VBStrToHPStr(AcaOcFlag07.PadRight(1), 1) Else .AcaOcFlag07 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag08 IsNot Nothing Then .AcaOcFlag08 = VBStrToHPStr(AcaOcFlag08.PadRight(1), 1) Else .AcaOcFlag08 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag09 IsNot Nothing Then .AcaOcFlag09 = VBStrToHPStr(AcaOcFlag09.PadRight(1), 1) Else .AcaOcFlag09 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag10 IsNot Nothing Then .AcaOcFlag10 = VBStrToHPStr(AcaOcFlag10.PadRight(1), 1) Else .AcaOcFlag10 = VBStrToHPStr(Space(1), 1)
                            If AcaOcAuditId IsNot Nothing Then .AcaOcAuditId = VBStrToHPStr(AcaOcAuditId.PadRight(8), 8) Else .AcaOcAuditId = VBStrToHPStr(Space(8), 8)
                            ' The audit date is a date value, not a string, so it has no Nothing
                            ' check; VBDateToHPStr writes it into an 8-wide field.
                            .AcaOcAuditDate = VBDateToHPStr(AcaOcAuditDate, 8)
                            If AcaOcAuditTime IsNot Nothing Then .AcaOcAuditTime = VBStrToHPStr(AcaOcAuditTime.PadRight(8), 8) Else .AcaOcAuditTime = VBStrToHPStr(Space(8), 8)
                            ' The buffer's own AsString assembles the record text from the fields
                            ' just set, and sQDBIInt keeps those values on this instance after the
                            ' call returns.
                            strValue = .AsString()
                        End With

                        Return strValue
                    Catch ex As Exception
                        ' The error is first shown in a message box and then rethrown as an
                        ' ApplicationException. Only the original message and stack trace are
                        ' kept, as text, so callers must catch ApplicationException rather than
                        ' the original type.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' This branch uses the same widths and the same padding as the QDBI branch. Any
                ' change to a field's width has to be made in both branches and matched in
                ' FromString.
                Case Else
                    Try
                        With sHPInt
                            If AcaOcTaxYear IsNot Nothing Then .AcaOcTaxYear = VBStrToHPStr(AcaOcTaxYear.PadRight(4), 4) Else .AcaOcTaxYear = VBStrToHPStr(Space(4), 4)
                            If AcaOcOfferOfCov IsNot Nothing Then .AcaOcOfferOfCov = VBStrToHPStr(AcaOcOfferOfCov.PadRight(2), 2) Else .AcaOcOfferOfCov = VBStrToHPStr(Space(2), 2)
                            If AcaOcName IsNot Nothing Then .AcaOcName = VBStrToHPStr(AcaOcName.PadRight(60), 60) Else .AcaOcName = VBStrToHPStr(Space(60), 60)
                            If AcaOcAbbr IsNot Nothing Then .AcaOcAbbr = VBStrToHPStr(AcaOcAbbr.PadRight(16), 16) Else .AcaOcAbbr = VBStrToHPStr(Space(16), 16)
                            If AcaOcFlag01 IsNot Nothing Then .AcaOcFlag01 = VBStrToHPStr(AcaOcFlag01.PadRight(1), 1) Else .AcaOcFlag01 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag02 IsNot Nothing Then .AcaOcFlag02 = VBStrToHPStr(AcaOcFlag02.PadRight(1), 1) Else .AcaOcFlag02 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag03 IsNot Nothing Then .AcaOcFlag03 = VBStrToHPStr(AcaOcFlag03.PadRight(1), 1) Else .AcaOcFlag03 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag04 IsNot Nothing Then .AcaOcFlag04 = VBStrToHPStr(AcaOcFlag04.PadRight(1), 1) Else .AcaOcFlag04 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag05 IsNot Nothing Then .AcaOcFlag05 = VBStrToHPStr(AcaOcFlag05.PadRight(1), 1) Else .AcaOcFlag05 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag06 IsNot Nothing Then .AcaOcFlag06 = VBStrToHPStr(AcaOcFlag06.PadRight(1), 1) Else .AcaOcFlag06 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag07 IsNot Nothing Then .AcaOcFlag07 = VBStrToHPStr(AcaOcFlag07.PadRight(1), 1) Else .AcaOcFlag07 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag08 IsNot Nothing Then .AcaOcFlag08 = VBStrToHPStr(AcaOcFlag08.PadRight(1), 1) Else .AcaOcFlag08 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag09 IsNot Nothing Then .AcaOcFlag09 = VBStrToHPStr(AcaOcFlag09.PadRight(1), 1) Else .AcaOcFlag09 = VBStrToHPStr(Space(1), 1)
                            If AcaOcFlag10 IsNot Nothing Then .AcaOcFlag10 = VBStrToHPStr(AcaOcFlag10.PadRight(1), 1) Else .AcaOcFlag10 = VBStrToHPStr(Space(1), 1)
                            If AcaOcAuditId IsNot Nothing Then .AcaOcAuditId = VBStrToHPStr(AcaOcAuditId.PadRight(8), 8) Else .AcaOcAuditId = VBStrToHPStr(Space(8), 8)
                            ' Here the audit date again goes through VBDateToHPStr, while every
                            ' other field uses VBStrToHPStr.
                            .AcaOcAuditDate = VBDateToHPStr(AcaOcAuditDate, 8)
                            If AcaOcAuditTime IsNot Nothing Then .AcaOcAuditTime = VBStrToHPStr(AcaOcAuditTime.PadRight(8), 8) Else .AcaOcAuditTime = VBStrToHPStr(Space(8), 8)
                            strValue = .AsString()
                        End With

                        Return strValue
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

        End Function

        ''' <summary>
        ''' Parses str into a new structure and returns it. The parsed buffer is stored on the
        ''' instance the call is made on, not on retVal, so retVal carries only the converted field
        ''' values.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXI_M_ACA_OFF_OF_COV
            Try
                Dim retVal As New TXI_M_ACA_OFF_OF_COV
                Select Case Trim(UCase(DataFormatString))
                    ' Selection uses the same trimmed, upper-cased match as AsString. Text written
                    ' under one format code must therefore be read back under the same code to use
                    ' the same buffer layout.
                    Case "QDBI"
                        'Fill structure with string
                        sQDBIInt = sQDBIInt.FromString(str)
                        'Fill return structure
                        retVal.AcaOcTaxYear = HPStrToVBStr(New String(sQDBIInt.AcaOcTaxYear))
                        ' Fields are read back in the same order as AsString writes them. Each one
                        ' is built into a string from its fixed-width buffer field and passed
                        ' through HPStrToVBStr, the counterpart of VBStrToHPStr.
                        retVal.AcaOcOfferOfCov = HPStrToVBStr(New String(sQDBIInt.AcaOcOfferOfCov))
                        retVal.AcaOcName = HPStrToVBStr(New String(sQDBIInt.AcaOcName))
                        retVal.AcaOcAbbr = HPStrToVBStr(New String(sQDBIInt.AcaOcAbbr))
                        retVal.AcaOcFlag01 = HPStrToVBStr(New String(sQDBIInt.AcaOcFlag01))
                        retVal.AcaOcFlag02 = HPStrToVBStr(New String(sQDBIInt.AcaOcFlag02))
                        retVal.AcaOcFlag03 = HPStrToVBStr(New String(sQDBIInt.AcaOcFlag03))
                        retVal.AcaOcFlag04 = HPStrToVBStr(New String(sQDBIInt.AcaOcFlag04))
                        retVal.AcaOcFlag05 = HPStrToVBStr(New String(sQDBIInt.AcaOcFlag05))
                        retVal.AcaOcFlag06 = HPStrToVBStr(New String(sQDBIInt.AcaOcFlag06))
                        retVal.AcaOcFlag07 = HPStrToVBStr(New String(sQDBIInt.AcaOcFlag07))
                        retVal.AcaOcFlag08 = HPStrToVBStr(New String(sQDBIInt.AcaOcFlag08))
                        retVal.AcaOcFlag09 = HPStrToVBStr(New String(sQDBIInt.AcaOcFlag09))
                        retVal.AcaOcFlag10 = HPStrToVBStr(New String(sQDBIInt.AcaOcFlag10))
                        retVal.AcaOcAuditId = HPStrToVBStr(New String(sQDBIInt.AcaOcAuditId))
                        ' The audit date is the only field read with HPStrToVBDate, matching the
                        ' VBDateToHPStr call on the write side.
                        retVal.AcaOcAuditDate = HPStrToVBDate(New String(sQDBIInt.AcaOcAuditDate))
                        retVal.AcaOcAuditTime = HPStrToVBStr(New String(sQDBIInt.AcaOcAuditTime))
                    ' Any other format code parses through sHPInt, mirroring the non-QDBI branch
                    ' of AsString.
                    Case Else
                        'Fill structure with string
                        sHPInt = sHPInt.FromString(str)
                        'Fill return structure
                        retVal.AcaOcTaxYear = HPStrToVBStr(New String(sHPInt.AcaOcTaxYear))
                        retVal.AcaOcOfferOfCov = HPStrToVBStr(New String(sHPInt.AcaOcOfferOfCov))
                        retVal.AcaOcName = HPStrToVBStr(New String(sHPInt.AcaOcName))
                        retVal.AcaOcAbbr = HPStrToVBStr(New String(sHPInt.AcaOcAbbr))
                        retVal.AcaOcFlag01 = HPStrToVBStr(New String(sHPInt.AcaOcFlag01))
                        retVal.AcaOcFlag02 = HPStrToVBStr(New String(sHPInt.AcaOcFlag02))
                        retVal.AcaOcFlag03 = HPStrToVBStr(New String(sHPInt.AcaOcFlag03))
                        retVal.AcaOcFlag04 = HPStrToVBStr(New String(sHPInt.AcaOcFlag04))
                        retVal.AcaOcFlag05 = HPStrToVBStr(New String(sHPInt.AcaOcFlag05))
                        retVal.AcaOcFlag06 = HPStrToVBStr(New String(sHPInt.AcaOcFlag06))
                        retVal.AcaOcFlag07 = HPStrToVBStr(New String(sHPInt.AcaOcFlag07))
                        retVal.AcaOcFlag08 = HPStrToVBStr(New String(sHPInt.AcaOcFlag08))
                        retVal.AcaOcFlag09 = HPStrToVBStr(New String(sHPInt.AcaOcFlag09))
                        retVal.AcaOcFlag10 = HPStrToVBStr(New String(sHPInt.AcaOcFlag10))
                        retVal.AcaOcAuditId = HPStrToVBStr(New String(sHPInt.AcaOcAuditId))
                        retVal.AcaOcAuditDate = HPStrToVBDate(New String(sHPInt.AcaOcAuditDate))
                        retVal.AcaOcAuditTime = HPStrToVBStr(New String(sHPInt.AcaOcAuditTime))
                End Select

                ' Because retVal is a structure, the caller receives it by value, and later
                ' changes to this instance do not reach it.
                Return retVal
            Catch ex As Exception
                ' Parsing errors follow the same pattern as AsString: a message box, then an
                ' ApplicationException holding only the text of the original error.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXI_M_ACA_OFF_OF_COV.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is never read; the record serialized is always the instance this method
        ''' is called on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' The parsed structure is boxed into the IMasterfileRetriever interface, so callers
            ' must cast it back to TXI_M_ACA_OFF_OF_COV to read its fields.
            Return FromString(str, DataFormatString)
        End Function

    End Structure

#End Region

End Class
