' Converts a record between .NET field values and fixed-width text in one of two byte layouts,
' chosen by a format string: "QDBI" selects QDBIStruct, and any other value selects HPStruct.
' AsString converts each field into a shared layout instance through QSSHPNET and then serializes
' that instance. FromString parses text into the same shared instance and converts each field back
' into a new PAYROLL_ENC. GetSize reports the byte length of the chosen layout, and ObjectToString
' and StringToObject expose the conversions through IMasterfileRetriever.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

	Partial Public Structure PAYROLL_ENC
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' None of the shown code reads these three fields; only the constructor sets Tag and
        ''' ExtraData, and none of it sets IsDirty.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Generic.Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless Sub New, so the string argument
        ''' is ignored (FromString passes Nothing); an instance created without it leaves Tag and
        ''' ExtraData as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Generic.Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' The field widths differ by layout, for example Acctclass is 50 characters in QDBI and 40
        ''' in HP, and AuditId is 8 and 4.
        ''' </summary>
        Public Dist As String
        Public Year As String
        Public Acctclass As String
        Public DiNo As String
        Public YrNo As String
        Public Kind As String
        Public Source As String
        Public DateStamp As Date
        Public Amount As Double
        Public Desc As String
        Public LiabFlag As String
        Public PostingCtl As String
        Public ActualDatePaid As Date
        Public AuditDate As Date
        Public AuditId As String
        Public AuditTime As Integer

        ''' <summary>
        ''' These are shared, so every instance and every call reads and overwrites the same two
        ''' buffers.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The text is trimmed and upper-cased first, as in AsString and FromString, so "qdbi" or
        ''' " QDBI" also selects the QDBI size. Any other value returns the HPStruct size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf gives the unmanaged size of the layout, which is the length
                    ' of the text AsString produces.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' Errors are shown in a message box and then rethrown as ApplicationException
                    ' with the original message and stack trace embedded; every method here
                    ' follows the same pattern.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Each field is padded to its layout width, converted and stored into the shared buffer,
        ''' and then the buffer is serialized.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Dim cleanformat As String = Trim(UCase(DataFormatString))
            If cleanformat = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Dist is widened to 3 characters using fill "0"; FromString narrows it
                        ' back to 2 with DeflateString.
                        If (Dist IsNot Nothing) Then .Dist = QSSHPNET.InflateString(Dist.PadRight(3), 3, "0", False) Else .Dist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        ' Year is written with the four-character pattern "XXXX" and read back
                        ' with "XX".
                        If (Year IsNot Nothing) Then .Year = QSSHPNET.VBStrToQDBIYear(Year.PadRight(4), "XXXX") Else .Year = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        ' A Nothing string becomes all blanks of the field width, for example
                        ' Acctclass becomes 50 spaces.
                        If (Acctclass IsNot Nothing) Then .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50) Else .Acctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        If (Kind IsNot Nothing) Then .Kind = QSSHPNET.VBStrToHPStr(Kind.PadRight(1), 1) Else .Kind = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If (Source IsNot Nothing) Then .Source = QSSHPNET.VBStrToHPStr(Source.PadRight(1), 1) Else .Source = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' Date fields are value types and need no Nothing check; an unset Date is
                        ' converted as its default value.
                        .DateStamp = QSSHPNET.VBDateToHPUnsignedNum(DateStamp)
                        ' Amount is stored as a signed number with 13 digits and 2 decimals, so
                        ' 1234.5 keeps its cents.
                        .Amount = QSSHPNET.VarToQDBISignedNum(Amount, 13, 2)
                        If (Desc IsNot Nothing) Then .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30) Else .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If (LiabFlag IsNot Nothing) Then .LiabFlag = QSSHPNET.VBStrToHPStr(LiabFlag.PadRight(2), 2) Else .LiabFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If (PostingCtl IsNot Nothing) Then .PostingCtl = QSSHPNET.VBStrToHPStr(PostingCtl.PadRight(6), 6) Else .PostingCtl = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        ' In this layout both dates use the same unsigned-number form as
                        ' DateStamp.
                        .ActualDatePaid = QSSHPNET.VBDateToHPUnsignedNum(ActualDatePaid)
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        If (AuditId IsNot Nothing) Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' AuditTime is written as an unsigned number of 8 digits and 0 decimals.
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                    End With
                    ' The serialized text reflects the shared buffer as just filled.
                    AsString = sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' In the HP layout, dates are COMP values, Amount is COMP-3 with 13 digits and
                    ' 2 decimals, and DiNo and YrNo are written as 2-character fields.
                    With sHPInt
                        If (Dist IsNot Nothing) Then .Dist = QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2) Else .Dist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If (Year IsNot Nothing) Then .Year = QSSHPNET.VBStrToHPStr(Year.PadRight(2), 2) Else .Year = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If (Acctclass IsNot Nothing) Then .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40), 40) Else .Acctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        If (DiNo IsNot Nothing) Then .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2) Else .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If (YrNo IsNot Nothing) Then .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2) Else .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If (Kind IsNot Nothing) Then .Kind = QSSHPNET.VBStrToHPStr(Kind.PadRight(1), 1) Else .Kind = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        If (Source IsNot Nothing) Then .Source = QSSHPNET.VBStrToHPStr(Source.PadRight(1), 1) Else .Source = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' Each date goes through VBDateToCOMP, and FromString reverses this with
                        ' COMPToVBDate.
                        .DateStamp = QSSHPNET.VBDateToCOMP(DateStamp)
                        ' This uses the same 13 digits and 2 decimals as the QDBI branch, and
                        ' COMP3ToVar in FromString uses the same pair.
                        .Amount = QSSHPNET.VarToCOMP3(Amount, 13, 2)
                        If (Desc IsNot Nothing) Then .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30) Else .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        If (LiabFlag IsNot Nothing) Then .LiabFlag = QSSHPNET.VBStrToHPStr(LiabFlag.PadRight(2), 2) Else .LiabFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If (PostingCtl IsNot Nothing) Then .PostingCtl = QSSHPNET.VBStrToHPStr(PostingCtl.PadRight(6), 6) Else .PostingCtl = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        .ActualDatePaid = QSSHPNET.VBDateToCOMP(ActualDatePaid)
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        If (AuditId IsNot Nothing) Then .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                    End With
                    ' Both branches return the text of a shared buffer.
                    AsString = sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' No field of the current instance is read; the result is a new PAYROLL_ENC built through
        ''' the dummy constructor, so its Tag and ExtraData are initialized.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As PAYROLL_ENC
            Try
                Dim rtn As New PAYROLL_ENC(Nothing)
                Dim cleanformat As String = Trim(UCase(DataFormatString))
                If cleanformat = "QDBI" Then
                    ' The parsed layout replaces the shared buffer before its fields are read.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With sQDBIInt
                        rtn.Dist = QSSHPNET.DeflateString(New String(.Dist), 2, "0", True)
                        rtn.Year = QSSHPNET.QDBIYearToVBStr(New String(.Year), "XX")
                        rtn.Acctclass = QSSHPNET.HPStrToVBStr(New String(.Acctclass))
                        ' DiNo and YrNo are filled from the Dist and Year bytes with the same
                        ' conversions, so they equal Dist and Year.
                        rtn.DiNo = QSSHPNET.DeflateString(New String(.Dist), 2, "0", True)
                        rtn.YrNo = QSSHPNET.QDBIYearToVBStr(New String(.Year), "XX")
                        rtn.Kind = QSSHPNET.HPStrToVBStr(New String(.Kind))
                        rtn.Source = QSSHPNET.HPStrToVBStr(New String(.Source))
                        rtn.DateStamp = QSSHPNET.HPUnsignedNumToVBDate(New String(.DateStamp))
                        ' Two decimals are restored, matching the 2 used when AsString wrote
                        ' Amount.
                        rtn.Amount = QSSHPNET.QDBISignedNumToVar(New String(.Amount), 2)
                        rtn.Desc = QSSHPNET.HPStrToVBStr(New String(.Desc))
                        rtn.LiabFlag = QSSHPNET.HPStrToVBStr(New String(.LiabFlag))
                        rtn.PostingCtl = QSSHPNET.HPStrToVBStr(New String(.PostingCtl))
                        rtn.ActualDatePaid = QSSHPNET.HPUnsignedNumToVBDate(New String(.ActualDatePaid))
                        rtn.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.AuditDate))
                        rtn.AuditId = QSSHPNET.HPStrToVBStr(New String(.AuditId))
                        ' The parsed value is assigned to the Integer AuditTime with 0 decimals.
                        rtn.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(.AuditTime), 0)
                    End With
                Else
                    ' In the HP layout, every field is read back from its own bytes.
                    sHPInt = sHPInt.FromString(str)
                    With sHPInt
                        rtn.Dist = QSSHPNET.HPStrToVBStr(New String(.Dist))
                        rtn.Year = QSSHPNET.HPStrToVBStr(New String(.Year))
                        rtn.Acctclass = QSSHPNET.HPStrToVBStr(New String(.Acctclass))
                        rtn.DiNo = QSSHPNET.HPStrToVBStr(New String(.DiNo))
                        rtn.YrNo = QSSHPNET.HPStrToVBStr(New String(.YrNo))
                        rtn.Kind = QSSHPNET.HPStrToVBStr(New String(.Kind))
                        rtn.Source = QSSHPNET.HPStrToVBStr(New String(.Source))
                        rtn.DateStamp = QSSHPNET.COMPToVBDate(New String(.DateStamp))
                        rtn.Amount = QSSHPNET.COMP3ToVar(New String(.Amount), 13, 2)
                        rtn.Desc = QSSHPNET.HPStrToVBStr(New String(.Desc))
                        rtn.LiabFlag = QSSHPNET.HPStrToVBStr(New String(.LiabFlag))
                        rtn.PostingCtl = QSSHPNET.HPStrToVBStr(New String(.PostingCtl))
                        rtn.ActualDatePaid = QSSHPNET.COMPToVBDate(New String(.ActualDatePaid))
                        rtn.AuditDate = QSSHPNET.COMPToVBDate(New String(.AuditDate))
                        rtn.AuditId = QSSHPNET.HPStrToVBStr(New String(.AuditId))
                        ' This reverses VarToCOMP(AuditTime, 8, 0) from AsString.
                        rtn.AuditTime = QSSHPNET.COMPToVar(New String(.AuditTime), 0)
                    End With
                End If
                ' The result is assigned only after every field converts, so a failure surfaces as
                ' the ApplicationException below.
                FromString = rtn
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>PAYROLL_ENC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored; the text always comes from the current instance.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

		''' <summary>
		''' The new PAYROLL_ENC is returned boxed as the interface type.
		''' </summary>
		Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
			Return FromString(str, DataFormatString)
		End Function

	End Structure

End Class
