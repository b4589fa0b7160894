Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class SYSCTL

    Partial Public Structure M_CLASS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Returns the marshaled size of the shared layout buffer for the chosen format. It does
        ''' not depend on any field values of an M_CLASS record.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' This test trims and uppercases first, as AsString does. "qdbi" or " QDBI" here returns
            ' the QDBI size, matching the QDBI layout AsString would build for the same string.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' Marshal.SizeOf on the structure instance measures its unmanaged layout. It
                ' raises an exception when the type cannot be marshaled, and the Catch below turns
                ' that into a message box and an ApplicationException.
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' This branch's label reads GetSizeQDBI and the other branch's reads
                    ' GetSizeMPE, so the message text shows which buffer could not be measured
                    ' even though both come from GetSize.
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>M_CLASS.  message>" &
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The caller gets this exception only after the user has dismissed the message
                    ' box. It holds the original message and stack trace as text only.
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>M_CLASS.  message>" &
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' Every string that is not QDBI after trimming and uppercasing reaches this
                ' branch, so a misspelled format name returns the HP size rather than failing.
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>M_CLASS.  message>" &
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Reported the same way as the QDBI branch, with its own label in the text.
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>M_CLASS.  message>" &
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Builds one fixed-width record from this instance. It picks a layout from the trimmed,
        ''' uppercased format name, copies each member into the matching field of that layout's
        ''' buffer through QSSHPNET conversions, and returns the buffer's own AsString. GetSize
        ''' measures the same two buffers, so for the same format string it picks the same layout
        ''' that this method fills.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Holds the normalised format name. It is computed once and tested once, so exactly
            ' one of the two buffers is filled on each call.
            Dim DBTypeToGet As String
            ' Any format other than QDBI after trimming and uppercasing, including an empty
            ' string, gets the HP layout.
            DBTypeToGet = Trim(UCase(DataFormatString))
            If DBTypeToGet = "QDBI" Then
                ' One Try covers every conversion in this layout, so a failure on any field ends
                ' the whole call and no partly built string is returned.
                Try
                    ' Inside this With, dotted names are fields of the QDBI buffer and bare names
                    ' such as ClassId are this record's own members, so each line copies a member
                    ' into the field of the same name. The text fields here total 30 + 8 + 60 + 8
                    ' + 1 + 1 + 18 + 6 × 4 + 6 × 1 = 156 characters, alongside the numeric
                    ' AuditDate, AuditTime and Priority.
                    With sQDBIInt
                        ' A Nothing field becomes all spaces at the field width. PadRight only
                        ' lengthens, so "ABC" becomes "ABC" plus 27 spaces, but a value longer
                        ' than 30 characters reaches VBStrToHPStr at full length.
                        If ClassId IsNot Nothing Then
                            .ClassId = (QSSHPNET.VBStrToHPStr(ClassId.PadRight(30), 30))
                        Else
                            ' Space(30) already has the exact width, so this branch needs no
                            ' padding. The width argument is still passed, as in the other branch.
                            .ClassId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        ' AuditId is eight characters wide in this layout, while the HP branch
                        ' below writes the same member at four.
                        If AuditId IsNot Nothing Then
                            .AuditId = (QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8))
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        ' The audit date and time go through numeric conversions rather than
                        ' padding, so they have no Nothing branch. An unset Date or a zero time is
                        ' converted as it stands.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)

                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)

                        ' Desc is the widest text field in this record at 60 characters. A
                        ' 75-character description is passed on unshortened, as with ClassId.
                        If Desc IsNot Nothing Then
                            .Desc = (QSSHPNET.VBStrToHPStr(Desc.PadRight(60), 60))
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If

                        ' In this layout Abbr has the same eight-character width as AuditId.
                        If Abbr IsNot Nothing Then
                            .Abbr = (QSSHPNET.VBStrToHPStr(Abbr.PadRight(8), 8))
                        Else
                            .Abbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        ' Like AuditTime, Priority is handed to the numeric conversion without a
                        ' Nothing test, so VarToHPUnsignedNum encodes its value as it stands.
                        .Priority = QSSHPNET.VarToHPUnsignedNum(Priority, 4, 0)

                        ' PadRight(1) turns an empty EnabledFlag into one space, so an empty flag
                        ' and a Nothing flag are written the same.
                        If EnabledFlag IsNot Nothing Then
                            .EnabledFlag = (QSSHPNET.VBStrToHPStr(EnabledFlag.PadRight(1), 1))
                        Else
                            .EnabledFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' AccessFlag follows the same one-character rule as EnabledFlag.
                        If AccessFlag IsNot Nothing Then
                            .AccessFlag = (QSSHPNET.VBStrToHPStr(AccessFlag.PadRight(1), 1))
                        Else
                            .AccessFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' Pic is 18 characters wide in both layouts.
                        If Pic IsNot Nothing Then
                            .Pic = (QSSHPNET.VBStrToHPStr(Pic.PadRight(18), 18))
                        Else
                            .Pic = QSSHPNET.VBStrToHPStr(Space(18), 18)
                        End If

                        ' A Nothing SecYr or SecYrFlag array, or one shorter than six elements,
                        ' throws here and ends in the message box and ApplicationException below.
                        If SecYr(0) IsNot Nothing Then
                            ' The array slots are zero-based while the buffer fields are numbered
                            ' from 1, so SecYr(0) fills SecYr_1 and SecYr(5) fills SecYr_6. Only
                            ' the first six slots are read, and any later elements are ignored.
                            .SecYr_1 = (QSSHPNET.VBStrToHPStr(SecYr(0).PadRight(4), 4))
                        Else
                            .SecYr_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' Each year slot is four characters wide, so a two-character value such as
                        ' "AB" is written as "AB" followed by two spaces.
                        If SecYr(1) IsNot Nothing Then
                            .SecYr_2 = (QSSHPNET.VBStrToHPStr(SecYr(1).PadRight(4), 4))
                        Else
                            .SecYr_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If SecYr(2) IsNot Nothing Then
                            .SecYr_3 = (QSSHPNET.VBStrToHPStr(SecYr(2).PadRight(4), 4))
                        Else
                            .SecYr_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If SecYr(3) IsNot Nothing Then
                            .SecYr_4 = (QSSHPNET.VBStrToHPStr(SecYr(3).PadRight(4), 4))
                        Else
                            .SecYr_4 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If SecYr(4) IsNot Nothing Then
                            .SecYr_5 = (QSSHPNET.VBStrToHPStr(SecYr(4).PadRight(4), 4))
                        Else
                            .SecYr_5 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If SecYr(5) IsNot Nothing Then
                            .SecYr_6 = (QSSHPNET.VBStrToHPStr(SecYr(5).PadRight(4), 4))
                        Else
                            .SecYr_6 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' Each flag is one character wide, and a Nothing flag becomes a single
                        ' space.
                        If SecYrFlag(0) IsNot Nothing Then
                            ' SecYrFlag(0) fills SecYrFlag_1, with the same offset by one as the
                            ' year slots.
                            .SecYrFlag_1 = (QSSHPNET.VBStrToHPStr(SecYrFlag(0).PadRight(1), 1))
                        Else
                            .SecYrFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If SecYrFlag(1) IsNot Nothing Then
                            .SecYrFlag_2 = (QSSHPNET.VBStrToHPStr(SecYrFlag(1).PadRight(1), 1))
                        Else
                            .SecYrFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If SecYrFlag(2) IsNot Nothing Then
                            .SecYrFlag_3 = (QSSHPNET.VBStrToHPStr(SecYrFlag(2).PadRight(1), 1))
                        Else
                            .SecYrFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If SecYrFlag(3) IsNot Nothing Then
                            .SecYrFlag_4 = (QSSHPNET.VBStrToHPStr(SecYrFlag(3).PadRight(1), 1))
                        Else
                            .SecYrFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If SecYrFlag(4) IsNot Nothing Then
                            .SecYrFlag_5 = (QSSHPNET.VBStrToHPStr(SecYrFlag(4).PadRight(1), 1))
                        Else
                            .SecYrFlag_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If SecYrFlag(5) IsNot Nothing Then
                            .SecYrFlag_6 = (QSSHPNET.VBStrToHPStr(SecYrFlag(5).PadRight(1), 1))
                        Else
                            .SecYrFlag_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' The text is read back from the shared buffer filled above.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' The message box is shown before the throw and waits for the user. The new
                    ' ApplicationException carries only the message text, not the original
                    ' exception as InnerException.
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>M_CLASS.  message>" &
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>M_CLASS.  message>" &
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else 'default to HP
                ' The HP branch has its own Try, and its Catch uses the same text as the QDBI
                ' Catch, so the message does not say which layout was being built.
                Try
                    ' Field for field this mirrors the QDBI branch. Only the AuditId width and the
                    ' numeric conversions differ, so keep both branches in step when the record
                    ' changes.
                    With sHPInt
                        ' The HP text fields total 30 + 4 + 60 + 8 + 1 + 1 + 18 + 6 × 4 + 6 × 1 =
                        ' 152 characters. That is four fewer than QDBI because of the shorter
                        ' AuditId.
                        If ClassId IsNot Nothing Then
                            .ClassId = (QSSHPNET.VBStrToHPStr(ClassId.PadRight(30), 30))
                        Else
                            .ClassId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If

                        ' The HP layout holds a 4-character AuditId, against 8 in the QDBI layout.
                        ' Longer ids are passed on at full length by PadRight.
                        If AuditId IsNot Nothing Then
                            .AuditId = (QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4))
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' HP stores the audit date, audit time and priority through the COMP
                        ' conversions, where QDBI uses the unsigned numeric ones. The 8, 0 and 4,
                        ' 0 arguments are the same in both layouts.
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)

                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)

                        If Desc IsNot Nothing Then
                            .Desc = (QSSHPNET.VBStrToHPStr(Desc.PadRight(60), 60))
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If

                        If Abbr IsNot Nothing Then
                            .Abbr = (QSSHPNET.VBStrToHPStr(Abbr.PadRight(8), 8))
                        Else
                            .Abbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        ' Priority goes through VarToCOMP here as well, so this record encodes all
                        ' three numeric fields the same way.
                        .Priority = QSSHPNET.VarToCOMP(Priority, 4, 0)

                        ' An empty or Nothing EnabledFlag becomes a single space, as in the QDBI
                        ' branch.
                        If EnabledFlag IsNot Nothing Then
                            .EnabledFlag = (QSSHPNET.VBStrToHPStr(EnabledFlag.PadRight(1), 1))
                        Else
                            .EnabledFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If AccessFlag IsNot Nothing Then
                            .AccessFlag = (QSSHPNET.VBStrToHPStr(AccessFlag.PadRight(1), 1))
                        Else
                            .AccessFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If Pic IsNot Nothing Then
                            .Pic = (QSSHPNET.VBStrToHPStr(Pic.PadRight(18), 18))
                        Else
                            .Pic = QSSHPNET.VBStrToHPStr(Space(18), 18)
                        End If

                        ' A SecYr array that is Nothing or has fewer than six elements fails here
                        ' too, and the Catch at the end of this branch reports it.
                        If SecYr(0) IsNot Nothing Then
                            .SecYr_1 = (QSSHPNET.VBStrToHPStr(SecYr(0).PadRight(4), 4))
                        Else
                            .SecYr_1 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If SecYr(1) IsNot Nothing Then
                            .SecYr_2 = (QSSHPNET.VBStrToHPStr(SecYr(1).PadRight(4), 4))
                        Else
                            .SecYr_2 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If SecYr(2) IsNot Nothing Then
                            .SecYr_3 = (QSSHPNET.VBStrToHPStr(SecYr(2).PadRight(4), 4))
                        Else
                            .SecYr_3 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If SecYr(3) IsNot Nothing Then
                            .SecYr_4 = (QSSHPNET.VBStrToHPStr(SecYr(3).PadRight(4), 4))
                        Else
                            .SecYr_4 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If SecYr(4) IsNot Nothing Then
                            .SecYr_5 = (QSSHPNET.VBStrToHPStr(SecYr(4).PadRight(4), 4))
                        Else
                            .SecYr_5 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If SecYr(5) IsNot Nothing Then
                            .SecYr_6 = (QSSHPNET.VBStrToHPStr(SecYr(5).PadRight(4), 4))
                        Else
                            .SecYr_6 = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' SecYrFlag is read only after all six SecYr slots succeed, so a short
                        ' SecYrFlag array fails after the year fields are already set in the
                        ' buffer.
                        If SecYrFlag(0) IsNot Nothing Then
                            .SecYrFlag_1 = (QSSHPNET.VBStrToHPStr(SecYrFlag(0).PadRight(1), 1))
                        Else
                            .SecYrFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If SecYrFlag(1) IsNot Nothing Then
                            .SecYrFlag_2 = (QSSHPNET.VBStrToHPStr(SecYrFlag(1).PadRight(1), 1))
                        Else
                            .SecYrFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If SecYrFlag(2) IsNot Nothing Then
                            .SecYrFlag_3 = (QSSHPNET.VBStrToHPStr(SecYrFlag(2).PadRight(1), 1))
                        Else
                            .SecYrFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If SecYrFlag(3) IsNot Nothing Then
                            .SecYrFlag_4 = (QSSHPNET.VBStrToHPStr(SecYrFlag(3).PadRight(1), 1))
                        Else
                            .SecYrFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If SecYrFlag(4) IsNot Nothing Then
                            .SecYrFlag_5 = (QSSHPNET.VBStrToHPStr(SecYrFlag(4).PadRight(1), 1))
                        Else
                            .SecYrFlag_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        If SecYrFlag(5) IsNot Nothing Then
                            .SecYrFlag_6 = (QSSHPNET.VBStrToHPStr(SecYrFlag(5).PadRight(1), 1))
                        Else
                            .SecYrFlag_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        ' The record text comes from sHPInt.AsString, so the field order in the
                        ' output is set by that structure and not by the order of the assignments
                        ' above.
                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    ' The user must dismiss this box before the exception below reaches the
                    ' caller, so a failing call waits on user input.
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>M_CLASS.  message>" &
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The stack trace is copied into the message text. A caller catching this
                    ' receives an ApplicationException whatever the original error type was.
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>M_CLASS.  message>" &
                        ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
End Class
