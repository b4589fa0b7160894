' Turns the current field values of the M_RCA_GLOB_GROUP structure into one fixed-width record
' string, in one of two layouts chosen by a format name. AsString pads each field to its slot
' width and passes it through a QSSHPNET converter into a member buffer: sQDBIInt for the "QDBI"
' layout, sHPInt for any other name. It then returns that buffer's own AsString text. Both layouts
' use the same field order and mostly the same widths. They differ in MrggDiNo, MrggAuditId and
' the converters for the hours, audit date and audit time. Any failure is shown in a message box
' and then rethrown as an ApplicationException.
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.DBSchema


Partial Public Class RETSYS

    ''' <summary>
    ''' RCA_GLOB_GROUP holds information on group records.
    ''' </summary>
Partial Public Structure M_RCA_GLOB_GROUP
Implements TELTANORNetBase.IMasterfileRetriever

    ''' <summary>
    ''' Builds the record text from the structure's fields as they are at call time. The method
    ''' fills a member buffer and then reads it back, so each call overwrites every buffer field
    ''' assigned below. The returned string therefore reflects only this call's values.
    ''' </summary>
    Public Function AsString(DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
        ' Every path through the Select either assigns returnVal or throws, so the final Return
        ' never hands back an unset value.
        Dim returnVal As String
        ' The format name is upper-cased and trimmed before matching, so " qdbi " or "Qdbi"
        ' selects the QDBI layout. Every other value, including an empty string, falls through to
        ' Case Else.
        Select Case Trim(UCase(DataFormatString))
            ' QDBI layout. It keeps the default layout's field order but differs in four ways:
            ' MrggDiNo is 3 characters through InflateString, MrggAuditId is 8 characters, the
            ' hours field uses the signed QDBI converter, and audit date and time use the
            ' unsigned-number converters.
            Case "QDBI"
                Try
                    ' Every string field follows one pattern. A non-null value is right-padded
                    ' with spaces to its slot width and passed to the converter with that same
                    ' width. Nothing is replaced by that many spaces, so a missing value still
                    ' fills its slot. PadRight only lengthens, so a value longer than its width
                    ' reaches the converter at full length.
                    With sQDBIInt
                       ' MrggDiNo is the only field in this layout that goes through
                       ' InflateString, called with width 3, a "0" argument and False. For
                       ' example, "7" is padded to "7  " before the call, and Nothing becomes
                       ' three spaces. The default layout uses VBStrToHPStr with width 2 for this
                       ' field instead.
                       If Not MrggDiNo Is Nothing Then .MrggDiNo = TELTANORNetBase.QSSHPNET.InflateString(MrggDiNo.PadRight(3), 3, "0", False) _
                Else .MrggDiNo = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                       ' Worked example at width 2: "A" becomes "A " before conversion. An empty
                       ' string pads to two spaces, so it produces the same slot content as
                       ' Nothing.
                       If Not MrggGroup Is Nothing Then .MrggGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggGroup.PadRight(2), 2) _
                Else .MrggGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       ' Both employer-number fields take 4 characters in each layout. For
                       ' example, "12" is padded to "12  " before conversion.
                       If Not MrggStrsEmployerNo Is Nothing Then .MrggStrsEmployerNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStrsEmployerNo.PadRight(4), 4) _
                Else .MrggStrsEmployerNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                       If Not MrggPersEmployerNo Is Nothing Then .MrggPersEmployerNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggPersEmployerNo.PadRight(4), 4) _
                Else .MrggPersEmployerNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                       ' The office code and the four fields after it all share a width of 6.
                       If Not MrggPersOfficeCode Is Nothing Then .MrggPersOfficeCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggPersOfficeCode.PadRight(6), 6) _
                Else .MrggPersOfficeCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                       If Not MrggRegPersCc Is Nothing Then .MrggRegPersCc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggRegPersCc.PadRight(6), 6) _
                Else .MrggRegPersCc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                       If Not MrggModPersCc Is Nothing Then .MrggModPersCc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggModPersCc.PadRight(6), 6) _
                Else .MrggModPersCc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                       If Not MrggPersCcRfu1 Is Nothing Then .MrggPersCcRfu1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggPersCcRfu1.PadRight(6), 6) _
                Else .MrggPersCcRfu1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                       If Not MrggPersCcRfu2 Is Nothing Then .MrggPersCcRfu2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggPersCcRfu2.PadRight(6), 6) _
                Else .MrggPersCcRfu2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                       ' The overtime flag takes 2 characters. The two single-character fields
                       ' that follow pad an empty string or Nothing to one space.
                       If Not MrggStrsOvertimeFlag Is Nothing Then .MrggStrsOvertimeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStrsOvertimeFlag.PadRight(2), 2) _
                Else .MrggStrsOvertimeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggStripPers Is Nothing Then .MrggStripPers = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStripPers.PadRight(1), 1) _
                Else .MrggStripPers = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                       If Not MrggStripStrs Is Nothing Then .MrggStripStrs = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStripStrs.PadRight(1), 1) _
                Else .MrggStripStrs = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                       ' The six elements of MrggStrsSubAc, indexes 0 to 5, map in order to slots
                       ' _1 to _6 at width 2. Each element is checked for Nothing, but the array
                       ' itself is not. A Nothing array, or one with fewer than six elements,
                       ' throws on indexing and is handled by the Catch below.
                       If Not MrggStrsSubAc(0) Is Nothing Then .MrggStrsSubAc_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStrsSubAc(0).PadRight(2), 2) _
                Else .MrggStrsSubAc_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggStrsSubAc(1) Is Nothing Then .MrggStrsSubAc_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStrsSubAc(1).PadRight(2), 2) _
                Else .MrggStrsSubAc_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggStrsSubAc(2) Is Nothing Then .MrggStrsSubAc_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStrsSubAc(2).PadRight(2), 2) _
                Else .MrggStrsSubAc_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggStrsSubAc(3) Is Nothing Then .MrggStrsSubAc_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStrsSubAc(3).PadRight(2), 2) _
                Else .MrggStrsSubAc_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggStrsSubAc(4) Is Nothing Then .MrggStrsSubAc_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStrsSubAc(4).PadRight(2), 2) _
                Else .MrggStrsSubAc_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggStrsSubAc(5) Is Nothing Then .MrggStrsSubAc_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStrsSubAc(5).PadRight(2), 2) _
                Else .MrggStrsSubAc_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       ' MrggWscMo, MrggWscDa and MrggWscHr each take 4 characters.
                       If Not MrggWscMo Is Nothing Then .MrggWscMo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggWscMo.PadRight(4), 4) _
                Else .MrggWscMo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                       If Not MrggWscDa Is Nothing Then .MrggWscDa = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggWscDa.PadRight(4), 4) _
                Else .MrggWscDa = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                       If Not MrggWscHr Is Nothing Then .MrggWscHr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggWscHr.PadRight(4), 4) _
                Else .MrggWscHr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' MrggSubHoursDay has no Nothing check; its raw value goes straight to
                        ' VarToQDBISignedNum with 5 and 2. The default layout passes the same pair
                        ' to VarToCOMP3, so only the converter differs between the two layouts for
                        ' this field.
                        .MrggSubHoursDay = TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(MrggSubHoursDay, 5, 2)
                       ' MrggCommentType has ten elements, indexes 0 to 9, mapped to slots _1 to
                       ' _10 at width 2. As with the sub-account array, a missing or shorter array
                       ' raises an exception that the Catch below handles.
                       If Not MrggCommentType(0) Is Nothing Then .MrggCommentType_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(0).PadRight(2), 2) _
                Else .MrggCommentType_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(1) Is Nothing Then .MrggCommentType_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(1).PadRight(2), 2) _
                Else .MrggCommentType_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(2) Is Nothing Then .MrggCommentType_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(2).PadRight(2), 2) _
                Else .MrggCommentType_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(3) Is Nothing Then .MrggCommentType_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(3).PadRight(2), 2) _
                Else .MrggCommentType_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(4) Is Nothing Then .MrggCommentType_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(4).PadRight(2), 2) _
                Else .MrggCommentType_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(5) Is Nothing Then .MrggCommentType_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(5).PadRight(2), 2) _
                Else .MrggCommentType_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(6) Is Nothing Then .MrggCommentType_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(6).PadRight(2), 2) _
                Else .MrggCommentType_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(7) Is Nothing Then .MrggCommentType_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(7).PadRight(2), 2) _
                Else .MrggCommentType_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(8) Is Nothing Then .MrggCommentType_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(8).PadRight(2), 2) _
                Else .MrggCommentType_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(9) Is Nothing Then .MrggCommentType_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(9).PadRight(2), 2) _
                Else .MrggCommentType_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       ' MrggCommentFlag mirrors MrggCommentType: ten elements at width 2. Element
                       ' n of either array lands in slot n+1 of its own run, so the two runs line
                       ' up index for index.
                       If Not MrggCommentFlag(0) Is Nothing Then .MrggCommentFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(0).PadRight(2), 2) _
                Else .MrggCommentFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(1) Is Nothing Then .MrggCommentFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(1).PadRight(2), 2) _
                Else .MrggCommentFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(2) Is Nothing Then .MrggCommentFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(2).PadRight(2), 2) _
                Else .MrggCommentFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(3) Is Nothing Then .MrggCommentFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(3).PadRight(2), 2) _
                Else .MrggCommentFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(4) Is Nothing Then .MrggCommentFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(4).PadRight(2), 2) _
                Else .MrggCommentFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(5) Is Nothing Then .MrggCommentFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(5).PadRight(2), 2) _
                Else .MrggCommentFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(6) Is Nothing Then .MrggCommentFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(6).PadRight(2), 2) _
                Else .MrggCommentFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(7) Is Nothing Then .MrggCommentFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(7).PadRight(2), 2) _
                Else .MrggCommentFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(8) Is Nothing Then .MrggCommentFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(8).PadRight(2), 2) _
                Else .MrggCommentFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(9) Is Nothing Then .MrggCommentFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(9).PadRight(2), 2) _
                Else .MrggCommentFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       ' MrggPersEmployerId takes 10 characters and has the same width in both
                       ' layouts.
                       If Not MrggPersEmployerId Is Nothing Then .MrggPersEmployerId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggPersEmployerId.PadRight(10), 10) _
                Else .MrggPersEmployerId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(10), 10)
                       ' MrggRfu is the widest slot at 26 characters. A 3-character value gets 23
                       ' trailing spaces, and Nothing becomes 26 spaces.
                       If Not MrggRfu Is Nothing Then .MrggRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggRfu.PadRight(26), 26) _
                Else .MrggRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(26), 26)
                       ' MrggAuditId takes 8 characters here but 4 in the default layout. A
                       ' 6-character id is padded to 8 here. In the default layout, PadRight(4)
                       ' leaves it at 6 characters before the converter sees it.
                       If Not MrggAuditId Is Nothing Then .MrggAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggAuditId.PadRight(8), 8) _
                Else .MrggAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' The audit date and time fields have no Nothing check, unlike the string
                        ' fields. The date goes through VBDateToHPUnsignedNum, and the time goes
                        ' through VarToHPUnsignedNum with 8 and 0.
                        .MrggAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(MrggAuditDate)
                        .MrggAuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(MrggAuditTime, 8, 0)
                        ' The text is read only after every field has been assigned, so it
                        ' reflects this call's values. Reading it earlier would return a buffer
                        ' whose remaining fields still hold whatever an earlier call left there.
                        returnVal = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' The message names the class and structure and appends the exception message
                    ' and stack trace. The modal message box appears before the exception is
                    ' raised, so the call waits for the user to dismiss it.
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' The new ApplicationException carries the original message and stack trace
                    ' only as text, because the original exception is not attached as an inner
                    ' exception. Callers therefore see a single exception type for any failure
                    ' while building this layout.
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            ' Default layout, used for every format name other than QDBI. It keeps the same field
            ' order and mostly the same widths.
            Case Else
                Try
                    ' Fills sHPInt with the same pad-then-convert pattern. Here every string
                    ' field, MrggDiNo included, goes through VBStrToHPStr.
                    With sHPInt
                       ' In this layout MrggDiNo takes two characters, so "7" becomes "7 ". A
                       ' three-character value is not shortened by PadRight(2) and reaches the
                       ' converter at length 3.
                       If Not MrggDiNo Is Nothing Then .MrggDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggDiNo.PadRight(2), 2) _
                Else .MrggDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggGroup Is Nothing Then .MrggGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggGroup.PadRight(2), 2) _
                Else .MrggGroup = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggStrsEmployerNo Is Nothing Then .MrggStrsEmployerNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStrsEmployerNo.PadRight(4), 4) _
                Else .MrggStrsEmployerNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                       If Not MrggPersEmployerNo Is Nothing Then .MrggPersEmployerNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggPersEmployerNo.PadRight(4), 4) _
                Else .MrggPersEmployerNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                       If Not MrggPersOfficeCode Is Nothing Then .MrggPersOfficeCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggPersOfficeCode.PadRight(6), 6) _
                Else .MrggPersOfficeCode = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                       If Not MrggRegPersCc Is Nothing Then .MrggRegPersCc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggRegPersCc.PadRight(6), 6) _
                Else .MrggRegPersCc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                       If Not MrggModPersCc Is Nothing Then .MrggModPersCc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggModPersCc.PadRight(6), 6) _
                Else .MrggModPersCc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                       If Not MrggPersCcRfu1 Is Nothing Then .MrggPersCcRfu1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggPersCcRfu1.PadRight(6), 6) _
                Else .MrggPersCcRfu1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                       If Not MrggPersCcRfu2 Is Nothing Then .MrggPersCcRfu2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggPersCcRfu2.PadRight(6), 6) _
                Else .MrggPersCcRfu2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                       If Not MrggStrsOvertimeFlag Is Nothing Then .MrggStrsOvertimeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStrsOvertimeFlag.PadRight(2), 2) _
                Else .MrggStrsOvertimeFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggStripPers Is Nothing Then .MrggStripPers = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStripPers.PadRight(1), 1) _
                Else .MrggStripPers = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                       If Not MrggStripStrs Is Nothing Then .MrggStripStrs = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStripStrs.PadRight(1), 1) _
                Else .MrggStripStrs = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                       If Not MrggStrsSubAc(0) Is Nothing Then .MrggStrsSubAc_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStrsSubAc(0).PadRight(2), 2) _
                Else .MrggStrsSubAc_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggStrsSubAc(1) Is Nothing Then .MrggStrsSubAc_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStrsSubAc(1).PadRight(2), 2) _
                Else .MrggStrsSubAc_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggStrsSubAc(2) Is Nothing Then .MrggStrsSubAc_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStrsSubAc(2).PadRight(2), 2) _
                Else .MrggStrsSubAc_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggStrsSubAc(3) Is Nothing Then .MrggStrsSubAc_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStrsSubAc(3).PadRight(2), 2) _
                Else .MrggStrsSubAc_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggStrsSubAc(4) Is Nothing Then .MrggStrsSubAc_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStrsSubAc(4).PadRight(2), 2) _
                Else .MrggStrsSubAc_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggStrsSubAc(5) Is Nothing Then .MrggStrsSubAc_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggStrsSubAc(5).PadRight(2), 2) _
                Else .MrggStrsSubAc_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggWscMo Is Nothing Then .MrggWscMo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggWscMo.PadRight(4), 4) _
                Else .MrggWscMo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                       If Not MrggWscDa Is Nothing Then .MrggWscDa = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggWscDa.PadRight(4), 4) _
                Else .MrggWscDa = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                       If Not MrggWscHr Is Nothing Then .MrggWscHr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggWscHr.PadRight(4), 4) _
                Else .MrggWscHr = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' VarToCOMP3 receives the same 5 and 2 as the signed converter in the QDBI
                        ' layout, and again the value is passed without a Nothing check.
                        .MrggSubHoursDay = TELTANORNetBase.QSSHPNET.VarToCOMP3(MrggSubHoursDay, 5, 2)
                       If Not MrggCommentType(0) Is Nothing Then .MrggCommentType_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(0).PadRight(2), 2) _
                Else .MrggCommentType_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(1) Is Nothing Then .MrggCommentType_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(1).PadRight(2), 2) _
                Else .MrggCommentType_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(2) Is Nothing Then .MrggCommentType_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(2).PadRight(2), 2) _
                Else .MrggCommentType_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(3) Is Nothing Then .MrggCommentType_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(3).PadRight(2), 2) _
                Else .MrggCommentType_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(4) Is Nothing Then .MrggCommentType_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(4).PadRight(2), 2) _
                Else .MrggCommentType_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(5) Is Nothing Then .MrggCommentType_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(5).PadRight(2), 2) _
                Else .MrggCommentType_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(6) Is Nothing Then .MrggCommentType_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(6).PadRight(2), 2) _
                Else .MrggCommentType_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(7) Is Nothing Then .MrggCommentType_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(7).PadRight(2), 2) _
                Else .MrggCommentType_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(8) Is Nothing Then .MrggCommentType_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(8).PadRight(2), 2) _
                Else .MrggCommentType_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentType(9) Is Nothing Then .MrggCommentType_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentType(9).PadRight(2), 2) _
                Else .MrggCommentType_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(0) Is Nothing Then .MrggCommentFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(0).PadRight(2), 2) _
                Else .MrggCommentFlag_1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(1) Is Nothing Then .MrggCommentFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(1).PadRight(2), 2) _
                Else .MrggCommentFlag_2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(2) Is Nothing Then .MrggCommentFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(2).PadRight(2), 2) _
                Else .MrggCommentFlag_3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(3) Is Nothing Then .MrggCommentFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(3).PadRight(2), 2) _
                Else .MrggCommentFlag_4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(4) Is Nothing Then .MrggCommentFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(4).PadRight(2), 2) _
                Else .MrggCommentFlag_5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(5) Is Nothing Then .MrggCommentFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(5).PadRight(2), 2) _
                Else .MrggCommentFlag_6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(6) Is Nothing Then .MrggCommentFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(6).PadRight(2), 2) _
                Else .MrggCommentFlag_7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(7) Is Nothing Then .MrggCommentFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(7).PadRight(2), 2) _
                Else .MrggCommentFlag_8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(8) Is Nothing Then .MrggCommentFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(8).PadRight(2), 2) _
                Else .MrggCommentFlag_9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggCommentFlag(9) Is Nothing Then .MrggCommentFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggCommentFlag(9).PadRight(2), 2) _
                Else .MrggCommentFlag_10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                       If Not MrggPersEmployerId Is Nothing Then .MrggPersEmployerId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggPersEmployerId.PadRight(10), 10) _
                Else .MrggPersEmployerId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(10), 10)
                       If Not MrggRfu Is Nothing Then .MrggRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggRfu.PadRight(26), 26) _
                Else .MrggRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(26), 26)
                       ' The audit id is 4 characters here, half the QDBI width. Nothing becomes
                       ' four spaces.
                       If Not MrggAuditId Is Nothing Then .MrggAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(MrggAuditId.PadRight(4), 4) _
                Else .MrggAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' VBDateToCOMP and VarToCOMP replace the QDBI layout's unsigned
                        ' converters. The time still receives 8 and 0.
                        .MrggAuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(MrggAuditDate)
                        .MrggAuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(MrggAuditTime, 8, 0)
                        ' As in the QDBI layout, the buffer is read only after the audit time, its
                        ' last assigned field, so every slot holds this call's value.
                        returnVal = sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' The text is identical to the QDBI layout's handler, so the message alone
                    ' does not show which layout was being built when the failure happened.
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>M_RCA_GLOB_GROUP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
        End Select
        ' Reached only when the chosen branch finished without an exception, so returnVal holds
        ' that branch's buffer text.
        Return returnVal
    End Function

End Structure
End Class
