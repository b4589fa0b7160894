Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.SpecializedDb
Partial Public Class RETSYS
Partial Public Structure D_PERS_RATES
	Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
'      52 records:
'          0332 (V)    DPR-DI-NO {DPR-DI-NO} PIC 9(3). #4    (Display Integer)
'          0332 (V)    DPR-DIST-NO {DPR-DIST-NO} PIC 99. #4    (Display Integer)
'          0332 (V)    DPR-RATE-ID {DPR-RATE-ID} PIC X(30).
'          0332 (V)    DPR-RATE-ID-TYPE {DPR-RATE-ID-TYPE} PIC X(2).
'          0332 (V)    DPR-BEGIN-DATE {DPR-BEGIN-DATE} PIC S9(8) COMP. #4    (Date)
'          0332 (V)    DPR-END-DATE {DPR-END-DATE} PIC S9(8) COMP. #4    (Date)
'          0332 (V)    DPR-EE-RATE {DPR-EE-RATE} PIC S9V9(4) COMP. #1    (Decimal)
'          0332 (V)    DPR-EE-DEDUCT {DPR-EE-DEDUCT} PIC S9(8)V99 COMP. #2    (Money)
'          0332 (V)    DPR-EE-MIN {DPR-EE-MIN} PIC S9(8)V99 COMP. #2    (Money)
'          0332 (V)    DPR-EE-MIN-FACTOR {DPR-EE-MIN-FACTOR} PIC S9V9(4) COMP. #1    (Decimal)
'          0332 (V)    DPR-SURV-BEN-RATE {DPR-SURV-BEN-RATE} PIC S9V9(4) COMP. #4    (Real Decimal)
'          0332 (V)    DPR-ER-RATE {DPR-ER-RATE} PIC S9V9(4) COMP. #1    (Decimal)
'          0332 (V)    DPR-MAX-RATE-TYPE {DPR-MAX-RATE-TYPE} OCCURS 3 TIMES. #4    (Array)
'          0332 (V)    {DPR-MAX-RATE-TYPE} PIC X(2).
'          0332 (V)    DPR-MAX-AMOUNT {DPR-MAX-AMOUNT} REDEFINES: DPR-MAX-RATE-TYPE PIC S9(8)V99 COMP. #2    (Money)
'          0332 (V)    {DPR-MAX-AMOUNT} OCCURS 2 TIMES. #4    (Array)
'          0332 (V)    DPR-RFU-X-36 {DPR-RFU-X-36} PIC X(36).
'          0332 (V)    DPR-REV-LIMIT-RATE {DPR-REV-LIMIT-RATE} PIC S9V9(4) COMP. #1    (Decimal)
'          0332 (V)    DPR-REV-LIMIT-RED-RATE {DPR-REV-LIMIT-RED-RATE} PIC S9V9(4) COMP. #1    (Decimal)
'          0332 (V)    DPR-RFU-RATES {DPR-RFU-RATES} OCCURS 4 TIMES. #4    (Array)
'          0332 (V)    DPR-RFU-AMOUNTS {DPR-RFU-AMOUNTS} OCCURS 6 TIMES. #4    (Array)
'          0332 (V)    DPR-AUDIT-ID {DPR-AUDIT-ID} PIC X(4).
'          0332 (V)    DPR-AUDIT-DATE {DPR-AUDIT-DATE} PIC S9(8) COMP. #4    (Date)
'          0332 (V)    DPR-AUDIT-TIME {DPR-AUDIT-TIME} PIC S9(8) COMP.
	Public Tag As Object
	Public ExtraData As Dictionary(Of String, Object)
	Public IsDirty As Boolean
	''' <summary>
	''' Structures cannot declare a parameterless Sub New, so this argument only selects the
	''' constructor and is never read. A D_PERS_RATES created without it has ExtraData and all four
	''' arrays set to Nothing.
	''' </summary>
	Public Sub New(ByVal dummy As String)
		Tag = New Object
		ExtraData = New Dictionary(Of String, Object)
		DprMaxRateType = New String(2) {}
		DprMaxAmount = New Double(2) {}
		DprRfuRates = New Object(3) {}
		DprRfuAmounts = New Double(5) {}
	End Sub

	''' <summary>
	''' The name is trimmed and upper-cased first, so "qdbi" and " QDBI" return the QDBI size;
	''' Nothing returns the HP size.
	''' </summary>
	Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
		If Trim(UCase(DataFormatString)) = "QDBI" Then

			Try
				' Marshal.SizeOf depends only on the structure's layout, so the values held in the
				' shared instance do not change the result.
				Return Marshal.SizeOf(RETSYS.D_PERS_RATES.sQDBIInt)
			Catch ex As Exception
				MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_PERS_RATES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_PERS_RATES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		Else

			Try
				Return Marshal.SizeOf(RETSYS.D_PERS_RATES.sHPInt)
			Catch ex As Exception
				MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>D_PERS_RATES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
				Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>D_PERS_RATES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
			End Try
		End If
	End Function
	Private Shared sHPInt As New HPStruct()
	Private Shared sQDBIInt As New QDBIStruct()
End Structure
End Class
