' Converts one health adjustment record between its public fields and a fixed-width record string,
' in one of two layouts chosen by a format name: "QDBI" selects the sQDBIInt layout and any other
' name selects the sHPInt layout. AsString copies each field, padded or blanked to its width, into
' the chosen internal structure and returns that structure's string. FromString parses a string
' into the internal structure and copies its fields into a new instance. Both internal structures
' are used from the Shared GetSize, so they belong to the type and every call overwrites the same
' buffer. ObjectToString and StringToObject expose this pair through IMasterfileRetriever.
Option Strict Off
Option Explicit On

Imports System
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Public Structure TXI_D_ER_HEALTH_ADJ
        Implements IMasterfileRetriever
        ''' <summary>
        ''' The dummy parameter is never read. It only lets callers write New
        ''' TXI_D_ER_HEALTH_ADJ(Nothing), as FromString does, so that Tag and ExtraData start as
        ''' fresh objects.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            '
            'As new is not allowed for these structures (comes out as error),
            ' but some versions of vb treat both as errors and some treat is as no default....
            ' so this ugly structure found by trial and error works with no warning of error.
            '
            Tag = New Object
            ExtraData = New Generic.Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' Returns the size that marshalling reports for the layout the format name selects. Any
        ''' name other than QDBI, including an empty one or Nothing, gets the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This test trims and uppercases first, like AsString and FromString. Here "qdbi" or
            ' " QDBI" gets the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    ' The message box blocks until it is dismissed, and only then is the
                    ' ApplicationException thrown. The original message and stack trace survive
                    ' only as text in the new message, because the caught exception is not passed
                    ' on as an inner exception. Every catch in this structure follows the same
                    ' pattern.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Fills the selected internal structure field by field from this instance and returns that
        ''' structure's string form. A text field that is Nothing is replaced by spaces of its full
        ''' width, so no text converter ever receives Nothing.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim tmp As String
            tmp = Trim(UCase(DataFormatString))
            If tmp = "QDBI" Then
                Try
                    With sQDBIInt
                        ' HwaDiSsn is the only field that goes through InflateString. It is padded
                        ' to 3 characters here, while the HP layout stores it as 2 characters plus
                        ' a separate one-character Filler. FromString deflates it back to 2
                        ' characters.
                        If HwaDiSsn IsNot Nothing Then .HwaDiSsn = CType(QSSHPNET.InflateString(HwaDiSsn.PadRight(3), 3, "0", False), Char()) Else .HwaDiSsn = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        .HwaSsn = CType(QSSHPNET.VarToHPUnsignedNum(HwaSsn, 9, 0), Char())
                        ' PadRight lengthens a short value to the field width before conversion,
                        ' so a tax year "24" becomes "24" followed by two spaces. PadRight never
                        ' shortens, so a longer value reaches VBStrToHPStr at its full length.
                        If HwaTaxYr IsNot Nothing Then .HwaTaxYr = CType(QSSHPNET.VBStrToHPStr(HwaTaxYr.PadRight(4), 4), Char()) Else .HwaTaxYr = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        If HwaAuditId IsNot Nothing Then .HwaAuditId = CType(QSSHPNET.VBStrToHPStr(HwaAuditId.PadRight(8), 8), Char()) Else .HwaAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        ' Dates and numbers get no Nothing check. Whatever HwaAuditDate or
                        ' HwaAuditTime holds is passed straight to the converter.
                        .HwaAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(HwaAuditDate), Char())
                        .HwaAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(HwaAuditTime, 8, 0), Char())
                        If HwaAuditSource IsNot Nothing Then .HwaAuditSource = CType(QSSHPNET.VBStrToHPStr(HwaAuditSource.PadRight(8), 8), Char()) Else .HwaAuditSource = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        ' The adjustment amount is the only signed field. It uses the QDBI signed
                        ' converter with the same 7 and 2 arguments in both layouts, and
                        ' FromString reads it back with 2, matching the second argument here.
                        .HwaAdjAmount = CType(QSSHPNET.VarToQDBISignedNum(HwaAdjAmount, 7, 2), Char())
                        .HwaRefDate = CType(QSSHPNET.VBDateToHPUnsignedNum(HwaRefDate), Char())
                        .HwaRefWrNo = CType(QSSHPNET.VarToHPUnsignedNum(HwaRefWrNo, 8, 0), Char())
                        If HwaRefCode IsNot Nothing Then .HwaRefCode = CType(QSSHPNET.VBStrToHPStr(HwaRefCode.PadRight(8), 8), Char()) Else .HwaRefCode = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        If HwaRefType IsNot Nothing Then .HwaRefType = CType(QSSHPNET.VBStrToHPStr(HwaRefType.PadRight(8), 8), Char()) Else .HwaRefType = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        If HwaRefText IsNot Nothing Then .HwaRefText = CType(QSSHPNET.VBStrToHPStr(HwaRefText.PadRight(30), 30), Char()) Else .HwaRefText = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        ' The QDBI layout has no Filler, Filler2, HwaDiSsn2, HwaSsn2, HwaDiNo,
                        ' HwaDiTaxYr or HwaRfu50, so values held in those fields are not written
                        ' by this branch.
                        If HwaMiscFlags IsNot Nothing Then .HwaMiscFlags = CType(QSSHPNET.VBStrToHPStr(HwaMiscFlags.PadRight(20), 20), Char()) Else .HwaMiscFlags = CType(QSSHPNET.VBStrToHPStr(Space(20), 20), Char())
                    End With
                    ' The string is read back from the shared buffer that was just filled. Nothing
                    ' else may write sQDBIInt between the With block and this line, or the result
                    ' will not reflect this instance.
                    Return sQDBIInt.AsString
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP layout carries every public field, including the two fillers, the
                    ' second SSN pair, the DI number and DI tax year, and the 50-character
                    ' HwaRfu50.
                    With sHPInt
                        If HwaDiSsn IsNot Nothing Then .HwaDiSsn = CType(QSSHPNET.VBStrToHPStr(HwaDiSsn.PadRight(2), 2), Char()) Else .HwaDiSsn = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        If Filler IsNot Nothing Then .Filler = CType(QSSHPNET.VBStrToHPStr(Filler.PadRight(1), 1), Char()) Else .Filler = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        .HwaSsn = CType(QSSHPNET.VarToHPUnsignedNum(HwaSsn, 9, 0), Char())
                        If HwaDiSsn2 IsNot Nothing Then .HwaDiSsn2 = CType(QSSHPNET.VBStrToHPStr(HwaDiSsn2.PadRight(2), 2), Char()) Else .HwaDiSsn2 = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        If Filler2 IsNot Nothing Then .Filler2 = CType(QSSHPNET.VBStrToHPStr(Filler2.PadRight(1), 1), Char()) Else .Filler2 = CType(QSSHPNET.VBStrToHPStr(Space(1), 1), Char())
                        .HwaSsn2 = CType(QSSHPNET.VarToHPUnsignedNum(HwaSsn2, 9, 0), Char())
                        If HwaTaxYr IsNot Nothing Then .HwaTaxYr = CType(QSSHPNET.VBStrToHPStr(HwaTaxYr.PadRight(4), 4), Char()) Else .HwaTaxYr = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        If HwaDiNo IsNot Nothing Then .HwaDiNo = CType(QSSHPNET.VBStrToHPStr(HwaDiNo.PadRight(2), 2), Char()) Else .HwaDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        If HwaDiTaxYr IsNot Nothing Then .HwaDiTaxYr = CType(QSSHPNET.VBStrToHPStr(HwaDiTaxYr.PadRight(4), 4), Char()) Else .HwaDiTaxYr = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        If HwaAuditId IsNot Nothing Then .HwaAuditId = CType(QSSHPNET.VBStrToHPStr(HwaAuditId.PadRight(8), 8), Char()) Else .HwaAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        .HwaAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(HwaAuditDate), Char())
                        .HwaAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(HwaAuditTime, 8, 0), Char())
                        If HwaAuditSource IsNot Nothing Then .HwaAuditSource = CType(QSSHPNET.VBStrToHPStr(HwaAuditSource.PadRight(8), 8), Char()) Else .HwaAuditSource = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        ' Even in the HP layout the amount is written with the QDBI signed
                        ' converter, so both layouts pass it through the same call.
                        .HwaAdjAmount = CType(QSSHPNET.VarToQDBISignedNum(HwaAdjAmount, 7, 2), Char())
                        .HwaRefDate = CType(QSSHPNET.VBDateToHPUnsignedNum(HwaRefDate), Char())
                        .HwaRefWrNo = CType(QSSHPNET.VarToHPUnsignedNum(HwaRefWrNo, 8, 0), Char())
                        If HwaRefCode IsNot Nothing Then .HwaRefCode = CType(QSSHPNET.VBStrToHPStr(HwaRefCode.PadRight(8), 8), Char()) Else .HwaRefCode = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        If HwaRefType IsNot Nothing Then .HwaRefType = CType(QSSHPNET.VBStrToHPStr(HwaRefType.PadRight(8), 8), Char()) Else .HwaRefType = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        If HwaRefText IsNot Nothing Then .HwaRefText = CType(QSSHPNET.VBStrToHPStr(HwaRefText.PadRight(30), 30), Char()) Else .HwaRefText = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        If HwaMiscFlags IsNot Nothing Then .HwaMiscFlags = CType(QSSHPNET.VBStrToHPStr(HwaMiscFlags.PadRight(20), 20), Char()) Else .HwaMiscFlags = CType(QSSHPNET.VBStrToHPStr(Space(20), 20), Char())
                        If HwaRfu50 IsNot Nothing Then .HwaRfu50 = CType(QSSHPNET.VBStrToHPStr(HwaRfu50.PadRight(50), 50), Char()) Else .HwaRfu50 = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                    End With
                    Return sHPInt.AsString
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Parses str into the internal structure for the named layout and copies each field into a
        ''' new instance. Me's public fields are left unchanged, but the shared internal structure
        ''' still holds the parsed record after the call. The new instance gets its own Tag and
        ''' ExtraData from the constructor; these are not copied from Me.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXI_D_ER_HEALTH_ADJ
            Try
                Dim ret As New TXI_D_ER_HEALTH_ADJ(Nothing)
                Dim tmp As String
                tmp = Trim(UCase(DataFormatString))
                If tmp = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The three-character QDBI HwaDiSsn is deflated back to two characters, using
                    ' the same "0" argument that AsString used when inflating it.
                    ret.HwaDiSsn = QSSHPNET.DeflateString(sQDBIInt.HwaDiSsn, 2, "0", True)
                    ret.HwaSsn = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.HwaSsn, 0)
                    ' The QDBI record holds one DI SSN, one SSN and one tax year. HwaDiSsn2 and
                    ' HwaDiNo are therefore filled from HwaDiSsn, HwaSsn2 from HwaSsn, and
                    ' HwaDiTaxYr from HwaTaxYr, while Filler, Filler2 and HwaRfu50 stay Nothing.
                    ret.HwaDiSsn2 = QSSHPNET.DeflateString(sQDBIInt.HwaDiSsn, 2, "0", True)
                    ret.HwaSsn2 = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.HwaSsn, 0)
                    ret.HwaTaxYr = QSSHPNET.HPStrToVBStr(sQDBIInt.HwaTaxYr)
                    ret.HwaDiNo = QSSHPNET.DeflateString(sQDBIInt.HwaDiSsn, 2, "0", True)
                    ret.HwaDiTaxYr = QSSHPNET.HPStrToVBStr(sQDBIInt.HwaTaxYr)
                    ret.HwaAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.HwaAuditId)
                    ret.HwaAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.HwaAuditDate)
                    ret.HwaAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.HwaAuditTime, 0)
                    ret.HwaAuditSource = QSSHPNET.HPStrToVBStr(sQDBIInt.HwaAuditSource)
                    ret.HwaAdjAmount = QSSHPNET.QDBISignedNumToVar(sQDBIInt.HwaAdjAmount, 2)
                    ret.HwaRefDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.HwaRefDate)
                    ret.HwaRefWrNo = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.HwaRefWrNo, 0)
                    ret.HwaRefCode = QSSHPNET.HPStrToVBStr(sQDBIInt.HwaRefCode)
                    ret.HwaRefType = QSSHPNET.HPStrToVBStr(sQDBIInt.HwaRefType)
                    ret.HwaRefText = QSSHPNET.HPStrToVBStr(sQDBIInt.HwaRefText)
                    ret.HwaMiscFlags = QSSHPNET.HPStrToVBStr(sQDBIInt.HwaMiscFlags)
                Else
                    ' Any format other than QDBI, including an empty string, parses str as the HP
                    ' layout. Each HP field then maps one to one back to its public field.
                    sHPInt = sHPInt.FromString(str)
                    ret.HwaDiSsn = QSSHPNET.HPStrToVBStr(sHPInt.HwaDiSsn)
                    ret.Filler = QSSHPNET.HPStrToVBStr(sHPInt.Filler)
                    ret.HwaSsn = QSSHPNET.HPUnsignedNumToVar(sHPInt.HwaSsn, 0)
                    ret.HwaDiSsn2 = QSSHPNET.HPStrToVBStr(sHPInt.HwaDiSsn2)
                    ret.Filler2 = QSSHPNET.HPStrToVBStr(sHPInt.Filler2)
                    ret.HwaSsn2 = QSSHPNET.HPUnsignedNumToVar(sHPInt.HwaSsn2, 0)
                    ret.HwaTaxYr = QSSHPNET.HPStrToVBStr(sHPInt.HwaTaxYr)
                    ret.HwaDiNo = QSSHPNET.HPStrToVBStr(sHPInt.HwaDiNo)
                    ret.HwaDiTaxYr = QSSHPNET.HPStrToVBStr(sHPInt.HwaDiTaxYr)
                    ret.HwaAuditId = QSSHPNET.HPStrToVBStr(sHPInt.HwaAuditId)
                    ret.HwaAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sHPInt.HwaAuditDate)
                    ret.HwaAuditTime = QSSHPNET.HPUnsignedNumToVar(sHPInt.HwaAuditTime, 0)
                    ret.HwaAuditSource = QSSHPNET.HPStrToVBStr(sHPInt.HwaAuditSource)
                    ret.HwaAdjAmount = QSSHPNET.QDBISignedNumToVar(sHPInt.HwaAdjAmount, 2)
                    ret.HwaRefDate = QSSHPNET.HPUnsignedNumToVBDate(sHPInt.HwaRefDate)
                    ret.HwaRefWrNo = QSSHPNET.HPUnsignedNumToVar(sHPInt.HwaRefWrNo, 0)
                    ret.HwaRefCode = QSSHPNET.HPStrToVBStr(sHPInt.HwaRefCode)
                    ret.HwaRefType = QSSHPNET.HPStrToVBStr(sHPInt.HwaRefType)
                    ret.HwaRefText = QSSHPNET.HPStrToVBStr(sHPInt.HwaRefText)
                    ret.HwaMiscFlags = QSSHPNET.HPStrToVBStr(sHPInt.HwaMiscFlags)
                    ret.HwaRfu50 = QSSHPNET.HPStrToVBStr(sHPInt.HwaRfu50)
                End If
                Return ret
            Catch e As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXI_D_ER_HEALTH_ADJ.  message>" + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The obj argument is ignored. The string always comes from this instance's own fields
        ''' through AsString.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' FromString builds a new structure, and returning it as IMasterfileRetriever boxes it.
        ''' The caller therefore gets a value independent of Me.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure
End Class
