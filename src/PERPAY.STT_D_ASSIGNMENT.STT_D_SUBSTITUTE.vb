' Converts a substitute master record between its public fields and a fixed-width record string in
' one of two layouts, QDBI or MPE, and adds byte and string helpers to the assignment record's
' QDBI buffer. AsString picks the layout from a format name, ignoring case and outer spaces. It
' copies each field through a QSSHPNET converter into one of two Shared buffer structures and
' returns that buffer's own string form. GetSize reports the marshaled byte size of the same
' buffers. Because the buffers are Shared, every instance writes into the same two structures, and
' after a call they hold whatever that call put there.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

#Region " ------------  Declare Structures  ------------ "
	Partial Public Structure STT_D_ASSIGNMENT
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Builds the result with one character per byte by passing each byte to Chr, so a
            ''' 10-byte array gives a 10-character string. Chr maps values 128 to 255 through the
            ''' current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A missing array is not an error: it becomes iSize spaces, the marshaled
                    ' length of the QDBI buffer. For example, a 40-byte buffer would give 40
                    ' spaces.
                    If (byteArray Is Nothing) Then
                        Return New String(CChar(Space(1)), iSize)
                    End If
                    Dim oSb = New System.Text.StringBuilder()
                    ' The output length follows the input array and is not compared with iSize.
                    For Each currentByte In byteArray
                        oSb.Append(Chr(currentByte))
                    Next
                    Return oSb.ToString()
                Catch ex As Exception
                    ' Every failure is shown in a modal message box first. It is then rethrown as
                    ' an ApplicationException whose text carries the original message and stack
                    ' trace, so callers see ApplicationException rather than the original
                    ' exception type.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, low byte first, so "AB" becomes
            ''' 65,0,66,0. Giving that array back to ByteArrayToString yields four characters, not
            ''' two. A Nothing argument makes GetBytes throw, which lands in the handler below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' A default UnicodeEncoding is little-endian, and GetBytes writes no byte
                    ' order mark.
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>STT_D_ASSIGNMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure 'QDBIStruct

	End Structure
#End Region

