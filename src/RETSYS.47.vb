' Serialises one M_RCA_DISTRICT record into a fixed-width string in one of two layouts, chosen by
' a format name. The same fields are written in the same order into either the sQDBIInt or the
' sHPInt record, and that record's own AsString builds the result. Every text field is first
' padded to a set width, with Nothing replaced by blanks, and then converted by a QSSHPNET helper.
' Numbers, the audit date and the audit time go through format-specific numeric converters
' instead. Option Strict Off lets the numeric and date members reach those converters without
' explicit casts.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.QSSDLLNET

Partial Public Class RETSYS

    Partial Public Structure M_RCA_DISTRICT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Builds the text for IMasterfileRetriever callers. Only the normalised name "QDBI"
        ''' selects the QDBI layout, and every other value falls to the HP branch. Any exception
        ''' raised while filling or serialising either record is shown to the user and then rethrown
        ''' as an ApplicationException, so a caller never gets a partly built string.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' The name is matched without regard to case or surrounding blanks, so " qdbi " and
            ' "QDBI" both select the QDBI layout.
            Dim DataFormat As String = Trim(UCase(DataFormatString))
            ' Any other value, such as "HP" or a blank string, uses the Else branch.
            If DataFormat = "QDBI" Then
                Try

                    ' Each text field is guarded the same way: a Nothing value is replaced by
                    ' blanks of the field's width, so the converter always gets a string.
                    If Not Me.MrdDiNo Is Nothing Then
                        ' In the QDBI layout the district number is three characters wide and goes
                        ' through InflateString with "0" and False, not VBStrToHPStr like the
                        ' other text fields. The HP branch writes it two characters wide.
                        sQDBIInt.MrdDiNo = TELTANORNetBase.QSSHPNET.InflateString(Me.MrdDiNo.PadRight(3), 3, "0", False)
                    Else
                        ' A missing district number becomes three spaces and still passes through
                        ' InflateString with the same arguments.
                        sQDBIInt.MrdDiNo = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                    End If
                    ' PadRight only lengthens. "AB" becomes "AB  ", but a five-character value
                    ' stays five characters when it reaches VBStrToHPStr with width 4, so that
                    ' helper's handling decides the stored text.
                    If Not Me.MrdStrsUnitCode Is Nothing Then
                        sQDBIInt.MrdStrsUnitCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdStrsUnitCode.PadRight(4), 4)
                    Else
                        sQDBIInt.MrdStrsUnitCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    If Not Me.MrdPersUnitCode Is Nothing Then
                        sQDBIInt.MrdPersUnitCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdPersUnitCode.PadRight(4), 4)
                    Else
                        sQDBIInt.MrdPersUnitCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    ' Worked case for a six-wide field: "A12" is sent as "A12" plus three spaces.
                    ' Nothing and "" both end up as six spaces, so the output cannot tell them
                    ' apart.
                    If Not Me.MrdPersOfficeCode Is Nothing Then
                        sQDBIInt.MrdPersOfficeCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdPersOfficeCode.PadRight(6), 6)
                    Else
                        sQDBIInt.MrdPersOfficeCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                    End If
                    If Not Me.MrdPersCoverageCode Is Nothing Then
                        sQDBIInt.MrdPersCoverageCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdPersCoverageCode.PadRight(6), 6)
                    Else
                        sQDBIInt.MrdPersCoverageCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                    End If
                    ' The overtime flag is stored as two characters, not one.
                    If Not Me.MrdStrsOvertimeFlag Is Nothing Then
                        sQDBIInt.MrdStrsOvertimeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdStrsOvertimeFlag.PadRight(2), 2)
                    Else
                        sQDBIInt.MrdStrsOvertimeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    ' The three Wsc fields share the same four-character handling. Only their
                    ' order of assignment differs.
                    If Not Me.MrdWscMo Is Nothing Then
                        sQDBIInt.MrdWscMo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdWscMo.PadRight(4), 4)
                    Else
                        sQDBIInt.MrdWscMo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    If Not Me.MrdWscDa Is Nothing Then
                        sQDBIInt.MrdWscDa = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdWscDa.PadRight(4), 4)
                    Else
                        sQDBIInt.MrdWscDa = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    If Not Me.MrdWscHr Is Nothing Then
                        sQDBIInt.MrdWscHr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdWscHr.PadRight(4), 4)
                    Else
                        sQDBIInt.MrdWscHr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    ' For one-character fields an empty string pads to a single space, the same as
                    ' the Nothing case.
                    If Not Me.MrdPersOption Is Nothing Then
                        sQDBIInt.MrdPersOption = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdPersOption.PadRight(1), 1)
                    Else
                        sQDBIInt.MrdPersOption = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    If Not Me.MrdStrsOption Is Nothing Then
                        sQDBIInt.MrdStrsOption = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdStrsOption.PadRight(1), 1)
                    Else
                        sQDBIInt.MrdStrsOption = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    ' The numeric fields have no Nothing guard. The member is handed as is to
                    ' VarToQDBISignedNum with the arguments 0 and 7, and that helper alone decides
                    ' how an empty or out-of-range value is encoded.
                    sQDBIInt.MrdPersBoPercent = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Me.MrdPersBoPercent, 0, 7)
                    ' The HP branch passes the same 0 and 7 to VarToCOMP3, so both layouts get the
                    ' same numeric parameters for these fields.
                    sQDBIInt.MrdStrsBoPercent = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(Me.MrdStrsBoPercent, 0, 7)
                    ' Array slots are zero-based but the record fields are numbered from 1, so
                    ' MrdControlRs(0) fills MrdControlRs_1. The array must hold at least ten
                    ' elements, or the indexing throws and the Catch below handles it.
                    If Not Me.MrdControlRs(0) Is Nothing Then
                        sQDBIInt.MrdControlRs_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(0).PadRight(2), 2)
                    Else
                        sQDBIInt.MrdControlRs_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    ' Each slot is checked on its own, so one Nothing element becomes two spaces
                    ' while its neighbours keep their values.
                    If Not Me.MrdControlRs(1) Is Nothing Then
                        sQDBIInt.MrdControlRs_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(1).PadRight(2), 2)
                    Else
                        sQDBIInt.MrdControlRs_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdControlRs(2) Is Nothing Then
                        sQDBIInt.MrdControlRs_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(2).PadRight(2), 2)
                    Else
                        sQDBIInt.MrdControlRs_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdControlRs(3) Is Nothing Then
                        sQDBIInt.MrdControlRs_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(3).PadRight(2), 2)
                    Else
                        sQDBIInt.MrdControlRs_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdControlRs(4) Is Nothing Then
                        sQDBIInt.MrdControlRs_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(4).PadRight(2), 2)
                    Else
                        sQDBIInt.MrdControlRs_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdControlRs(5) Is Nothing Then
                        sQDBIInt.MrdControlRs_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(5).PadRight(2), 2)
                    Else
                        sQDBIInt.MrdControlRs_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdControlRs(6) Is Nothing Then
                        sQDBIInt.MrdControlRs_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(6).PadRight(2), 2)
                    Else
                        sQDBIInt.MrdControlRs_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdControlRs(7) Is Nothing Then
                        sQDBIInt.MrdControlRs_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(7).PadRight(2), 2)
                    Else
                        sQDBIInt.MrdControlRs_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdControlRs(8) Is Nothing Then
                        sQDBIInt.MrdControlRs_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(8).PadRight(2), 2)
                    Else
                        sQDBIInt.MrdControlRs_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    ' Index 9 fills the tenth field. Elements past index 9 are never read.
                    If Not Me.MrdControlRs(9) Is Nothing Then
                        sQDBIInt.MrdControlRs_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(9).PadRight(2), 2)
                    Else
                        sQDBIInt.MrdControlRs_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    ' Both of these flags are a single character wide.
                    If Not Me.MrdStrsAc58Pc Is Nothing Then
                        sQDBIInt.MrdStrsAc58Pc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdStrsAc58Pc.PadRight(1), 1)
                    Else
                        sQDBIInt.MrdStrsAc58Pc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    If Not Me.MrdStrsRepCcClass Is Nothing Then
                        sQDBIInt.MrdStrsRepCcClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdStrsRepCcClass.PadRight(1), 1)
                    Else
                        sQDBIInt.MrdStrsRepCcClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    ' The division id is ten characters wide, the widest code field apart from
                    ' MrdRfu.
                    If Not Me.MrdPersDivisionId Is Nothing Then
                        sQDBIInt.MrdPersDivisionId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdPersDivisionId.PadRight(10), 10)
                    Else
                        sQDBIInt.MrdPersDivisionId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(10), 10)
                    End If
                    ' MrdRfu takes 24 characters and is padded and converted like any other text
                    ' field, so a caller's value in it is carried through.
                    If Not Me.MrdRfu Is Nothing Then
                        sQDBIInt.MrdRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdRfu.PadRight(24), 24)
                    Else
                        sQDBIInt.MrdRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(24), 24)
                    End If
                    ' The audit id is eight characters in the QDBI layout but four in the HP
                    ' branch. A value that fits one layout can exceed the other.
                    If Not Me.MrdAuditId Is Nothing Then
                        sQDBIInt.MrdAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdAuditId.PadRight(8), 8)
                    Else
                        sQDBIInt.MrdAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                    End If
                    ' The audit date has no Nothing guard and goes straight to
                    ' VBDateToHPUnsignedNum. The HP branch uses VBDateToCOMP instead.
                    sQDBIInt.MrdAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Me.MrdAuditDate)
                    ' The audit time passes 8 and 0, in a different order from the 0 and 7 used
                    ' for the percent fields. Keep each pair as it is when editing these calls.
                    sQDBIInt.MrdAuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.MrdAuditTime, 8, 0)
                    ' Only the fields assigned above are refreshed on each call. Any other state
                    ' in sQDBIInt keeps whatever it last held, and its AsString produces the final
                    ' text.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    ' MsgBox is modal, so the exception below reaches the caller only after the
                    ' user closes the box. The stack trace is the one captured where the failure
                    ' happened.
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>M_RCA_DISTRICT.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The original exception is not attached as InnerException, so callers get its
                    ' message and stack trace only as text inside this message.
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>M_RCA_DISTRICT.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else 'HPStr
                ' This branch writes the same fields in the same order as the QDBI branch. It
                ' differs in the district number width and converter, the audit id width, and the
                ' numeric converters: VarToCOMP3, VBDateToCOMP and VarToCOMP.
                Try

                    If Not Me.MrdDiNo Is Nothing Then
                        ' Here the district number is two characters and goes through VBStrToHPStr
                        ' like the other codes. There is no InflateString step.
                        sHPInt.MrdDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdDiNo.PadRight(2), 2)
                    Else
                        sHPInt.MrdDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdStrsUnitCode Is Nothing Then
                        sHPInt.MrdStrsUnitCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdStrsUnitCode.PadRight(4), 4)
                    Else
                        sHPInt.MrdStrsUnitCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    If Not Me.MrdPersUnitCode Is Nothing Then
                        sHPInt.MrdPersUnitCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdPersUnitCode.PadRight(4), 4)
                    Else
                        sHPInt.MrdPersUnitCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    If Not Me.MrdPersOfficeCode Is Nothing Then
                        sHPInt.MrdPersOfficeCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdPersOfficeCode.PadRight(6), 6)
                    Else
                        sHPInt.MrdPersOfficeCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                    End If
                    If Not Me.MrdPersCoverageCode Is Nothing Then
                        sHPInt.MrdPersCoverageCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdPersCoverageCode.PadRight(6), 6)
                    Else
                        sHPInt.MrdPersCoverageCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                    End If
                    If Not Me.MrdStrsOvertimeFlag Is Nothing Then
                        sHPInt.MrdStrsOvertimeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdStrsOvertimeFlag.PadRight(2), 2)
                    Else
                        sHPInt.MrdStrsOvertimeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdWscMo Is Nothing Then
                        sHPInt.MrdWscMo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdWscMo.PadRight(4), 4)
                    Else
                        sHPInt.MrdWscMo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    If Not Me.MrdWscDa Is Nothing Then
                        sHPInt.MrdWscDa = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdWscDa.PadRight(4), 4)
                    Else
                        sHPInt.MrdWscDa = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    If Not Me.MrdWscHr Is Nothing Then
                        sHPInt.MrdWscHr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdWscHr.PadRight(4), 4)
                    Else
                        sHPInt.MrdWscHr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    If Not Me.MrdPersOption Is Nothing Then
                        sHPInt.MrdPersOption = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdPersOption.PadRight(1), 1)
                    Else
                        sHPInt.MrdPersOption = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    If Not Me.MrdStrsOption Is Nothing Then
                        sHPInt.MrdStrsOption = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdStrsOption.PadRight(1), 1)
                    Else
                        sHPInt.MrdStrsOption = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    ' These use the same 0 and 7 arguments as the QDBI branch, with VarToCOMP3
                    ' producing the HP encoding.
                    sHPInt.MrdPersBoPercent = TELTANORNetBase.QSSHPNET.VarToCOMP3(Me.MrdPersBoPercent, 0, 7)
                    sHPInt.MrdStrsBoPercent = TELTANORNetBase.QSSHPNET.VarToCOMP3(Me.MrdStrsBoPercent, 0, 7)
                    ' The same zero-to-one offset applies here: array slot 0 fills MrdControlRs_1,
                    ' and ten elements are required.
                    If Not Me.MrdControlRs(0) Is Nothing Then
                        sHPInt.MrdControlRs_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(0).PadRight(2), 2)
                    Else
                        sHPInt.MrdControlRs_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdControlRs(1) Is Nothing Then
                        sHPInt.MrdControlRs_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(1).PadRight(2), 2)
                    Else
                        sHPInt.MrdControlRs_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdControlRs(2) Is Nothing Then
                        sHPInt.MrdControlRs_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(2).PadRight(2), 2)
                    Else
                        sHPInt.MrdControlRs_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdControlRs(3) Is Nothing Then
                        sHPInt.MrdControlRs_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(3).PadRight(2), 2)
                    Else
                        sHPInt.MrdControlRs_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdControlRs(4) Is Nothing Then
                        sHPInt.MrdControlRs_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(4).PadRight(2), 2)
                    Else
                        sHPInt.MrdControlRs_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdControlRs(5) Is Nothing Then
                        sHPInt.MrdControlRs_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(5).PadRight(2), 2)
                    Else
                        sHPInt.MrdControlRs_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdControlRs(6) Is Nothing Then
                        sHPInt.MrdControlRs_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(6).PadRight(2), 2)
                    Else
                        sHPInt.MrdControlRs_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdControlRs(7) Is Nothing Then
                        sHPInt.MrdControlRs_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(7).PadRight(2), 2)
                    Else
                        sHPInt.MrdControlRs_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdControlRs(8) Is Nothing Then
                        sHPInt.MrdControlRs_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(8).PadRight(2), 2)
                    Else
                        sHPInt.MrdControlRs_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdControlRs(9) Is Nothing Then
                        ' The last mapped slot. Anything beyond index 9 is ignored here too.
                        sHPInt.MrdControlRs_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdControlRs(9).PadRight(2), 2)
                    Else
                        sHPInt.MrdControlRs_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    If Not Me.MrdStrsAc58Pc Is Nothing Then
                        sHPInt.MrdStrsAc58Pc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdStrsAc58Pc.PadRight(1), 1)
                    Else
                        sHPInt.MrdStrsAc58Pc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    If Not Me.MrdStrsRepCcClass Is Nothing Then
                        sHPInt.MrdStrsRepCcClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdStrsRepCcClass.PadRight(1), 1)
                    Else
                        sHPInt.MrdStrsRepCcClass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    If Not Me.MrdPersDivisionId Is Nothing Then
                        sHPInt.MrdPersDivisionId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdPersDivisionId.PadRight(10), 10)
                    Else
                        sHPInt.MrdPersDivisionId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(10), 10)
                    End If
                    If Not Me.MrdRfu Is Nothing Then
                        ' Same 24-character treatment as in the QDBI branch.
                        sHPInt.MrdRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdRfu.PadRight(24), 24)
                    Else
                        sHPInt.MrdRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(24), 24)
                    End If
                    If Not Me.MrdAuditId Is Nothing Then
                        ' Four characters here against eight in the QDBI layout. For "ABCDEFGH",
                        ' PadRight(4) changes nothing, and VBStrToHPStr receives all eight
                        ' characters with width 4.
                        sHPInt.MrdAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MrdAuditId.PadRight(4), 4)
                    Else
                        sHPInt.MrdAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    ' Uses VBDateToCOMP rather than the unsigned-number converter of the QDBI
                    ' branch. As there, a missing date is not special-cased here.
                    sHPInt.MrdAuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(Me.MrdAuditDate)
                    ' Same 8 and 0 arguments as the QDBI time field, sent through VarToCOMP.
                    sHPInt.MrdAuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(Me.MrdAuditTime, 8, 0)
                    ' Only sHPInt is written on this path, so sQDBIInt keeps the values from its
                    ' last QDBI call.
                    Return sHPInt.AsString
                Catch ex As Exception
                    ' The text matches the QDBI branch word for word, so the message alone does
                    ' not show which layout was being built.
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>M_RCA_DISTRICT.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' As in the QDBI branch, the failure reaches the caller as an
                    ' ApplicationException that carries the original details only as text.
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>M_RCA_DISTRICT.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure


End Class
