' Converts a CANCEL record into a fixed-width string in one of two record layouts, chosen by a
' format name, and reports the byte size of each layout. GetSize and AsString normalize the format
' name the same way, so "QDBI" picks the QDBI layout and every other value picks the HP layout.
' AsString copies each member into a shared layout field through QSSHPNET conversion helpers, then
' returns that structure's own AsString. Both methods show a message box before throwing an
' ApplicationException on any failure.
Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS

#Region "CANCEL"


    Partial Public Structure CANCEL
        Implements TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Returns the byte size of the shared layout structure. The format string is trimmed and
        ''' uppercased before it is compared, as AsString does, so "qdbi" or " QDBI" returns the
        ''' QDBI size here.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            'return the size of the structure in bytes

            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' The size comes from Marshal.SizeOf on the layout structure, so it follows that
                ' structure's field declarations and changes whenever they change.
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message box blocks until it is dismissed; the rethrown
                    ' ApplicationException carries the original message and stack trace only as
                    ' text, with no inner exception attached.
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' Every format other than QDBI, including misspelled or unknown ones, falls
                ' through to the HP layout size.
                Try
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function


        ''' <summary>
        ''' GetSize is Shared and reads the same layout fields, so those fields are shared by every
        ''' CANCEL value and each call here overwrites what the previous call stored.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            Dim DataFormat As String


            ' Normalized the same way as GetSize so both agree on the chosen layout; for example "
            ' qdbi " becomes "QDBI".
            DataFormat = Trim(UCase(DataFormatString))
            If DataFormat = "QDBI" Then
                Try
                    'move data into the structure
                    With sQDBIInt
                        ' Each string member is right-padded to its field width, and Nothing is
                        ' replaced by that many spaces, so the converter always gets at least the
                        ' width; for example RefDiNo "7" becomes "7" plus two spaces before
                        ' InflateString is called with width 3 and fill "0". QDBI uses three
                        ' characters here where the HP branch uses two.
                        If Not Me.RefDiNo Is Nothing Then .RefDiNo = QSSHPNET.InflateString(Me.RefDiNo.PadRight(3), 3, "0", False) Else .RefDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        If Not Me.RefWhNo Is Nothing Then .RefWhNo = QSSHPNET.VBStrToHPStr(Me.RefWhNo.PadRight(2), 2) Else .RefWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' The year uses a QDBI year conversion with a four-character pattern,
                        ' while the HP layout stores only a two-character year.
                        If Not Me.RefYrNo Is Nothing Then .RefYrNo = QSSHPNET.VBStrToQDBIYear(Me.RefYrNo.PadRight(4), "XXXX") Else .RefYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        If Not Me.IsNo Is Nothing Then .IsNo = QSSHPNET.VBStrToHPStr(Me.IsNo.PadRight(6), 6) Else .IsNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If Not Me.LineNo Is Nothing Then .LineNo = QSSHPNET.VBStrToHPStr(Me.LineNo.PadRight(4), 4) Else .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Not Me.SkNo Is Nothing Then .SkNo = QSSHPNET.VBStrToHPStr(Me.SkNo.PadRight(6), 6) Else .SkNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If Not Me.SiteNo Is Nothing Then .SiteNo = QSSHPNET.VBStrToHPStr(Me.SiteNo.PadRight(4), 4) Else .SiteNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' Numeric members are passed without a Nothing check; this layout uses
                        ' signed conversions (9 and 2 for OrderAmt, 7 and 4 for UnitPrice and
                        ' Surcharge) where the HP branch uses unsigned, COMP3 and COMP forms.
                        .OrderAmt = QSSHPNET.VarToQDBISignedNum(Me.OrderAmt, 9, 2)
                        .UnitPrice = QSSHPNET.VarToQDBISignedNum(Me.UnitPrice, 7, 4)
                        ' Acctclass is 50 characters wide here against 40 in the HP layout, and
                        ' OprIdAdd is 8 against 4; PadRight never shortens a longer value, so how
                        ' it fits is left to the converter.
                        If Not Me.Acctclass Is Nothing Then .Acctclass = QSSHPNET.VBStrToHPStr(Me.Acctclass.PadRight(50), 50) Else .Acctclass = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        .Surcharge = QSSHPNET.VarToQDBISignedNum(Me.Surcharge, 7, 4)
                        ' Both dates use the unsigned-number date conversion, unlike the COMP date
                        ' form of the HP layout.
                        .DateStamp = QSSHPNET.VBDateToHPUnsignedNum(Me.DateStamp)
                        .DateAdded = QSSHPNET.VBDateToHPUnsignedNum(Me.DateAdded)
                        If Not Me.OprIdAdd Is Nothing Then .OprIdAdd = QSSHPNET.VBStrToHPStr(Me.OprIdAdd.PadRight(8), 8) Else .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        .TimeStamp = QSSHPNET.VarToHPUnsignedNum(Me.TimeStamp, 8, 0)

                    End With

                    ' Serialization is delegated to the filled layout structure's own AsString.
                    Return sQDBIInt.AsString

                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' The HP layout carries fields with no place in the QDBI layout: Zero, RefDiNo1,
                ' RefWhNo1, RefYrNo1, IsNo1, DiNo, WhNo, YrNo, SkDiNo, SkWhNo, SkYrNo, SiDist and
                ' Rfu.
                Try
                    'move data into the structure
                    With sHPInt
                        If Not Me.RefDiNo Is Nothing Then .RefDiNo = QSSHPNET.VBStrToHPStr(Me.RefDiNo.PadRight(2), 2) Else .RefDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not Me.RefWhNo Is Nothing Then .RefWhNo = QSSHPNET.VBStrToHPStr(Me.RefWhNo.PadRight(2), 2) Else .RefWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not Me.RefYrNo Is Nothing Then .RefYrNo = QSSHPNET.VBStrToHPStr(Me.RefYrNo.PadRight(2), 2) Else .RefYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not Me.IsNo Is Nothing Then .IsNo = QSSHPNET.VBStrToHPStr(Me.IsNo.PadRight(6), 6) Else .IsNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If Not Me.Zero Is Nothing Then .Zero = QSSHPNET.VBStrToHPStr(Me.Zero.PadRight(4), 4) Else .Zero = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Not Me.RefDiNo1 Is Nothing Then .RefDiNo1 = QSSHPNET.VBStrToHPStr(Me.RefDiNo1.PadRight(2), 2) Else .RefDiNo1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not Me.RefWhNo1 Is Nothing Then .RefWhNo1 = QSSHPNET.VBStrToHPStr(Me.RefWhNo1.PadRight(2), 2) Else .RefWhNo1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not Me.RefYrNo1 Is Nothing Then .RefYrNo1 = QSSHPNET.VBStrToHPStr(Me.RefYrNo1.PadRight(2), 2) Else .RefYrNo1 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not Me.IsNo1 Is Nothing Then .IsNo1 = QSSHPNET.VBStrToHPStr(Me.IsNo1.PadRight(6), 6) Else .IsNo1 = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If Not Me.LineNo Is Nothing Then .LineNo = QSSHPNET.VBStrToHPStr(Me.LineNo.PadRight(4), 4) Else .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Not Me.DiNo Is Nothing Then .DiNo = QSSHPNET.VBStrToHPStr(Me.DiNo.PadRight(2), 2) Else .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not Me.WhNo Is Nothing Then .WhNo = QSSHPNET.VBStrToHPStr(Me.WhNo.PadRight(2), 2) Else .WhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not Me.YrNo Is Nothing Then .YrNo = QSSHPNET.VBStrToHPStr(Me.YrNo.PadRight(2), 2) Else .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not Me.SkDiNo Is Nothing Then .SkDiNo = QSSHPNET.VBStrToHPStr(Me.SkDiNo.PadRight(2), 2) Else .SkDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not Me.SkWhNo Is Nothing Then .SkWhNo = QSSHPNET.VBStrToHPStr(Me.SkWhNo.PadRight(2), 2) Else .SkWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not Me.SkYrNo Is Nothing Then .SkYrNo = QSSHPNET.VBStrToHPStr(Me.SkYrNo.PadRight(2), 2) Else .SkYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not Me.SkNo Is Nothing Then .SkNo = QSSHPNET.VBStrToHPStr(Me.SkNo.PadRight(6), 6) Else .SkNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        If Not Me.SiDist Is Nothing Then .SiDist = QSSHPNET.VBStrToHPStr(Me.SiDist.PadRight(2), 2) Else .SiDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If Not Me.SiteNo Is Nothing Then .SiteNo = QSSHPNET.VBStrToHPStr(Me.SiteNo.PadRight(4), 4) Else .SiteNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' OrderAmt is stored here as an unsigned number with arguments 6 and 0,
                        ' not through the signed conversion used by the QDBI branch.
                        .OrderAmt = QSSHPNET.VarToHPUnsignedNum(Me.OrderAmt, 6, 0)
                        ' UnitPrice and Surcharge use the COMP3 conversion with the same 7 and 4
                        ' arguments as the QDBI branch.
                        .UnitPrice = QSSHPNET.VarToCOMP3(Me.UnitPrice, 7, 4)
                        If Not Me.Acctclass Is Nothing Then .Acctclass = QSSHPNET.VBStrToHPStr(Me.Acctclass.PadRight(40), 40) Else .Acctclass = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        .Surcharge = QSSHPNET.VarToCOMP3(Me.Surcharge, 7, 4)
                        ' Both dates and the TimeStamp below go through the COMP conversions in
                        ' this layout.
                        .DateStamp = QSSHPNET.VBDateToCOMP(Me.DateStamp)
                        .DateAdded = QSSHPNET.VBDateToCOMP(Me.DateAdded)
                        If Not Me.OprIdAdd Is Nothing Then .OprIdAdd = QSSHPNET.VBStrToHPStr(Me.OprIdAdd.PadRight(4), 4) Else .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        .TimeStamp = QSSHPNET.VarToCOMP(Me.TimeStamp, 8, 0)
                        ' Rfu exists only in this layout and is padded to 40 characters, or set to
                        ' 40 spaces when Nothing.
                        If Not Me.Rfu Is Nothing Then .Rfu = QSSHPNET.VBStrToHPStr(Me.Rfu.PadRight(40), 40) Else .Rfu = QSSHPNET.VBStrToHPStr(Space(40), 40)

                    End With

                    ' Returns the HP layout's string form, built from the values just stored in
                    ' the shared field.
                    Return sHPInt.AsString

                Catch ex As Exception
                    ' Failures in any conversion above are reported the same way as in the QDBI
                    ' branch: a blocking message box, then an ApplicationException holding the
                    ' text.
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>STRSYS and structure>CANCEL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function


    End Structure
#End Region


End Class
