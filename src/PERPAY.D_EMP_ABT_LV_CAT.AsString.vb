' Builds a fixed-width record string from the structure's fields in one of two host layouts,
' chosen by a format string. "QDBI" fills the sQDBIInt buffer, and any other value fills sHPInt,
' which carries extra key fields, packed balances and a shorter audit id. Each text field is
' space-padded, or blank-filled when Nothing, and each value goes through a conversion helper
' before the buffer's own AsString renders the record. Any failure is shown in a message box and
' then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY


    Partial Public Structure D_EMP_ABT_LV_CAT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

        Dim lHostPlatform As String

        ' Upper-casing and trimming make the test tolerant of case and surrounding blanks, so "
        ' qdbi " becomes "QDBI".
        lHostPlatform = Trim(UCase(DataFormatString))

        ' Only an exact "QDBI" after normalising takes this branch. Every other value, including
        ' an empty string, produces the HP layout below.
        If lHostPlatform = "QDBI" Then

        Try
            With sQDBIInt
                ' In this layout the field is three characters wide and goes through
                ' QSSHPNET.InflateString with "0" as its fill argument, unlike the other text
                ' fields. Nothing is first turned into three spaces.
                If EalcDiSsn IsNot Nothing Then
                    .EalcDiSsn = QSSHPNET.InflateString(EalcDiSsn.PadRight(3), 3, "0", False)
                Else
                    .EalcDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)

                End If
                    ' The digit and scale arguments here are 9 and 0. The HP branch sends the same
                    ' value with the same arguments.
                    .EalcSsn = VarToHPUnsignedNum(EalcSsn, 9, 0)
                    If EalcLg IsNot Nothing Then
                        ' PadRight only lengthens a value and never shortens it, so a value longer
                        ' than 2 is passed whole, and any cutting to width is left to
                        ' VBStrToHPStr.
                        .EalcLg = VBStrToHPStr(EalcLg.PadRight(2), 2)
                    Else
                        .EalcLg = VBStrToHPStr(Space(2), 2)

                    End If
                    If EalcCat IsNot Nothing Then
                        .EalcCat = VBStrToHPStr(EalcCat.PadRight(8), 8)
                    Else
                        .EalcCat = VBStrToHPStr(Space(8), 8)

                    End If
                If EalcLgCode IsNot Nothing Then
                    .EalcLgCode = VBStrToHPStr(EalcLgCode.PadRight(2), 2)
                Else
                    .EalcLgCode = VBStrToHPStr(Space(2), 2)

                End If
                If EalcCategory IsNot Nothing Then
                    .EalcCategory = VBStrToHPStr(EalcCategory.PadRight(8), 8)
                Else
                    .EalcCategory = VBStrToHPStr(Space(8), 8)

                End If
                    ' This layout converts dates with VBDateToHPUnsignedNum, while the HP layout
                    ' uses VBDateToCOMP for the same fields.
                    .EalcLgStartDate = VBDateToHPUnsignedNum(EalcLgStartDate)
                    .EalcLgEndDate = VBDateToHPUnsignedNum(EalcLgEndDate)
                    ' Array slots 0 to 9 map to buffer fields _1 to _10. EalcBalance needs at
                    ' least ten elements: a shorter array raises an index error, which the Catch
                    ' below rethrows.
                    .EalcBalance_1 = VarToQDBISignedNum(EalcBalance(0), 5, 2)
                    .EalcBalance_2 = VarToQDBISignedNum(EalcBalance(1), 5, 2)
                    .EalcBalance_3 = VarToQDBISignedNum(EalcBalance(2), 5, 2)
                    .EalcBalance_4 = VarToQDBISignedNum(EalcBalance(3), 5, 2)
                    .EalcBalance_5 = VarToQDBISignedNum(EalcBalance(4), 5, 2)
                    .EalcBalance_6 = VarToQDBISignedNum(EalcBalance(5), 5, 2)
                    .EalcBalance_7 = VarToQDBISignedNum(EalcBalance(6), 5, 2)
                    .EalcBalance_8 = VarToQDBISignedNum(EalcBalance(7), 5, 2)
                    .EalcBalance_9 = VarToQDBISignedNum(EalcBalance(8), 5, 2)
                    .EalcBalance_10 = VarToQDBISignedNum(EalcBalance(9), 5, 2)
                    If EalcAuditId IsNot Nothing Then
                        ' The audit id is 8 characters in this layout, but only 4 in the HP
                        ' layout.
                        .EalcAuditId = VBStrToHPStr(EalcAuditId.PadRight(8), 8)
                    Else
                        .EalcAuditId = VBStrToHPStr(Space(8), 8)

                    End If
                    .EalcAuditDate = VBDateToHPUnsignedNum(EalcAuditDate)
                    .EalcAuditTime = VarToHPUnsignedNum(EalcAuditTime, 8, 0)

                End With
                ' The record text comes from the buffer only after every field has been assigned,
                ' so fields not set above keep whatever the buffer already held.
                AsString = sQDBIInt.AsString
            Catch myEx As Exception
            ' The message box appears before the rethrow, so an interactive caller sees the error
            ' even if a caller higher up handles the exception.
            MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  message>" & myEx.Message.ToString &
                "<stacktrace>" & myEx.StackTrace.ToString)

            ' The new exception holds the original message and stack trace only as text and is not
            ' linked to myEx as an inner exception.
            Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  message>" & myEx.Message.ToString &
                "<stacktrace>" & myEx.StackTrace.ToString)
        End Try


        Else

        Try
            ' This layout adds fields the QDBI layout lacks: the numbered SSN groups (…0, …1, …2),
            ' EalcDiNo, EalcLgNo, EalcLg2 and EalcLg3.
            With sHPInt
                If EalcDiSsn IsNot Nothing Then
                    .EalcDiSsn = VBStrToHPStr(EalcDiSsn.PadRight(2), 2)
                Else
                    .EalcDiSsn = VBStrToHPStr(Space(2), 2)

                End If
                    ' A one-digit field precedes each nine-digit SSN field. The same pairing
                    ' repeats for the suffixes 1 and 2 below.
                    .EalcSsn0 = VarToHPUnsignedNum(EalcSsn0, 1, 0)
                    .EalcSsn = VarToHPUnsignedNum(EalcSsn, 9, 0)
                    If EalcLg IsNot Nothing Then
                        .EalcLg = VBStrToHPStr(EalcLg.PadRight(2), 2)
                    Else
                        .EalcLg = VBStrToHPStr(Space(2), 2)

                    End If
                    If EalcCat IsNot Nothing Then
                        .EalcCat = VBStrToHPStr(EalcCat.PadRight(8), 8)
                    Else
                        .EalcCat = VBStrToHPStr(Space(8), 8)

                    End If
                    If EalcDiSsn1 IsNot Nothing Then
                        .EalcDiSsn1 = VBStrToHPStr(EalcDiSsn1.PadRight(2), 2)
                    Else
                        .EalcDiSsn1 = VBStrToHPStr(Space(2), 2)

                    End If
                    .EalcSsn01 = VarToHPUnsignedNum(EalcSsn01, 1, 0)
                    .EalcSsn1 = VarToHPUnsignedNum(EalcSsn1, 9, 0)
                    If EalcLg2 IsNot Nothing Then
                        .EalcLg2 = VBStrToHPStr(EalcLg2.PadRight(2), 2)
                    Else
                        .EalcLg2 = VBStrToHPStr(Space(2), 2)

                    End If
                    If EalcDiSsn2 IsNot Nothing Then
                        .EalcDiSsn2 = VBStrToHPStr(EalcDiSsn2.PadRight(2), 2)
                    Else
                        .EalcDiSsn2 = VBStrToHPStr(Space(2), 2)

                    End If
                    .EalcSsn02 = VarToHPUnsignedNum(EalcSsn02, 1, 0)
                    .EalcSsn2 = VarToHPUnsignedNum(EalcSsn2, 9, 0)
                If EalcDiNo IsNot Nothing Then
                    .EalcDiNo = VBStrToHPStr(EalcDiNo.PadRight(2), 2)
                Else
                    .EalcDiNo = VBStrToHPStr(Space(2), 2)

                End If
                    If EalcLgNo IsNot Nothing Then
                        .EalcLgNo = VBStrToHPStr(EalcLgNo.PadRight(2), 2)
                    Else
                        .EalcLgNo = VBStrToHPStr(Space(2), 2)

                    End If
                If EalcLgCode IsNot Nothing Then
                    .EalcLgCode = VBStrToHPStr(EalcLgCode.PadRight(2), 2)
                Else
                    .EalcLgCode = VBStrToHPStr(Space(2), 2)

                End If
                If EalcCategory IsNot Nothing Then
                    .EalcCategory = VBStrToHPStr(EalcCategory.PadRight(8), 8)
                Else
                    .EalcCategory = VBStrToHPStr(Space(8), 8)

                End If
                    .EalcLgStartDate = VBDateToCOMP(EalcLgStartDate)
                    .EalcLgEndDate = VBDateToCOMP(EalcLgEndDate)
                    ' Balances use VarToCOMP3 here instead of VarToQDBISignedNum, with the same 5
                    ' and 2 arguments and the same ten array slots.
                    .EalcBalance_1 = VarToCOMP3(EalcBalance(0), 5, 2)
                    .EalcBalance_2 = VarToCOMP3(EalcBalance(1), 5, 2)
                    .EalcBalance_3 = VarToCOMP3(EalcBalance(2), 5, 2)
                    .EalcBalance_4 = VarToCOMP3(EalcBalance(3), 5, 2)
                    .EalcBalance_5 = VarToCOMP3(EalcBalance(4), 5, 2)
                    .EalcBalance_6 = VarToCOMP3(EalcBalance(5), 5, 2)
                    .EalcBalance_7 = VarToCOMP3(EalcBalance(6), 5, 2)
                    .EalcBalance_8 = VarToCOMP3(EalcBalance(7), 5, 2)
                    .EalcBalance_9 = VarToCOMP3(EalcBalance(8), 5, 2)
                    .EalcBalance_10 = VarToCOMP3(EalcBalance(9), 5, 2)
                    If EalcAuditId IsNot Nothing Then
                        .EalcAuditId = VBStrToHPStr(EalcAuditId.PadRight(4), 4)
                    Else
                        .EalcAuditId = VBStrToHPStr(Space(4), 4)

                    End If
                    .EalcAuditDate = VBDateToCOMP(EalcAuditDate)
                    ' The audit time uses VarToCOMP with 8 and 0, where the QDBI layout uses
                    ' VarToHPUnsignedNum.
                    .EalcAuditTime = VarToCOMP(EalcAuditTime, 8, 0)
                    ' EalcLg3 is assigned after the audit fields and exists only in this layout.
                    If EalcLg3 IsNot Nothing Then
                        .EalcLg3 = VBStrToHPStr(EalcLg3.PadRight(2), 2)
                    Else
                        .EalcLg3 = VBStrToHPStr(Space(2), 2)

                    End If

            End With
            AsString = sHPInt.AsString
        Catch myEx As Exception
            MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  message>" & myEx.Message.ToString &
                "<stacktrace>" & myEx.StackTrace.ToString)

                ' This rethrow matches the QDBI branch, so callers get the same exception type
                ' whichever layout was requested.
                Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_ABT_LV_CAT.  message>" & myEx.Message.ToString &
                    "<stacktrace>" & myEx.StackTrace.ToString)

            End Try

        End If


        End Function

    End Structure

End Class
