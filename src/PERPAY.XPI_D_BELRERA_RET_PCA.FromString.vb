' FromString turns one raw record string into a new XPI_D_BELRERA_RET_PCA value. It first rejects
' one data format, then parses the string into sHPInt. It then copies each field of sHPInt into
' the new structure. Text fields, dates, unsigned counts and decimal amounts each go through a
' different conversion helper. Repeated fields, which arrive with numbered suffixes, are stored
' into zero-based array slots. Any failure along the way is shown to the user in a message box and
' then rethrown as an ApplicationException whose message includes the original text and stack
' trace.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.FILEACCESS
Imports LorroZo.TELTANORNetBase.UTILITIES
Partial Public Class PERPAY

    Partial Public Structure XPI_D_BELRERA_RET_PCA
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Builds and returns a fresh structure rather than filling in the instance it is called
        ''' on. The only state it touches outside its locals is sHPInt. DataFormatString acts solely
        ''' as a gate: apart from the rejected value, it does not change how the string is read.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As XPI_D_BELRERA_RET_PCA
            Try
                ' r starts from the Nothing-argument constructor, and every field is then assigned
                ' explicitly below. The array writes further down assume this constructor leaves
                ' each array large enough for the highest index used. If an array is shorter, an
                ' IndexOutOfRangeException is raised, which the Catch below wraps again.
                Dim r As New XPI_D_BELRERA_RET_PCA(Nothing)
                ' Trimming and upper-casing make the comparison ignore case and padding, so " qdbi
                ' " is rejected just like "QDBI". An empty or unrecognised format passes straight
                ' through to parsing.
                Dim Format As String = Trim(UCase(DataFormatString))
                ' This throw happens inside the Try, so the caller never sees this message
                ' directly. It reaches them wrapped by the Catch, after the message box has been
                ' shown.
                If Format = "QDBI" Then Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")

                ' sHPInt is assigned here rather than declared, so the parsed intermediate is
                ' stored outside this method and stays there after it returns. Each call
                ' overwrites the result of the previous one.
                sHPInt = sHPInt.FromString(str)
                ' Every read inside this block comes from the just-parsed sHPInt, and every write
                ' goes to the local r.
                With sHPInt

                    ' Plain text fields go through HPStrToVBStr one for one.
                    r.PicaDiNo = HPStrToVBStr(.PicaDiNo)
                    r.PicaYrNo = HPStrToVBStr(.PicaYrNo)
                    r.PicaIdNo = HPStrToVBStr(.PicaIdNo)
                    r.PicaSsn0 = HPStrToVBStr(.PicaSsn0)
                    r.PicaSsn = HPStrToVBStr(.PicaSsn)
                    r.PicaWrNo = HPStrToVBStr(.PicaWrNo)
                    r.PicaDist = HPStrToVBStr(.PicaDist)
                    r.PicaSsn20 = HPStrToVBStr(.PicaSsn20)
                    r.PicaSsn2 = HPStrToVBStr(.PicaSsn2)
                    r.PicaWarrant = HPStrToVBStr(.PicaWarrant)
                    ' Period start and end are packed date fields, converted by COMPToVBDate
                    ' instead of the string helper.
                    r.PicaDatePerStart = COMPToVBDate(.PicaDatePerStart)
                    r.PicaDatePerEnd = COMPToVBDate(.PicaDatePerEnd)
                    r.PicaLastName = HPStrToVBStr(.PicaLastName)
                    r.PicaFirstName = HPStrToVBStr(.PicaFirstName)
                    r.PicaMidInit = HPStrToVBStr(.PicaMidInit)
                    r.PicaSex = HPStrToVBStr(.PicaSex)
                    r.PicaEthnic = HPStrToVBStr(.PicaEthnic)
                    r.PicaEmpType = HPStrToVBStr(.PicaEmpType)
                    ' Each numbered source field lands one slot lower in the array. For example,
                    ' PicaMStat_3 goes to PicaMStat(2), and this group fills slots 0 through 5.
                    r.PicaMStat(0) = HPStrToVBStr(.PicaMStat_1)
                    r.PicaMStat(1) = HPStrToVBStr(.PicaMStat_2)
                    r.PicaMStat(2) = HPStrToVBStr(.PicaMStat_3)
                    r.PicaMStat(3) = HPStrToVBStr(.PicaMStat_4)
                    r.PicaMStat(4) = HPStrToVBStr(.PicaMStat_5)
                    r.PicaMStat(5) = HPStrToVBStr(.PicaMStat_6)
                    ' Exemption counts use HPUnsignedNumToVar with 0 as the second argument for
                    ' every slot. Slots 0 through 4 are filled here, and PicaExemA below follows
                    ' the same pattern.
                    r.PicaExem(0) = HPUnsignedNumToVar(.PicaExem_1, 0)
                    r.PicaExem(1) = HPUnsignedNumToVar(.PicaExem_2, 0)
                    r.PicaExem(2) = HPUnsignedNumToVar(.PicaExem_3, 0)
                    r.PicaExem(3) = HPUnsignedNumToVar(.PicaExem_4, 0)
                    r.PicaExem(4) = HPUnsignedNumToVar(.PicaExem_5, 0)
                    r.PicaExemA(0) = HPUnsignedNumToVar(.PicaExemA_1, 0)
                    r.PicaExemA(1) = HPUnsignedNumToVar(.PicaExemA_2, 0)
                    r.PicaExemA(2) = HPUnsignedNumToVar(.PicaExemA_3, 0)
                    r.PicaExemA(3) = HPUnsignedNumToVar(.PicaExemA_4, 0)
                    r.PicaExemA(4) = HPUnsignedNumToVar(.PicaExemA_5, 0)
                    ' PicaTaxCc has five entries, while PicaExempt and PicaSpecRule that follow
                    ' have six. Changing any group's length means matching both the source
                    ' suffixes and the target array size.
                    r.PicaTaxCc(0) = HPStrToVBStr(.PicaTaxCc_1)
                    r.PicaTaxCc(1) = HPStrToVBStr(.PicaTaxCc_2)
                    r.PicaTaxCc(2) = HPStrToVBStr(.PicaTaxCc_3)
                    r.PicaTaxCc(3) = HPStrToVBStr(.PicaTaxCc_4)
                    r.PicaTaxCc(4) = HPStrToVBStr(.PicaTaxCc_5)
                    r.PicaExempt(0) = HPStrToVBStr(.PicaExempt_1)
                    r.PicaExempt(1) = HPStrToVBStr(.PicaExempt_2)
                    r.PicaExempt(2) = HPStrToVBStr(.PicaExempt_3)
                    r.PicaExempt(3) = HPStrToVBStr(.PicaExempt_4)
                    r.PicaExempt(4) = HPStrToVBStr(.PicaExempt_5)
                    r.PicaExempt(5) = HPStrToVBStr(.PicaExempt_6)
                    r.PicaSpecRule(0) = HPStrToVBStr(.PicaSpecRule_1)
                    r.PicaSpecRule(1) = HPStrToVBStr(.PicaSpecRule_2)
                    r.PicaSpecRule(2) = HPStrToVBStr(.PicaSpecRule_3)
                    r.PicaSpecRule(3) = HPStrToVBStr(.PicaSpecRule_4)
                    r.PicaSpecRule(4) = HPStrToVBStr(.PicaSpecRule_5)
                    r.PicaSpecRule(5) = HPStrToVBStr(.PicaSpecRule_6)
                    ' Money amounts all call COMP3ToVar with the same 5 and 2 arguments. Only
                    ' PicaRetRate further down passes a different final argument.
                    r.PicaSpecAmt(0) = COMP3ToVar(.PicaSpecAmt_1, 5, 2)
                    r.PicaSpecAmt(1) = COMP3ToVar(.PicaSpecAmt_2, 5, 2)
                    r.PicaSpecAmt(2) = COMP3ToVar(.PicaSpecAmt_3, 5, 2)
                    r.PicaSpecAmt(3) = COMP3ToVar(.PicaSpecAmt_4, 5, 2)
                    r.PicaSpecAmt(4) = COMP3ToVar(.PicaSpecAmt_5, 5, 2)
                    r.PicaAtaxAmt(0) = COMP3ToVar(.PicaAtaxAmt_1, 5, 2)
                    r.PicaAtaxAmt(1) = COMP3ToVar(.PicaAtaxAmt_2, 5, 2)
                    r.PicaAtaxAmt(2) = COMP3ToVar(.PicaAtaxAmt_3, 5, 2)
                    r.PicaAtaxAmt(3) = COMP3ToVar(.PicaAtaxAmt_4, 5, 2)
                    r.PicaAtaxAmt(4) = COMP3ToVar(.PicaAtaxAmt_5, 5, 2)
                    r.PicaAtaxDs(0) = HPStrToVBStr(.PicaAtaxDs_1)
                    r.PicaAtaxDs(1) = HPStrToVBStr(.PicaAtaxDs_2)
                    r.PicaAtaxDs(2) = HPStrToVBStr(.PicaAtaxDs_3)
                    r.PicaAtaxDs(3) = HPStrToVBStr(.PicaAtaxDs_4)
                    r.PicaAtaxDs(4) = HPStrToVBStr(.PicaAtaxDs_5)
                    r.PicaCheckSort1 = HPStrToVBStr(.PicaCheckSort1)
                    r.PicaCheckSort2 = HPStrToVBStr(.PicaCheckSort2)
                    r.PicaPcNo = HPStrToVBStr(.PicaPcNo)
                    r.PicaEicMethod = HPStrToVBStr(.PicaEicMethod)
                    r.PicaControlGroup = HPStrToVBStr(.PicaControlGroup)
                    r.PicaRetSystem = HPStrToVBStr(.PicaRetSystem)
                    r.PicaRsAc = HPStrToVBStr(.PicaRsAc)
                    r.PicaRsGroup = HPStrToVBStr(.PicaRsGroup)
                    ' PicaRetRate is the one COMP3ToVar call whose last argument is 6 instead of
                    ' 2. It is read with different settings from every amount around it.
                    r.PicaRetRate = COMP3ToVar(.PicaRetRate, 5, 6)
                    r.PicaRetMemberId = HPStrToVBStr(.PicaRetMemberId)
                    r.PicaUserDefined(0) = HPStrToVBStr(.PicaUserDefined_1)
                    r.PicaUserDefined(1) = HPStrToVBStr(.PicaUserDefined_2)
                    r.PicaUserDefined(2) = HPStrToVBStr(.PicaUserDefined_3)
                    r.PicaUserDefined(3) = HPStrToVBStr(.PicaUserDefined_4)
                    r.PicaUserDefined(4) = HPStrToVBStr(.PicaUserDefined_5)
                    ' The gross, tax and withholding fields from here on are single values or
                    ' five-slot arrays, all using the amount conversion.
                    r.PicaGross = COMP3ToVar(.PicaGross, 5, 2)
                    r.PicaCarGross = COMP3ToVar(.PicaCarGross, 5, 2)
                    r.PicaImputedGross(0) = COMP3ToVar(.PicaImputedGross_1, 5, 2)
                    r.PicaImputedGross(1) = COMP3ToVar(.PicaImputedGross_2, 5, 2)
                    r.PicaImputedGross(2) = COMP3ToVar(.PicaImputedGross_3, 5, 2)
                    r.PicaImputedGross(3) = COMP3ToVar(.PicaImputedGross_4, 5, 2)
                    r.PicaImputedGross(4) = COMP3ToVar(.PicaImputedGross_5, 5, 2)
                    r.PicaTaiGross(0) = COMP3ToVar(.PicaTaiGross_1, 5, 2)
                    r.PicaTaiGross(1) = COMP3ToVar(.PicaTaiGross_2, 5, 2)
                    r.PicaTaiGross(2) = COMP3ToVar(.PicaTaiGross_3, 5, 2)
                    r.PicaTaiGross(3) = COMP3ToVar(.PicaTaiGross_4, 5, 2)
                    r.PicaTaiGross(4) = COMP3ToVar(.PicaTaiGross_5, 5, 2)
                    r.PicaTsa(0) = COMP3ToVar(.PicaTsa_1, 5, 2)
                    r.PicaTsa(1) = COMP3ToVar(.PicaTsa_2, 5, 2)
                    r.PicaTsa(2) = COMP3ToVar(.PicaTsa_3, 5, 2)
                    r.PicaTsa(3) = COMP3ToVar(.PicaTsa_4, 5, 2)
                    r.PicaTsa(4) = COMP3ToVar(.PicaTsa_5, 5, 2)
                    r.PicaDefComp = COMP3ToVar(.PicaDefComp, 5, 2)
                    r.PicaNtxGross(0) = COMP3ToVar(.PicaNtxGross_1, 5, 2)
                    r.PicaNtxGross(1) = COMP3ToVar(.PicaNtxGross_2, 5, 2)
                    r.PicaNtxGross(2) = COMP3ToVar(.PicaNtxGross_3, 5, 2)
                    r.PicaNtxGross(3) = COMP3ToVar(.PicaNtxGross_4, 5, 2)
                    r.PicaNtxGross(4) = COMP3ToVar(.PicaNtxGross_5, 5, 2)
                    r.PicaTaiTax(0) = COMP3ToVar(.PicaTaiTax_1, 5, 2)
                    r.PicaTaiTax(1) = COMP3ToVar(.PicaTaiTax_2, 5, 2)
                    r.PicaTaiTax(2) = COMP3ToVar(.PicaTaiTax_3, 5, 2)
                    r.PicaTaiTax(3) = COMP3ToVar(.PicaTaiTax_4, 5, 2)
                    r.PicaTaiTax(4) = COMP3ToVar(.PicaTaiTax_5, 5, 2)
                    r.PicaAtax(0) = COMP3ToVar(.PicaAtax_1, 5, 2)
                    r.PicaAtax(1) = COMP3ToVar(.PicaAtax_2, 5, 2)
                    r.PicaAtax(2) = COMP3ToVar(.PicaAtax_3, 5, 2)
                    r.PicaAtax(3) = COMP3ToVar(.PicaAtax_4, 5, 2)
                    r.PicaAtax(4) = COMP3ToVar(.PicaAtax_5, 5, 2)
                    r.PicaFicaGross = COMP3ToVar(.PicaFicaGross, 5, 2)
                    r.PicaFica = COMP3ToVar(.PicaFica, 5, 2)
                    r.PicaMedicareGross = COMP3ToVar(.PicaMedicareGross, 5, 2)
                    r.PicaMedicare = COMP3ToVar(.PicaMedicare, 5, 2)
                    r.PicaSurvBen = COMP3ToVar(.PicaSurvBen, 5, 2)
                    r.PicaSdiGross = COMP3ToVar(.PicaSdiGross, 5, 2)
                    r.PicaSdi = COMP3ToVar(.PicaSdi, 5, 2)
                    r.PicaSuiGross = COMP3ToVar(.PicaSuiGross, 5, 2)
                    r.PicaSui = COMP3ToVar(.PicaSui, 5, 2)
                    ' The PicaRetS groups (SPaid, STs, SEmpr, SSubj) each fill only three slots, 0
                    ' through 2.
                    r.PicaRetSPaid(0) = COMP3ToVar(.PicaRetSPaid_1, 5, 2)
                    r.PicaRetSPaid(1) = COMP3ToVar(.PicaRetSPaid_2, 5, 2)
                    r.PicaRetSPaid(2) = COMP3ToVar(.PicaRetSPaid_3, 5, 2)
                    r.PicaDed = COMP3ToVar(.PicaDed, 5, 2)
                    r.PicaEic = COMP3ToVar(.PicaEic, 5, 2)
                    r.PicaNetPay = COMP3ToVar(.PicaNetPay, 5, 2)
                    r.PicaRetSTs(0) = COMP3ToVar(.PicaRetSTs_1, 5, 2)
                    r.PicaRetSTs(1) = COMP3ToVar(.PicaRetSTs_2, 5, 2)
                    r.PicaRetSTs(2) = COMP3ToVar(.PicaRetSTs_3, 5, 2)
                    r.PicaRetSEmpr(0) = COMP3ToVar(.PicaRetSEmpr_1, 5, 2)
                    r.PicaRetSEmpr(1) = COMP3ToVar(.PicaRetSEmpr_2, 5, 2)
                    r.PicaRetSEmpr(2) = COMP3ToVar(.PicaRetSEmpr_3, 5, 2)
                    r.PicaRetSSubj(0) = COMP3ToVar(.PicaRetSSubj_1, 5, 2)
                    r.PicaRetSSubj(1) = COMP3ToVar(.PicaRetSSubj_2, 5, 2)
                    r.PicaRetSSubj(2) = COMP3ToVar(.PicaRetSSubj_3, 5, 2)
                    r.PicaFicaEmpr = COMP3ToVar(.PicaFicaEmpr, 5, 2)
                    r.PicaMediEmpr = COMP3ToVar(.PicaMediEmpr, 5, 2)
                    ' This run of option and flag fields is text, so its values pass through
                    ' unchanged apart from the HPStrToVBStr conversion.
                    r.PicaPayLoc = HPStrToVBStr(.PicaPayLoc)
                    r.PicaStrsOption = HPStrToVBStr(.PicaStrsOption)
                    r.PicaPersOption = HPStrToVBStr(.PicaPersOption)
                    r.PicaFicaOption = HPStrToVBStr(.PicaFicaOption)
                    r.PicaRegSup = HPStrToVBStr(.PicaRegSup)
                    r.PicaDefMediFlag = HPStrToVBStr(.PicaDefMediFlag)
                    r.PicaVersion = HPStrToVBStr(.PicaVersion)
                    ' The PicaAddRetS pairs fill just two slots each.
                    r.PicaAddRetSPaid(0) = COMP3ToVar(.PicaAddRetSPaid_1, 5, 2)
                    r.PicaAddRetSPaid(1) = COMP3ToVar(.PicaAddRetSPaid_2, 5, 2)
                    r.PicaAddRetSTs(0) = COMP3ToVar(.PicaAddRetSTs_1, 5, 2)
                    r.PicaAddRetSTs(1) = COMP3ToVar(.PicaAddRetSTs_2, 5, 2)
                    ' Each additional tax amount and its matching gross are separate scalar
                    ' fields, both converted as amounts.
                    r.PicaAddFica = COMP3ToVar(.PicaAddFica, 5, 2)
                    r.PicaAddFicaGross = COMP3ToVar(.PicaAddFicaGross, 5, 2)
                    r.PicaAddMedicare = COMP3ToVar(.PicaAddMedicare, 5, 2)
                    r.PicaAddMedicareGross = COMP3ToVar(.PicaAddMedicareGross, 5, 2)
                    r.PicaAddSdi = COMP3ToVar(.PicaAddSdi, 5, 2)
                    r.PicaAddSdiGross = COMP3ToVar(.PicaAddSdiGross, 5, 2)
                    r.PicaAddSui = COMP3ToVar(.PicaAddSui, 5, 2)
                    r.PicaAddSuiGross = COMP3ToVar(.PicaAddSuiGross, 5, 2)
                    ' Birth, term, hire and audit dates use the same COMPToVBDate conversion as
                    ' the period dates.
                    r.PicaBirthDate = COMPToVBDate(.PicaBirthDate)
                    r.PicaTrs373b = HPStrToVBStr(.PicaTrs373b)
                    r.PicaRetOverride = HPStrToVBStr(.PicaRetOverride)
                    r.PicaBalOfContract = HPStrToVBStr(.PicaBalOfContract)
                    r.PicaTaxCalcType = HPStrToVBStr(.PicaTaxCalcType)
                    r.PicaDpoFlag = HPStrToVBStr(.PicaDpoFlag)
                    r.PicaTermDate = COMPToVBDate(.PicaTermDate)
                    r.PicaHireDate = COMPToVBDate(.PicaHireDate)
                    ' PicaAnnTaxFactor is kept as text through HPStrToVBStr rather than converted
                    ' to a number, even though the amount fields nearby are numeric.
                    r.PicaAnnTaxFactor = HPStrToVBStr(.PicaAnnTaxFactor)
                    r.PicaAuditId = HPStrToVBStr(.PicaAuditId)
                    r.PicaAuditDate = COMPToVBDate(.PicaAuditDate)
                    ' PicaAuditTime is the only field that goes through COMPToVar, with 0 as its
                    ' second argument. It is kept as a value rather than combined with
                    ' PicaAuditDate.
                    r.PicaAuditTime = COMPToVar(.PicaAuditTime, 0)
                End With

                ' Because XPI_D_BELRERA_RET_PCA is a structure, the caller receives r as a value.
                Return r
            Catch ex As Exception
                ' The message box is shown before the rethrow, so the exception reaches the caller
                ' only after the box has been dismissed.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new exception carries the original message and stack trace only as text. The
                ' original exception is not passed along as an inner exception, so callers cannot
                ' check its type.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_PCA.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

    End Structure

End Class
