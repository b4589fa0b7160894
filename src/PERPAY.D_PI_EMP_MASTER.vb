' Maps one PERPAY employee-master record between the structure D_PI_EMP_MASTER and a fixed-width
' record string in one of two layouts. The format string is trimmed and upper-cased: "QDBI"
' selects the QDBI layout, and anything else selects the HP layout held in HPStruct. AsString
' copies the private fields, padded to their widths, into a Shared layout buffer through QSSHPNET
' converters and returns that buffer's string. FromString reverses this, and ObjectToString and
' StringToObject expose both through IMasterfileRetriever. Because the buffers are Shared, every
' call on any instance overwrites the same two layout values.
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports TELTANOR.CPData
Imports System.IO
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices



Partial Public Class PERPAY


#Region "SSN"

    Partial Public Structure D_PI_EMP_MASTER
        Implements IMasterfileRetriever

        ' Data dictinonary version number: 1.18

        ' Alternate Key:              <PERPAY-D-SSN-DI-SSN>
        ' Key Group: Group Key #2
        ' Description: alternate for PERPAY-D-SSN retrieval, the COMP version 
        '              allows additional field

#Region "Record Data"
        ''' <summary>
        ''' Tag and ExtraData are created only by the String constructor. An instance made with the
        ''' default structure initializer, such as a Dim without New, leaves both as Nothing. The
        ''' conversion code below never reads or writes any of these three members.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
