' Builds a fixed-width record string from a supplier entity, in one of two layouts picked by a
' format name. AsString copies each property of the structure into either the sQDBIInt or the
' sHPInt member. Text is padded to a set width, and numbers and dates are converted by QSSHPNET
' helpers. The method then returns that member's own AsString. A null text property becomes blanks
' of the field's width, so later fields keep their positions. Only the default layout carries
' EcsuId2, writes EcsuAuditId at 4 characters instead of 8, and converts the audit date and time
' with the COMP helpers.
Option Strict Off

Imports LorroZo.TELTANORNetBase
Partial Public Class ECOMRC

    Partial Public Structure D_ECOM_SUPPLIERS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "   "
        ''' <summary>
        ''' Implements the interface's AsString for this structure. The format name chooses the
        ''' layout, and the chosen member is filled field by field before its string form is read.
        ''' Any failure during conversion is shown to the user and then raised again as an
        ''' ApplicationException. The caller therefore gets either a finished string or an
        ''' exception, never a half-built result.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            'Converts entity instance to HP raw struct as String
            'function level variable to store current property value
            Dim ls As String
            ' Trim and UCase make the match ignore case and outer spaces, so " qdbi " selects the
            ' QDBI layout just as "QDBI" does. Any other text falls through to Case Else and the
            ' default layout.
            Select Case Trim(UCase(DataFormatString))
                ' The QDBI layout fills sQDBIInt. It has no EcsuId2 field, gives the audit id 8
                ' characters, and writes the audit date and time with the unsigned-number helpers.
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' Each text field follows one pattern. A non-null value is
                            ' right-padded with spaces to the field width, and the width is also
                            ' passed to VBStrToHPStr. Nothing is replaced by Space of that width,
                            ' so a null never reaches the helper. For example, the id "AB12" in
                            ' this 8-wide field is passed as "AB12" followed by four spaces.
                            ' PadRight never shortens longer text.
                            If EcsuId IsNot Nothing Then
                                .EcsuId = QSSHPNET.VBStrToHPStr(EcsuId.PadRight(8), 8)
                            Else : .EcsuId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' Supplier is the only 40-wide text field. The personal name, address
                            ' and city fields that follow are 30 wide.
                            If EcsuSupplier IsNot Nothing Then
                                .EcsuSupplier = QSSHPNET.VBStrToHPStr(EcsuSupplier.PadRight(40), 40)
                            Else : .EcsuSupplier = QSSHPNET.VBStrToHPStr(Space(40), 40)
                            End If
                            If EcsuFirstName IsNot Nothing Then
                                .EcsuFirstName = QSSHPNET.VBStrToHPStr(EcsuFirstName.PadRight(30), 30)
                            Else : .EcsuFirstName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuLastName IsNot Nothing Then
                                .EcsuLastName = QSSHPNET.VBStrToHPStr(EcsuLastName.PadRight(30), 30)
                            Else : .EcsuLastName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuName IsNot Nothing Then
                                .EcsuName = QSSHPNET.VBStrToHPStr(EcsuName.PadRight(30), 30)
                            Else : .EcsuName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuAddr1 IsNot Nothing Then
                                .EcsuAddr1 = QSSHPNET.VBStrToHPStr(EcsuAddr1.PadRight(30), 30)
                            Else : .EcsuAddr1 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuAddr2 IsNot Nothing Then
                                .EcsuAddr2 = QSSHPNET.VBStrToHPStr(EcsuAddr2.PadRight(30), 30)
                            Else : .EcsuAddr2 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuCity IsNot Nothing Then
                                .EcsuCity = QSSHPNET.VBStrToHPStr(EcsuCity.PadRight(30), 30)
                            Else : .EcsuCity = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            ' State is 2 wide and zip is 10 wide. A five-digit zip such as "12345"
                            ' is sent as "12345" plus five spaces.
                            If EcsuState IsNot Nothing Then
                                .EcsuState = QSSHPNET.VBStrToHPStr(EcsuState.PadRight(2), 2)
                            Else : .EcsuState = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If EcsuZip IsNot Nothing Then
                                .EcsuZip = QSSHPNET.VBStrToHPStr(EcsuZip.PadRight(10), 10)
                            Else : .EcsuZip = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            ' Phone and fax parts skip the null check and go straight to
                            ' VarToHPUnsignedNum. The area code gets 3 and the number gets 7 as
                            ' the second argument, with 0 as the third. The default layout passes
                            ' the same arguments.
                            .EcsuPhoneAc = QSSHPNET.VarToHPUnsignedNum(EcsuPhoneAc, 3, 0)
                            .EcsuPhoneNo = QSSHPNET.VarToHPUnsignedNum(EcsuPhoneNo, 7, 0)
                            .EcsuFaxAc = QSSHPNET.VarToHPUnsignedNum(EcsuFaxAc, 3, 0)
                            .EcsuFaxNo = QSSHPNET.VarToHPUnsignedNum(EcsuFaxNo, 7, 0)
                            ' The tax id is 10 wide and the email is 50 wide below, in both
                            ' layouts.
                            If EcsuTaxIdNo IsNot Nothing Then
                                .EcsuTaxIdNo = QSSHPNET.VBStrToHPStr(EcsuTaxIdNo.PadRight(10), 10)
                            Else : .EcsuTaxIdNo = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            If EcsuEmail IsNot Nothing Then
                                .EcsuEmail = QSSHPNET.VBStrToHPStr(EcsuEmail.PadRight(50), 50)
                            Else : .EcsuEmail = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            ' The R-prefixed fields repeat the name, address, phone, fax and tax
                            ' id set above. They use the same widths and the same null handling.
                            If EcsuRfirstName IsNot Nothing Then
                                .EcsuRfirstName = QSSHPNET.VBStrToHPStr(EcsuRfirstName.PadRight(30), 30)
                            Else : .EcsuRfirstName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuRlastName IsNot Nothing Then
                                .EcsuRlastName = QSSHPNET.VBStrToHPStr(EcsuRlastName.PadRight(30), 30)
                            Else : .EcsuRlastName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuRname IsNot Nothing Then
                                .EcsuRname = QSSHPNET.VBStrToHPStr(EcsuRname.PadRight(30), 30)
                            Else : .EcsuRname = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuRaddr1 IsNot Nothing Then
                                .EcsuRaddr1 = QSSHPNET.VBStrToHPStr(EcsuRaddr1.PadRight(30), 30)
                            Else : .EcsuRaddr1 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuRaddr2 IsNot Nothing Then
                                .EcsuRaddr2 = QSSHPNET.VBStrToHPStr(EcsuRaddr2.PadRight(30), 30)
                            Else : .EcsuRaddr2 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuRcity IsNot Nothing Then
                                .EcsuRcity = QSSHPNET.VBStrToHPStr(EcsuRcity.PadRight(30), 30)
                            Else : .EcsuRcity = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuRstate IsNot Nothing Then
                                .EcsuRstate = QSSHPNET.VBStrToHPStr(EcsuRstate.PadRight(2), 2)
                            Else : .EcsuRstate = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If EcsuRzip IsNot Nothing Then
                                .EcsuRzip = QSSHPNET.VBStrToHPStr(EcsuRzip.PadRight(10), 10)
                            Else : .EcsuRzip = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            ' These use the same numeric conversions and arguments as the first
                            ' phone and fax group.
                            .EcsuRphoneAc = QSSHPNET.VarToHPUnsignedNum(EcsuRphoneAc, 3, 0)
                            .EcsuRphoneNo = QSSHPNET.VarToHPUnsignedNum(EcsuRphoneNo, 7, 0)
                            .EcsuRfaxAc = QSSHPNET.VarToHPUnsignedNum(EcsuRfaxAc, 3, 0)
                            .EcsuRfaxNo = QSSHPNET.VarToHPUnsignedNum(EcsuRfaxNo, 7, 0)
                            If EcsuRtaxIdNo IsNot Nothing Then
                                .EcsuRtaxIdNo = QSSHPNET.VBStrToHPStr(EcsuRtaxIdNo.PadRight(10), 10)
                            Else : .EcsuRtaxIdNo = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            ' EcsuRfu is the widest text field at 500 characters. A null value
                            ' still produces 500 spaces, so the record length does not depend on
                            ' whether it is set.
                            If EcsuRfu IsNot Nothing Then
                                .EcsuRfu = QSSHPNET.VBStrToHPStr(EcsuRfu.PadRight(500), 500)
                            Else : .EcsuRfu = QSSHPNET.VBStrToHPStr(Space(500), 500)
                            End If
                            ' In this layout the audit id takes 8 characters, twice the width used
                            ' in the default layout.
                            If EcsuAuditId IsNot Nothing Then
                                .EcsuAuditId = QSSHPNET.VBStrToHPStr(EcsuAuditId.PadRight(8), 8)
                            Else : .EcsuAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' The audit date goes through VBDateToHPUnsignedNum. The time goes
                            ' through VarToHPUnsignedNum with 8 and 0, whereas the default layout
                            ' uses the COMP helpers for both.
                            .EcsuAuditDate = QSSHPNET.VBDateToHPUnsignedNum(EcsuAuditDate)
                            .EcsuAuditTime = QSSHPNET.VarToHPUnsignedNum(EcsuAuditTime, 8, 0)
                            ' The string is read from sQDBIInt only after every assignment above
                            ' has run, so it reflects the values from this call.
                            ls = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The message box blocks until the user dismisses it, and only then is the
                        ' exception raised.
                        MsgBox("Error in public AsString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        ' The new ApplicationException carries the original message and stack
                        ' trace only as text in its message. The original exception is not
                        ' attached as its inner exception, so callers cannot catch on the original
                        ' exception type.
                        Throw New ApplicationException("Error in public AsString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                ' Every format name other than QDBI, after trimming and upper-casing, is
                ' serialized here.
                Case Else
                    Try
                        ' The default layout fills sHPInt. Its field sequence matches the QDBI
                        ' branch except for the added EcsuId2 and the different audit fields.
                        With sHPInt
                            If EcsuId IsNot Nothing Then
                                .EcsuId = QSSHPNET.VBStrToHPStr(EcsuId.PadRight(8), 8)
                            Else : .EcsuId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' EcsuId2 appears only in this layout. It comes right after EcsuId and
                            ' has the same 8-character width and null handling.
                            If EcsuId2 IsNot Nothing Then
                                .EcsuId2 = QSSHPNET.VBStrToHPStr(EcsuId2.PadRight(8), 8)
                            Else : .EcsuId2 = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If EcsuSupplier IsNot Nothing Then
                                .EcsuSupplier = QSSHPNET.VBStrToHPStr(EcsuSupplier.PadRight(40), 40)
                            Else : .EcsuSupplier = QSSHPNET.VBStrToHPStr(Space(40), 40)
                            End If
                            If EcsuFirstName IsNot Nothing Then
                                .EcsuFirstName = QSSHPNET.VBStrToHPStr(EcsuFirstName.PadRight(30), 30)
                            Else : .EcsuFirstName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuLastName IsNot Nothing Then
                                .EcsuLastName = QSSHPNET.VBStrToHPStr(EcsuLastName.PadRight(30), 30)
                            Else : .EcsuLastName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuName IsNot Nothing Then
                                .EcsuName = QSSHPNET.VBStrToHPStr(EcsuName.PadRight(30), 30)
                            Else : .EcsuName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuAddr1 IsNot Nothing Then
                                .EcsuAddr1 = QSSHPNET.VBStrToHPStr(EcsuAddr1.PadRight(30), 30)
                            Else : .EcsuAddr1 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuAddr2 IsNot Nothing Then
                                .EcsuAddr2 = QSSHPNET.VBStrToHPStr(EcsuAddr2.PadRight(30), 30)
                            Else : .EcsuAddr2 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuCity IsNot Nothing Then
                                .EcsuCity = QSSHPNET.VBStrToHPStr(EcsuCity.PadRight(30), 30)
                            Else : .EcsuCity = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuState IsNot Nothing Then
                                .EcsuState = QSSHPNET.VBStrToHPStr(EcsuState.PadRight(2), 2)
                            Else : .EcsuState = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If EcsuZip IsNot Nothing Then
                                .EcsuZip = QSSHPNET.VBStrToHPStr(EcsuZip.PadRight(10), 10)
                            Else : .EcsuZip = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            ' These are the same numeric conversions as in the QDBI branch, with
                            ' identical width arguments.
                            .EcsuPhoneAc = QSSHPNET.VarToHPUnsignedNum(EcsuPhoneAc, 3, 0)
                            .EcsuPhoneNo = QSSHPNET.VarToHPUnsignedNum(EcsuPhoneNo, 7, 0)
                            .EcsuFaxAc = QSSHPNET.VarToHPUnsignedNum(EcsuFaxAc, 3, 0)
                            .EcsuFaxNo = QSSHPNET.VarToHPUnsignedNum(EcsuFaxNo, 7, 0)
                            If EcsuTaxIdNo IsNot Nothing Then
                                .EcsuTaxIdNo = QSSHPNET.VBStrToHPStr(EcsuTaxIdNo.PadRight(10), 10)
                            Else : .EcsuTaxIdNo = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            If EcsuEmail IsNot Nothing Then
                                .EcsuEmail = QSSHPNET.VBStrToHPStr(EcsuEmail.PadRight(50), 50)
                            Else : .EcsuEmail = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            If EcsuRfirstName IsNot Nothing Then
                                .EcsuRfirstName = QSSHPNET.VBStrToHPStr(EcsuRfirstName.PadRight(30), 30)
                            Else : .EcsuRfirstName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuRlastName IsNot Nothing Then
                                .EcsuRlastName = QSSHPNET.VBStrToHPStr(EcsuRlastName.PadRight(30), 30)
                            Else : .EcsuRlastName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuRname IsNot Nothing Then
                                .EcsuRname = QSSHPNET.VBStrToHPStr(EcsuRname.PadRight(30), 30)
                            Else : .EcsuRname = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuRaddr1 IsNot Nothing Then
                                .EcsuRaddr1 = QSSHPNET.VBStrToHPStr(EcsuRaddr1.PadRight(30), 30)
                            Else : .EcsuRaddr1 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuRaddr2 IsNot Nothing Then
                                .EcsuRaddr2 = QSSHPNET.VBStrToHPStr(EcsuRaddr2.PadRight(30), 30)
                            Else : .EcsuRaddr2 = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuRcity IsNot Nothing Then
                                .EcsuRcity = QSSHPNET.VBStrToHPStr(EcsuRcity.PadRight(30), 30)
                            Else : .EcsuRcity = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If EcsuRstate IsNot Nothing Then
                                .EcsuRstate = QSSHPNET.VBStrToHPStr(EcsuRstate.PadRight(2), 2)
                            Else : .EcsuRstate = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If EcsuRzip IsNot Nothing Then
                                .EcsuRzip = QSSHPNET.VBStrToHPStr(EcsuRzip.PadRight(10), 10)
                            Else : .EcsuRzip = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            ' The R-prefixed phone and fax parts are converted exactly as in the
                            ' QDBI branch.
                            .EcsuRphoneAc = QSSHPNET.VarToHPUnsignedNum(EcsuRphoneAc, 3, 0)
                            .EcsuRphoneNo = QSSHPNET.VarToHPUnsignedNum(EcsuRphoneNo, 7, 0)
                            .EcsuRfaxAc = QSSHPNET.VarToHPUnsignedNum(EcsuRfaxAc, 3, 0)
                            .EcsuRfaxNo = QSSHPNET.VarToHPUnsignedNum(EcsuRfaxNo, 7, 0)
                            If EcsuRtaxIdNo IsNot Nothing Then
                                .EcsuRtaxIdNo = QSSHPNET.VBStrToHPStr(EcsuRtaxIdNo.PadRight(10), 10)
                            Else : .EcsuRtaxIdNo = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            ' EcsuRfu keeps its 500-character width in this layout as well.
                            If EcsuRfu IsNot Nothing Then
                                .EcsuRfu = QSSHPNET.VBStrToHPStr(EcsuRfu.PadRight(500), 500)
                            Else : .EcsuRfu = QSSHPNET.VBStrToHPStr(Space(500), 500)
                            End If
                            If EcsuAuditId IsNot Nothing Then
                                ' Here the audit id field is 4 wide, against 8 in the QDBI branch.
                                ' PadRight(4) leaves a longer id at full length, so how the extra
                                ' characters are handled depends on VBStrToHPStr.
                                .EcsuAuditId = QSSHPNET.VBStrToHPStr(EcsuAuditId.PadRight(4), 4)
                            Else : .EcsuAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' The audit date and time use VBDateToCOMP and VarToCOMP instead of
                            ' the unsigned-number helpers. The time still passes 8 and 0, as in
                            ' the QDBI branch.
                            .EcsuAuditDate = QSSHPNET.VBDateToCOMP(EcsuAuditDate)
                            .EcsuAuditTime = QSSHPNET.VarToCOMP(EcsuAuditTime, 8, 0)
                            ' As in the QDBI branch, the string is taken only after all fields of
                            ' sHPInt have been written.
                            ls = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' This is the same report-then-raise handling as the QDBI branch, with
                        ' identical text, so the message does not say which layout failed.
                        MsgBox("Error in public AsString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>ECOMRC and structure>D_ECOM_SUPPLIERS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select 'DataFormat
            ' This line is reached only when the chosen branch finishes without an exception.
            ' Since Case Else covers every format name, ls has always been assigned by one of the
            ' two branches at this point.
            Return ls
        End Function
#End Region

    End Structure

End Class
