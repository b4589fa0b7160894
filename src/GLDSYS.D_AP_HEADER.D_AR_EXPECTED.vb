' Lays out the fields of a D_AR_EXPECTED value as a fixed-width record string in one of two
' layouts, chosen by a layout name: "QDBI" selects the QDBIStruct layout and any other name
' selects the HPStruct layout. AsString copies each field into a shared instance of the chosen
' layout, padding strings with spaces and converting dates and numbers through QSSHPNET helpers.
' It then returns that instance's own string form. GetSize reports the byte size of the layout
' that the same name selects. The D_AP_HEADER part adds private helpers to its QDBIStruct that
' turn bytes into a one-character-per-byte string and strings into UTF-16 bytes. Failures are
' shown in a message box and then rethrown as an ApplicationException whose text carries the
' original message and stack trace.
Imports LorroZo.TELTANORNetBase
Partial Public Class GLDSYS
    Partial Public Structure D_AP_HEADER : Implements IMasterfileRetriever

        Private Partial Structure QDBIStruct
            ''' <summary>
            ''' Builds the string one character per byte through Chr, so a 12-byte array gives a
            ''' 12-character string; bytes above 127 map through the current ANSI code page, as Chr
            ''' does. A Nothing array yields a blank string as wide as Marshal.SizeOf reports for
            ''' QDBIStruct.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim res As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' Exit Try skips the loop and goes straight to Return, so if SizeOf
                        ' reports 200 the result is 200 spaces.
                        res = New String(CChar(Space(1)), size)
                        Exit Try
                    End If
                    ' Starting empty means an empty, non-Nothing array returns "" rather than the
                    ' blank record.
                    Dim tempString As String = ""
                    For Each b As Byte In byteArray
                        tempString += Chr(b).ToString()
                    Next
                    res = tempString
                Catch ex As Exception
                    ' The message box blocks until dismissed. The rethrow then hands callers an
                    ' ApplicationException that holds the original message and stack trace only as
                    ' text, with no InnerException attached.
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,
                           MsgBoxStyle.OkOnly, Nothing)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return res
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding with default settings gives UTF-16 little-endian with no
                    ' byte order mark, two bytes per character: "AB" becomes 65, 0, 66, 0.
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    ' A Nothing str makes GetBytes throw, which is caught below and rethrown as
                    ' ApplicationException.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,
                           MsgBoxStyle.OkOnly, Nothing)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_AP_HEADER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            End Structure
    End Structure

    Partial Public Structure D_AR_EXPECTED : Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are caller-owned slots; neither AsString nor GetSize reads them, so
        ''' they never affect the record string.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Neither AsString nor GetSize reads or sets IsDirty, so it changes only when a caller
        ''' sets it.
        ''' </summary>
        Public IsDirty As Boolean

        ''' <summary>
        ''' There is one record per layout, shared by every D_AR_EXPECTED value. AsString overwrites
        ''' its fields and reads its string back within the same call, and GetSize measures it.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The dummy argument is never read. Calling this constructor is how Tag and ExtraData get
        ''' non-Nothing values, since the default New D_AR_EXPECTED() leaves both as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
        End Sub

        ''' <summary>
        ''' Returns the unmanaged byte size that Marshal.SizeOf gives for the layout the same name
        ''' selects in AsString. Any name other than QDBI, including blank or Nothing, gets the
        ''' HPStruct size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim res As Integer
            ' The layout name is trimmed and upper-cased as in AsString, so "qdbi" reports the
            ' QDBI size here just as AsString would build a QDBI record for it.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    res = Runtime.InteropServices.Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    ' The two error labels, GetSizeQDBI and GetSizeMPE, tell which layout failed
                    ' to measure.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,
                           MsgBoxStyle.OkOnly, Nothing)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    res = Runtime.InteropServices.Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,
                           MsgBoxStyle.OkOnly, Nothing)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return res
        End Function

        ''' <summary>
        ''' Name matching mirrors GetSize: after Trim and UCase only QDBI picks the QDBI layout, so
        ''' " qdbi " qualifies. Each string field is right-padded with spaces to its width before
        ''' conversion, and a Nothing field becomes all spaces of that width.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim res As String
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' PadRight only lengthens: "7" becomes "7  ", but a four-character
                            ' value reaches InflateString unshortened.
                            If Me.RefDist IsNot Nothing Then
                                .RefDist = TELTANORNetBase.QSSHPNET.InflateString(Me.RefDist.PadRight(3), 3, "0", False)
                            Else
                                .RefDist = TELTANORNetBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If Me.RefYear IsNot Nothing Then
                                ' The QDBI layout converts a four-character year through
                                ' VBStrToQDBIYear, whereas the HP layout stores RefYear as a plain
                                ' two-character string.
                                .RefYear = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Me.RefYear.PadRight(4), "XXXX")
                            Else
                                .RefYear = TELTANORNetBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            If Me.No IsNot Nothing Then
                                .No = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.No.PadRight(6), 6)
                            Else
                                .No = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' Date fields get no Nothing check; DateStamp goes straight to
                            ' VBDateToHPUnsignedNum here and to VBDateToCOMP in the HP layout.
                            .DateStamp = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Me.DateStamp)
                            If Me.Reference IsNot Nothing Then
                                .Reference = QSSHPNET.VBStrToHPStr(Me.Reference.PadRight(6), 6)
                            Else
                                .Reference = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Me.Desc IsNot Nothing Then
                                .Desc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Desc.PadRight(30), 30)
                            Else
                                .Desc = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Me.Acctclass IsNot Nothing Then
                                ' Acctclass is 50 wide in the QDBI layout against 40 in the HP
                                ' layout, so "ABC" is padded with 47 spaces here and with 37
                                ' there.
                                .Acctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Acctclass.PadRight(50), 50)
                            Else
                                .Acctclass = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            ' Amount is passed with the same 13, 2 arguments in both layouts but
                            ' through a different converter: VarToQDBISignedNum here and
                            ' VarToCOMP3 in the HP branch.
                            .Amount = QSSHPNET.VarToQDBISignedNum(Me.Amount, 13, 2)
                            If Me.GlOb IsNot Nothing Then
                                .GlOb = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.GlOb.PadRight(8), 8)
                            Else
                                .GlOb = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Me.Kind IsNot Nothing Then
                                .Kind = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Kind.PadRight(1), 1)
                            Else
                                .Kind = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Me.MapFlag IsNot Nothing Then
                                .MapFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.MapFlag.PadRight(1), 1)
                            Else
                                .MapFlag = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.Filler IsNot Nothing Then
                                .Filler = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Filler.PadRight(14), 14)
                            Else
                                .Filler = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(14), 14)
                            End If

                            If Me.Vendor IsNot Nothing Then
                                .Vendor = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Vendor.PadRight(6), 6)
                            Else
                                .Vendor = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If

                            If Me.Po IsNot Nothing Then
                                .Po = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.Po.PadRight(8), 8)
                            Else
                                .Po = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If

                            .AuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate)
                            If Me.AuditId IsNot Nothing Then
                                ' AuditId is 8 wide here and 4 wide in the HP layout.
                                .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(8), 8)
                            Else
                                .AuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If

                            .AuditTime = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8, 0)

                            ' Reads the string back from the shared record just filled, so the
                            ' fields assigned above carry this call's values.
                            res = sQDBIInt.AsString
                        End With

                    Catch ex As Exception
                        ' Both branches report and rethrow the same way, and the message names
                        ' only the public AsString, not which layout failed.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,
                               MsgBoxStyle.OkOnly, Nothing)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                ' Any name other than QDBI, including a blank one, lands here.
                Case Else
                    Try
                        With sHPInt
                            If Me.RefDist IsNot Nothing Then
                                ' RefDist is a plain two-character string here and is not passed
                                ' through InflateString as in the QDBI layout.
                                .RefDist = QSSHPNET.VBStrToHPStr(Me.RefDist.PadRight(2), 2)
                            Else
                                .RefDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.RefYear IsNot Nothing Then
                                .RefYear = QSSHPNET.VBStrToHPStr(Me.RefYear.PadRight(2), 2)
                            Else
                                .RefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.No IsNot Nothing Then
                                .No = QSSHPNET.VBStrToHPStr(Me.No.PadRight(6), 6)
                            Else
                                .No = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            ' DiNo and YrNo are set only in this layout; the QDBI branch assigns
                            ' neither.
                            If Me.DiNo IsNot Nothing Then
                                .DiNo = QSSHPNET.VBStrToHPStr(Me.DiNo.PadRight(2), 2)
                            Else
                                .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Me.YrNo IsNot Nothing Then
                                .YrNo = QSSHPNET.VBStrToHPStr(Me.YrNo.PadRight(2), 2)
                            Else
                                .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If

                            .DateStamp = QSSHPNET.VBDateToCOMP(Me.DateStamp)
                            If Me.Reference IsNot Nothing Then
                                .Reference = QSSHPNET.VBStrToHPStr(Me.Reference.PadRight(6), 6)
                            Else
                                .Reference = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If Me.Desc IsNot Nothing Then
                                .Desc = QSSHPNET.VBStrToHPStr(Me.Desc.PadRight(30), 30)
                            Else
                                .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If Me.Acctclass IsNot Nothing Then
                                .Acctclass = QSSHPNET.VBStrToHPStr(Me.Acctclass.PadRight(40), 40)
                            Else
                                .Acctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
                            End If
                            .Amount = QSSHPNET.VarToCOMP3(Me.Amount, 13, 2)
                            If Me.GlOb IsNot Nothing Then
                                .GlOb = QSSHPNET.VBStrToHPStr(Me.GlOb.PadRight(8), 8)
                            Else
                                .GlOb = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            If Me.Kind IsNot Nothing Then
                                .Kind = QSSHPNET.VBStrToHPStr(Me.Kind.PadRight(1), 1)
                            Else
                                .Kind = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Me.MapFlag IsNot Nothing Then
                                .MapFlag = QSSHPNET.VBStrToHPStr(Me.MapFlag.PadRight(1), 1)
                            Else
                                .MapFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Me.Filler IsNot Nothing Then
                                .Filler = QSSHPNET.VBStrToHPStr(Me.Filler.PadRight(14), 14)
                            Else
                                .Filler = QSSHPNET.VBStrToHPStr(Space(14), 14)
                            End If

                            If Me.Vendor IsNot Nothing Then
                                .Vendor = QSSHPNET.VBStrToHPStr(Me.Vendor.PadRight(6), 6)
                            Else
                                .Vendor = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If

                            If Me.Po IsNot Nothing Then
                                .Po = QSSHPNET.VBStrToHPStr(Me.Po.PadRight(8), 8)
                            Else
                                .Po = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If

                            .AuditDate = QSSHPNET.VBDateToCOMP(Me.AuditDate)
                            If Me.AuditId IsNot Nothing Then
                                .AuditId = QSSHPNET.VBStrToHPStr(Me.AuditId.PadRight(4), 4)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            ' AuditTime goes through VarToCOMP with 8, 0 here, versus
                            ' VarToHPUnsignedNum with the same arguments in the QDBI layout.
                            .AuditTime = QSSHPNET.VarToCOMP(Me.AuditTime, 8, 0)
                            ' MapAcctclass, 40 wide, is set only in this layout.
                            If Me.MapAcctclass IsNot Nothing Then
                                .MapAcctclass = QSSHPNET.VBStrToHPStr(Me.MapAcctclass.PadRight(40), 40)
                            Else
                                .MapAcctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
                            End If

                            ' As in the QDBI branch, the string comes from the shared HP record
                            ' just filled.
                            res = sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString,
                               MsgBoxStyle.OkOnly, Nothing)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_AR_EXPECTED.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            ' Each branch either assigns res or throws, so res is always set when this line runs.
            Return res
        End Function

    End Structure

End Class
