' Builds the fixed-width record text for one deduction rate entry, in one of two layouts chosen by
' the format argument. AsString copies the record's fields in order into a buffer object reached
' through the LorroZo.Databases.PERPAY.M_DED_RATE type. Strings are blank-padded, and numbers and
' dates go through QSSHPNET converters. It then returns the buffer's own AsString text. Both
' layouts write the same fields but use different converters and different widths for the first
' key field and the audit id. Any failure is shown in a message box and rethrown as an
' ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure M_DED_RATE : Implements IMasterfileRetriever

        'Record Key For Deduction Rate Table

        'Vendor Number


        'Deduction Code


        'Total Amount Of Deduction/Benefit


        'Employer Contribution


        'Prorate Flag


        'Employer Re-Activate


        'Basis Of Billing


        'Minimum FTE


        'Maximum FTE


        'Fte Charge Percent



        'Audit Id


        'Audit Date


        'Audit Time


        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim HoldString As String
            HoldString = Trim(UCase(DataFormatString))

            ' The format name is upper-cased and trimmed before this test, so "qdbi" or " QDBI "
            ' select the first layout, while a blank value, a null or any other text falls through
            ' to the second layout.
            If HoldString = "QDBI" Then
                Try
                    ' The buffer is named through a type path, so every call uses the same
                    ' instance. Each assignment below overwrites what an earlier call left there,
                    ' and the result is read back only after all fields are set.
                    With LorroZo.Databases.PERPAY.M_DED_RATE.sQDBIInt
                        ' A null string becomes blanks of the field width. PadRight only widens:
                        ' "7".PadRight(3) gives "7  ", while a value already longer than the width
                        ' reaches the converter at its full length.
                        If MdrDiNo IsNot Nothing Then
                            ' In this layout the first key field is three characters wide and goes
                            ' through InflateString with a "0" argument, where the other layout
                            ' uses a two-character VBStrToHPStr field.
                            .MdrDiNo = QSSHPNET.InflateString(MdrDiNo.PadRight(3), 3, "0", False)
                        Else
                            .MdrDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If

                        If MdrVdNo IsNot Nothing Then
                            .MdrVdNo = QSSHPNET.VBStrToHPStr(MdrVdNo.PadRight(4), 4)
                        Else
                            .MdrVdNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If MdrCode IsNot Nothing Then
                            .MdrCode = QSSHPNET.VBStrToHPStr(MdrCode.PadRight(4), 4)
                        Else
                            .MdrCode = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' Amounts are passed as they stand with no null test, so a missing value
                        ' is handled inside VarToQDBISignedNum. Both amounts use the same (5, 2)
                        ' pair in each layout.
                        .MdrTotalAmount = QSSHPNET.VarToQDBISignedNum(MdrTotalAmount, 5, 2)

                        .MdrEmprAmount = QSSHPNET.VarToQDBISignedNum(MdrEmprAmount, 5, 2)

                        If MdrProrateFlag IsNot Nothing Then
                            .MdrProrateFlag = QSSHPNET.VBStrToHPStr(MdrProrateFlag.PadRight(1), 1)
                        Else
                            .MdrProrateFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If MdrEmpxFlag IsNot Nothing Then
                            .MdrEmpxFlag = QSSHPNET.VBStrToHPStr(MdrEmpxFlag.PadRight(1), 1)
                        Else
                            .MdrEmpxFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If MdrBillingBasis IsNot Nothing Then
                            .MdrBillingBasis = QSSHPNET.VBStrToHPStr(MdrBillingBasis.PadRight(2), 2)
                        Else
                            .MdrBillingBasis = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        ' Each FTE array is read at indexes 0 to 4, so it needs at least five
                        ' elements. A shorter or null array raises an exception that the Catch
                        ' below rewraps. Index n goes to the field suffixed n+1, for example
                        ' MdrFteLo(0) to MdrFteLo_1.
                        .MdrFteLo_1 = QSSHPNET.VarToQDBISignedNum(MdrFteLo(0), 3, 4)

                        .MdrFteLo_2 = QSSHPNET.VarToQDBISignedNum(MdrFteLo(1), 3, 4)

                        .MdrFteLo_3 = QSSHPNET.VarToQDBISignedNum(MdrFteLo(2), 3, 4)

                        .MdrFteLo_4 = QSSHPNET.VarToQDBISignedNum(MdrFteLo(3), 3, 4)

                        .MdrFteLo_5 = QSSHPNET.VarToQDBISignedNum(MdrFteLo(4), 3, 4)

                        .MdrFteHi_1 = QSSHPNET.VarToQDBISignedNum(MdrFteHi(0), 3, 4)

                        .MdrFteHi_2 = QSSHPNET.VarToQDBISignedNum(MdrFteHi(1), 3, 4)

                        .MdrFteHi_3 = QSSHPNET.VarToQDBISignedNum(MdrFteHi(2), 3, 4)

                        .MdrFteHi_4 = QSSHPNET.VarToQDBISignedNum(MdrFteHi(3), 3, 4)

                        .MdrFteHi_5 = QSSHPNET.VarToQDBISignedNum(MdrFteHi(4), 3, 4)

                        .MdrFte_1 = QSSHPNET.VarToQDBISignedNum(MdrFte(0), 3, 4)

                        .MdrFte_2 = QSSHPNET.VarToQDBISignedNum(MdrFte(1), 3, 4)

                        .MdrFte_3 = QSSHPNET.VarToQDBISignedNum(MdrFte(2), 3, 4)

                        .MdrFte_4 = QSSHPNET.VarToQDBISignedNum(MdrFte(3), 3, 4)

                        .MdrFte_5 = QSSHPNET.VarToQDBISignedNum(MdrFte(4), 3, 4)

                        ' The null test here is on each element, not on the array. A null entry
                        ' becomes two blanks, but a null or short MdrUseActual array still throws.
                        If MdrUseActual(0) IsNot Nothing Then
                            .MdrUseActual_1 = QSSHPNET.VBStrToHPStr(MdrUseActual(0).PadRight(2), 2)
                        Else
                            .MdrUseActual_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If MdrUseActual(1) IsNot Nothing Then
                            .MdrUseActual_2 = QSSHPNET.VBStrToHPStr(MdrUseActual(1).PadRight(2), 2)
                        Else
                            .MdrUseActual_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If MdrUseActual(2) IsNot Nothing Then
                            .MdrUseActual_3 = QSSHPNET.VBStrToHPStr(MdrUseActual(2).PadRight(2), 2)
                        Else
                            .MdrUseActual_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If MdrUseActual(3) IsNot Nothing Then
                            .MdrUseActual_4 = QSSHPNET.VBStrToHPStr(MdrUseActual(3).PadRight(2), 2)
                        Else
                            .MdrUseActual_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If MdrUseActual(4) IsNot Nothing Then
                            .MdrUseActual_5 = QSSHPNET.VBStrToHPStr(MdrUseActual(4).PadRight(2), 2)
                        Else
                            .MdrUseActual_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        ' The audit id is eight characters wide here and four in the other layout,
                        ' so "ABC" is written as "ABC     " here and as "ABC " there.
                        If MdrAuditId IsNot Nothing Then
                            .MdrAuditId = QSSHPNET.VBStrToHPStr(MdrAuditId.PadRight(8), 8)
                        Else
                            .MdrAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        ' Date and time use the unsigned HP converters in this layout. The time
                        ' uses the (8, 0) pair, and the other layout uses the same pair.
                        .MdrAuditDate = QSSHPNET.VBDateToHPUnsignedNum(MdrAuditDate)

                        .MdrAuditTime = QSSHPNET.VarToHPUnsignedNum(MdrAuditTime, 8, 0)
                        ' The result is read from sQDBIInt only after every field in this branch
                        ' has been filled.
                        AsString = sQDBIInt.AsString()
                    End With
                Catch excptn As Exception
                    ' The dialog is modal, so the caller waits until it is dismissed. The
                    ' ApplicationException that follows carries the original message and stack
                    ' trace as text inside its own message.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_DED_RATE.  message>" & excptn.Message.ToString & "<stacktrace>" & excptn.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_DED_RATE.  message>" & excptn.Message.ToString & "<stacktrace>" & excptn.StackTrace.ToString)
                End Try

            Else
                Try
                    ' Same field order as the first layout, but numbers are packed with VarToCOMP3
                    ' and date and time with the COMP converters.
                    With LorroZo.Databases.PERPAY.M_DED_RATE.sHPInt
                        If MdrDiNo IsNot Nothing Then
                            ' Two characters here against three in the first layout, blank-padded
                            ' through VBStrToHPStr rather than passed through InflateString.
                            .MdrDiNo = QSSHPNET.VBStrToHPStr(MdrDiNo.PadRight(2), 2)
                        Else
                            .MdrDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If MdrVdNo IsNot Nothing Then
                            .MdrVdNo = QSSHPNET.VBStrToHPStr(MdrVdNo.PadRight(4), 4)
                        Else
                            .MdrVdNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If MdrCode IsNot Nothing Then
                            .MdrCode = QSSHPNET.VBStrToHPStr(MdrCode.PadRight(4), 4)
                        Else
                            .MdrCode = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' Same (5, 2) pair as the first layout, so only the packing differs
                        ' between the two records.
                        .MdrTotalAmount = QSSHPNET.VarToCOMP3(MdrTotalAmount, 5, 2)

                        .MdrEmprAmount = QSSHPNET.VarToCOMP3(MdrEmprAmount, 5, 2)

                        If MdrProrateFlag IsNot Nothing Then
                            .MdrProrateFlag = QSSHPNET.VBStrToHPStr(MdrProrateFlag.PadRight(1), 1)
                        Else
                            .MdrProrateFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If MdrEmpxFlag IsNot Nothing Then
                            .MdrEmpxFlag = QSSHPNET.VBStrToHPStr(MdrEmpxFlag.PadRight(1), 1)
                        Else
                            .MdrEmpxFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If MdrBillingBasis IsNot Nothing Then
                            .MdrBillingBasis = QSSHPNET.VBStrToHPStr(MdrBillingBasis.PadRight(2), 2)
                        Else
                            .MdrBillingBasis = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        ' Same five-element requirement on each FTE array as in the first layout,
                        ' with the same (3, 4) pair for every entry.
                        .MdrFteLo_1 = QSSHPNET.VarToCOMP3(MdrFteLo(0), 3, 4)

                        .MdrFteLo_2 = QSSHPNET.VarToCOMP3(MdrFteLo(1), 3, 4)

                        .MdrFteLo_3 = QSSHPNET.VarToCOMP3(MdrFteLo(2), 3, 4)

                        .MdrFteLo_4 = QSSHPNET.VarToCOMP3(MdrFteLo(3), 3, 4)

                        .MdrFteLo_5 = QSSHPNET.VarToCOMP3(MdrFteLo(4), 3, 4)

                        .MdrFteHi_1 = QSSHPNET.VarToCOMP3(MdrFteHi(0), 3, 4)

                        .MdrFteHi_2 = QSSHPNET.VarToCOMP3(MdrFteHi(1), 3, 4)

                        .MdrFteHi_3 = QSSHPNET.VarToCOMP3(MdrFteHi(2), 3, 4)

                        .MdrFteHi_4 = QSSHPNET.VarToCOMP3(MdrFteHi(3), 3, 4)

                        .MdrFteHi_5 = QSSHPNET.VarToCOMP3(MdrFteHi(4), 3, 4)

                        .MdrFte_1 = QSSHPNET.VarToCOMP3(MdrFte(0), 3, 4)

                        .MdrFte_2 = QSSHPNET.VarToCOMP3(MdrFte(1), 3, 4)

                        .MdrFte_3 = QSSHPNET.VarToCOMP3(MdrFte(2), 3, 4)

                        .MdrFte_4 = QSSHPNET.VarToCOMP3(MdrFte(3), 3, 4)

                        .MdrFte_5 = QSSHPNET.VarToCOMP3(MdrFte(4), 3, 4)

                        ' As above, a null element becomes two blanks, while a null array throws
                        ' into the Catch.
                        If MdrUseActual(0) IsNot Nothing Then
                            .MdrUseActual_1 = QSSHPNET.VBStrToHPStr(MdrUseActual(0).PadRight(2), 2)
                        Else
                            .MdrUseActual_1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If MdrUseActual(1) IsNot Nothing Then
                            .MdrUseActual_2 = QSSHPNET.VBStrToHPStr(MdrUseActual(1).PadRight(2), 2)
                        Else
                            .MdrUseActual_2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If MdrUseActual(2) IsNot Nothing Then
                            .MdrUseActual_3 = QSSHPNET.VBStrToHPStr(MdrUseActual(2).PadRight(2), 2)
                        Else
                            .MdrUseActual_3 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If MdrUseActual(3) IsNot Nothing Then
                            .MdrUseActual_4 = QSSHPNET.VBStrToHPStr(MdrUseActual(3).PadRight(2), 2)
                        Else
                            .MdrUseActual_4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If MdrUseActual(4) IsNot Nothing Then
                            .MdrUseActual_5 = QSSHPNET.VBStrToHPStr(MdrUseActual(4).PadRight(2), 2)
                        Else
                            .MdrUseActual_5 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        If MdrAuditId IsNot Nothing Then
                            ' Four characters wide here. PadRight does not shorten, so a longer id
                            ' still reaches the converter at full length.
                            .MdrAuditId = QSSHPNET.VBStrToHPStr(MdrAuditId.PadRight(4), 4)
                        Else
                            .MdrAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' VBDateToCOMP takes the place of the unsigned date converter used in the
                        ' first layout.
                        .MdrAuditDate = QSSHPNET.VBDateToCOMP(MdrAuditDate)

                        .MdrAuditTime = QSSHPNET.VarToCOMP(MdrAuditTime, 8, 0)
                        ' The returned text is read from sHPInt after every field in this branch
                        ' is set.
                        AsString = sHPInt.AsString()
                    End With
                Catch excptn As Exception
                    ' The message text matches the first branch exactly, so the report alone does
                    ' not show which layout was being built when the failure happened.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_DED_RATE.  message>" & excptn.Message.ToString & "<stacktrace>" & excptn.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_DED_RATE.  message>" & excptn.Message.ToString & "<stacktrace>" & excptn.StackTrace.ToString)
                End Try
            End If
        End Function


    End Structure

End Class
