' Converts AR_EXPECTED records between their public fields and fixed-width record strings in one
' of two layouts. The format name picks the layout: "QDBI" after trimming and upper-casing, or the
' HP layout for any other name. AsString pads each field, packs it into a Shared layout struct and
' asks that struct for its string. FromString parses through the same Shared struct and returns a
' new record. GetSize measures the chosen struct, the interface methods forward to AsString and
' FromString, and every failure shows a message box and is rethrown as an ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Partial Public Class GLDSYS
#Region "Structures"
    Partial Public Structure APY_ACCOUNTS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
#Region "Structure Definitions"
        Partial Private Structure QDBIStruct
#Region "private methods"

            ''' <summary>
            ''' Returns the UTF-16 little-endian bytes of the string with no byte-order mark, two
            ''' bytes per character, so "ab" gives four bytes. A Nothing argument makes GetBytes
            ''' throw, which lands in the handler below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    ' The message box appears before the rethrow, so an interactive user sees the
                    ' error even if a caller later catches the exception.
                    MsgBox("Error in StringToByteArray.  Class>" & "GLDSYS" & " and structure>" & "APY_ACCOUNTS" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Only the message and stack text are copied into the new exception; the
                    ' original exception is not attached as InnerException, so its type is lost to
                    ' callers.
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & "GLDSYS" & " and structure>" & "APY_ACCOUNTS" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
#End Region

        End Structure


#End Region

    End Structure
    Partial Public Structure AR_EXPECTED
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
#Region "public properties"
        ''' <summary>
        ''' Set to a fresh Object only by the dummy-argument constructor, so a record made with the
        ''' default structure constructor has Nothing here.
        ''' </summary>
        Public Tag As Object


        ''' <summary>
        ''' Like Tag, this is created only by the dummy-argument constructor. Records returned by
        ''' FromString always have an empty dictionary, because FromString builds them through that
        ''' constructor.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        ''' <summary>
        ''' Packed as 2 characters in the HP layout but 3 in QDBI. On a QDBI read it is deflated
        ''' back to 2 with "0" as the fill character.
        ''' </summary>
        Public RefDist As String
        ''' <summary>
        ''' Packed as 2 characters in the HP layout, and through the QDBI year helper into 4
        ''' characters ("XXXX" pattern) in QDBI. It is read back with the "XX" pattern.
        ''' </summary>
        Public RefYear As String
        Public No As String
        ''' <summary>
        ''' The HP layout has a slot for this field, but the QDBI layout does not. On a QDBI read it
        ''' is filled from the same packed RefDist slot as RefDist, so the two values come back
        ''' equal.
        ''' </summary>
        Public DiNo As String
        ''' <summary>
        ''' The HP layout has a slot for this field, but the QDBI layout does not. On a QDBI read it
        ''' is filled from the packed RefYear slot, so it always equals RefYear after that read.
        ''' </summary>
        Public YrNo As String
        ''' <summary>
        ''' Written with the COMP date helper in the HP layout and the unsigned-number date helper
        ''' in QDBI.
        ''' </summary>
        Public DateStamp As Date
        Public Reference As String
        Public Desc As String
        ''' <summary>
        ''' The field width differs by layout: 40 characters in HP and 50 in QDBI.
        ''' </summary>
        Public Acctclass As String
        ''' <summary>
        ''' Packed with 13 digits and 2 decimals: as COMP-3 in HP, and as a QDBI signed number in
        ''' QDBI.
        ''' </summary>
        Public Amount As Double
        Public GlOb As String
        Public Kind As String
        Public MapFlag As String
        Public Filler As String
        Public Vendor As String
        Public Po As String
        Public AuditDate As Date
        Public AuditId As String
        ''' <summary>
        ''' Packed as an 8-digit, 0-decimal number: COMP in HP, and an unsigned number in QDBI.
        ''' </summary>
        Public AuditTime As Integer
        ''' <summary>
        ''' Only the HP layout carries this field. After a QDBI read it is left Nothing, and a QDBI
        ''' write drops it.
        ''' </summary>
        Public MapAcctclass As String

#End Region

        ''' <summary>
        ''' Shared by every AR_EXPECTED value. Each HP-format AsString or FromString overwrites it,
        ''' so its contents reflect only the most recent call of either kind.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        ''' <summary>
        ''' This is the QDBI counterpart of sHPInt, shared in the same way. It is overwritten by
        ''' each QDBI-format AsString or FromString.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' A structure cannot declare a parameterless constructor, so this unused argument exists
        ''' only to give callers a way to get Tag and ExtraData initialised. FromString calls it
        ''' with Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

#Region "public methods"

        ''' <summary>
        ''' As in AsString and FromString, the format name is trimmed and upper-cased before it is
        ''' compared, so " qdbi" gets the QDBI size here as well as the QDBI layout there.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Any other name takes the HP branch, including an empty string or Nothing, since
            ' neither can equal "QDBI".
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on the struct value gives its unmanaged marshalled size. That
                    ' size is the record length to expect from AsString or to pass to FromString
                    ' for this layout.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & "GLDSYS" & " and structure>" & "AR_EXPECTED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>" & "GLDSYS" & " and structure>" & "AR_EXPECTED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    ' The HP branch labels its error "GetSizeMPE", so search for that text when
                    ' tracing this failure.
                    MsgBox("Error in GetSizeMPE.  Class>" & "GLDSYS" & " and structure>" & "AR_EXPECTED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>" & "GLDSYS" & " and structure>" & "AR_EXPECTED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trimming and upper-casing makes " qdbi " select QDBI. Anything else, including a
            ' misspelling, silently selects the HP layout.
            Dim fmt As String = Trim(UCase(DataFormatString))
            If fmt = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each string field follows the same pattern: PadRight fills it to the
                        ' layout width, and Nothing becomes that many spaces. For example, Desc
                        ' "Rent" becomes "Rent" plus 26 spaces. PadRight never shortens, so a
                        ' value longer than the width reaches the helper at its full length.
                        If RefDist IsNot Nothing Then
                            ' RefDist is padded to 3 here, not the 2 used in HP, and then inflated
                            ' to 3 characters with "0" as the fill character.
                            .RefDist = QSSHPNET.InflateString(RefDist.PadRight(3), 3, "0", False)
                        Else
                            .RefDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If RefYear IsNot Nothing Then
                            ' The 4-character padded year is converted by the QDBI year helper
                            ' with the "XXXX" pattern. FromString reverses it with "XX".
                            .RefYear = QSSHPNET.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX")
                        Else
                            .RefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If No IsNot Nothing Then
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' Dates are not null-checked. An unset Date field is passed as its default
                        ' value and packed like any other date.
                        .DateStamp = QSSHPNET.VBDateToHPUnsignedNum(DateStamp)
                        If Reference IsNot Nothing Then
                            .Reference = QSSHPNET.VBStrToHPStr(Reference.PadRight(6), 6)
                        Else
                            .Reference = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Desc IsNot Nothing Then
                            .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30)
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If Acctclass IsNot Nothing Then
                            .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(50), 50)
                        Else
                            .Acctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        ' The arguments 13 and 2 set the digit count and decimal places.
                        ' FromString passes only the decimal count to the matching reader.
                        .Amount = QSSHPNET.VarToQDBISignedNum(Amount, 13, 2)
                        If GlOb IsNot Nothing Then
                            .GlOb = QSSHPNET.VBStrToHPStr(GlOb.PadRight(8), 8)
                        Else
                            .GlOb = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Kind IsNot Nothing Then
                            .Kind = QSSHPNET.VBStrToHPStr(Kind.PadRight(1), 1)
                        Else
                            .Kind = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MapFlag IsNot Nothing Then
                            .MapFlag = QSSHPNET.VBStrToHPStr(MapFlag.PadRight(1), 1)
                        Else
                            .MapFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Filler IsNot Nothing Then
                            .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(14), 14)
                        Else
                            .Filler = QSSHPNET.VBStrToHPStr(Space(14), 14)
                        End If
                        If Vendor IsNot Nothing Then
                            .Vendor = QSSHPNET.VBStrToHPStr(Vendor.PadRight(6), 6)
                        Else
                            .Vendor = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Po IsNot Nothing Then
                            .Po = QSSHPNET.VBStrToHPStr(Po.PadRight(8), 8)
                        Else
                            .Po = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' DiNo and YrNo are skipped in this branch because the QDBI struct has no
                        ' slots for them. MapAcctclass is skipped too, so it is lost in a QDBI
                        ' round trip.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        If AuditId IsNot Nothing Then
                            ' AuditId is 8 characters in QDBI but only 4 in HP, so a 5 to 8
                            ' character id only fits this layout.
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                    End With
                    ' The struct's own AsString turns the packed fields into the record text.
                    ' Because sQDBIInt is Shared, a later call can change it again before another
                    ' caller reads it.
                    AsString = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & "GLDSYS" & " and structure>" & "AR_EXPECTED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>" & "GLDSYS" & " and structure>" & "AR_EXPECTED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If RefDist IsNot Nothing Then
                            ' In the HP branch every field listed in the record, including DiNo,
                            ' YrNo and MapAcctclass, is written in declaration order.
                            .RefDist = QSSHPNET.VBStrToHPStr(RefDist.PadRight(2), 2)
                        Else
                            .RefDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If RefYear IsNot Nothing Then
                            .RefYear = QSSHPNET.VBStrToHPStr(RefYear.PadRight(2), 2)
                        Else
                            .RefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If No IsNot Nothing Then
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(6), 6)
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If DiNo IsNot Nothing Then
                            .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If YrNo IsNot Nothing Then
                            .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2)
                        Else
                            .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .DateStamp = QSSHPNET.VBDateToCOMP(DateStamp)
                        If Reference IsNot Nothing Then
                            .Reference = QSSHPNET.VBStrToHPStr(Reference.PadRight(6), 6)
                        Else
                            .Reference = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Desc IsNot Nothing Then
                            .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30)
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If Acctclass IsNot Nothing Then
                            .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40), 40)
                        Else
                            .Acctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If
                        ' Amount uses COMP-3 with 13 digits and 2 decimals; FromString reads it
                        ' back with the same 13 and 2.
                        .Amount = QSSHPNET.VarToCOMP3(Amount, 13, 2)
                        If GlOb IsNot Nothing Then
                            .GlOb = QSSHPNET.VBStrToHPStr(GlOb.PadRight(8), 8)
                        Else
                            .GlOb = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Kind IsNot Nothing Then
                            .Kind = QSSHPNET.VBStrToHPStr(Kind.PadRight(1), 1)
                        Else
                            .Kind = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MapFlag IsNot Nothing Then
                            .MapFlag = QSSHPNET.VBStrToHPStr(MapFlag.PadRight(1), 1)
                        Else
                            .MapFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Filler IsNot Nothing Then
                            .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(14), 14)
                        Else
                            .Filler = QSSHPNET.VBStrToHPStr(Space(14), 14)
                        End If
                        If Vendor IsNot Nothing Then
                            .Vendor = QSSHPNET.VBStrToHPStr(Vendor.PadRight(6), 6)
                        Else
                            .Vendor = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Po IsNot Nothing Then
                            .Po = QSSHPNET.VBStrToHPStr(Po.PadRight(8), 8)
                        Else
                            .Po = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Both dates use the COMP date helper in this layout, matching
                        ' COMPToVBDate in FromString.
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        If AuditId IsNot Nothing Then
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' AuditTime is converted as an 8-digit COMP value with no decimals.
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                        If MapAcctclass IsNot Nothing Then
                            .MapAcctclass = QSSHPNET.VBStrToHPStr(MapAcctclass.PadRight(40), 40)
                        Else
                            .MapAcctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If
                    End With
                    ' The result reflects sHPInt as filled just above. The struct stays Shared and
                    ' is rewritten by the next HP-format call.
                    AsString = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" & "GLDSYS" & " and structure>" & "AR_EXPECTED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>" & "GLDSYS" & " and structure>" & "AR_EXPECTED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Me is never read. The returned record is built from str alone, and parsing also
        ''' overwrites the matching Shared struct.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As AR_EXPECTED
            Try
                ' Passing Nothing reaches the dummy-argument constructor, so the new record gets a
                ' fresh Tag and an empty ExtraData. IsDirty keeps its default of False.
                Dim rec As New AR_EXPECTED(Nothing)
                Dim fmt As String = Trim(UCase(DataFormatString))
                If fmt = "QDBI" Then
                    ' The struct's FromString parses str into the Shared QDBI struct. Every field
                    ' below is then read back from that struct.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' This reverses the 3-character inflation in AsString, deflating to 2
                    ' characters with "0" as the fill character.
                    rec.RefDist = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                    rec.RefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                    rec.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
                    ' No separate DiNo slot exists in QDBI, so the same packed RefDist bytes are
                    ' decoded again here. YrNo on the next line repeats the RefYear decode in the
                    ' same way.
                    rec.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                    rec.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                    rec.DateStamp = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))
                    rec.Reference = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Reference))
                    rec.Desc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Desc))
                    rec.Acctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Acctclass))
                    rec.Amount = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Amount), 2))
                    rec.GlOb = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.GlOb))
                    rec.Kind = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Kind))
                    rec.MapFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MapFlag))
                    rec.Filler = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Filler))
                    rec.Vendor = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Vendor))
                    rec.Po = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Po))
                    rec.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    rec.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    ' CInt converts the returned value. A packed time too large for Integer raises
                    ' an overflow, which the handler reports.
                    rec.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                Else
                    ' Any format name other than "QDBI" is parsed with the HP layout, mirroring
                    ' the branch choice in AsString.
                    sHPInt = sHPInt.FromString(str)
                    rec.RefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDist))
                    rec.RefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYear))
                    rec.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
                    rec.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                    rec.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
                    rec.DateStamp = QSSHPNET.COMPToVBDate(New String(sHPInt.DateStamp))
                    rec.Reference = QSSHPNET.HPStrToVBStr(New String(sHPInt.Reference))
                    rec.Desc = QSSHPNET.HPStrToVBStr(New String(sHPInt.Desc))
                    rec.Acctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.Acctclass))
                    ' CDbl converts the value decoded from COMP-3 with 13 digits and 2 decimals,
                    ' matching the arguments AsString writes with.
                    rec.Amount = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.Amount), 13, 2))
                    rec.GlOb = QSSHPNET.HPStrToVBStr(New String(sHPInt.GlOb))
                    rec.Kind = QSSHPNET.HPStrToVBStr(New String(sHPInt.Kind))
                    rec.MapFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.MapFlag))
                    rec.Filler = QSSHPNET.HPStrToVBStr(New String(sHPInt.Filler))
                    rec.Vendor = QSSHPNET.HPStrToVBStr(New String(sHPInt.Vendor))
                    rec.Po = QSSHPNET.HPStrToVBStr(New String(sHPInt.Po))
                    rec.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                    rec.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                    rec.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                    ' MapAcctclass is filled only here. The QDBI branch above leaves it Nothing.
                    rec.MapAcctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.MapAcctclass))
                End If
                ' The new record is returned, not Me. The instance FromString was called on keeps
                ' its old field values.
                FromString = rec
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>" & "GLDSYS" & " and structure>" & "AR_EXPECTED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>" & "GLDSYS" & " and structure>" & "AR_EXPECTED" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored. The record this method is called on is serialized instead.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The interface returns the AR_EXPECTED structure boxed as IMasterfileRetriever. The
        ''' caller must unbox it to reach the fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' FromString's handler already shows a message box and wraps any error, so nothing
            ' extra is caught here.
            Return FromString(str, DataFormatString)
        End Function

#End Region

    End Structure

#End Region

End Class
