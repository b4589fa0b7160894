' PERPAY holds the D_BFTE_CTL_HDR control-header record and turns it into a fixed-width record
' string. Callers fill the public fields, then call AsString with a format name. "QDBI" picks one
' layout, and any other name picks the HP/COMP layout. Each branch pads every field it carries to
' a set width and converts it with a QSSNETBase.QSSHPNET helper. The result is stored in an
' intermediate record (sQDBIInt or sHPInt), whose own AsString gives the returned text. Conversion
' failures are shown in a message box and then rethrown as an ApplicationException.
Partial Public Class PERPAY

    Partial Public Structure D_BFTE_CTL_HDR
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Key and descriptive fields, set by the caller before AsString. String fields may be
        ''' Nothing, and AsString turns Nothing into blanks of the field's width, so unset strings
        ''' never fail the conversion.
        ''' </summary>
        Public BfchDist As String
        Public BfchYear As String
        Public BfchDiNo As String
        Public BfchYrNo As String
        Public BfchIdNo As Integer
        ''' <summary>
        ''' BfchDiNo, BfchYrNo, BfchDiNo2, BfchYrNo2, BfchDiNo3, BfchYrNo3 and BfchField3 are
        ''' written only by the HP/COMP branch. The QDBI layout does not carry them.
        ''' </summary>
        Public BfchDiNo2 As String
        Public BfchYrNo2 As String
        Public BfchField As String
        Public BfchDiNo3 As String
        Public BfchYrNo3 As String
        Public BfchField3 As String
        Public BfchSsNo As String
        Public BfchAcctclass As String
        Public BfchRangeBeg As String
        Public BfchRangeEnd As String
        Public BfchOverlimit As String
        Public BfchCtlType As String
        Public BfchStatus As String
        Public BfchResync As String
        Public BfchMfRfu As String
        Public BfchAuditId As String
        ''' <summary>
        ''' Numeric audit fields are value types, so they are never Nothing. An unset one converts
        ''' as its default value, which is zero for the time.
        ''' </summary>
        Public BfchAuditDate As Date
        Public BfchAuditTime As Integer
        ''' <summary>
        ''' BfchDesc is written only by the QDBI branch. The HP/COMP layout has no description
        ''' field.
        ''' </summary>
        Public BfchDesc As String

        ''' <summary>
        ''' Returns the record as text in the layout named by DataFormatString. The result is set by
        ''' assigning to the function name, and neither branch returns any other way. Every field
        ''' the chosen layout carries is assigned to the intermediate record before its AsString is
        ''' read. Any of that record's fields that the branch does not assign keep whatever value
        ''' they already held.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' The format name is compared without regard to case or surrounding blanks, so " qdbi
            ' " selects the QDBI layout. Every other value, including an empty one, falls through
            ' to the HP/COMP layout.
            Dim sFormat As String = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        If Me.BfchDist IsNot Nothing Then
                            ' In QDBI the district is three characters wide and passed through
                            ' InflateString with "0" as its fill argument. The HP layout uses a
                            ' plain two-character string instead. For example, "5" is padded to "5
                            ' " before InflateString is called.
                            .BfchDist = QSSNETBase.QSSHPNET.InflateString(Me.BfchDist.PadRight(3), 3, "0", False)
                        Else
                            .BfchDist = QSSNETBase.QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If Me.BfchYear IsNot Nothing Then
                            ' The QDBI year is four characters wide and converted by
                            ' VBStrToQDBIYear with the "XXXX" pattern. The HP layout keeps it as a
                            ' plain two-character string.
                            .BfchYear = QSSNETBase.QSSHPNET.VBStrToQDBIYear(Me.BfchYear.PadRight(4), "XXXX")
                        Else
                            .BfchYear = QSSNETBase.QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        ' The ID number is encoded the same way in both layouts, as an unsigned
                        ' number of 8 digits with 0 decimals.
                        .BfchIdNo = QSSNETBase.QSSHPNET.VarToHPUnsignedNum(Me.BfchIdNo, 8, 0)
                        If Me.BfchField IsNot Nothing Then
                            ' PadRight only lengthens. A value shorter than 20 is blank-filled to
                            ' 20, while a longer value reaches VBStrToHPStr at its full length
                            ' along with the width of 20.
                            .BfchField = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchField.PadRight(20), 20)
                        Else
                            .BfchField = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Me.BfchSsNo IsNot Nothing Then
                            .BfchSsNo = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchSsNo.PadRight(2), 2)
                        Else
                            .BfchSsNo = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.BfchAcctclass IsNot Nothing Then
                            ' The account class is 50 wide in QDBI but 40 in the HP layout.
                            ' Changing either width changes the record layout that readers of the
                            ' string expect.
                            .BfchAcctclass = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchAcctclass.PadRight(50), 50)
                        Else
                            .BfchAcctclass = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        If Me.BfchRangeBeg IsNot Nothing Then
                            ' Range bounds are four characters in both layouts. For example, "7"
                            ' is passed as "7   ", and Nothing is passed as four spaces.
                            .BfchRangeBeg = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchRangeBeg.PadRight(4), 4)
                        Else
                            .BfchRangeBeg = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.BfchRangeEnd IsNot Nothing Then
                            .BfchRangeEnd = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchRangeEnd.PadRight(4), 4)
                        Else
                            .BfchRangeEnd = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.BfchOverlimit IsNot Nothing Then
                            ' The single-character flags (overlimit, control type, status, resync)
                            ' have the same width and conversion in both layouts. Padding to 1
                            ' turns an empty string into one blank.
                            .BfchOverlimit = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchOverlimit.PadRight(1), 1)
                        Else
                            .BfchOverlimit = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.BfchCtlType IsNot Nothing Then
                            .BfchCtlType = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchCtlType.PadRight(1), 1)
                        Else
                            .BfchCtlType = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.BfchStatus IsNot Nothing Then
                            .BfchStatus = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchStatus.PadRight(1), 1)
                        Else
                            .BfchStatus = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.BfchResync IsNot Nothing Then
                            .BfchResync = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchResync.PadRight(1), 1)
                        Else
                            .BfchResync = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.BfchMfRfu IsNot Nothing Then
                            .BfchMfRfu = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchMfRfu.PadRight(6), 6)
                        Else
                            .BfchMfRfu = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Me.BfchAuditId IsNot Nothing Then
                            ' The audit ID is 8 wide in QDBI but 4 in the HP layout.
                            .BfchAuditId = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchAuditId.PadRight(8), 8)
                        Else
                            .BfchAuditId = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' QDBI stores the audit date and time as HP unsigned numbers. The HP
                        ' branch uses COMP encodings for the same two fields.
                        .BfchAuditDate = QSSNETBase.QSSHPNET.VBDateToHPUnsignedNum(Me.BfchAuditDate)
                        .BfchAuditTime = QSSNETBase.QSSHPNET.VarToHPUnsignedNum(Me.BfchAuditTime, 8, 0)
                        If Me.BfchDesc IsNot Nothing Then
                            .BfchDesc = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchDesc.PadRight(50), 50)
                        Else
                            .BfchDesc = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(50), 50)
                        End If
                        ' Reads the finished QDBI text only after every QDBI field above has been
                        ' assigned, so moving this line earlier would return partly stale data.
                        AsString = sQDBIInt.AsString 'Here is the output
                    End With

                Catch ex As Exception
                    ' The error text names the structure and includes the original message and
                    ' stack trace. It is shown to the user and then thrown again, so the caller
                    ' still sees the failure. The original exception is not attached as the inner
                    ' exception, so only its text survives.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_BFTE_CTL_HDR." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_BFTE_CTL_HDR." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try


            Else   'sFormat is HP or COMP, not QDBI
                ' The HP/COMP branch adds the DiNo, YrNo and Field3 groups that QDBI omits, and it
                ' has no description field. Field order here follows the HP record.
                Try
                    With sHPInt
                        If Me.BfchDist IsNot Nothing Then
                            ' In the HP layout the district is a plain two-character string with
                            ' no fill step, unlike the three-character QDBI form.
                            .BfchDist = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchDist.PadRight(2), 2)
                        Else
                            .BfchDist = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.BfchYear IsNot Nothing Then
                            .BfchYear = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchYear.PadRight(2), 2)
                        Else
                            .BfchYear = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.BfchDiNo IsNot Nothing Then
                            .BfchDiNo = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchDiNo.PadRight(2), 2)
                        Else
                            .BfchDiNo = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.BfchYrNo IsNot Nothing Then
                            .BfchYrNo = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchYrNo.PadRight(2), 2)
                        Else
                            .BfchYrNo = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        .BfchIdNo = QSSNETBase.QSSHPNET.VarToHPUnsignedNum(Me.BfchIdNo, 8, 0)
                        If Me.BfchDiNo2 IsNot Nothing Then
                            .BfchDiNo2 = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchDiNo2.PadRight(2), 2)
                        Else
                            .BfchDiNo2 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.BfchYrNo2 IsNot Nothing Then
                            .BfchYrNo2 = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchYrNo2.PadRight(2), 2)
                        Else
                            .BfchYrNo2 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.BfchField IsNot Nothing Then
                            .BfchField = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchField.PadRight(20), 20)
                        Else
                            .BfchField = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Me.BfchDiNo3 IsNot Nothing Then
                            .BfchDiNo3 = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchDiNo3.PadRight(2), 2)
                        Else
                            .BfchDiNo3 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.BfchYrNo3 IsNot Nothing Then
                            .BfchYrNo3 = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchYrNo3.PadRight(2), 2)
                        Else
                            .BfchYrNo3 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.BfchField3 IsNot Nothing Then
                            .BfchField3 = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchField3.PadRight(20), 20)
                        Else
                            .BfchField3 = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If Me.BfchSsNo IsNot Nothing Then
                            .BfchSsNo = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchSsNo.PadRight(2), 2)
                        Else
                            .BfchSsNo = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Me.BfchAcctclass IsNot Nothing Then
                            .BfchAcctclass = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchAcctclass.PadRight(40), 40)
                        Else
                            .BfchAcctclass = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If
                        If Me.BfchRangeBeg IsNot Nothing Then
                            .BfchRangeBeg = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchRangeBeg.PadRight(4), 4)
                        Else
                            .BfchRangeBeg = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.BfchRangeEnd IsNot Nothing Then
                            .BfchRangeEnd = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchRangeEnd.PadRight(4), 4)
                        Else
                            .BfchRangeEnd = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.BfchOverlimit IsNot Nothing Then
                            .BfchOverlimit = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchOverlimit.PadRight(1), 1)
                        Else
                            .BfchOverlimit = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.BfchCtlType IsNot Nothing Then
                            .BfchCtlType = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchCtlType.PadRight(1), 1)
                        Else
                            .BfchCtlType = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.BfchStatus IsNot Nothing Then
                            .BfchStatus = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchStatus.PadRight(1), 1)
                        Else
                            .BfchStatus = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.BfchResync IsNot Nothing Then
                            .BfchResync = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchResync.PadRight(1), 1)
                        Else
                            .BfchResync = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Me.BfchMfRfu IsNot Nothing Then
                            .BfchMfRfu = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchMfRfu.PadRight(6), 6)
                        Else
                            .BfchMfRfu = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Me.BfchAuditId IsNot Nothing Then
                            .BfchAuditId = QSSNETBase.QSSHPNET.VBStrToHPStr(Me.BfchAuditId.PadRight(4), 4)
                        Else
                            .BfchAuditId = QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' Date and time use COMP (binary) conversion in this layout. The time
                        ' keeps the same 8-digit, 0-decimal size as in QDBI.
                        .BfchAuditDate = QSSNETBase.QSSHPNET.VBDateToCOMP(Me.BfchAuditDate)
                        .BfchAuditTime = QSSNETBase.QSSHPNET.VarToCOMP(Me.BfchAuditTime, 8, 0)
                        ' Reads the HP text only after every field this branch carries has been
                        ' assigned.
                        AsString = sHPInt.AsString 'Here is the output
                    End With
                Catch ex As Exception
                    ' Same report-then-rethrow handling as the QDBI branch, so callers of either
                    ' format get an ApplicationException carrying the original message text.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>D_BFTE_CTL_HDR." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_BFTE_CTL_HDR." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function
    End Structure


End Class
