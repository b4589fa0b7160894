' Converts one fixed-width text record into a TXLOC36 value, and back, in one of two encodings
' chosen by a format string. FromString first parses the text into an intermediate raw-field
' structure: sQDBIInt for "QDBI", sHPInt for anything else. It then passes each raw character
' field through a QSSHPNET helper into the typed member of a new TXLOC36, filling the ten-slot
' W4Cc, W4Name, TaxPct and TaxRule arrays from raw fields numbered _1 to _10. The
' IMasterfileRetriever members send generic callers to FromString and AsString, while HPStruct
' holds the raw fields as fixed-size character arrays and turns them back into text by marshalling
' itself. Failures in FromString and HPStruct.AsString are shown in a message box and then
' rethrown as ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure TXLOC36
        Implements IMasterfileRetriever

#Region "Public To/From String ******************************************************************"
        ''' <summary>
        ''' Builds and returns a new record rather than changing this one's typed members. It does
        ''' overwrite sQDBIInt or sHPInt on the instance it is called on, so the raw fields of the
        ''' latest parse stay there after the call.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXLOC36
            Try
                Dim rV As New TXLOC36(Nothing)
                ' The comparison ignores case and surrounding spaces, so " qdbi " picks the QDBI
                ' branch. Every other value, including an unknown format name, falls through to
                ' the HP branch.
                Dim sDFS As String = Trim(UCase(DataFormatString))
                If sDFS = "QDBI" Then
                    ' sQDBIInt's own FromString splits the text into fields, and the result is
                    ' kept in that member, not in a local. Each field read below is a Char array
                    ' that New String turns into text before conversion.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' QDBI dates go through the unsigned-number routine, while the HP branch reads
                    ' the same fields with COMPToVBDate. A given input string must therefore be
                    ' paired with the format it was written in.
                    rV.Txloc36EffDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.Txloc36EffDate))
                    rV.Txloc36AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.Txloc36AuditDate))
                    rV.Txloc36AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36AuditId))
                    rV.Txloc36Comment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36Comment))
                    ' SupRate and the TaxPct slots use the unsigned routine. The second argument,
                    ' 4 here and 6 for TaxPct, matches the value used for the same field in the HP
                    ' branch and should be kept in step with it.
                    rV.Txloc36SupRate = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txloc36SupRate), 4)
                    ' Whallow is the one numeric field read with the signed QDBI routine in this
                    ' branch.
                    rV.Txloc36Whallow = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txloc36Whallow), 2)
                    ' Raw fields are numbered from 1 and array slots from 0, so Txloc36W4Cc_1
                    ' lands in index 0 and _10 in index 9. Adding an eleventh slot needs a new raw
                    ' field and a new line in both branches.
                    rV.Txloc36W4Cc(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Cc_1))
                    rV.Txloc36W4Cc(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Cc_2))
                    rV.Txloc36W4Cc(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Cc_3))
                    rV.Txloc36W4Cc(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Cc_4))
                    rV.Txloc36W4Cc(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Cc_5))
                    rV.Txloc36W4Cc(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Cc_6))
                    rV.Txloc36W4Cc(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Cc_7))
                    rV.Txloc36W4Cc(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Cc_8))
                    rV.Txloc36W4Cc(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Cc_9))
                    rV.Txloc36W4Cc(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Cc_10))
                    ' Names follow the same offset-by-one mapping, ten slots filled one by one
                    ' with no loop.
                    rV.Txloc36W4Name(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Name_1))
                    rV.Txloc36W4Name(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Name_2))
                    rV.Txloc36W4Name(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Name_3))
                    rV.Txloc36W4Name(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Name_4))
                    rV.Txloc36W4Name(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Name_5))
                    rV.Txloc36W4Name(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Name_6))
                    rV.Txloc36W4Name(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Name_7))
                    rV.Txloc36W4Name(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Name_8))
                    rV.Txloc36W4Name(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Name_9))
                    rV.Txloc36W4Name(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36W4Name_10))
                    ' Each percentage slot is converted on its own, so a bad value in one slot
                    ' raises an exception and aborts the whole record.
                    rV.Txloc36TaxPct(0) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txloc36TaxPct_1), 6)
                    rV.Txloc36TaxPct(1) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txloc36TaxPct_2), 6)
                    rV.Txloc36TaxPct(2) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txloc36TaxPct_3), 6)
                    rV.Txloc36TaxPct(3) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txloc36TaxPct_4), 6)
                    rV.Txloc36TaxPct(4) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txloc36TaxPct_5), 6)
                    rV.Txloc36TaxPct(5) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txloc36TaxPct_6), 6)
                    rV.Txloc36TaxPct(6) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txloc36TaxPct_7), 6)
                    rV.Txloc36TaxPct(7) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txloc36TaxPct_8), 6)
                    rV.Txloc36TaxPct(8) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txloc36TaxPct_9), 6)
                    rV.Txloc36TaxPct(9) = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txloc36TaxPct_10), 6)
                    rV.Txloc36TaxRule(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36TaxRule_1))
                    rV.Txloc36TaxRule(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36TaxRule_2))
                    rV.Txloc36TaxRule(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36TaxRule_3))
                    rV.Txloc36TaxRule(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36TaxRule_4))
                    rV.Txloc36TaxRule(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36TaxRule_5))
                    rV.Txloc36TaxRule(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36TaxRule_6))
                    rV.Txloc36TaxRule(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36TaxRule_7))
                    rV.Txloc36TaxRule(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36TaxRule_8))
                    rV.Txloc36TaxRule(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36TaxRule_9))
                    rV.Txloc36TaxRule(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txloc36TaxRule_10))
                Else
                    ' This branch also serves any unrecognised format string. sHPInt's FromString
                    ' parses the text, and the result stays on this instance.
                    sHPInt = sHPInt.FromString(str)
                    ' In this encoding dates are read with COMPToVBDate, and HPStruct gives each
                    ' date field 4 characters.
                    rV.Txloc36EffDate = QSSHPNET.COMPToVBDate(New String(sHPInt.Txloc36EffDate))
                    rV.Txloc36AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.Txloc36AuditDate))
                    rV.Txloc36AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36AuditId))
                    rV.Txloc36Comment = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36Comment))
                    ' SupRate is 2 characters wide in HPStruct and is read here with COMPToVar.
                    rV.Txloc36SupRate = QSSHPNET.COMPToVar(New String(sHPInt.Txloc36SupRate), 4)
                    ' Whallow here uses COMP3ToVar with two extra arguments (5, 2), against a
                    ' single 2 in the QDBI branch. HPStruct gives this field 4 characters.
                    rV.Txloc36Whallow = QSSHPNET.COMP3ToVar(New String(sHPInt.Txloc36Whallow), 5, 2)
                    ' Text fields use HPStrToVBStr in both branches, so only the numeric and date
                    ' conversions differ between the formats.
                    rV.Txloc36W4Cc(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Cc_1))
                    rV.Txloc36W4Cc(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Cc_2))
                    rV.Txloc36W4Cc(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Cc_3))
                    rV.Txloc36W4Cc(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Cc_4))
                    rV.Txloc36W4Cc(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Cc_5))
                    rV.Txloc36W4Cc(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Cc_6))
                    rV.Txloc36W4Cc(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Cc_7))
                    rV.Txloc36W4Cc(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Cc_8))
                    rV.Txloc36W4Cc(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Cc_9))
                    rV.Txloc36W4Cc(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Cc_10))
                    rV.Txloc36W4Name(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Name_1))
                    rV.Txloc36W4Name(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Name_2))
                    rV.Txloc36W4Name(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Name_3))
                    rV.Txloc36W4Name(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Name_4))
                    rV.Txloc36W4Name(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Name_5))
                    rV.Txloc36W4Name(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Name_6))
                    rV.Txloc36W4Name(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Name_7))
                    rV.Txloc36W4Name(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Name_8))
                    rV.Txloc36W4Name(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Name_9))
                    rV.Txloc36W4Name(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36W4Name_10))
                    ' Each TaxPct slot is 4 characters wide in HPStruct and is read with COMPToVar
                    ' using the same second argument, 6, as the QDBI branch.
                    rV.Txloc36TaxPct(0) = QSSHPNET.COMPToVar(New String(sHPInt.Txloc36TaxPct_1), 6)
                    rV.Txloc36TaxPct(1) = QSSHPNET.COMPToVar(New String(sHPInt.Txloc36TaxPct_2), 6)
                    rV.Txloc36TaxPct(2) = QSSHPNET.COMPToVar(New String(sHPInt.Txloc36TaxPct_3), 6)
                    rV.Txloc36TaxPct(3) = QSSHPNET.COMPToVar(New String(sHPInt.Txloc36TaxPct_4), 6)
                    rV.Txloc36TaxPct(4) = QSSHPNET.COMPToVar(New String(sHPInt.Txloc36TaxPct_5), 6)
                    rV.Txloc36TaxPct(5) = QSSHPNET.COMPToVar(New String(sHPInt.Txloc36TaxPct_6), 6)
                    rV.Txloc36TaxPct(6) = QSSHPNET.COMPToVar(New String(sHPInt.Txloc36TaxPct_7), 6)
                    rV.Txloc36TaxPct(7) = QSSHPNET.COMPToVar(New String(sHPInt.Txloc36TaxPct_8), 6)
                    rV.Txloc36TaxPct(8) = QSSHPNET.COMPToVar(New String(sHPInt.Txloc36TaxPct_9), 6)
                    rV.Txloc36TaxPct(9) = QSSHPNET.COMPToVar(New String(sHPInt.Txloc36TaxPct_10), 6)
                    ' TaxRule slots are 2 characters each, the last ten fields of HPStruct.
                    rV.Txloc36TaxRule(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36TaxRule_1))
                    rV.Txloc36TaxRule(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36TaxRule_2))
                    rV.Txloc36TaxRule(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36TaxRule_3))
                    rV.Txloc36TaxRule(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36TaxRule_4))
                    rV.Txloc36TaxRule(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36TaxRule_5))
                    rV.Txloc36TaxRule(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36TaxRule_6))
                    rV.Txloc36TaxRule(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36TaxRule_7))
                    rV.Txloc36TaxRule(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36TaxRule_8))
                    rV.Txloc36TaxRule(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36TaxRule_9))
                    rV.Txloc36TaxRule(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txloc36TaxRule_10))
                End If
                ' The result is assigned through the function name. This line runs only when every
                ' conversion above has succeeded, so a partly filled record is never returned.
                FromString = rV
            Catch ex As Exception
                ' The dialog blocks until the user dismisses it. The same text, message plus stack
                ' trace, is then thrown as ApplicationException so the caller still sees the
                ' failure.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXLOC36." + "  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXLOC36." + "  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used: the text always comes from AsString(DataFormatString) on
        ''' this instance. Callers must therefore call it on the record they want written.
        ''' </summary>
        Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String _
            Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Hands the new TXLOC36 from FromString back as the interface. This instance's typed
        ''' members are left as they were, but its sQDBIInt or sHPInt is replaced.
        ''' </summary>
        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever _
            Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
