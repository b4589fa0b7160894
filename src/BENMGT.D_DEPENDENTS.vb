' Builds the fixed-width text image of a D_DEPENDENTS record from the structure's public fields,
' in one of two layouts chosen by the caller's format string. AsString copies each value into
' either the sQDBIInt or the sHPInt member, padding text to its slot width and converting dates
' and the audit time through QSSHPNET helpers. It then returns that member's own AsString result.
' The two layouts differ in slot widths, in how dates and the audit time are encoded, and in which
' fields they carry. Each call overwrites the fields it assigns in the chosen member, and any
' conversion failure is shown in a message box before an ApplicationException is thrown.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class BENMGT

    '*************************************************************************
    ''' <summary>
    ''' The D_DEPENDENTS structure stores both the modelR and QDBI classes.  Its properties are taken from the D_DEPENDENTS Fox file.  The class has methods for converting/accessing data between an incomming
    ''' N810F as a byte array and data within the structure.  All properties are derived from the D_DEPENDENTS fox file.
    ''' </summary>
    ''' <remarks>
    ''' BENMGT  Table>(Fox)D_DEPENDENTS.
    ''' </remarks>
    '''************************************************************************
    Partial Public Structure D_DEPENDENTS
        Implements IMasterfileRetriever

        '*************************************************************************
        ''' <summary>
        ''' The AsString function exposes this structure as a string according to the fields and lengths defined for the D_DEPENDENTS Fox file.  A class constant identifies the length of the byte
        ''' array created.  This array can then be copied to a byte array created to hold the incomming N810F before being parsed by the structure.
        ''' </summary>
        ''' <returns>This function returns a string containing the contents of the D_DEPENDENTS structure.</returns>
        ''' <remarks>The N186M record is always described as a structure but this record is written and read by the N810F from bytes,
        ''' there is no structure within the incomming bytes (it is just a 400 character array).  But the N810F return record will always
        ''' return a series of fields separated by [RS].  The structure is provided to map the incoming array to fields that can be read easily.</remarks>
        '''*************************************************************************
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Both branches either assign this from the inner member's AsString or throw, so the
            ' empty start value is only returned if that inner call itself yields an empty string.
            Dim CS_AsString As String = ""
            ' Normalising first makes the match forgiving, so " qdbi " and "Qdbi" both select the
            ' QDBI layout. Any other value, including an empty string or a misspelling, silently
            ' falls through to the second layout rather than raising an error.
            DataFormatString = Trim(UCase(DataFormatString))
            ' QDBI layout: numeric fields go through the HPUnsignedNum converters, and the widths
            ' for BdpDiSsn and BdpAuditId differ from the other branch.
            If DataFormatString = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each string member follows the same pattern: a Nothing value is replaced
                        ' by spaces of the slot width, and a set value is right-padded to that
                        ' width. PadRight never shortens, so a value longer than the slot reaches
                        ' the converter at its full length, and whatever happens to the extra
                        ' characters is up to QSSHPNET.
                        If BdpDiSsn IsNot Nothing Then
                            ' Only this field uses InflateString, with a width of 3 and a "0"
                            ' argument, where the other layout sends the same value through
                            ' VBStrToHPStr at width 2. A value of "1" is padded to "1" plus two
                            ' spaces before it is passed in.
                            .BdpDiSsn = QSSHPNET.InflateString(BdpDiSsn.PadRight(3), 3, "0", False)
                        Else
                            .BdpDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If BdpSsn IsNot Nothing Then
                            .BdpSsn = QSSHPNET.VBStrToHPStr(BdpSsn.PadRight(9), 9)
                        Else
                            .BdpSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                        End If
                        If BdpDepSsn IsNot Nothing Then
                            .BdpDepSsn = QSSHPNET.VBStrToHPStr(BdpDepSsn.PadRight(9), 9)
                        Else
                            .BdpDepSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                        End If
                        If BdpName IsNot Nothing Then
                            ' Example: "SMITH" becomes "SMITH" followed by 25 spaces, filling the
                            ' 30-character slot before conversion.
                            .BdpName = QSSHPNET.VBStrToHPStr(BdpName.PadRight(30), 30)
                        Else
                            .BdpName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If BdpSex IsNot Nothing Then
                            .BdpSex = QSSHPNET.VBStrToHPStr(BdpSex.PadRight(2), 2)
                        Else
                            .BdpSex = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Dates have no Nothing check here. Whatever the date member holds,
                        ' including its default, is handed straight to VBDateToHPUnsignedNum.
                        .BdpBirthDate = QSSHPNET.VBDateToHPUnsignedNum(BdpBirthDate)
                        If BdpRelation IsNot Nothing Then
                            .BdpRelation = QSSHPNET.VBStrToHPStr(BdpRelation.PadRight(2), 2)
                        Else
                            .BdpRelation = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .BdpDateStart = QSSHPNET.VBDateToHPUnsignedNum(BdpDateStart)
                        .BdpDateEnd = QSSHPNET.VBDateToHPUnsignedNum(BdpDateEnd)
                        If BdpCobra IsNot Nothing Then
                            .BdpCobra = QSSHPNET.VBStrToHPStr(BdpCobra.PadRight(1), 1)
                        Else
                            .BdpCobra = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BdpMiscFlag2 IsNot Nothing Then
                            .BdpMiscFlag2 = QSSHPNET.VBStrToHPStr(BdpMiscFlag2.PadRight(1), 1)
                        Else
                            .BdpMiscFlag2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BdpOtherCov IsNot Nothing Then
                            .BdpOtherCov = QSSHPNET.VBStrToHPStr(BdpOtherCov.PadRight(1), 1)
                        Else
                            .BdpOtherCov = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BdpMiscFlag4 IsNot Nothing Then
                            .BdpMiscFlag4 = QSSHPNET.VBStrToHPStr(BdpMiscFlag4.PadRight(1), 1)
                        Else
                            .BdpMiscFlag4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BdpMiscFlag5 IsNot Nothing Then
                            .BdpMiscFlag5 = QSSHPNET.VBStrToHPStr(BdpMiscFlag5.PadRight(1), 1)
                        Else
                            .BdpMiscFlag5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BdpMiscFlag6 IsNot Nothing Then
                            .BdpMiscFlag6 = QSSHPNET.VBStrToHPStr(BdpMiscFlag6.PadRight(1), 1)
                        Else
                            .BdpMiscFlag6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BdpRfuFlag4 IsNot Nothing Then
                            .BdpRfuFlag4 = QSSHPNET.VBStrToHPStr(BdpRfuFlag4.PadRight(2), 2)
                        Else
                            .BdpRfuFlag4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .BdpAuditDate = QSSHPNET.VBDateToHPUnsignedNum(BdpAuditDate)
                        ' The audit time is converted as an unsigned number with arguments 8 and 0
                        ' in this layout, whereas the other layout passes 6 and 0 to VarToCOMP.
                        ' Changing either pair changes the record image that layout produces.
                        .BdpAuditTime = QSSHPNET.VarToHPUnsignedNum(BdpAuditTime, 8, 0)
                        If BdpAuditId IsNot Nothing Then
                            ' The audit id is 8 characters wide here but only 4 in the other
                            ' layout.
                            .BdpAuditId = QSSHPNET.VBStrToHPStr(BdpAuditId.PadRight(8), 8)
                        Else
                            .BdpAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If BdpLastName IsNot Nothing Then
                            .BdpLastName = QSSHPNET.VBStrToHPStr(BdpLastName.PadRight(20), 20)
                        Else
                            .BdpLastName = QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If BdpFirstName IsNot Nothing Then
                            .BdpFirstName = QSSHPNET.VBStrToHPStr(BdpFirstName.PadRight(12), 12)
                        Else
                            .BdpFirstName = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        End If
                        If BdpMidInit IsNot Nothing Then
                            .BdpMidInit = QSSHPNET.VBStrToHPStr(BdpMidInit.PadRight(2), 2)
                        Else
                            .BdpMidInit = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' The inner member renders its own fixed-width string from the values just
                        ' assigned. This branch assigns no BdpSsn0, BdpDepSsn0 or BdpRfu values.
                        CS_AsString = sQDBIInt.AsString()
                    End With
                Catch ex As System.Exception
                    ' The message box is shown before the exception is raised, so the calling
                    ' thread waits until the user dismisses it.
                    MsgBox("Error in public AsString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new exception carries the original message and stack trace only as text
                    ' inside its own message.
                    Throw New System.ApplicationException("Error in public AsString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' Every format string other than QDBI lands here and fills sHPInt. Dates use
                ' VBDateToCOMP, and this layout adds the BdpSsn0, BdpDepSsn0 and BdpRfu slots.
                Try
                    With sHPInt
                        If BdpDiSsn IsNot Nothing Then
                            ' BdpDiSsn takes a plain 2-character text slot here, unlike the 3-wide
                            ' InflateString call in the QDBI branch. The same public value can
                            ' therefore appear differently in the two record images.
                            .BdpDiSsn = QSSHPNET.VBStrToHPStr(BdpDiSsn.PadRight(2), 2)
                        Else
                            .BdpDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BdpSsn0 IsNot Nothing Then
                            ' BdpSsn0 and BdpDepSsn0 exist only in this layout. Each takes one
                            ' character, placed just before its 9-character partner field.
                            .BdpSsn0 = QSSHPNET.VBStrToHPStr(BdpSsn0.PadRight(1), 1)
                        Else
                            .BdpSsn0 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BdpSsn IsNot Nothing Then
                            .BdpSsn = QSSHPNET.VBStrToHPStr(BdpSsn.PadRight(9), 9)
                        Else
                            .BdpSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                        End If
                        If BdpDepSsn0 IsNot Nothing Then
                            .BdpDepSsn0 = QSSHPNET.VBStrToHPStr(BdpDepSsn0.PadRight(1), 1)
                        Else
                            .BdpDepSsn0 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BdpDepSsn IsNot Nothing Then
                            .BdpDepSsn = QSSHPNET.VBStrToHPStr(BdpDepSsn.PadRight(9), 9)
                        Else
                            .BdpDepSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                        End If
                        If BdpName IsNot Nothing Then
                            .BdpName = QSSHPNET.VBStrToHPStr(BdpName.PadRight(30), 30)
                        Else
                            .BdpName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If BdpSex IsNot Nothing Then
                            .BdpSex = QSSHPNET.VBStrToHPStr(BdpSex.PadRight(2), 2)
                        Else
                            .BdpSex = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Dates are encoded with VBDateToCOMP in this layout rather than the
                        ' unsigned-number form used for QDBI.
                        .BdpBirthDate = QSSHPNET.VBDateToCOMP(BdpBirthDate)
                        If BdpRelation IsNot Nothing Then
                            .BdpRelation = QSSHPNET.VBStrToHPStr(BdpRelation.PadRight(2), 2)
                        Else
                            .BdpRelation = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .BdpDateStart = QSSHPNET.VBDateToCOMP(BdpDateStart)
                        .BdpDateEnd = QSSHPNET.VBDateToCOMP(BdpDateEnd)
                        If BdpCobra IsNot Nothing Then
                            .BdpCobra = QSSHPNET.VBStrToHPStr(BdpCobra.PadRight(1), 1)
                        Else
                            .BdpCobra = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BdpMiscFlag2 IsNot Nothing Then
                            .BdpMiscFlag2 = QSSHPNET.VBStrToHPStr(BdpMiscFlag2.PadRight(1), 1)
                        Else
                            .BdpMiscFlag2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BdpOtherCov IsNot Nothing Then
                            .BdpOtherCov = QSSHPNET.VBStrToHPStr(BdpOtherCov.PadRight(1), 1)
                        Else
                            .BdpOtherCov = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BdpMiscFlag4 IsNot Nothing Then
                            .BdpMiscFlag4 = QSSHPNET.VBStrToHPStr(BdpMiscFlag4.PadRight(1), 1)
                        Else
                            .BdpMiscFlag4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BdpMiscFlag5 IsNot Nothing Then
                            .BdpMiscFlag5 = QSSHPNET.VBStrToHPStr(BdpMiscFlag5.PadRight(1), 1)
                        Else
                            .BdpMiscFlag5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BdpMiscFlag6 IsNot Nothing Then
                            .BdpMiscFlag6 = QSSHPNET.VBStrToHPStr(BdpMiscFlag6.PadRight(1), 1)
                        Else
                            .BdpMiscFlag6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If BdpRfuFlag4 IsNot Nothing Then
                            .BdpRfuFlag4 = QSSHPNET.VBStrToHPStr(BdpRfuFlag4.PadRight(2), 2)
                        Else
                            .BdpRfuFlag4 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .BdpAuditDate = QSSHPNET.VBDateToCOMP(BdpAuditDate)
                        ' The audit time goes through VarToCOMP with arguments 6 and 0, in
                        ' contrast to the 8 and 0 passed in the QDBI branch.
                        .BdpAuditTime = QSSHPNET.VarToCOMP(BdpAuditTime, 6, 0)
                        If BdpAuditId IsNot Nothing Then
                            ' Only a 4-character slot is filled here. An id of "ABC" becomes "ABC"
                            ' plus one space, while in the QDBI layout the same id fills 8
                            ' characters.
                            .BdpAuditId = QSSHPNET.VBStrToHPStr(BdpAuditId.PadRight(4), 4)
                        Else
                            .BdpAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If BdpLastName IsNot Nothing Then
                            .BdpLastName = QSSHPNET.VBStrToHPStr(BdpLastName.PadRight(20), 20)
                        Else
                            .BdpLastName = QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If BdpFirstName IsNot Nothing Then
                            .BdpFirstName = QSSHPNET.VBStrToHPStr(BdpFirstName.PadRight(12), 12)
                        Else
                            .BdpFirstName = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        End If
                        If BdpMidInit IsNot Nothing Then
                            .BdpMidInit = QSSHPNET.VBStrToHPStr(BdpMidInit.PadRight(2), 2)
                        Else
                            .BdpMidInit = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BdpRfu IsNot Nothing Then
                            ' BdpRfu is 50 characters wide and is set only in this layout. A
                            ' Nothing value yields 50 spaces.
                            .BdpRfu = QSSHPNET.VBStrToHPStr(BdpRfu.PadRight(50), 50)
                        Else
                            .BdpRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        ' This result is the string the caller gets back for any non-QDBI format.
                        CS_AsString = sHPInt.AsString()
                    End With
                Catch ex As System.Exception
                    ' This handler is the same as the one in the QDBI branch, so both layouts
                    ' report failures identically: a message box first, then an
                    ' ApplicationException.
                    MsgBox("Error in public AsString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>BENMGT and structure>D_DEPENDENTS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' This is reached only when no exception escaped the chosen branch.
            Return CS_AsString
        End Function
    End Structure

End Class