#End Region

        ''' <summary>
        ''' The private fields hold the decoded values. Their trailing comments give the dictionary
        ''' kind and width, which AsString pads to and FromString reads back: AN fields are Strings,
        ''' N fields are Integers and DT is a Date. Each width matches the SizeConst of the
        ''' same-named HPStruct slot, except the audit date and time, which take four-character
        ''' slots instead of eight.
        ''' </summary>
        Dim DpmDiSsn As String    ' AN 002,  <PERPAY-D-SSN-DI-SSN>
        Dim DpmSsn0 As Integer   ' N  001,  complement field so no sort problem
        Dim DpmSsn As Integer   ' N  009,  <PERPAY-D-SSN-SSN>
        Dim DpmDiNo As String    ' AN 002,  <PERPAY-D-DI-NO>
        ' DpmSsn: PERPAY-D-SSN general employee identifier
        ' DpmDiNo: PERPAY-D-DI-NO payroll i.d. may be used in a sort 
        ' sequence
        Dim DpmSalarySched As String    ' AN 002,  <PERPAY-D-SALARY-SCHED>
        Dim DpmRangeOrClass As String    ' AN 004,  <PERPAY-D-RANGE-OR-CLASS>
        Dim DpmStep As String    ' AN 002,  <PERPAY-D-STEP>
        Dim DpmRetAc As String    ' AN 002,  <PERPAY-D-RET-AC>
        Dim DpmRetPc As String    ' AN 001,  <PERPAY-D-RET-PC>
        Dim DpmRetCc As String    ' AN 001,  <PERPAY-D-RET-CC>
        Dim DpmPayType As String    ' AN 004,  <PERPAY-D-PAY-TYPE>
        Dim DpmPaySched As String    ' AN 006,  <PERPAY-D-PAY-SCHED>
        Dim DpmStaDedProfile As String    ' AN 006,  <PERPAY-D-STA-DED-PROFILE>
        Dim Rfu As String    ' AN 014,  <PERPAY-D-CHECK-NO>
        Dim DpmAuditId As String    ' AN 004,  <PERPAY-D-AUDIT-ID>
        ''' <summary>
        ''' A record whose audit date was never set reaches AsString with the default Date value,
        ''' which is still converted like any other date.
        ''' </summary>
        Dim DpmAuditDate As Date   ' DT 008,  <PERPAY-D-AUDIT-DATE>
        Dim DpmAuditTime As Integer   ' N  008,  <PERPAY-D-AUDIT-TIME>


        ''' <summary>
        ''' VB structures cannot declare a parameterless Sub New, so this constructor takes an
        ''' argument it never uses, just to run initialization; FromString passes Nothing. Creating
        ''' the dictionary here gives each record built this way its own empty ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
#Region "  IMasterFile Interface"
        ' Data Dictionary Version Number: 1.18
        Private Shared sHPInt As HPStruct   ' an immutable HP compatible structure
        ''' <summary>
        ''' Both buffers are Shared scratch values, not per-record data. AsString fills one and
        ''' reads its string, FromString reloads one from the input and reads its slots, and GetSize
        ''' measures one. After a call they hold whatever the last conversion in the process left,
        ''' so nothing should rely on their contents between calls.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct   ' an immutable QDBI compatible structure

        ' the size of the filelayout structure
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This comparison trims and upper-cases first, as AsString and FromString do. " qdbi" or
            ' "Qdbi" therefore gets the QDBI size here as well as the QDBI layout there. Any value
            ' other than "QDBI", empty included, returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf reports the unmanaged size of the structure value. That size
                    ' is set by the SizeConst widths on its array fields, not by what the arrays
                    ' currently hold; for HPStruct those widths add up to 68 characters.
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' On failure the error is shown in a message box and then raised again as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace. The original exception is not attached as InnerException, so callers
                    ' get only the text. The AsString and FromString handlers follow the same
                    ' pattern.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ' this routine hold the knowlege of the map and returns a string in the
        ' data access format for this data file
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Serializes this instance by filling the Shared buffer for the chosen layout one
            ' field at a time, then returning that buffer's own AsString. The trimmed, upper-cased
            ' format decides the branch.
            Dim FormatType As String
            FormatType = Trim(UCase(DataFormatString))
            If FormatType = "QDBI" Then
                Try
                    With sQDBIInt
                        ' In the QDBI layout DpmDiSsn is padded to three characters and passed
                        ' through InflateString with "0", unlike the two-character VBStrToHPStr
                        ' used in the HP branch. FromString reverses this with DeflateString down
                        ' to two characters. A Nothing value becomes three spaces before
                        ' inflating.
                        If Not (DpmDiSsn Is Nothing) Then .DpmDiSsn = QSSHPNET.InflateString(DpmDiSsn.PadRight(3), 3, "0", False) Else .DpmDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        ' Numeric fields go through VarToHPUnsignedNum with a digit count and zero
                        ' decimals, nine digits for DpmSsn here. This branch assigns nothing from
                        ' DpmSsn0 or DpmDiNo, so those two values do not reach the QDBI string
                        ' from this method.
                        .DpmSsn = QSSHPNET.VarToHPUnsignedNum(DpmSsn, 9, 0)
                        ' Each text field follows one rule: Nothing becomes spaces of the slot
                        ' width, and any other value is right-padded with spaces to that width
                        ' before VBStrToHPStr. For example, DpmStep "5" becomes "5 " and
                        ' DpmRangeOrClass "AB" becomes "AB  ". PadRight never shortens a value, so
                        ' a longer one is passed on at full length and VBStrToHPStr determines
                        ' what happens to the extra characters.
                        If Not (DpmSalarySched Is Nothing) Then .DpmSalarySched = QSSHPNET.VBStrToHPStr(DpmSalarySched.PadRight(2), 2) Else .DpmSalarySched = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not (DpmRangeOrClass Is Nothing) Then .DpmRangeOrClass = QSSHPNET.VBStrToHPStr(DpmRangeOrClass.PadRight(4), 4) Else .DpmRangeOrClass = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Not (DpmStep Is Nothing) Then .DpmStep = QSSHPNET.VBStrToHPStr(DpmStep.PadRight(2), 2) Else .DpmStep = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not (DpmRetAc Is Nothing) Then .DpmRetAc = QSSHPNET.VBStrToHPStr(DpmRetAc.PadRight(2), 2) Else .DpmRetAc = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not (DpmRetPc Is Nothing) Then .DpmRetPc = QSSHPNET.VBStrToHPStr(DpmRetPc.PadRight(1), 1) Else .DpmRetPc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not (DpmRetCc Is Nothing) Then .DpmRetCc = QSSHPNET.VBStrToHPStr(DpmRetCc.PadRight(1), 1) Else .DpmRetCc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not (DpmPayType Is Nothing) Then .DpmPayType = QSSHPNET.VBStrToHPStr(DpmPayType.PadRight(4), 4) Else .DpmPayType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Not (DpmPaySched Is Nothing) Then .DpmPaySched = QSSHPNET.VBStrToHPStr(DpmPaySched.PadRight(6), 6) Else .DpmPaySched = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If Not (DpmStaDedProfile Is Nothing) Then .DpmStaDedProfile = QSSHPNET.VBStrToHPStr(DpmStaDedProfile.PadRight(6), 6) Else .DpmStaDedProfile = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If Not (Rfu Is Nothing) Then .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(14), 14) Else .Rfu = QSSHPNET.VBStrToHPStr(Space(14), 14)
                        ' The QDBI branch pads DpmAuditId to eight characters, while the HP branch
                        ' pads the same field to four.
                        If Not (DpmAuditId Is Nothing) Then .DpmAuditId = QSSHPNET.VBStrToHPStr(DpmAuditId.PadRight(8), 8) Else .DpmAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' In the QDBI layout the audit date and time use unsigned-number
                        ' conversions, which FromString reads back with HPUnsignedNumToVBDate and
                        ' HPUnsignedNumToVar.
                        .DpmAuditDate = QSSHPNET.VBDateToHPUnsignedNum(DpmAuditDate)
                        .DpmAuditTime = QSSHPNET.VarToHPUnsignedNum(DpmAuditTime, 8, 0)

                        ' Reading sQDBIInt directly is the same as reading the With target, since
                        ' both name the Shared value that was just filled.
                        AsString = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If Not (DpmDiSsn Is Nothing) Then .DpmDiSsn = QSSHPNET.VBStrToHPStr(DpmDiSsn.PadRight(2), 2) Else .DpmDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' DpmSsn0 is written as a one-digit unsigned number just before the
                        ' nine-digit DpmSsn, so the HP record carries ten numeric characters for
                        ' the pair, followed by DpmDiNo.
                        .DpmSsn0 = QSSHPNET.VarToHPUnsignedNum(DpmSsn0, 1, 0)
                        .DpmSsn = QSSHPNET.VarToHPUnsignedNum(DpmSsn, 9, 0)
                        If Not (DpmDiNo Is Nothing) Then .DpmDiNo = QSSHPNET.VBStrToHPStr(DpmDiNo.PadRight(2), 2) Else .DpmDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not (DpmSalarySched Is Nothing) Then .DpmSalarySched = QSSHPNET.VBStrToHPStr(DpmSalarySched.PadRight(2), 2) Else .DpmSalarySched = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not (DpmRangeOrClass Is Nothing) Then .DpmRangeOrClass = QSSHPNET.VBStrToHPStr(DpmRangeOrClass.PadRight(4), 4) Else .DpmRangeOrClass = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Not (DpmStep Is Nothing) Then .DpmStep = QSSHPNET.VBStrToHPStr(DpmStep.PadRight(2), 2) Else .DpmStep = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not (DpmRetAc Is Nothing) Then .DpmRetAc = QSSHPNET.VBStrToHPStr(DpmRetAc.PadRight(2), 2) Else .DpmRetAc = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not (DpmRetPc Is Nothing) Then .DpmRetPc = QSSHPNET.VBStrToHPStr(DpmRetPc.PadRight(1), 1) Else .DpmRetPc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not (DpmRetCc Is Nothing) Then .DpmRetCc = QSSHPNET.VBStrToHPStr(DpmRetCc.PadRight(1), 1) Else .DpmRetCc = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If Not (DpmPayType Is Nothing) Then .DpmPayType = QSSHPNET.VBStrToHPStr(DpmPayType.PadRight(4), 4) Else .DpmPayType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Not (DpmPaySched Is Nothing) Then .DpmPaySched = QSSHPNET.VBStrToHPStr(DpmPaySched.PadRight(6), 6) Else .DpmPaySched = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If Not (DpmStaDedProfile Is Nothing) Then .DpmStaDedProfile = QSSHPNET.VBStrToHPStr(DpmStaDedProfile.PadRight(6), 6) Else .DpmStaDedProfile = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If Not (Rfu Is Nothing) Then .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(14), 14) Else .Rfu = QSSHPNET.VBStrToHPStr(Space(14), 14)
                        If Not (DpmAuditId Is Nothing) Then .DpmAuditId = QSSHPNET.VBStrToHPStr(DpmAuditId.PadRight(4), 4) Else .DpmAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' In the HP layout the audit date and time go through VBDateToCOMP and
                        ' VarToCOMP into four-character slots rather than eight digits. FromString
                        ' decodes them with COMPToVBDate and COMPToVar.
                        .DpmAuditDate = QSSHPNET.VBDateToCOMP(DpmAuditDate)
                        .DpmAuditTime = QSSHPNET.VarToCOMP(DpmAuditTime, 8, 0)

                        AsString = sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        'this routine hold the knowlege of the map and read an instance of this record
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PI_EMP_MASTER
            ' Decodes a record string into a new instance and never reads or changes the fields of
            ' the instance it is called on, so a default instance works as the receiver. The input
            ' first replaces the Shared buffer for the chosen layout, then each slot is converted
            ' and assigned to the new instance's private fields.
            Dim FormatType As String
            Try
                ' Passing Nothing runs the String constructor, so the returned record gets its own
                ' Tag and ExtraData.
                FromString = New D_PI_EMP_MASTER(Nothing)
                FormatType = Trim(UCase(DataFormatString))
                If FormatType = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    With FromString
                        ' DeflateString with width 2 and "0" undoes the three-character inflated
                        ' form that AsString writes for DpmDiSsn.
                        .DpmDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.DpmDiSsn), 2, "0", True)
                        ' Numeric slots come back through HPUnsignedNumToVar with zero decimals
                        ' and land in Integer fields, so the value must fit an Integer. A
                        ' nine-digit SSN always does, since 999,999,999 is below 2,147,483,647.
                        .DpmSsn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DpmSsn), 0)
                        .DpmDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DpmDiSsn), 2, "0", True)
                        .DpmSalarySched = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DpmSalarySched))
                        .DpmRangeOrClass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DpmRangeOrClass))
                        .DpmStep = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DpmStep))
                        .DpmRetAc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DpmRetAc))
                        .DpmRetPc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DpmRetPc))
                        .DpmRetCc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DpmRetCc))
                        .DpmPayType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DpmPayType))
                        .DpmPaySched = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DpmPaySched))
                        .DpmStaDedProfile = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DpmStaDedProfile))
                        .Rfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rfu))
                        .DpmAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DpmAuditId))
                        .DpmAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DpmAuditDate))
                        .DpmAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DpmAuditTime), 0)
                    End With
                Else
                    ' The HP branch decodes every field from its own slot, DpmSsn0 and DpmDiNo
                    ' included.
                    sHPInt = sHPInt.FromString(str)
                    With FromString
                        .DpmDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.DpmDiSsn))
                        .DpmSsn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DpmSsn0), 0)
                        .DpmSsn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DpmSsn), 0)
                        .DpmDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DpmDiNo))
                        .DpmSalarySched = QSSHPNET.HPStrToVBStr(New String(sHPInt.DpmSalarySched))
                        .DpmRangeOrClass = QSSHPNET.HPStrToVBStr(New String(sHPInt.DpmRangeOrClass))
                        .DpmStep = QSSHPNET.HPStrToVBStr(New String(sHPInt.DpmStep))
                        .DpmRetAc = QSSHPNET.HPStrToVBStr(New String(sHPInt.DpmRetAc))
                        .DpmRetPc = QSSHPNET.HPStrToVBStr(New String(sHPInt.DpmRetPc))
                        .DpmRetCc = QSSHPNET.HPStrToVBStr(New String(sHPInt.DpmRetCc))
                        .DpmPayType = QSSHPNET.HPStrToVBStr(New String(sHPInt.DpmPayType))
                        .DpmPaySched = QSSHPNET.HPStrToVBStr(New String(sHPInt.DpmPaySched))
                        .DpmStaDedProfile = QSSHPNET.HPStrToVBStr(New String(sHPInt.DpmStaDedProfile))
                        .Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                        .DpmAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DpmAuditId))
                        ' COMPToVBDate and COMPToVar decode the four-character COMP slots that
                        ' VBDateToCOMP and VarToCOMP fill in AsString.
                        .DpmAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DpmAuditDate))
                        .DpmAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.DpmAuditTime), 0)
                    End With
                End If
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PI_EMP_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' This returns the string for the record the method is called on; the obj argument is not
        ''' read.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ' this routine holds the knowledge of the map and reads an instance of this record
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' FromString already returns D_PI_EMP_MASTER, so the CType changes nothing. Returning
            ' the structure as IMasterfileRetriever boxes a copy of it.
            Return CType(FromString(str, DataFormatString), D_PI_EMP_MASTER)
        End Function
#End Region

        Private Partial Structure HPStruct
            ''' <summary>
            ''' Declaration order and SizeConst define the HP record: each slot is marshaled as
            ''' exactly SizeConst characters, slots follow one another in the order declared, and
            ''' the widths total 68. Reordering or resizing a slot changes GetSize and the position
            ''' of every later field, so AsString and FromString must be kept in step with it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpmDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpmSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend DpmSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpmDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpmSalarySched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpmRangeOrClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpmStep() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DpmRetAc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpmRetPc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DpmRetCc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpmPayType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DpmPaySched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DpmStaDedProfile() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Friend Rfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpmAuditId() As Char
            ''' <summary>
            ''' The audit date and time slots are four characters each, although the dictionary
            ''' gives eight for both, because they hold the COMP forms that VBDateToCOMP and
            ''' VarToCOMP produce.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpmAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DpmAuditTime() As Char
        End Structure

    End Structure

#End Region





End Class