#Region " ------------  Declare Structures  ------------ "

	Partial Public Structure STT_D_SUBSTITUTE
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ' ------------  Declare notifications for master record change triggered methods  ------------ 
        Public Tag As Object
        Public ExtraData As Generic.Dictionary(Of String, Object)  'provided to replace getting and setting values for variables that are not here in the original v5 structure
        Public IsDirty As Boolean
        '-----------------------------------------------------------------------------------------------------------

		Public StsuSubDiNo As String            ' District Code of Substitute
		''' <summary>
		''' Only the MPE branch of AsString writes this value, as a one-digit field.
		''' </summary>
		Public StsuSubSsn0 As Integer           ' SSN0
		Public StsuSubSsn As Integer            ' SSN
		Public StsuSubFy As String          ' Fiscal Year
		''' <summary>
		''' StsuDiNo and StsuYrNo are written only in the MPE layout, each as two characters, so the
		''' QDBI string does not carry them.
		''' </summary>
		Public StsuDiNo As String           ' District Code
		Public StsuYrNo As String           ' Year Code
		Public StsuLastName As String           ' Name
		Public StsuFirstName As String          ' Name
		Public StsuMidInit As String            ' Initial Name
		Public StsuDayCurr As Double				' Number of days for current non-leave activity
		Public StsuDayPrior As Double				' Number of days for prior year non-leave activity
		Public StsuDayTotal As Double				' Number of days for total non-leave activity
		Public StsuDayCurrLt As Double			' Number of days for current leave activity
        Public StsuDayPriorLt As Double			' Number of days for prior leave activity
		Public StsuDayTotalLt As Double			' Number of days for total leave activity
		Public StsuPerCurr As Integer           ' Number of pays for current non-leave activity
		Public StsuPerPrior As Integer          ' Number of pays for prior year non-leave activity
		Public StsuPerTotal As Integer          ' Number of pays for total non-leave activity
		Public StsuPerCurrLt As Integer         ' Number of pays for current leave activity
		Public StsuPerPriorLt As Integer        ' Number of pays for prior leave activity
		Public StsuPerTotalLt As Integer        ' Number of pays for total leave activity
		Public StsuActiveFlag As String         ' Active Subsitute Code (A = Active)
		Public StsuRfu As String
		''' <summary>
		''' The audit id is eight characters in the QDBI layout and four in MPE.
		''' </summary>
		Public StsuAuditId As String            ' CRT id
		Public StsuAuditDate As Date            ' DateTime stamp reference in Julian date yydddHHMMSS
		Public StsuAuditTime As Integer         ' Seconds


        '----------------------------------------------------------------------------"
        '-- STT_D_SUBSTITUTE    Master Record
        '-- Length              Length of record
        '--                      Current 0100 (256 Bytes)   
        '--                      v4 0464 (1124 Bytes)
        '----------------------------------------------------------------------------

        Private Shared sHPInt As HPStruct

        ''' <summary>
        ''' Both buffers are Shared, so every instance fills the same two structures. AsString
        ''' overwrites the fields it assigns and then serializes them in the same call.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' A Visual Basic structure cannot declare its own parameterless Sub New, so this
        ''' constructor takes an unused argument to allocate Tag and ExtraData. A record made with
        ''' plain New or a bare Dim has both set to Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' ------------  Declare notifications for master record change triggered methods  ------------ 
            Tag = New Object
            ExtraData = New Generic.Dictionary(Of String, Object)
            '-----------------------------------------------------------------------------------------------------------
        End Sub

        ''' <summary>
        ''' The name is trimmed and upper-cased, as AsString does, so "qdbi" or " QDBI" also
        ''' select the QDBI size. Nothing gives the MPE size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Any name other than QDBI, including an empty string, falls through to the MPE size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf measures the structure as laid out for unmanaged marshaling,
                    ' not its managed size.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The format name is normalized the same way GetSize does it, so the size and the
            ' string it reports describe the same layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' QDBI widens the district code to three characters through
                            ' InflateString with "0" as its third argument, while MPE stores two
                            ' characters as a plain string. A Nothing value is replaced by spaces
                            ' of the field width before conversion.
                            If Not StsuSubDiNo Is Nothing Then .StsuSubDiNo = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(StsuSubDiNo.PadRight(3), 3, "0", False) Else .StsuSubDiNo = LorroZo.TELTANORNetBase.QSSHPNET.InflateString(Microsoft.VisualBasic.Strings.Space(3), 3, "0", False) 'REQUIRED NUMERIC
                            ' The SSN goes out with arguments 9 and 0 in both layouts; QDBI has no
                            ' counterpart to StsuSubSsn0.
                            .StsuSubSsn = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(StsuSubSsn, 9, 0) 'REQUIRED NUMERIC
                            ' In QDBI the fiscal year is four characters converted by
                            ' vbStrToQDBIYear with the "XXXX" pattern, where MPE stores two
                            ' characters unchanged.
                            If Not StsuSubFy Is Nothing Then .StsuSubFy = vbStrToQDBIYear(StsuSubFy.PadRight(4), "XXXX") Else .StsuSubFy = vbStrToQDBIYear(Microsoft.VisualBasic.Strings.Space(4), "XXXX") 'QDBI FY
                            ' PadRight only lengthens: "SMITH" reaches the converter as SMITH plus
                            ' 15 spaces, while a value longer than 20 characters reaches it at
                            ' full length.
                            If Not StsuLastName Is Nothing Then .StsuLastName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(StsuLastName.PadRight(20), 20) Else .StsuLastName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Strings.Space(20), 20)
                            If Not StsuFirstName Is Nothing Then .StsuFirstName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(StsuFirstName.PadRight(12), 12) Else .StsuFirstName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Strings.Space(12), 12)
                            If Not StsuMidInit Is Nothing Then .StsuMidInit = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(StsuMidInit.PadRight(2), 2) Else .StsuMidInit = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Strings.Space(2), 2)
                            ' The six day counts are Doubles and pass 4 and 1 to their converter.
                            ' The six pay counts below are Integers and pass 4 and 0.
                            .StsuDayCurr = LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CType(StsuDayCurr, Double), 4, 1)
                            .StsuDayPrior = LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CType(StsuDayPrior, Double), 4, 1)
                            .StsuDayTotal = LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CType(StsuDayTotal, Double), 4, 1)
                            .StsuDayCurrLt = LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CType(StsuDayCurrLt, Double), 4, 1)
                            .StsuDayPriorLt = LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CType(StsuDayPriorLt, Double), 4, 1)
                            .StsuDayTotalLt = LorroZo.TELTANORNetBase.QSSHPNET.VarToQDBISignedNum(CType(StsuDayTotalLt, Double), 4, 1)
                            .StsuPerCurr = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(StsuPerCurr, 4, 0)
                            .StsuPerPrior = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(StsuPerPrior, 4, 0)
                            .StsuPerTotal = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(StsuPerTotal, 4, 0)
                            .StsuPerCurrLt = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(StsuPerCurrLt, 4, 0)
                            .StsuPerPriorLt = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(StsuPerPriorLt, 4, 0)
                            .StsuPerTotalLt = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(StsuPerTotalLt, 4, 0)
                            If Not StsuActiveFlag Is Nothing Then .StsuActiveFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(StsuActiveFlag.PadRight(1), 1) Else .StsuActiveFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Strings.Space(1), 1)
                            If Not StsuRfu Is Nothing Then .StsuRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(StsuRfu.PadRight(9), 9) Else .StsuRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Strings.Space(9), 9)
                            If Not StsuAuditId Is Nothing Then .StsuAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(StsuAuditId.PadRight(8), 8) Else .StsuAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Strings.Space(8), 8)
                            ' Each layout has its own date converter, here the unsigned HP form
                            ' and in MPE the COMP form, and the audit time is always sent with 8
                            ' and 0.
                            .StsuAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(StsuAuditDate)
                            .StsuAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(StsuAuditTime, 8, 0)
                            ' The returned string comes from the buffer's own AsString, so it
                            ' reflects exactly the assignments made above in this call.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The QDBI and MPE branches use the same handler: a message box, then an
                        ' ApplicationException carrying the message and stack trace text.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Any name that is not exactly QDBI after trimming and upper-casing, such as "QDB"
                ' or an empty string, selects this layout.
                Case Else  'MPE
                    Try
                        With sHPInt
                            ' The MPE district code is two characters with no zero inflation,
                            ' unlike the three-character QDBI form.
                            If Not StsuSubDiNo Is Nothing Then .StsuSubDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(StsuSubDiNo.PadRight(2), 2) Else .StsuSubDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Strings.Space(2), 2)
                            ' StsuSubSsn0 appears only in this layout, as a single digit ahead of
                            ' the nine-digit SSN.
                            .StsuSubSsn0 = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(StsuSubSsn0, 1, 0) 'REQUIRED NUMERIC
                            .StsuSubSsn = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(StsuSubSsn, 9, 0) 'REQUIRED NUMERIC
                            If Not StsuSubFy Is Nothing Then .StsuSubFy = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(StsuSubFy.PadRight(2), 2) Else .StsuSubFy = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Strings.Space(2), 2)
                            If Not StsuDiNo Is Nothing Then .StsuDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(StsuDiNo.PadRight(2), 2) Else .StsuDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Strings.Space(2), 2)
                            If Not StsuYrNo Is Nothing Then .StsuYrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(StsuYrNo.PadRight(2), 2) Else .StsuYrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Strings.Space(2), 2)
                            If Not StsuLastName Is Nothing Then .StsuLastName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(StsuLastName.PadRight(20), 20) Else .StsuLastName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Strings.Space(20), 20)
                            If Not StsuFirstName Is Nothing Then .StsuFirstName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(StsuFirstName.PadRight(12), 12) Else .StsuFirstName = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Strings.Space(12), 12)
                            If Not StsuMidInit Is Nothing Then .StsuMidInit = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(StsuMidInit.PadRight(2), 2) Else .StsuMidInit = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Strings.Space(2), 2)
                            ' Every numeric field in this layout, the audit date included, goes
                            ' through a COMP converter instead of the QDBI numeric ones. The width
                            ' and scale arguments match the QDBI branch.
                            .StsuDayCurr = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(CType(StsuDayCurr, Double), 4, 1)
                            .StsuDayPrior = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(CType(StsuDayPrior, Double), 4, 1)
                            .StsuDayTotal = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(CType(StsuDayTotal, Double), 4, 1)
                            .StsuDayCurrLt = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(CType(StsuDayCurrLt, Double), 4, 1)
                            .StsuDayPriorLt = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(CType(StsuDayPriorLt, Double), 4, 1)
                            .StsuDayTotalLt = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(CType(StsuDayTotalLt, Double), 4, 1)
                            .StsuPerCurr = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(StsuPerCurr, 4, 0)
                            .StsuPerPrior = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(StsuPerPrior, 4, 0)
                            .StsuPerTotal = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(StsuPerTotal, 4, 0)
                            .StsuPerCurrLt = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(StsuPerCurrLt, 4, 0)
                            .StsuPerPriorLt = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(StsuPerPriorLt, 4, 0)
                            .StsuPerTotalLt = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(StsuPerTotalLt, 4, 0)
                            If Not StsuActiveFlag Is Nothing Then .StsuActiveFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(StsuActiveFlag.PadRight(1), 1) Else .StsuActiveFlag = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Strings.Space(1), 1)
                            If Not StsuRfu Is Nothing Then .StsuRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(StsuRfu.PadRight(9), 9) Else .StsuRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Strings.Space(9), 9)
                            ' The audit id is cut to a four-character field here, against eight in
                            ' QDBI.
                            If Not StsuAuditId Is Nothing Then .StsuAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(StsuAuditId.PadRight(4), 4) Else .StsuAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Microsoft.VisualBasic.Strings.Space(4), 4)
                            .StsuAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateToCOMP(StsuAuditDate)
                            .StsuAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(StsuAuditTime, 8, 0)
                            ' Returns the MPE buffer's string form after all of its assigned
                            ' fields have been refreshed from this instance.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>STT_D_SUBSTITUTE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function


	End Structure


#End Region

#Region " ------------  End Structures  ------------ "
#End Region
End Class
