' Builds one fixed-width record string from this structure's field values, in one of two layouts
' picked by a format name: "QDBI", or the MPE layout for any other name. AsString copies each
' field through a conversion helper into a shared layout struct, sQDBIInt or sHPInt, then returns
' that struct's own AsString. GetSize returns the marshalled byte size of the same two shared
' structs, so it always matches the layout AsString fills. All instances share those two structs,
' and each AsString call overwrites the fields it sets in them.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    ' Filename: D_POSITION_ACCT.vb
    ' Purpose:  Maps to MPE database set D-POSITION-ACCT (D72 Master file on HP3000).

    ' Description: 
    ' This file may be audit logged.
    ' It contains the accounting percentages for the position when there is
    ' more than one account associated to it.

    Partial Public Structure D_POSITION_ACCT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ' Structure to contain current record data
        '  HPStruct is used for MPE fields.
        '  QDBIStruct is used for QDBI fields (can handle both MPE and QDBI fields, but more conversion is required for MPE fields).

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Shared across every D_POSITION_ACCT value. AsString fills it, and GetSize measures it,
        ''' so values from the last call stay in it until the next call.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The dummy argument is never read. A default D_POSITION_ACCT has Tag and ExtraData set to
        ''' Nothing, and only this constructor creates them.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The name is trimmed and upper-cased first, as in AsString, so " QDBI" or "qdbi" also
        ''' selects the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' Nothing, an empty name or any name other than QDBI gets the MPE size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)

                Catch TheError As Exception
                    ' The same text is shown in a message box and then thrown as an
                    ' ApplicationException. The caller still receives an exception after the box
                    ' is closed.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_POSITION_ACCT.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_POSITION_ACCT.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)

                Catch TheError As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_POSITION_ACCT.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_POSITION_ACCT.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' The Select uses the same trim and upper-case rule as GetSize, so a format name reports
        ''' and builds the same layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' A Nothing string field is sent as all spaces of the field width, so
                            ' the helper always gets a value. PadRight only lengthens, so a longer
                            ' value is passed at its full length.
                            If Dist IsNot Nothing Then
                                ' QDBI Dist uses width 3 and InflateString with "0", while MPE
                                ' uses width 2 and VBStrToHPStr. For example, "7" is passed as "7
                                ' " here and as "7 " at 393.
                                .Dist = InflateString(Dist.PadRight(3), 3, "0", False)
                            Else
                                .Dist = InflateString(Space(3), 3, "0", False)
                            End If
                            If Year IsNot Nothing Then
                                ' QDBI Year is passed at width 4 with the "XXXX" pattern, while
                                ' MPE passes it as a plain 2-character string.
                                .Year = VBStrToQDBIYear(Year.PadRight(4), "XXXX")
                            Else
                                .Year = VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            ' Code is passed with 6 and 0 in both layouts, but AuditTime (8, 0)
                            ' differs: QDBI uses VarToHPUnsignedNum and MPE uses VarToCOMP.
                            .Code = VarToHPUnsignedNum(Code, 6, 0)
                            If Acctclass IsNot Nothing Then
                                .Acctclass = VBStrToHPStr(Acctclass.PadRight(50), 50)
                            Else
                                .Acctclass = VBStrToHPStr(Space(50), 50)
                            End If
                            ' Percent is passed with 3 and 4 in both layouts. QDBI uses a signed
                            ' QDBI number here, and MPE uses VarToCOMP3 at 408.
                            .Percent = VarToQDBISignedNum(Percent, 3, 4)
                            If WkLocFlag IsNot Nothing Then
                                .WkLocFlag = VBStrToHPStr(WkLocFlag.PadRight(2), 2)
                            Else
                                .WkLocFlag = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Dates go through VBDateToHPUnsignedNum in QDBI and through
                            ' VBDateToCOMP in MPE.
                            .DateStart = VBDateToHPUnsignedNum(DateStart)
                            .DateEnd = VBDateToHPUnsignedNum(DateEnd)
                            ' AuditId is 8 characters in QDBI but 4 in MPE. Acctclass is 50 in
                            ' QDBI and 40 in MPE.
                            If AuditId IsNot Nothing Then
                                .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                            Else
                                .AuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                        End With
                        ' The result is built from the shared struct just filled, so it reflects
                        ' this call only if no other call wrote to sQDBIInt in between.
                        Return sQDBIInt.AsString

                    Catch TheError As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_POSITION_ACCT.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_POSITION_ACCT.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                    End Try

                ' Every format name except QDBI, including Nothing or an empty name, builds the
                ' MPE layout.
                Case Else
                    Try
                        With sHPInt
                            If Dist IsNot Nothing Then
                                .Dist = VBStrToHPStr(Dist.PadRight(2), 2)
                            Else
                                .Dist = VBStrToHPStr(Space(2), 2)
                            End If
                            If Year IsNot Nothing Then
                                .Year = VBStrToHPStr(Year.PadRight(2), 2)
                            Else
                                .Year = VBStrToHPStr(Space(2), 2)
                            End If
                            .Code = VarToHPUnsignedNum(Code, 6, 0)
                            If Acctclass IsNot Nothing Then
                                .Acctclass = VBStrToHPStr(Acctclass.PadRight(40), 40)
                            Else
                                .Acctclass = VBStrToHPStr(Space(40), 40)
                            End If
                            .Percent = VarToCOMP3(Percent, 3, 4)
                            If WkLocFlag IsNot Nothing Then
                                .WkLocFlag = VBStrToHPStr(WkLocFlag.PadRight(2), 2)
                            Else
                                .WkLocFlag = VBStrToHPStr(Space(2), 2)
                            End If
                            .DateStart = VBDateToCOMP(DateStart)
                            .DateEnd = VBDateToCOMP(DateEnd)
                            If AuditId IsNot Nothing Then
                                .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
                            Else
                                .AuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            .AuditDate = VBDateToCOMP(AuditDate)
                            .AuditTime = VarToCOMP(AuditTime, 8, 0)
                        End With
                        ' As in the QDBI branch, the string comes from the shared sHPInt just
                        ' filled by this call.
                        Return sHPInt.AsString

                    Catch TheError As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_POSITION_ACCT.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_POSITION_ACCT.  message>" & TheError.Message.ToString & "<stacktrace>" & TheError.StackTrace.ToString)
                    End Try
            End Select

        End Function

    End Structure


End Class
