' Builds one employee membership record as a fixed-width string in one of two layouts, chosen by a
' format string that is trimmed and uppercased: "QDBI" picks the QDBI layout, and any other value
' picks the HP layout. GetSize is Shared and still reads sQDBIInt and sHPInt, so those layout
' structures are shared by every instance. AsString copies this structure's fields into one of
' them through the TELTANORNetBase.QSSHPNET converters and returns that layout's own AsString.
' Both methods report a failure in a message box and then throw an ApplicationException whose text
' holds the original message and stack trace.
#Region "Option Statements"

Option Explicit On

#End Region

Partial Public Class PERPAY
#Region "Structures"
    ''' <summary>
    ''' Container Structure for employee membership information. 
    ''' </summary>
    Partial Public Structure D_EMP_MEMBERSHIP
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
#Region "Declarations"

        ''' <summary>
        ''' Tag and ExtraData are created only by the New(dummy) constructor. A structure made with
        ''' its default value leaves them Nothing, and leaves IsDirty False.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' True if object data has been changed since the last processing started.
        ''' </summary>
        Public IsDirty As Boolean

        ''' <summary>
        ''' The dummy argument is never read. Calling this overload is simply the way to get Tag and
        ''' ExtraData allocated.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
        End Sub

        ''' <summary>
        ''' Used to indicate datafile sizes.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            'Get the sizes of appropriate layout structure.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' The test here trims and uppercases first, as AsString does. So " qdbi" gets the
                ' QDBI size here, matching the QDBI record AsString would write for it.
                Try
                    ' Marshal.SizeOf reports the unmanaged size of the layout type. That size does
                    ' not depend on the field values held in sQDBIInt, so it gives the fixed
                    ' record length for the format.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    ' The error is shown to the user before being rethrown. The original exception
                    ' survives only as text inside the new message, not as an InnerException.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())

                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' Every other value, once trimmed and uppercased, gives the HP layout size.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    ' The HP branch handles errors the same way, showing a message box and then
                    ' rethrowing with the message and stack trace as text.
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())

                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End If
        End Function

        ''' <summary>
        ''' Returns the structure requested as a string.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format is normalised once here, so " qdbi " selects the QDBI layout. An empty
            ' string, "HP", or any other text falls through to the HP layout.
            Dim strFormatString As String = Trim(UCase(DataFormatString))
            If strFormatString = "QDBI" Then
                Try
                    ' The fields are written into the shared QDBI layout in place. Its AsString at
                    ' the end then serialises whatever this call has just stored.
                    With sQDBIInt
                        ' In QDBI the DiSsn field is three characters and goes through
                        ' InflateString with a "0" fill. For example, "A" is padded to "A  "
                        ' before it is handed over with width 3. If the value is Nothing, three
                        ' spaces are used.
                        If PpemDiSsn IsNot Nothing Then .PpemDiSsn = TELTANORNetBase.QSSHPNET.InflateString(PpemDiSsn.PadRight(3), 3, "0", False) Else .PpemDiSsn = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                        ' The SSN is written as an unsigned number of 9 digits with 0 decimals. In
                        ' this layout there is no separate PpemSsn0 digit.
                        .PpemSsn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PpemSsn, 9, 0)
                        ' Each string field follows the same rule: Nothing becomes spaces of the
                        ' field width, and a shorter value is right-padded. For example, "ABCD"
                        ' becomes "ABCD  " for the 6-wide list. PadRight never shortens, so a
                        ' longer value reaches VBStrToHPStr at its full length together with the
                        ' width.
                        If PpemList IsNot Nothing Then .PpemList = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemList.PadRight(6), 6) Else .PpemList = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                        ' QDBI stores dates as unsigned numbers through VBDateToHPUnsignedNum. The
                        ' HP branch uses VBDateToCOMP instead.
                        .PpemDateStart = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(PpemDateStart)
                        .PpemDateEnd = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(PpemDateEnd)
                        If PpemName IsNot Nothing Then .PpemName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemName.PadRight(30), 30) Else .PpemName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        ' The ten misc flags are one character each. A Nothing flag becomes a
                        ' single space.
                        If PpemMiscFlag1 IsNot Nothing Then .PpemMiscFlag1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag1.PadRight(1), 1) Else .PpemMiscFlag1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag2 IsNot Nothing Then .PpemMiscFlag2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag2.PadRight(1), 1) Else .PpemMiscFlag2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag3 IsNot Nothing Then .PpemMiscFlag3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag3.PadRight(1), 1) Else .PpemMiscFlag3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag4 IsNot Nothing Then .PpemMiscFlag4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag4.PadRight(1), 1) Else .PpemMiscFlag4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag5 IsNot Nothing Then .PpemMiscFlag5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag5.PadRight(1), 1) Else .PpemMiscFlag5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag6 IsNot Nothing Then .PpemMiscFlag6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag6.PadRight(1), 1) Else .PpemMiscFlag6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag7 IsNot Nothing Then .PpemMiscFlag7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag7.PadRight(1), 1) Else .PpemMiscFlag7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag8 IsNot Nothing Then .PpemMiscFlag8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag8.PadRight(1), 1) Else .PpemMiscFlag8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag9 IsNot Nothing Then .PpemMiscFlag9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag9.PadRight(1), 1) Else .PpemMiscFlag9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag10 IsNot Nothing Then .PpemMiscFlag10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag10.PadRight(1), 1) Else .PpemMiscFlag10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' The Rfu field is 36 characters wide in both layouts.
                        If PpemRfu IsNot Nothing Then .PpemRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemRfu.PadRight(36), 36) Else .PpemRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(36), 36)
                        ' The audit id is 8 wide here but only 4 wide in the HP layout. For
                        ' example, "ABCDEF" becomes "ABCDEF  " in QDBI, but stays "ABCDEF" when
                        ' padded to 4 in HP.
                        If PpemAuditId IsNot Nothing Then .PpemAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemAuditId.PadRight(8), 8) Else .PpemAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        .PpemAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(PpemAuditDate)
                        ' The audit time is an unsigned number of 8 digits with 0 decimals.
                        .PpemAuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PpemAuditTime, 8, 0)
                        ' The returned string is the serialised layout, not this structure's own
                        ' fields.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' Any converter failure in the QDBI branch ends up here, is shown in a message
                    ' box, and is rethrown.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())

                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' The HP layout is filled in place in the same way. Its field set differs from
                    ' QDBI: it adds PpemSsn0, PpemDiNo and PpemDiList, and it uses COMP
                    ' conversions for dates and time.
                    With sHPInt
                        ' In HP, DiSsn is a plain 2-character string rather than an inflated
                        ' 3-character field.
                        If PpemDiSsn IsNot Nothing Then .PpemDiSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemDiSsn.PadRight(2), 2) Else .PpemDiSsn = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' PpemSsn0 is a single unsigned digit written just before the 9-digit SSN.
                        .PpemSsn0 = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PpemSsn0, 1, 0)
                        .PpemSsn = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(PpemSsn, 9, 0)
                        ' PpemDiNo and PpemDiList are each 2 characters and appear only in this
                        ' layout. Nothing becomes two spaces.
                        If PpemDiNo IsNot Nothing Then .PpemDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemDiNo.PadRight(2), 2) Else .PpemDiNo = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If PpemDiList IsNot Nothing Then .PpemDiList = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemDiList.PadRight(2), 2) Else .PpemDiList = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If PpemList IsNot Nothing Then .PpemList = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemList.PadRight(6), 6) Else .PpemList = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                        ' HP dates go through VBDateToCOMP, in contrast to the unsigned numbers
                        ' used in QDBI.
                        .PpemDateStart = TELTANORNetBase.QSSHPNET.VBDateToCOMP(PpemDateStart)
                        .PpemDateEnd = TELTANORNetBase.QSSHPNET.VBDateToCOMP(PpemDateEnd)
                        If PpemName IsNot Nothing Then .PpemName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemName.PadRight(30), 30) Else .PpemName = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If PpemMiscFlag1 IsNot Nothing Then .PpemMiscFlag1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag1.PadRight(1), 1) Else .PpemMiscFlag1 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag2 IsNot Nothing Then .PpemMiscFlag2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag2.PadRight(1), 1) Else .PpemMiscFlag2 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag3 IsNot Nothing Then .PpemMiscFlag3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag3.PadRight(1), 1) Else .PpemMiscFlag3 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag4 IsNot Nothing Then .PpemMiscFlag4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag4.PadRight(1), 1) Else .PpemMiscFlag4 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag5 IsNot Nothing Then .PpemMiscFlag5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag5.PadRight(1), 1) Else .PpemMiscFlag5 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag6 IsNot Nothing Then .PpemMiscFlag6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag6.PadRight(1), 1) Else .PpemMiscFlag6 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag7 IsNot Nothing Then .PpemMiscFlag7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag7.PadRight(1), 1) Else .PpemMiscFlag7 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag8 IsNot Nothing Then .PpemMiscFlag8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag8.PadRight(1), 1) Else .PpemMiscFlag8 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag9 IsNot Nothing Then .PpemMiscFlag9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag9.PadRight(1), 1) Else .PpemMiscFlag9 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemMiscFlag10 IsNot Nothing Then .PpemMiscFlag10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemMiscFlag10.PadRight(1), 1) Else .PpemMiscFlag10 = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If PpemRfu IsNot Nothing Then .PpemRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemRfu.PadRight(36), 36) Else .PpemRfu = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(36), 36)
                        ' Only 4 characters of audit id are requested here, against 8 in QDBI.
                        If PpemAuditId IsNot Nothing Then .PpemAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(PpemAuditId.PadRight(4), 4) Else .PpemAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        .PpemAuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(PpemAuditDate)
                        ' The audit time uses VarToCOMP with 8 digits and 0 decimals, the same
                        ' precision QDBI passes to VarToHPUnsignedNum.
                        .PpemAuditTime = TELTANORNetBase.QSSHPNET.VarToCOMP(PpemAuditTime, 8, 0)
                        ' This returns the serialised HP layout, whose length matches what GetSize
                        ' returns for any non-QDBI format.
                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' HP conversion failures are reported in a message box and rethrown with the
                    ' same text as the QDBI branch, so the two branches cannot be told apart by
                    ' their message.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())

                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End If
        End Function
#End Region
    End Structure
#End Region
End Class
