' Builds a fixed-width text record from the application fields of D_APPLICATION, in one of two
' layouts chosen by a format name. AsString copies AppId, AuditId, AuditDate, AuditTime, Desc,
' Abbr and the twenty MiscFlags20 entries into a record field: sQDBIInt when the name is "QDBI",
' sHPInt for any other name. Text values are right-padded with spaces to their slot width, or
' replaced by spaces when Nothing. Date and time go through QSSHPNET numeric converters. The
' filled record's own AsString gives the result. Any exception shows a message box and is rethrown
' as an ApplicationException.
Imports LorroZo.TELTANORNetBase

Partial Public Class SYSCTL

    Partial Public Structure D_APPLICATION
        Implements TELTANORNetBase.IMasterfileRetriever


#Region "Simplified Density"
        ''' <summary>
        ''' Serves IMasterfileRetriever.AsString. The result depends only on the structure's current
        ''' field values and the format name. The method writes into sQDBIInt or sHPInt, so after it
        ''' returns, that field still holds the converted values from this call.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim LRawType As String

            ' The name is trimmed and upper-cased first, so " qdbi " and "Qdbi" both select the
            ' QDBI layout. VB string equality treats Nothing as an empty string, so a null, empty
            ' or unknown name falls through to the HP layout in the Else branch.
            LRawType = Trim(UCase(DataFormatString))
            If LRawType = "QDBI" Then
                ' Everything up to the result assignment runs inside the Try. A failure in any
                ' single field conversion therefore aborts the whole record, and no partial string
                ' is returned.
                Try
                    With sQDBIInt
                        '----------------------------------------------------------------------------
                        '---Size data appropriately if needed
                        If AppId IsNot Nothing Then
                            ' PadRight only lengthens a string. For example, "ABC" becomes "ABC"
                            ' followed by 13 spaces, giving 16 characters. A value already longer
                            ' than 16 reaches VBStrToHPStr unchanged, along with the width 16.
                            .AppId = QSSHPNET.VBStrToHPStr(AppId.PadRight(16), 16)
                        Else
                            ' A missing AppId becomes 16 spaces, so the slot still has its full
                            ' width and later fields keep their positions in the record.
                            .AppId = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        End If
                        If AuditId IsNot Nothing Then
                            ' In the QDBI layout, AuditId takes 8 characters. The HP layout below
                            ' gives it only 4. This is the one text slot whose width differs
                            ' between the two branches.
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' The date gets no Nothing check. It goes straight to the unsigned-number
                        ' converter for this layout, while the HP branch uses VBDateToCOMP
                        ' instead.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        ' AuditTime is passed with the arguments 8 and 0 to VarToHPUnsignedNum.
                        ' The HP branch passes the same two arguments to VarToCOMP, so only the
                        ' converter differs.
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                        If Desc IsNot Nothing Then
                            ' Desc fills a 60-character slot. A short description such as
                            ' "Payroll" gains 53 trailing spaces.
                            .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(60), 60)
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If Abbr IsNot Nothing Then
                            ' Abbr uses an 8-character slot in both layouts.
                            .Abbr = QSSHPNET.VBStrToHPStr(Abbr.PadRight(8), 8)
                        Else
                            .Abbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' MiscFlags20 is indexed 0 to 19 and fills fields numbered 1 to 20, so
                        ' element n goes to MiscFlags20_(n+1). If the array itself is Nothing, or
                        ' has fewer than 20 elements, the indexing throws and control goes to the
                        ' Catch below.
                        If MiscFlags20(0) IsNot Nothing Then
                            ' Each flag slot is one character. An empty string "" pads to a single
                            ' space, the same as a Nothing element. A longer string such as "YN"
                            ' is passed on whole, with the width 1.
                            .MiscFlags20_1 = QSSHPNET.VBStrToHPStr(MiscFlags20(0).PadRight(1), 1)
                        Else
                            .MiscFlags20_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(1) IsNot Nothing Then
                            .MiscFlags20_2 = QSSHPNET.VBStrToHPStr(MiscFlags20(1).PadRight(1), 1)
                        Else
                            .MiscFlags20_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(2) IsNot Nothing Then
                            .MiscFlags20_3 = QSSHPNET.VBStrToHPStr(MiscFlags20(2).PadRight(1), 1)
                        Else
                            .MiscFlags20_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(3) IsNot Nothing Then
                            .MiscFlags20_4 = QSSHPNET.VBStrToHPStr(MiscFlags20(3).PadRight(1), 1)
                        Else
                            .MiscFlags20_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(4) IsNot Nothing Then
                            .MiscFlags20_5 = QSSHPNET.VBStrToHPStr(MiscFlags20(4).PadRight(1), 1)
                        Else
                            .MiscFlags20_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(5) IsNot Nothing Then
                            .MiscFlags20_6 = QSSHPNET.VBStrToHPStr(MiscFlags20(5).PadRight(1), 1)
                        Else
                            .MiscFlags20_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(6) IsNot Nothing Then
                            .MiscFlags20_7 = QSSHPNET.VBStrToHPStr(MiscFlags20(6).PadRight(1), 1)
                        Else
                            .MiscFlags20_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(7) IsNot Nothing Then
                            .MiscFlags20_8 = QSSHPNET.VBStrToHPStr(MiscFlags20(7).PadRight(1), 1)
                        Else
                            .MiscFlags20_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Index 8 feeds MiscFlags20_9. The off-by-one mapping continues unchanged
                        ' through every remaining flag.
                        If MiscFlags20(8) IsNot Nothing Then
                            .MiscFlags20_9 = QSSHPNET.VBStrToHPStr(MiscFlags20(8).PadRight(1), 1)
                        Else
                            .MiscFlags20_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(9) IsNot Nothing Then
                            .MiscFlags20_10 = QSSHPNET.VBStrToHPStr(MiscFlags20(9).PadRight(1), 1)
                        Else
                            .MiscFlags20_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(10) IsNot Nothing Then
                            .MiscFlags20_11 = QSSHPNET.VBStrToHPStr(MiscFlags20(10).PadRight(1), 1)
                        Else
                            .MiscFlags20_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(11) IsNot Nothing Then
                            .MiscFlags20_12 = QSSHPNET.VBStrToHPStr(MiscFlags20(11).PadRight(1), 1)
                        Else
                            .MiscFlags20_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(12) IsNot Nothing Then
                            .MiscFlags20_13 = QSSHPNET.VBStrToHPStr(MiscFlags20(12).PadRight(1), 1)
                        Else
                            .MiscFlags20_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(13) IsNot Nothing Then
                            .MiscFlags20_14 = QSSHPNET.VBStrToHPStr(MiscFlags20(13).PadRight(1), 1)
                        Else
                            .MiscFlags20_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(14) IsNot Nothing Then
                            .MiscFlags20_15 = QSSHPNET.VBStrToHPStr(MiscFlags20(14).PadRight(1), 1)
                        Else
                            .MiscFlags20_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(15) IsNot Nothing Then
                            .MiscFlags20_16 = QSSHPNET.VBStrToHPStr(MiscFlags20(15).PadRight(1), 1)
                        Else
                            .MiscFlags20_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(16) IsNot Nothing Then
                            .MiscFlags20_17 = QSSHPNET.VBStrToHPStr(MiscFlags20(16).PadRight(1), 1)
                        Else
                            .MiscFlags20_17 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(17) IsNot Nothing Then
                            .MiscFlags20_18 = QSSHPNET.VBStrToHPStr(MiscFlags20(17).PadRight(1), 1)
                        Else
                            .MiscFlags20_18 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(18) IsNot Nothing Then
                            .MiscFlags20_19 = QSSHPNET.VBStrToHPStr(MiscFlags20(18).PadRight(1), 1)
                        Else
                            .MiscFlags20_19 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' The last flag, index 19, goes to MiscFlags20_20. Nothing beyond index 19
                        ' is read, so any extra array elements are ignored.
                        If MiscFlags20(19) IsNot Nothing Then
                            .MiscFlags20_20 = QSSHPNET.VBStrToHPStr(MiscFlags20(19).PadRight(1), 1)
                        Else
                            .MiscFlags20_20 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' The function result is the QDBI record's own string form. The fields are
                        ' set in the order above, but their final positions in the string come
                        ' from that record's AsString, not from this order.
                        AsString = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' MsgBox blocks until the user dismisses it, and only then is the exception
                    ' rethrown. The box shows the original message and stack trace.
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new ApplicationException carries the original message and stack trace
                    ' only as text. The original exception object is not attached as an inner
                    ' exception, so callers can only read the text to see the cause.
                    Throw New System.ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else 'default to retrieving "Raw" HP Style of data
                ' The HP branch repeats the QDBI steps field by field. It differs only in the
                ' target record (sHPInt), the 4-character AuditId slot and the COMP converters for
                ' date and time.
                Try
                    With sHPInt
                        '----------------------------------------------------------------------------
                        '---Size data appropriately if needed
                        If AppId IsNot Nothing Then
                            ' AppId keeps the same 16-character slot as in the QDBI layout.
                            .AppId = QSSHPNET.VBStrToHPStr(AppId.PadRight(16), 16)
                        Else
                            .AppId = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        End If
                        If AuditId IsNot Nothing Then
                            ' In this layout, AuditId is padded to 4 characters. For example, "AB"
                            ' becomes "AB" plus 2 spaces. An 8-character id that fits the QDBI
                            ' slot is passed here with the width 4.
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' The date goes to VBDateToCOMP rather than an unsigned-number converter.
                        ' This is one of only two value conversions that differ from the QDBI
                        ' branch.
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        ' The time also switches to VarToCOMP, with the same 8 and 0 arguments the
                        ' QDBI branch passes to its converter.
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                        If Desc IsNot Nothing Then
                            .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(60), 60)
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If Abbr IsNot Nothing Then
                            .Abbr = QSSHPNET.VBStrToHPStr(Abbr.PadRight(8), 8)
                        Else
                            .Abbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' The flag mapping is the same as in the QDBI branch: element n fills
                        ' MiscFlags20_(n+1), and an empty or Nothing element becomes one space.
                        If MiscFlags20(0) IsNot Nothing Then
                            .MiscFlags20_1 = QSSHPNET.VBStrToHPStr(MiscFlags20(0).PadRight(1), 1)
                        Else
                            .MiscFlags20_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(1) IsNot Nothing Then
                            .MiscFlags20_2 = QSSHPNET.VBStrToHPStr(MiscFlags20(1).PadRight(1), 1)
                        Else
                            .MiscFlags20_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(2) IsNot Nothing Then
                            .MiscFlags20_3 = QSSHPNET.VBStrToHPStr(MiscFlags20(2).PadRight(1), 1)
                        Else
                            .MiscFlags20_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(3) IsNot Nothing Then
                            .MiscFlags20_4 = QSSHPNET.VBStrToHPStr(MiscFlags20(3).PadRight(1), 1)
                        Else
                            .MiscFlags20_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(4) IsNot Nothing Then
                            .MiscFlags20_5 = QSSHPNET.VBStrToHPStr(MiscFlags20(4).PadRight(1), 1)
                        Else
                            .MiscFlags20_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(5) IsNot Nothing Then
                            .MiscFlags20_6 = QSSHPNET.VBStrToHPStr(MiscFlags20(5).PadRight(1), 1)
                        Else
                            .MiscFlags20_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(6) IsNot Nothing Then
                            .MiscFlags20_7 = QSSHPNET.VBStrToHPStr(MiscFlags20(6).PadRight(1), 1)
                        Else
                            .MiscFlags20_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(7) IsNot Nothing Then
                            .MiscFlags20_8 = QSSHPNET.VBStrToHPStr(MiscFlags20(7).PadRight(1), 1)
                        Else
                            .MiscFlags20_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(8) IsNot Nothing Then
                            .MiscFlags20_9 = QSSHPNET.VBStrToHPStr(MiscFlags20(8).PadRight(1), 1)
                        Else
                            .MiscFlags20_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(9) IsNot Nothing Then
                            .MiscFlags20_10 = QSSHPNET.VBStrToHPStr(MiscFlags20(9).PadRight(1), 1)
                        Else
                            .MiscFlags20_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(10) IsNot Nothing Then
                            .MiscFlags20_11 = QSSHPNET.VBStrToHPStr(MiscFlags20(10).PadRight(1), 1)
                        Else
                            .MiscFlags20_11 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(11) IsNot Nothing Then
                            .MiscFlags20_12 = QSSHPNET.VBStrToHPStr(MiscFlags20(11).PadRight(1), 1)
                        Else
                            .MiscFlags20_12 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(12) IsNot Nothing Then
                            .MiscFlags20_13 = QSSHPNET.VBStrToHPStr(MiscFlags20(12).PadRight(1), 1)
                        Else
                            .MiscFlags20_13 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(13) IsNot Nothing Then
                            .MiscFlags20_14 = QSSHPNET.VBStrToHPStr(MiscFlags20(13).PadRight(1), 1)
                        Else
                            .MiscFlags20_14 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(14) IsNot Nothing Then
                            .MiscFlags20_15 = QSSHPNET.VBStrToHPStr(MiscFlags20(14).PadRight(1), 1)
                        Else
                            .MiscFlags20_15 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(15) IsNot Nothing Then
                            .MiscFlags20_16 = QSSHPNET.VBStrToHPStr(MiscFlags20(15).PadRight(1), 1)
                        Else
                            .MiscFlags20_16 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(16) IsNot Nothing Then
                            .MiscFlags20_17 = QSSHPNET.VBStrToHPStr(MiscFlags20(16).PadRight(1), 1)
                        Else
                            .MiscFlags20_17 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(17) IsNot Nothing Then
                            .MiscFlags20_18 = QSSHPNET.VBStrToHPStr(MiscFlags20(17).PadRight(1), 1)
                        Else
                            .MiscFlags20_18 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlags20(18) IsNot Nothing Then
                            .MiscFlags20_19 = QSSHPNET.VBStrToHPStr(MiscFlags20(18).PadRight(1), 1)
                        Else
                            .MiscFlags20_19 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Index 19 closes the flag block. Any change to the flag count must be
                        ' made in both branches and in both record types together.
                        If MiscFlags20(19) IsNot Nothing Then
                            .MiscFlags20_20 = QSSHPNET.VBStrToHPStr(MiscFlags20(19).PadRight(1), 1)
                        Else
                            .MiscFlags20_20 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' The result is the HP record's string form, built from sHPInt after all
                        ' fields above have been assigned.
                        AsString = sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' Both branches use the same error text. The message therefore does not show
                    ' which layout was being built when the failure happened.
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' As in the QDBI branch, the rethrow carries text only. The caller receives an
                    ' ApplicationException no matter what kind of exception was first raised.
                    Throw New System.ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_APPLICATION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function
#End Region

    End Structure
End Class
