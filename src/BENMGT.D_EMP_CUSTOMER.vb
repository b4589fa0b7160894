' Holds one employee-customer record as plain fields and converts it to and from the fixed-width
' text of two layouts, chosen by a format string: QDBI, or the HP layout for any other value.
' AsString pads and converts each field with QSSHPNET helpers into one of two shared marshaling
' buffers and returns that buffer's string form. FromString parses text into the matching buffer
' and builds a new D_EMP_CUSTOMER from it. ObjectToString and StringToObject expose the same two
' conversions through IMasterfileRetriever. The layouts differ in which fields they carry and at
' what widths, so a QDBI round trip comes back with BecSsn0 and BecFlag2 set to Nothing.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports LorroZo.QSSNETShared
Imports LorroZo.TELTANORNetBase

Partial Public Class BENMGT
    Partial Public Structure D_EMP_CUSTOMER
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are set only by the String constructor, so a default-initialized value
        ''' leaves both Nothing. No code here changes IsDirty.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' The parameter is unused. Visual Basic structures cannot declare a parameterless Sub New,
        ''' so a value is needed to reach this initialization. FromString calls it with
        ''' vbNullString, so every parsed record gets a fresh Tag and an empty ExtraData dictionary.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' In QDBI, AsString writes neither BecSsn0, BecDiCustNo nor BecFlag2, and FromString fills
        ''' BecDiCustNo from the stored BecDiSsn field.
        ''' </summary>
        Public BecDiSsn As String
        Public BecSsn0 As String
        Public BecSsn As String
        Public BecDiCustNo As String
        Public BecCustNo As String
        Public BecAuditDate As Date
        Public BecAuditTime As Integer
        Public BecAuditId As String
        Public BecFlag1 As String
        Public BecFlag2 As String


        ''' <summary>
        ''' One buffer of each layout is shared by all instances, and every AsString or FromString
        ''' call overwrites it. Two calls must not run at once.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' Trims and upper-cases DataFormatString before comparing, as AsString and FromString do,
        ''' so "qdbi" or " QDBI" returns the QDBI size here. Any other value, including Nothing,
        ''' selects the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf of a value measures the marshaled layout of its type, so the result
                    ' does not depend on what the shared buffer currently holds.
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & "BENMGT" & " and structure>" & "D_EMP_CUSTOMER" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & "BENMGT" & " and structure>" & "D_EMP_CUSTOMER" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & "BENMGT" & " and structure>" & "D_EMP_CUSTOMER" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & "BENMGT" & " and structure>" & "D_EMP_CUSTOMER" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' A format string that does not match QDBI raises no error; it silently produces HP
            ' layout text.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' Only QDBI widens BecDiSsn to three characters. The value is padded
                            ' to 3 with spaces, or replaced by three spaces when it is Nothing,
                            ' and then passed to InflateString with fill character "0". The HP
                            ' branch stores it in two characters.
                            If Not (Me.BecDiSsn Is Nothing) Then .BecDiSsn = QSSHPNET.InflateString(Me.BecDiSsn.PadRight(3), 3, "0", False) Else .BecDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            ' Each Nothing string is replaced by spaces of the field width, and a
                            ' shorter value is right-padded. For example, BecCustNo "123" becomes
                            ' "123   " for width 6. PadRight never truncates, so a longer value
                            ' reaches VBStrToHPStr at full length.
                            If Not (Me.BecSsn Is Nothing) Then .BecSsn = QSSHPNET.VBStrToHPStr(Me.BecSsn.PadRight(9), 9) Else .BecSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            If Not (Me.BecCustNo Is Nothing) Then .BecCustNo = QSSHPNET.VBStrToHPStr(Me.BecCustNo.PadRight(6), 6) Else .BecCustNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            ' Date and time use the HP unsigned-number helpers here and the COMP
                            ' helpers in the HP branch, so the same values produce different text
                            ' in each format.
                            .BecAuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.BecAuditDate)
                            .BecAuditTime = QSSHPNET.VarToHPUnsignedNum(Me.BecAuditTime, 8, 0)
                            ' BecAuditId is eight characters in QDBI but four in HP. "AB" becomes
                            ' "AB      " here and "AB  " in the HP branch.
                            If Not (Me.BecAuditId Is Nothing) Then .BecAuditId = QSSHPNET.VBStrToHPStr(Me.BecAuditId.PadRight(8), 8) Else .BecAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            If Not (Me.BecFlag1 Is Nothing) Then .BecFlag1 = QSSHPNET.VBStrToHPStr(Me.BecFlag1.PadRight(1), 1) Else .BecFlag1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' The record text is read from the shared buffer after the assignments
                            ' above. Any buffer field not assigned in this branch keeps whatever
                            ' the previous call left there.
                            AsString = sQDBIInt.AsString
                        End With 'sQDBIInt
                    Catch e As Exception
                        MsgBox("Error in public AsString.  Class>" & "BENMGT" & " and structure>" & "D_EMP_CUSTOMER" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>" & "BENMGT" & " and structure>" & "D_EMP_CUSTOMER" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        With sHPInt
                            If Not (Me.BecDiSsn Is Nothing) Then .BecDiSsn = QSSHPNET.VBStrToHPStr(Me.BecDiSsn.PadRight(2), 2) Else .BecDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not (Me.BecSsn0 Is Nothing) Then .BecSsn0 = QSSHPNET.VBStrToHPStr(Me.BecSsn0.PadRight(1), 1) Else .BecSsn0 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            If Not (Me.BecSsn Is Nothing) Then .BecSsn = QSSHPNET.VBStrToHPStr(Me.BecSsn.PadRight(9), 9) Else .BecSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            If Not (Me.BecDiCustNo Is Nothing) Then .BecDiCustNo = QSSHPNET.VBStrToHPStr(Me.BecDiCustNo.PadRight(2), 2) Else .BecDiCustNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            If Not (Me.BecCustNo Is Nothing) Then .BecCustNo = QSSHPNET.VBStrToHPStr(Me.BecCustNo.PadRight(6), 6) Else .BecCustNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            .BecAuditDate = QSSHPNET.VBDateToCOMP(Me.BecAuditDate)
                            .BecAuditTime = QSSHPNET.VarToCOMP(Me.BecAuditTime, 8, 0)
                            If Not (Me.BecAuditId Is Nothing) Then .BecAuditId = QSSHPNET.VBStrToHPStr(Me.BecAuditId.PadRight(4), 4) Else .BecAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            If Not (Me.BecFlag1 Is Nothing) Then .BecFlag1 = QSSHPNET.VBStrToHPStr(Me.BecFlag1.PadRight(1), 1) Else .BecFlag1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            ' BecFlag2 exists only in the HP layout, as a single character.
                            If Not (Me.BecFlag2 Is Nothing) Then .BecFlag2 = QSSHPNET.VBStrToHPStr(Me.BecFlag2.PadRight(1), 1) Else .BecFlag2 = QSSHPNET.VBStrToHPStr(Space(1), 1)

                            AsString = sHPInt.AsString
                        End With 'sHPInt
                    Catch e As Exception
                        MsgBox("Error in public AsString.  Class>" & "BENMGT" & " and structure>" & "D_EMP_CUSTOMER" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>" & "BENMGT" & " and structure>" & "D_EMP_CUSTOMER" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Parses str in the chosen format and returns a new record. Me is neither read nor
        ''' changed; only the shared buffer for that format is overwritten. Fields the format does
        ''' not carry stay Nothing in the result, while Tag and ExtraData come fresh from the
        ''' constructor.
        ''' </summary>
        Public Overloads Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_CUSTOMER
            Try
                Dim r As New D_EMP_CUSTOMER(vbNullString)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The buffer's FromString returns a new structure rather than filling the
                        ' existing one, so the result is assigned back before its fields are read.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With r
                            ' DeflateString narrows the stored BecDiSsn to two characters with
                            ' fill "0", the counterpart of the three-character form that AsString
                            ' writes. The BecDiCustNo assignment below reads this same stored
                            ' field.
                            .BecDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.BecDiSsn), 2, "0", True)
                            .BecSsn = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BecSsn))
                            .BecDiCustNo = QSSHPNET.DeflateString(New String(sQDBIInt.BecDiSsn), 2, "0", True)
                            .BecCustNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BecCustNo))
                            ' Date and time are decoded with the helpers that match the encoding
                            ' AsString used for this format. CInt throws an overflow if the
                            ' decoded time lies outside the Integer range.
                            .BecAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BecAuditDate))
                            .BecAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BecAuditTime), 0))
                            .BecAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BecAuditId))
                            .BecFlag1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BecFlag1))
                        End With
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        With r
                            .BecDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.BecDiSsn))
                            .BecSsn0 = QSSHPNET.HPStrToVBStr(New String(sHPInt.BecSsn0))
                            .BecSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.BecSsn))
                            .BecDiCustNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BecDiCustNo))
                            .BecCustNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.BecCustNo))
                            .BecAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.BecAuditDate))
                            .BecAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.BecAuditTime), 0))
                            .BecAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.BecAuditId))
                            .BecFlag1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.BecFlag1))
                            .BecFlag2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.BecFlag2))
                        End With
                End Select
                Return r
            Catch e As Exception
                MsgBox("Error in Public FromString.  Class>" & "BENMGT" & " and structure>" & "D_EMP_CUSTOMER" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>" & "BENMGT" & " and structure>" & "D_EMP_CUSTOMER" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
       End Function

        ''' <summary>
        ''' obj is ignored. The text always comes from Me, through the same shared buffer that
        ''' AsString uses.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new D_EMP_CUSTOMER, boxed as the interface type. Me is unchanged, so callers
        ''' must use the return value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
End Class
