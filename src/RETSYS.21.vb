' Converts one record between its field values and one of two fixed-width string layouts, chosen
' by a format name: "QDBI" picks one layout and any other name picks the HPStruct layout. AsString
' fills a staging structure (sHPInt or sQDBIInt) field by field and then asks that structure for
' its string. FromString goes the other way: it parses the string into the same staging structure
' and copies each field into a fresh instance. ObjectToString and StringToObject expose both
' directions through the interface. Both staging fields are shared by the two directions and keep
' whatever the last call wrote.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class RETSYS
    Partial Public Structure D_PERS_SC_USE_TY 'Comp2='2' FileLabel='01' 
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        Partial Private Structure HPStruct 'Comp2='2' FileLabel='01' 
            ''' <summary>
            ''' Each SizeConst fixes the array length in the marshalled layout, so the record width
            ''' is the sum of the sizes in declaration order: 2+4+2+4, ten 1-character flags, and
            ''' then 4+4+4, which comes to 34 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PscuDiNo() As Char 'value:'X(2)'
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PscuType() As Char 'value:'X(4)'
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PscuDtkDiNo() As Char 'value:'X(2)'
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PscuDtkType() As Char 'value:'X(4)'
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PscuAccessFlag() As Char 'value:'X(1)'
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PscuMiscFlag02() As Char 'value:'X(1)'
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PscuMiscFlag03() As Char 'value:'X(1)'
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PscuMiscFlag04() As Char 'value:'X(1)'
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PscuMiscFlag05() As Char 'value:'X(1)'
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PscuMiscFlag06() As Char 'value:'X(1)'
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PscuMiscFlag07() As Char 'value:'X(1)'
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PscuMiscFlag08() As Char 'value:'X(1)'
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PscuMiscFlag09() As Char 'value:'X(1)'
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PscuMiscFlag10() As Char 'value:'X(1)'
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PscuAuditId() As Char 'value:'X(4)'
            ''' <summary>
            ''' The audit date and time take 4 characters each because AsString stores them as COMP
            ''' values (VBDateToCOMP and VarToCOMP) rather than as text. The time is declared with 8
            ''' digits in the value comment but is packed into 4 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PscuAuditDate() As Char 'value:''
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PscuAuditTime() As Char 'value:'9(8)'
        End Structure

        ''' <summary>
        ''' Returns the serialised record in the layout named by DataFormatString. The result comes
        ''' from the staging structure's own AsString after every field has been written into it, so
        ''' any field that is not assigned here keeps its value from an earlier call.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim MstrStr As String
            Dim LclDataFormatString As String
            ' Trimming and upper-casing make the match forgiving: " qdbi " selects QDBI. An empty
            ' or Nothing format string compares as "", so it falls through to the HPStruct branch.
            LclDataFormatString = Trim(UCase(DataFormatString))
            If Not LclDataFormatString = "QDBI" Then
                Try
                    ' The With block writes into the instance's sHPInt field. When AsString is
                    ' called on a copy of this structure, only that copy's staging field changes.
                    With sHPInt
                        ' A field that is Nothing becomes all spaces of the field width. PadRight
                        ' only pads and never truncates, so "AB" becomes "AB  " for a 4-wide
                        ' field, while a longer value is passed through at full length and only
                        ' VBStrToHPStr's length argument bounds it.
                        If Not PscuDiNo Is Nothing Then .PscuDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuDiNo.PadRight(2), 2) Else .PscuDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not PscuType Is Nothing Then .PscuType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuType.PadRight(4), 4) Else .PscuType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Not PscuDtkDiNo Is Nothing Then .PscuDtkDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuDtkDiNo.PadRight(2), 2) Else .PscuDtkDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not PscuDtkType Is Nothing Then .PscuDtkType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuDtkType.PadRight(4), 4) Else .PscuDtkType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Not PscuAccessFlag Is Nothing Then .PscuAccessFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuAccessFlag.PadRight(1), 1) Else .PscuAccessFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag02 Is Nothing Then .PscuMiscFlag02 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag02.PadRight(1), 1) Else .PscuMiscFlag02 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag03 Is Nothing Then .PscuMiscFlag03 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag03.PadRight(1), 1) Else .PscuMiscFlag03 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag04 Is Nothing Then .PscuMiscFlag04 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag04.PadRight(1), 1) Else .PscuMiscFlag04 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag05 Is Nothing Then .PscuMiscFlag05 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag05.PadRight(1), 1) Else .PscuMiscFlag05 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag06 Is Nothing Then .PscuMiscFlag06 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag06.PadRight(1), 1) Else .PscuMiscFlag06 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag07 Is Nothing Then .PscuMiscFlag07 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag07.PadRight(1), 1) Else .PscuMiscFlag07 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag08 Is Nothing Then .PscuMiscFlag08 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag08.PadRight(1), 1) Else .PscuMiscFlag08 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag09 Is Nothing Then .PscuMiscFlag09 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag09.PadRight(1), 1) Else .PscuMiscFlag09 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag10 Is Nothing Then .PscuMiscFlag10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag10.PadRight(1), 1) Else .PscuMiscFlag10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' In this layout the audit id is 4 characters wide. The QDBI branch below
                        ' uses 8.
                        If Not PscuAuditId Is Nothing Then .PscuAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuAuditId.PadRight(4), 4) Else .PscuAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' The date and time have no Nothing guard. The conversion helpers receive
                        ' the raw values, and any failure they raise is caught below.
                        .PscuAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(PscuAuditDate)
                        ' The arguments 8 and 0 here are the same values FromString relies on when
                        ' it passes 0 to COMPToVar, so a change to one side needs a matching
                        ' change to the other.
                        .PscuAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(PscuAuditTime, 8, 0)
                        ' The string is produced only after all sixteen fields are set. Moving
                        ' this call earlier would serialise values left over from a previous call.
                        MstrStr = sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' The modal message box is shown before the rethrow, so in an interactive
                    ' session the user sees it and the caller still gets an exception. The new
                    ' exception carries the original message and stack trace only as text.
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The QDBI layout writes fourteen fields. PscuDtkDiNo and PscuDtkType are not
                    ' assigned here, so sQDBIInt keeps whatever it held for them, if its layout
                    ' has them at all.
                    With sQDBIInt
                        ' PscuDiNo is widened from 2 to 3 characters by InflateString, using "0"
                        ' as the fill character and False as the last argument. FromString
                        ' reverses this with DeflateString to width 2 with True.
                        If Not PscuDiNo Is Nothing Then .PscuDiNo = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(PscuDiNo.PadRight(3), 3, "0", False) Else .PscuDiNo = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                        If Not PscuType Is Nothing Then .PscuType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuType.PadRight(4), 4) Else .PscuType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Not PscuAccessFlag Is Nothing Then .PscuAccessFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuAccessFlag.PadRight(1), 1) Else .PscuAccessFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag02 Is Nothing Then .PscuMiscFlag02 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag02.PadRight(1), 1) Else .PscuMiscFlag02 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag03 Is Nothing Then .PscuMiscFlag03 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag03.PadRight(1), 1) Else .PscuMiscFlag03 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag04 Is Nothing Then .PscuMiscFlag04 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag04.PadRight(1), 1) Else .PscuMiscFlag04 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag05 Is Nothing Then .PscuMiscFlag05 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag05.PadRight(1), 1) Else .PscuMiscFlag05 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag06 Is Nothing Then .PscuMiscFlag06 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag06.PadRight(1), 1) Else .PscuMiscFlag06 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag07 Is Nothing Then .PscuMiscFlag07 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag07.PadRight(1), 1) Else .PscuMiscFlag07 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag08 Is Nothing Then .PscuMiscFlag08 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag08.PadRight(1), 1) Else .PscuMiscFlag08 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag09 Is Nothing Then .PscuMiscFlag09 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag09.PadRight(1), 1) Else .PscuMiscFlag09 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not PscuMiscFlag10 Is Nothing Then .PscuMiscFlag10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuMiscFlag10.PadRight(1), 1) Else .PscuMiscFlag10 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' In the QDBI layout the audit id is padded to 8 characters instead of 4.
                        ' A 4-character id such as "AB12" is therefore written as "AB12" followed
                        ' by four spaces.
                        If Not PscuAuditId Is Nothing Then .PscuAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(PscuAuditId.PadRight(8), 8) Else .PscuAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' In the QDBI layout the date and time are stored as HP unsigned numbers
                        ' instead of COMP. FromString reads them back with the matching
                        ' HPUnsignedNum helpers.
                        .PscuAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(PscuAuditDate)
                        .PscuAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PscuAuditTime, 8, 0)
                        MstrStr = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
            ' This line is reached only when no exception occurred, because both Catch blocks
            ' rethrow, so MstrStr is always assigned by then.
            AsString = MstrStr
        End Function
        ''' <summary>
        ''' Returns a new instance built from str and leaves this instance's public fields
        ''' untouched. Only the staging field used for parsing is overwritten. Call it as
        ''' existing.FromString(text, format) and use the return value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PERS_SC_USE_TY
            Try
                ' A fresh local instance is filled in and returned. In the QDBI branch the two Dtk
                ' fields are never set, so they keep the default values of a new structure.
                Dim D_PERS_SC_USE_TYLocal As New D_PERS_SC_USE_TY
                Dim LclDataFormatString As String
                LclDataFormatString = Trim(UCase(DataFormatString))
                If Not LclDataFormatString = "QDBI" Then
                    ' The whole string is parsed into the staging structure first, and every field
                    ' below is then read from that parsed copy.
                    sHPInt = sHPInt.FromString(str)
                    With D_PERS_SC_USE_TYLocal
                        ' New String turns the fixed-length Char array back into a string, and
                        ' HPStrToVBStr then converts it to the in-memory form that AsString
                        ' started from.
                        .PscuDiNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PscuDiNo))
                        .PscuType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PscuType))
                        .PscuDtkDiNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PscuDtkDiNo))
                        .PscuDtkType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PscuDtkType))
                        .PscuAccessFlag = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PscuAccessFlag))
                        .PscuMiscFlag02 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PscuMiscFlag02))
                        .PscuMiscFlag03 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PscuMiscFlag03))
                        .PscuMiscFlag04 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PscuMiscFlag04))
                        .PscuMiscFlag05 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PscuMiscFlag05))
                        .PscuMiscFlag06 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PscuMiscFlag06))
                        .PscuMiscFlag07 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PscuMiscFlag07))
                        .PscuMiscFlag08 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PscuMiscFlag08))
                        .PscuMiscFlag09 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PscuMiscFlag09))
                        .PscuMiscFlag10 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PscuMiscFlag10))
                        .PscuAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PscuAuditId))
                        ' The audit date is decoded with COMPToVBDate, the counterpart of
                        ' VBDateToCOMP in AsString.
                        .PscuAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PscuAuditDate))
                        ' The 0 passed here pairs with the final 0 that AsString passes to
                        ' VarToCOMP for the audit time.
                        .PscuAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.PscuAuditTime), 0)
                    End With
                Else
                    ' This branch parses with the QDBI staging structure, so the string must be in
                    ' the layout that the QDBI branch of AsString produces.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With D_PERS_SC_USE_TYLocal
                        ' DeflateString narrows the 3-character stored value back to 2 characters
                        ' with "0" and True. It is the reverse of the InflateString call in
                        ' AsString.
                        .PscuDiNo = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.PscuDiNo), 2, "0", True)
                        .PscuType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PscuType))
                        .PscuAccessFlag = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PscuAccessFlag))
                        .PscuMiscFlag02 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PscuMiscFlag02))
                        .PscuMiscFlag03 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PscuMiscFlag03))
                        .PscuMiscFlag04 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PscuMiscFlag04))
                        .PscuMiscFlag05 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PscuMiscFlag05))
                        .PscuMiscFlag06 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PscuMiscFlag06))
                        .PscuMiscFlag07 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PscuMiscFlag07))
                        .PscuMiscFlag08 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PscuMiscFlag08))
                        .PscuMiscFlag09 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PscuMiscFlag09))
                        .PscuMiscFlag10 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PscuMiscFlag10))
                        ' The audit id read here is 8 characters wide in this layout, and
                        ' HPStrToVBStr decides how any trailing padding is returned.
                        .PscuAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PscuAuditId))
                        .PscuAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PscuAuditDate))
                        .PscuAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PscuAuditTime), 0)
                    End With
                End If
                ' Assigning to the function name sets the return value, which is a copy of the
                ' local structure.
                FromString = D_PERS_SC_USE_TYLocal
            Catch ex As Exception
                ' The error handling matches AsString: a modal message box followed by an
                ' ApplicationException whose text includes the original message and stack trace.
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and structure>D_PERS_SC_USE_TY.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serialises the current instance through AsString. The obj argument is not read, so the
        ''' result never depends on what is passed there.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ObjectToString = AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' FromString's structure result is boxed into the interface type. Callers must cast it
        ''' back to D_PERS_SC_USE_TY to reach the fields, and each cast unboxes a separate copy.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            StringToObject = FromString(str, DataFormatString)
        End Function
    End Structure
End Class