#End Region 'Public To/From String

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Each field's SizeConst fixes its width, so every field has a fixed slot whatever
            ''' text it holds. The widths sum to 328 characters: 48 for the six leading fields, then
            ''' 20 for W4Cc, 200 for W4Name, 40 for TaxPct and 20 for TaxRule. Changing any
            ''' SizeConst shifts every field that follows it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txloc36EffDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txloc36AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txloc36AuditId As Char()
            ''' <summary>
            ''' Comment is the widest single field, occupying characters 12 to 41 after the three
            ''' 4-wide fields before it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Txloc36Comment As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36SupRate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txloc36Whallow As Char()
            ''' <summary>
            ''' The W4Cc slots start at character 48, after EffDate, AuditDate, AuditId, Comment,
            ''' SupRate and Whallow (4+4+4+30+2+4).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36W4Cc_10 As Char()
            ''' <summary>
            ''' W4Name_1 starts at character 68 (48 plus ten 2-wide codes). The ten names together
            ''' take 200 of the 328 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txloc36W4Name_10 As Char()
            ''' <summary>
            ''' TaxPct_1 starts at character 268 (68 plus ten 20-wide names). The slots run 4
            ''' characters each up to 307.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txloc36TaxPct_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txloc36TaxPct_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txloc36TaxPct_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txloc36TaxPct_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txloc36TaxPct_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txloc36TaxPct_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txloc36TaxPct_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txloc36TaxPct_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txloc36TaxPct_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txloc36TaxPct_10 As Char()
            ''' <summary>
            ''' TaxRule_1 starts at character 308, and TaxRule_10 ends the layout at character 327.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txloc36TaxRule_10 As Char()

            ''' <summary>
            ''' Serialises the raw fields by copying their marshalled form into a byte array and
            ''' passing those bytes to ByteArrayToString.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf measures the marshalled layout in bytes, and that same size
                    ' is used for the managed array, the unmanaged buffer and the copy length.
                    Dim bytearraysize As Integer = Marshal.SizeOf(Me)
                    Dim theByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim buffer As IntPtr = Marshal.AllocHGlobal(bytearraysize)
                    Try
                        ' StructureToPtr writes each fixed-width Char array into the buffer in
                        ' layout order. Copy then brings exactly bytearraysize bytes back into
                        ' managed memory.
                        Marshal.StructureToPtr(Me, buffer, True)
                        Marshal.Copy(buffer, theByteArray, 0, bytearraysize)
                    Finally
                        ' The buffer is freed in Finally, so the unmanaged memory is released even
                        ' when StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(buffer)
                    End Try
                    ' The conversion happens outside the inner Try, so a failure in
                    ' ByteArrayToString is still caught by the outer handler below.
                    Return ByteArrayToString(theByteArray)
                Catch ex As Exception
                    ' The handler shows the message and stack trace in a dialog first, then
                    ' rethrows them as ApplicationException, matching FromString's handling.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXLOC36." + "  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXLOC36." + "  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

End Class
