' Turns one benefit-detail record, held in this structure's public fields, into a fixed-width
' string in one of two record layouts, and reports the byte size of each layout. The format code
' picks the layout: "QDBI" (case and surrounding blanks ignored) uses the shared QDBIStruct, and
' any other code uses the shared HPStruct. AsString copies each field into the chosen staging
' structure, padding text fields to their width and sending numbers and dates through encoders for
' that layout, then returns that structure's own string form. GetSize reads the marshaled size of
' the same staging structure, so callers can size buffers to match AsString.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class BENMGT

#Region "PreProcessor"
#Const VB6 = False
#End Region


#Region "Public Module Declarations"

#If VB6 = False Then
#Region "Structures"
#Region "D_EMP_BEN_DTL"

    Partial Public Structure D_EMP_BEN_DTL
        Implements IMasterfileRetriever


        ''' <summary>
        ''' The result is the unmanaged size of the chosen staging structure, not its managed size,
        ''' and is fixed by its declared layout rather than by any values stored in it. A Nothing or
        ''' empty code compares unequal to "QDBI", so it gets the other layout's size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            '                       Do not change the following code.  
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The user sees a message box before the caller gets the ApplicationException.
                    ' The original exception is not attached as InnerException, so only its
                    ' message and stack-trace text survive.
                    MsgBox("Error in GetSizeQDBI.  Class>BENMGT and structure>D_EMP_BEN_DTL." & _
                                      "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>BENMGT and structure>D_EMP_BEN_DTL." & _
                                      "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Reached for every code other than "QDBI", including misspelled ones, so a
                    ' typo silently selects this layout.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>BENMGT and structure>D_EMP_BEN_DTL." & _
                                      "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>BENMGT and structure>D_EMP_BEN_DTL." & _
                                      "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString

            ' Normalising here lets " qdbi " select the QDBI layout. Because the parameter is
            ' ByVal, the caller's string is unchanged.
            DataFormatString = Trim(UCase(DataFormatString))

            If DataFormatString = "QDBI" Then
                Try
                    ' With on the Shared field writes straight into the one staging copy shared by
                    ' every D_EMP_BEN_DTL value, and each call overwrites the fields it sets.
                    With sQDBIInt
                        If Not BedDi Is Nothing Then
                            ' In this layout the division code is 3 wide and is the only field
                            ' sent through QSSHPNET.InflateString with a "0" argument. In the
                            ' other layout it is 2 wide and uses VBStrToHPStr. Nothing becomes
                            ' three spaces before conversion.
                            .BedDi = QSSHPNET.InflateString(BedDi.PadRight(3), 3, "0", False)
                        Else
                            .BedDi = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If Not BedSsn Is Nothing Then
                            ' Text fields follow one pattern: pad with spaces to the field width,
                            ' then convert at that width, with Nothing becoming all spaces. For
                            ' example, "12345" becomes "12345    " (9 characters). PadRight never
                            ' shortens, so a value longer than the width reaches the converter at
                            ' full length.
                            .BedSsn = VBStrToHPStr(BedSsn.PadRight(9), 9)
                        Else
                            .BedSsn = VBStrToHPStr(Space(9), 9)
                        End If
                        If Not BedHdrSeq Is Nothing Then
                            .BedHdrSeq = VBStrToHPStr(BedHdrSeq.PadRight(4), 4)
                        Else
                            .BedHdrSeq = VBStrToHPStr(Space(4), 4)
                        End If
                        ' Date and time are encoded as unsigned numbers here. The time uses the
                        ' arguments 8 and 0, the same values the other layout passes to VarToCOMP.
                        .BedAuditDate = VBDateToHPUnsignedNum(BedAuditDate)
                        .BedAuditTime = VarToHPUnsignedNum(BedAuditTime, 8, 0)
                        If Not BedAuditId Is Nothing Then
                            ' The audit id is 8 wide in this layout but only 4 wide in the other,
                            ' so the same value can fit here and not there.
                            .BedAuditId = VBStrToHPStr(BedAuditId.PadRight(8), 8)
                        Else
                            .BedAuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        If Not BedLineNo Is Nothing Then
                            .BedLineNo = VBStrToHPStr(BedLineNo.PadRight(4), 4)
                        Else
                            .BedLineNo = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not BedPlan Is Nothing Then
                            .BedPlan = VBStrToHPStr(BedPlan.PadRight(4), 4)
                        Else
                            .BedPlan = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not BedLevel Is Nothing Then
                            .BedLevel = VBStrToHPStr(BedLevel.PadRight(4), 4)
                        Else
                            .BedLevel = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not BedOverLevel Is Nothing Then
                            .BedOverLevel = VBStrToHPStr(BedOverLevel.PadRight(2), 2)
                        Else
                            .BedOverLevel = VBStrToHPStr(Space(2), 2)
                        End If
                        ' Money amounts use the signed encoder with the arguments (5, 2). The
                        ' other layout passes the same pair to VarToCOMP3, so both layouts get
                        ' identical size arguments.
                        .BedEmpeAmount = VarToQDBISignedNum(BedEmpeAmount, 5, 2)
                        If Not BedEmpeRule Is Nothing Then
                            .BedEmpeRule = VBStrToHPStr(BedEmpeRule.PadRight(2), 2)
                        Else
                            .BedEmpeRule = VBStrToHPStr(Space(2), 2)
                        End If
                        .BedEmprAmount = VarToQDBISignedNum(BedEmprAmount, 5, 2)
                        If Not BedEmprRule Is Nothing Then
                            .BedEmprRule = VBStrToHPStr(BedEmprRule.PadRight(2), 2)
                        Else
                            .BedEmprRule = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not BedEmpeAmtFlag Is Nothing Then
                            .BedEmpeAmtFlag = VBStrToHPStr(BedEmpeAmtFlag.PadRight(1), 1)
                        Else
                            .BedEmpeAmtFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not BedEmprAmtFlag Is Nothing Then
                            .BedEmprAmtFlag = VBStrToHPStr(BedEmprAmtFlag.PadRight(1), 1)
                        Else
                            .BedEmprAmtFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not BedFlag1 Is Nothing Then
                            .BedFlag1 = VBStrToHPStr(BedFlag1.PadRight(2), 2)
                        Else
                            .BedFlag1 = VBStrToHPStr(Space(2), 2)
                        End If
                        .BedDatePost = VBDateToHPUnsignedNum(BedDatePost)
                        ' The rate is the one signed field with the arguments (3, 4) rather than
                        ' (5, 2).
                        .BedBenRate = VarToQDBISignedNum(BedBenRate, 3, 4)
                        ' The increment is the only unsigned numeric field besides the audit time.
                        ' The other layout encodes it with VarToCOMP3.
                        .BedIncrement = VarToHPUnsignedNum(BedIncrement, 7, 0)
                        .BedBenUnits = VarToQDBISignedNum(BedBenUnits, 5, 2)
                        If Not BedOverUnits Is Nothing Then
                            .BedOverUnits = VBStrToHPStr(BedOverUnits.PadRight(2), 2)
                        Else
                            .BedOverUnits = VBStrToHPStr(Space(2), 2)
                        End If
                        ' The string is read only after every field above has been assigned. This
                        ' layout has no BedRfu or BedSsn0 field, so those values are ignored for
                        ' "QDBI".
                        AsString = sQDBIInt.AsString

                    End With
                Catch ex As Exception
                    ' Any failure from a converter or from the staging structure's AsString lands
                    ' here. It shows the same box-then-rethrow handling as GetSize, so no partial
                    ' string is returned.
                    MsgBox("Error in public AsString.  Class>BENMGT and structure>D_EMP_BEN_DTL." & _
                            "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>BENMGT and structure>D_EMP_BEN_DTL." & _
                            "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If Not BedDi Is Nothing Then
                            ' In this layout the division code goes through VBStrToHPStr at width
                            ' 2, with no "0" fill argument.
                            .BedDi = VBStrToHPStr(BedDi.PadRight(2), 2)
                        Else
                            .BedDi = VBStrToHPStr(Space(2), 2)
                        End If
                        ' BedSsn0 is a one-character field placed before the SSN, and it appears
                        ' only in this layout.
                        If Not BedSsn0 Is Nothing Then
                            .BedSsn0 = VBStrToHPStr(BedSsn0.PadRight(1), 1)
                        Else
                            .BedSsn0 = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not BedSsn Is Nothing Then
                            .BedSsn = VBStrToHPStr(BedSsn.PadRight(9), 9)
                        Else
                            .BedSsn = VBStrToHPStr(Space(9), 9)
                        End If
                        If Not BedHdrSeq Is Nothing Then
                            .BedHdrSeq = VBStrToHPStr(BedHdrSeq.PadRight(4), 4)
                        Else
                            .BedHdrSeq = VBStrToHPStr(Space(4), 4)
                        End If
                        ' Dates and time use the COMP encoders here, in place of the
                        ' unsigned-number encoders used for "QDBI".
                        .BedAuditDate = VBDateToCOMP(BedAuditDate)
                        .BedAuditTime = VarToCOMP(BedAuditTime, 8, 0)
                        If Not BedAuditId Is Nothing Then
                            ' The 4-wide audit id here differs from the 8 wide used in the QDBI
                            ' branch.
                            .BedAuditId = VBStrToHPStr(BedAuditId.PadRight(4), 4)
                        Else
                            .BedAuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not BedLineNo Is Nothing Then
                            .BedLineNo = VBStrToHPStr(BedLineNo.PadRight(4), 4)
                        Else
                            .BedLineNo = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not BedPlan Is Nothing Then
                            .BedPlan = VBStrToHPStr(BedPlan.PadRight(4), 4)
                        Else
                            .BedPlan = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not BedLevel Is Nothing Then
                            .BedLevel = VBStrToHPStr(BedLevel.PadRight(4), 4)
                        Else
                            .BedLevel = VBStrToHPStr(Space(4), 4)
                        End If
                        If Not BedOverLevel Is Nothing Then
                            .BedOverLevel = VBStrToHPStr(BedOverLevel.PadRight(2), 2)
                        Else
                            .BedOverLevel = VBStrToHPStr(Space(2), 2)
                        End If
                        ' The amount, rate, increment and units fields all use VarToCOMP3 with the
                        ' same size arguments as the QDBI branch. Only the encoding differs.
                        .BedEmpeAmount = VarToCOMP3(BedEmpeAmount, 5, 2)
                        If Not BedEmpeRule Is Nothing Then
                            .BedEmpeRule = VBStrToHPStr(BedEmpeRule.PadRight(2), 2)
                        Else
                            .BedEmpeRule = VBStrToHPStr(Space(2), 2)
                        End If
                        .BedEmprAmount = VarToCOMP3(BedEmprAmount, 5, 2)
                        If Not BedEmprRule Is Nothing Then
                            .BedEmprRule = VBStrToHPStr(BedEmprRule.PadRight(2), 2)
                        Else
                            .BedEmprRule = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not BedEmpeAmtFlag Is Nothing Then
                            .BedEmpeAmtFlag = VBStrToHPStr(BedEmpeAmtFlag.PadRight(1), 1)
                        Else
                            .BedEmpeAmtFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not BedEmprAmtFlag Is Nothing Then
                            .BedEmprAmtFlag = VBStrToHPStr(BedEmprAmtFlag.PadRight(1), 1)
                        Else
                            .BedEmprAmtFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If Not BedFlag1 Is Nothing Then
                            .BedFlag1 = VBStrToHPStr(BedFlag1.PadRight(2), 2)
                        Else
                            .BedFlag1 = VBStrToHPStr(Space(2), 2)
                        End If
                        .BedDatePost = VBDateToCOMP(BedDatePost)
                        .BedBenRate = VarToCOMP3(BedBenRate, 3, 4)
                        ' Here the increment is encoded by VarToCOMP3, whereas the QDBI branch
                        ' uses the unsigned encoder for it.
                        .BedIncrement = VarToCOMP3(BedIncrement, 7, 0)
                        .BedBenUnits = VarToCOMP3(BedBenUnits, 5, 2)
                        If Not BedOverUnits Is Nothing Then
                            .BedOverUnits = VBStrToHPStr(BedOverUnits.PadRight(2), 2)
                        Else
                            .BedOverUnits = VBStrToHPStr(Space(2), 2)
                        End If
                        If Not BedRfu Is Nothing Then
                            ' BedRfu is 36 wide and is written only in this layout. Nothing
                            ' becomes 36 spaces.
                            .BedRfu = VBStrToHPStr(BedRfu.PadRight(36), 36)
                        Else
                            .BedRfu = VBStrToHPStr(Space(36), 36)
                        End If
                        ' The returned text comes from HPStruct's own AsString, so its length and
                        ' byte order follow that structure's layout, which GetSize reports for any
                        ' code other than "QDBI".
                        AsString = sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>BENMGT and structure>D_EMP_BEN_DTL." & _
                            "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>BENMGT and structure>D_EMP_BEN_DTL." & _
                            "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function
        ''' <summary>
        ''' There is one staging structure per layout, and both are Shared. Every instance and every
        ''' call writes into the same two copies, and GetSize reads their marshaled sizes.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
    End Structure
#End Region
#End Region
#Else

#End If
#End Region

End Class
