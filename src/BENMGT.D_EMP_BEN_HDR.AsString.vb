' Serializes this benefit header's fields into one of two fixed-width record layouts, chosen by
' the format name passed to AsString. The value "QDBI" fills the sQDBIInt record, and any other
' value fills the sHPInt record. In both cases the filled record's own AsString produces the
' returned text. Each string field is padded to its slot width with PadRight, or replaced by
' spaces when it is Nothing, before a QSSHPNET helper converts it. Dates and numbers go through
' different QSSHPNET conversions for each layout, and any failure shows a message box and is
' rethrown as an ApplicationException.
Option Strict On

Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class BENMGT

    Partial Structure D_EMP_BEN_HDR
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The result comes from the target record's own AsString, so every field assignment in a
        ''' branch must finish before that branch's Return. The method writes only into the record
        ''' for the chosen layout and leaves the other record untouched.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Trim and UCase normalize the selector, so " qdbi " and "QDBI" both take the first
            ' branch. For example, "hp" becomes "HP", does not match "QDBI", and falls to Case
            ' Else.
            Select Case Trim(UCase(DataFormatString))
                ' The QDBI layout writes fewer fields than the other branch: BehPlSsn0, BehDiSsn,
                ' BehSsn0, BehSsn, BehDiNo, BehDiPkg, BehWsSsn0 and BehRfu are never set here, and
                ' some slot widths differ. A field added to the structure therefore has to be
                ' placed in each branch separately, with that layout's width and helper.
                Case "QDBI"

                    ' The Try covers every conversion, so a helper that throws on any one field
                    ' aborts the whole record. Fields assigned before the failure keep their new
                    ' values in sQDBIInt.
                    Try
                        ' Inside the With block, each ".Field" targets the member of sQDBIInt. The
                        ' bare name on the right-hand side is this structure's own field of the
                        ' same name, so the two are easy to confuse when editing.
                        With sQDBIInt
                            ' "Is Nothing = False" reads as "is not Nothing". The Else branch
                            ' substitutes blanks so that a missing value still fills the full slot
                            ' width.
                            If BehDist Is Nothing = False Then
                                ' BehDist goes through InflateString with width 3, "0" and False
                                ' here, while the other layout sends it through VBStrToHPStr with
                                ' width 2. Example: "AB" becomes "AB " after PadRight(3) and is
                                ' then handed to InflateString.
                                .BehDist = CType(QSSHPNET.InflateString(BehDist.PadRight(3), 3, "0", False), Char())
                            Else
                                ' Space(3) is three blanks, the same input that an all-blank value
                                ' of length three would give after PadRight(3).
                                .BehDist = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            End If
                            ' BehPlSsn has a 9-character slot in both layouts, with the same
                            ' helper and width.
                            If BehPlSsn Is Nothing = False Then
                                ' PadRight only lengthens a string and never shortens it. For
                                ' example, "1234567890".PadRight(9) is still ten characters, so
                                ' any cut to nine is left to VBStrToHPStr.
                                .BehPlSsn = CType(QSSHPNET.VBStrToHPStr(BehPlSsn.PadRight(9), 9), Char())
                            Else
                                .BehPlSsn = CType(QSSHPNET.VBStrToHPStr(Space(9), 9), Char())
                            End If
                            If BehPkg Is Nothing = False Then
                                .BehPkg = CType(QSSHPNET.VBStrToHPStr(BehPkg.PadRight(2), 2), Char())
                            Else
                                .BehPkg = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehLvl Is Nothing = False Then
                                .BehLvl = CType(QSSHPNET.VBStrToHPStr(BehLvl.PadRight(4), 4), Char())
                            Else
                                .BehLvl = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If BehPackage Is Nothing = False Then
                                .BehPackage = CType(QSSHPNET.VBStrToHPStr(BehPackage.PadRight(2), 2), Char())
                            Else
                                .BehPackage = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' Dates get no Nothing check. Here they go straight to
                            ' VBDateToHPUnsignedNum, whereas the other layout uses VBDateToCOMP
                            ' for the same field.
                            .BehAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(BehAuditDate), Char())
                            ' CObj boxes BehAuditTime for the general-value helper. The arguments
                            ' 8 and 0 are the same ones the other branch passes to VarToCOMP, so
                            ' change both together.
                            .BehAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(CObj(BehAuditTime), 8, 0), Char())
                            ' BehAuditId has an 8-character slot here but only 4 in the other
                            ' layout.
                            If BehAuditId Is Nothing = False Then
                                ' Example: "ABCDEF" becomes "ABCDEF  " here. In the other branch
                                ' PadRight(4) leaves it at six characters, which VBStrToHPStr then
                                ' receives.
                                .BehAuditId = CType(QSSHPNET.VBStrToHPStr(BehAuditId.PadRight(8), 8), Char())
                            Else
                                .BehAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If BehSeq Is Nothing = False Then
                                .BehSeq = CType(QSSHPNET.VBStrToHPStr(BehSeq.PadRight(4), 4), Char())
                            Else
                                .BehSeq = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If BehDftLevel Is Nothing = False Then
                                .BehDftLevel = CType(QSSHPNET.VBStrToHPStr(BehDftLevel.PadRight(4), 4), Char())
                            Else
                                .BehDftLevel = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' The eligibility, start and end dates use the same unsigned-numeric
                            ' date conversion as BehAuditDate in this layout.
                            .BehDateEligible = CType(QSSHPNET.VBDateToHPUnsignedNum(BehDateEligible), Char())
                            .BehDateStart = CType(QSSHPNET.VBDateToHPUnsignedNum(BehDateStart), Char())
                            .BehDateEnd = CType(QSSHPNET.VBDateToHPUnsignedNum(BehDateEnd), Char())
                            If BehStatus Is Nothing = False Then
                                .BehStatus = CType(QSSHPNET.VBStrToHPStr(BehStatus.PadRight(2), 2), Char())
                            Else
                                .BehStatus = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehFteCalc Is Nothing = False Then
                                .BehFteCalc = CType(QSSHPNET.VBStrToHPStr(BehFteCalc.PadRight(2), 2), Char())
                            Else
                                .BehFteCalc = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehFteLock Is Nothing = False Then
                                .BehFteLock = CType(QSSHPNET.VBStrToHPStr(BehFteLock.PadRight(2), 2), Char())
                            Else
                                .BehFteLock = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' BehFte uses the signed QDBI conversion with the arguments 3 and 4.
                            ' The other branch passes the same 3 and 4 to VarToCOMP3, and the two
                            ' must stay in step.
                            .BehFte = CType(QSSHPNET.VarToQDBISignedNum(CObj(BehFte), 3, 4), Char())
                            If BehBuNo Is Nothing = False Then
                                .BehBuNo = CType(QSSHPNET.VBStrToHPStr(BehBuNo.PadRight(2), 2), Char())
                            Else
                                .BehBuNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehAllocOpt Is Nothing = False Then
                                .BehAllocOpt = CType(QSSHPNET.VBStrToHPStr(BehAllocOpt.PadRight(2), 2), Char())
                            Else
                                .BehAllocOpt = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' Both percentage fields use the arguments 5 and 2, mirrored exactly
                            ' by the VarToCOMP3 calls in the other layout.
                            .BehEmpePercent = CType(QSSHPNET.VarToQDBISignedNum(CObj(BehEmpePercent), 5, 2), Char())
                            .BehEmprPercent = CType(QSSHPNET.VarToQDBISignedNum(CObj(BehEmprPercent), 5, 2), Char())
                            ' BehWsDi is handled like BehDist: InflateString at width 3 here, and
                            ' VBStrToHPStr at width 2 in the other layout.
                            If BehWsDi Is Nothing = False Then
                                .BehWsDi = CType(QSSHPNET.InflateString(BehWsDi.PadRight(3), 3, "0", False), Char())
                            Else
                                .BehWsDi = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            End If
                            ' In this layout BehWsSsn has no one-character BehWsSsn0 slot written
                            ' ahead of it, unlike the other branch.
                            If BehWsSsn Is Nothing = False Then
                                .BehWsSsn = CType(QSSHPNET.VBStrToHPStr(BehWsSsn.PadRight(9), 9), Char())
                            Else
                                .BehWsSsn = CType(QSSHPNET.VBStrToHPStr(Space(9), 9), Char())
                            End If
                            If BehSection125 Is Nothing = False Then
                                .BehSection125 = CType(QSSHPNET.VBStrToHPStr(BehSection125.PadRight(2), 2), Char())
                            Else
                                .BehSection125 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehPrimary Is Nothing = False Then
                                .BehPrimary = CType(QSSHPNET.VBStrToHPStr(BehPrimary.PadRight(2), 2), Char())
                            Else
                                .BehPrimary = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehCobra Is Nothing = False Then
                                .BehCobra = CType(QSSHPNET.VBStrToHPStr(BehCobra.PadRight(2), 2), Char())
                            Else
                                .BehCobra = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehUserFieldM Is Nothing = False Then
                                .BehUserFieldM = CType(QSSHPNET.VBStrToHPStr(BehUserFieldM.PadRight(2), 2), Char())
                            Else
                                .BehUserFieldM = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehUserFieldD Is Nothing = False Then
                                .BehUserFieldD = CType(QSSHPNET.VBStrToHPStr(BehUserFieldD.PadRight(2), 2), Char())
                            Else
                                .BehUserFieldD = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' BehDateEligibleEnd follows the same date rule as the other dates: no
                            ' Nothing check and the unsigned-numeric helper.
                            .BehDateEligibleEnd = CType(QSSHPNET.VBDateToHPUnsignedNum(BehDateEligibleEnd), Char())
                            If BehSalaryCalc Is Nothing = False Then
                                .BehSalaryCalc = CType(QSSHPNET.VBStrToHPStr(BehSalaryCalc.PadRight(2), 2), Char())
                            Else
                                .BehSalaryCalc = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehSalaryLock Is Nothing = False Then
                                .BehSalaryLock = CType(QSSHPNET.VBStrToHPStr(BehSalaryLock.PadRight(2), 2), Char())
                            Else
                                .BehSalaryLock = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' BehBaseSalary uses the unsigned conversion with 7 and 0, while
                            ' BehFte and the percentages above use the signed QDBI conversion. The
                            ' other layout packs this field with VarToCOMP3 using the same 7 and
                            ' 0.
                            .BehBaseSalary = CType(QSSHPNET.VarToHPUnsignedNum(CObj(BehBaseSalary), 7, 0), Char())
                            ' One-character flags pad to width 1, so a Nothing flag becomes a
                            ' single space.
                            If BehRecalcNeeded Is Nothing = False Then
                                .BehRecalcNeeded = CType(QSSHPNET.VBStrToHPStr(BehRecalcNeeded.PadRight(1), 1), Char())
                            Else
                                .BehRecalcNeeded = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' BehVbas is the last field this layout writes, and there is no BehRfu
                            ' slot here.
                            If BehVbas Is Nothing = False Then
                                .BehVbas = CType(QSSHPNET.VBStrToHPStr(BehVbas.PadRight(1), 1), Char())
                            Else
                                .BehVbas = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If

                            ' The Return inside the With and Try exits the function directly, so
                            ' the Case Else block is never reached on this path.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' MsgBox is modal, so the calling thread waits until the box is dismissed
                        ' before the exception is rethrown.
                        MsgBox("Error in public AsString.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' The new ApplicationException carries the original message and stack
                        ' trace only as text. Callers therefore catch ApplicationException rather
                        ' than the original exception type.
                        Throw New ApplicationException("Error in public AsString.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Every selector other than "QDBI" after normalization lands here, so an
                ' unrecognized name produces this layout without raising an error.
                Case Else
                    Try
                        ' As in the first branch, ".Field" is the sHPInt member and the bare name
                        ' is this structure's field.
                        With sHPInt
                            If BehDist Is Nothing = False Then
                                ' In this layout BehDist is a plain 2-character string through
                                ' VBStrToHPStr, with no InflateString call and no "0" argument.
                                .BehDist = CType(QSSHPNET.VBStrToHPStr(BehDist.PadRight(2), 2), Char())
                            Else
                                .BehDist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' BehPlSsn0 is a one-character slot ahead of BehPlSsn, and only this
                            ' branch writes it.
                            If BehPlSsn0 Is Nothing = False Then
                                .BehPlSsn0 = CType(QSSHPNET.VBStrToHPStr(BehPlSsn0.PadRight(1), 1), Char())
                            Else
                                .BehPlSsn0 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If BehPlSsn Is Nothing = False Then
                                .BehPlSsn = CType(QSSHPNET.VBStrToHPStr(BehPlSsn.PadRight(9), 9), Char())
                            Else
                                .BehPlSsn = CType(QSSHPNET.VBStrToHPStr(Space(9), 9), Char())
                            End If
                            If BehPkg Is Nothing = False Then
                                .BehPkg = CType(QSSHPNET.VBStrToHPStr(BehPkg.PadRight(2), 2), Char())
                            Else
                                .BehPkg = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehLvl Is Nothing = False Then
                                .BehLvl = CType(QSSHPNET.VBStrToHPStr(BehLvl.PadRight(4), 4), Char())
                            Else
                                .BehLvl = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' BehDiSsn, BehSsn0, BehSsn, BehDiNo and BehDiPkg are written only in
                            ' this branch, so their values have no effect on the QDBI output.
                            If BehDiSsn Is Nothing = False Then
                                .BehDiSsn = CType(QSSHPNET.VBStrToHPStr(BehDiSsn.PadRight(2), 2), Char())
                            Else
                                .BehDiSsn = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehSsn0 Is Nothing = False Then
                                .BehSsn0 = CType(QSSHPNET.VBStrToHPStr(BehSsn0.PadRight(1), 1), Char())
                            Else
                                .BehSsn0 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If BehSsn Is Nothing = False Then
                                ' BehSsn uses the same 9-character width as BehPlSsn, and the same
                                ' PadRight rule applies: longer values reach the helper untrimmed.
                                .BehSsn = CType(QSSHPNET.VBStrToHPStr(BehSsn.PadRight(9), 9), Char())
                            Else
                                .BehSsn = CType(QSSHPNET.VBStrToHPStr(Space(9), 9), Char())
                            End If
                            If BehDiNo Is Nothing = False Then
                                .BehDiNo = CType(QSSHPNET.VBStrToHPStr(BehDiNo.PadRight(2), 2), Char())
                            Else
                                .BehDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehDiPkg Is Nothing = False Then
                                .BehDiPkg = CType(QSSHPNET.VBStrToHPStr(BehDiPkg.PadRight(2), 2), Char())
                            Else
                                .BehDiPkg = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehPackage Is Nothing = False Then
                                .BehPackage = CType(QSSHPNET.VBStrToHPStr(BehPackage.PadRight(2), 2), Char())
                            Else
                                .BehPackage = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' Dates and the audit time are converted with VBDateToCOMP and
                            ' VarToCOMP here, in place of the unsigned-numeric helpers used for
                            ' QDBI.
                            .BehAuditDate = CType(QSSHPNET.VBDateToCOMP(BehAuditDate), Char())
                            .BehAuditTime = CType(QSSHPNET.VarToCOMP(CObj(BehAuditTime), 8, 0), Char())
                            ' Here BehAuditId pads to 4, half the width of the QDBI slot.
                            If BehAuditId Is Nothing = False Then
                                .BehAuditId = CType(QSSHPNET.VBStrToHPStr(BehAuditId.PadRight(4), 4), Char())
                            Else
                                .BehAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If BehSeq Is Nothing = False Then
                                .BehSeq = CType(QSSHPNET.VBStrToHPStr(BehSeq.PadRight(4), 4), Char())
                            Else
                                .BehSeq = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If BehDftLevel Is Nothing = False Then
                                .BehDftLevel = CType(QSSHPNET.VBStrToHPStr(BehDftLevel.PadRight(4), 4), Char())
                            Else
                                .BehDftLevel = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' The three date fields use VBDateToCOMP, the same conversion as
                            ' BehAuditDate in this branch.
                            .BehDateEligible = CType(QSSHPNET.VBDateToCOMP(BehDateEligible), Char())
                            .BehDateStart = CType(QSSHPNET.VBDateToCOMP(BehDateStart), Char())
                            .BehDateEnd = CType(QSSHPNET.VBDateToCOMP(BehDateEnd), Char())
                            If BehStatus Is Nothing = False Then
                                .BehStatus = CType(QSSHPNET.VBStrToHPStr(BehStatus.PadRight(2), 2), Char())
                            Else
                                .BehStatus = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehFteCalc Is Nothing = False Then
                                .BehFteCalc = CType(QSSHPNET.VBStrToHPStr(BehFteCalc.PadRight(2), 2), Char())
                            Else
                                .BehFteCalc = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehFteLock Is Nothing = False Then
                                .BehFteLock = CType(QSSHPNET.VBStrToHPStr(BehFteLock.PadRight(2), 2), Char())
                            Else
                                .BehFteLock = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' This layout packs BehFte with VarToCOMP3, and the two percentages
                            ' and the base salary below use the same helper.
                            .BehFte = CType(QSSHPNET.VarToCOMP3(CObj(BehFte), 3, 4), Char())
                            If BehBuNo Is Nothing = False Then
                                .BehBuNo = CType(QSSHPNET.VBStrToHPStr(BehBuNo.PadRight(2), 2), Char())
                            Else
                                .BehBuNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehAllocOpt Is Nothing = False Then
                                .BehAllocOpt = CType(QSSHPNET.VBStrToHPStr(BehAllocOpt.PadRight(2), 2), Char())
                            Else
                                .BehAllocOpt = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' The arguments 5 and 2 match those given to the signed QDBI
                            ' conversion, so the two layouts receive the same numeric arguments.
                            .BehEmpePercent = CType(QSSHPNET.VarToCOMP3(CObj(BehEmpePercent), 5, 2), Char())
                            .BehEmprPercent = CType(QSSHPNET.VarToCOMP3(CObj(BehEmprPercent), 5, 2), Char())
                            ' Here BehWsDi is 2 characters through VBStrToHPStr, against the
                            ' width-3 InflateString call in the QDBI branch.
                            If BehWsDi Is Nothing = False Then
                                .BehWsDi = CType(QSSHPNET.VBStrToHPStr(BehWsDi.PadRight(2), 2), Char())
                            Else
                                .BehWsDi = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' BehWsSsn0 exists only in this layout and sits ahead of BehWsSsn,
                            ' just as BehPlSsn0 does for BehPlSsn.
                            If BehWsSsn0 Is Nothing = False Then
                                .BehWsSsn0 = CType(QSSHPNET.VBStrToHPStr(BehWsSsn0.PadRight(1), 1), Char())
                            Else
                                .BehWsSsn0 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If BehWsSsn Is Nothing = False Then
                                .BehWsSsn = CType(QSSHPNET.VBStrToHPStr(BehWsSsn.PadRight(9), 9), Char())
                            Else
                                .BehWsSsn = CType(QSSHPNET.VBStrToHPStr(Space(9), 9), Char())
                            End If
                            If BehSection125 Is Nothing = False Then
                                .BehSection125 = CType(QSSHPNET.VBStrToHPStr(BehSection125.PadRight(2), 2), Char())
                            Else
                                .BehSection125 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehPrimary Is Nothing = False Then
                                .BehPrimary = CType(QSSHPNET.VBStrToHPStr(BehPrimary.PadRight(2), 2), Char())
                            Else
                                .BehPrimary = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehCobra Is Nothing = False Then
                                .BehCobra = CType(QSSHPNET.VBStrToHPStr(BehCobra.PadRight(2), 2), Char())
                            Else
                                .BehCobra = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehUserFieldM Is Nothing = False Then
                                .BehUserFieldM = CType(QSSHPNET.VBStrToHPStr(BehUserFieldM.PadRight(2), 2), Char())
                            Else
                                .BehUserFieldM = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehUserFieldD Is Nothing = False Then
                                .BehUserFieldD = CType(QSSHPNET.VBStrToHPStr(BehUserFieldD.PadRight(2), 2), Char())
                            Else
                                .BehUserFieldD = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' BehDateEligibleEnd uses the COMP date conversion like the other
                            ' dates in this branch.
                            .BehDateEligibleEnd = CType(QSSHPNET.VBDateToCOMP(BehDateEligibleEnd), Char())
                            If BehSalaryCalc Is Nothing = False Then
                                .BehSalaryCalc = CType(QSSHPNET.VBStrToHPStr(BehSalaryCalc.PadRight(2), 2), Char())
                            Else
                                .BehSalaryCalc = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If BehSalaryLock Is Nothing = False Then
                                .BehSalaryLock = CType(QSSHPNET.VBStrToHPStr(BehSalaryLock.PadRight(2), 2), Char())
                            Else
                                .BehSalaryLock = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' BehBaseSalary is packed with VarToCOMP3 using 7 and 0, while the
                            ' QDBI branch uses the unsigned conversion with the same arguments.
                            .BehBaseSalary = CType(QSSHPNET.VarToCOMP3(CObj(BehBaseSalary), 7, 0), Char())
                            If BehRecalcNeeded Is Nothing = False Then
                                .BehRecalcNeeded = CType(QSSHPNET.VBStrToHPStr(BehRecalcNeeded.PadRight(1), 1), Char())
                            Else
                                .BehRecalcNeeded = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            If BehVbas Is Nothing = False Then
                                .BehVbas = CType(QSSHPNET.VBStrToHPStr(BehVbas.PadRight(1), 1), Char())
                            Else
                                .BehVbas = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                            End If
                            ' BehRfu is a 34-character slot written only in this layout, and a
                            ' Nothing value becomes 34 spaces.
                            If BehRfu Is Nothing = False Then
                                .BehRfu = CType(QSSHPNET.VBStrToHPStr(BehRfu.PadRight(34), 34), Char())
                            Else
                                .BehRfu = CType(QSSHPNET.VBStrToHPStr(Space(34), 34), Char())
                            End If

                            ' The text comes from sHPInt's own AsString once every slot above has
                            ' been assigned.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' The message text is identical to the one in the QDBI branch, so it does
                        ' not say which layout was being built when the error occurred.
                        MsgBox("Error in public AsString.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        ' As in the first branch, callers receive only an ApplicationException
                        ' whose text embeds the original message and stack trace.
                        Throw New ApplicationException("Error in public AsString.  Class>BENMGT and structure>D_EMP_BEN_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

    End Structure

End Class
