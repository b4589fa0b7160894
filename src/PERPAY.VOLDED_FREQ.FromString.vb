Option Strict Off
Option Explicit On

Imports QSSNBase = LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY

    Partial Structure VOLDED_FREQ
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Decodes one record string into a new VOLDED_FREQ. The format name picks one of two
        ''' record layouts. The raw string is first parsed into that layout's helper value (sQDBIInt
        ''' or sHPInt). Each field of that helper is then turned from a Char array into a String and
        ''' passed through the QSSNBase converters into the matching member of the result. Text
        ''' members, the 52 period flags and the audit stamp are handled in the same order in both
        ''' branches, and any failure shows a message box and then surfaces as an
        ''' ApplicationException.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As VOLDED_FREQ
            ' The Try wraps the layout parse as well as every conversion, so an error in the raw
            ' string, in a converter or in the run-time narrowing of a converted value all reach
            ' the same Catch.
            Try
                ' The result is built in a new value and returned, so FromString leaves Me
                ' unchanged. StringToObject therefore hands back a separate value, boxed as
                ' IMasterfileRetriever.
                Dim ReturnThis As New VOLDED_FREQ
                ' The format name is upper-cased and trimmed, so "qdbi " also selects the QDBI
                ' layout. Any other value goes to the HP layout, including an empty string or
                ' Nothing, which VB compares as equal to "".
                Select Case Trim(UCase(DataFormatString))
                    ' Only the exact text QDBI, after trimming and upper-casing, reaches this
                    ' branch; a value such as "Q DBI" or "QDBI2" falls through to Case Else and is
                    ' read with the HP layout.
                    Case "QDBI"
                        ' The layout's own FromString splits the raw string into per-field Char
                        ' arrays. The helper is assigned before any field is read, so every read
                        ' below sees this record's data and not a previous call's.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' ReturnThis is a local variable, so the assignments inside With change it
                        ' in place even though VOLDED_FREQ is a structure.
                        With ReturnThis
                            ' Each field goes from Char array to String through New String and
                            ' then through HPStrToVBStr. A Char array that is Nothing gives an
                            ' empty String here rather than an error, so the converter receives ""
                            ' for it.
                            .Freq = QSSNBase.HPStrToVBStr(New String(sQDBIInt.Freq))
                            .Name = QSSNBase.HPStrToVBStr(New String(sQDBIInt.Name))
                            .Abbr = QSSNBase.HPStrToVBStr(New String(sQDBIInt.Abbr))
                            .PayCycle = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PayCycle))
                            ' The text members are independent of one another, so their order here
                            ' could change. Keeping it the same as in the HP branch makes the two
                            ' branches easy to compare line by line.
                            .Flag2 = QSSNBase.HPStrToVBStr(New String(sQDBIInt.Flag2))
                            .Flag3 = QSSNBase.HPStrToVBStr(New String(sQDBIInt.Flag3))
                            ' The PeriodFlags array must be allocated before the first indexed
                            ' assignment below, or that assignment would fail on a Nothing array.
                            .Flag4 = QSSNBase.HPStrToVBStr(New String(sQDBIInt.Flag4))


                            ' A fresh 52-slot array is allocated on each decode, so a result never
                            ' shares its array with an earlier value.
                            .PeriodFlags = New String(51) {}
                            ' Layout fields are numbered from 1 and the array from 0, so
                            ' PeriodFlags_n lands at index n - 1. For example, PeriodFlags_52 goes
                            ' to index 51.
                            .PeriodFlags(0) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_1))
                            ' Each pairing of layout field and array slot is written out by hand.
                            ' When editing, keep every suffix exactly one above its index, because
                            ' a mismatch still compiles and puts a flag into the wrong period.
                            .PeriodFlags(1) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_2))
                            .PeriodFlags(2) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_3))
                            .PeriodFlags(3) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_4))
                            .PeriodFlags(4) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_5))
                            .PeriodFlags(5) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_6))
                            .PeriodFlags(6) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_7))
                            .PeriodFlags(7) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_8))
                            .PeriodFlags(8) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_9))
                            .PeriodFlags(9) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_10))
                            .PeriodFlags(10) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_11))
                            .PeriodFlags(11) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_12))
                            .PeriodFlags(12) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_13))
                            .PeriodFlags(13) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_14))
                            .PeriodFlags(14) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_15))
                            .PeriodFlags(15) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_16))
                            .PeriodFlags(16) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_17))
                            .PeriodFlags(17) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_18))
                            .PeriodFlags(18) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_19))
                            .PeriodFlags(19) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_20))
                            .PeriodFlags(20) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_21))
                            .PeriodFlags(21) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_22))
                            .PeriodFlags(22) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_23))
                            .PeriodFlags(23) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_24))
                            .PeriodFlags(24) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_25))
                            .PeriodFlags(25) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_26))
                            .PeriodFlags(26) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_27))
                            .PeriodFlags(27) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_28))
                            .PeriodFlags(28) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_29))
                            .PeriodFlags(29) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_30))
                            .PeriodFlags(30) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_31))
                            .PeriodFlags(31) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_32))
                            .PeriodFlags(32) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_33))
                            .PeriodFlags(33) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_34))
                            .PeriodFlags(34) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_35))
                            .PeriodFlags(35) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_36))
                            .PeriodFlags(36) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_37))
                            .PeriodFlags(37) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_38))
                            .PeriodFlags(38) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_39))
                            .PeriodFlags(39) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_40))
                            .PeriodFlags(40) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_41))
                            .PeriodFlags(41) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_42))
                            .PeriodFlags(42) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_43))
                            .PeriodFlags(43) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_44))
                            .PeriodFlags(44) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_45))
                            .PeriodFlags(45) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_46))
                            .PeriodFlags(46) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_47))
                            .PeriodFlags(47) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_48))
                            .PeriodFlags(48) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_49))
                            .PeriodFlags(49) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_50))
                            .PeriodFlags(50) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_51))
                            ' Index 51 is the array's upper bound, so this is the last slot that
                            ' exists. A record with more period fields would also need the New
                            ' String(51) {} bound raised.
                            .PeriodFlags(51) = QSSNBase.HPStrToVBStr(New String(sQDBIInt.PeriodFlags_52))

                            ' Unused is decoded like any text field, so its contents are carried
                            ' in the returned value rather than dropped.
                            .Unused = QSSNBase.HPStrToVBStr(New String(sQDBIInt.Unused))
                            ' AuditId is text like the members above, unlike the date and time
                            ' that follow it.
                            .AuditId = QSSNBase.HPStrToVBStr(New String(sQDBIInt.AuditId))
                            ' The audit stamp is the only part decoded differently per layout. The
                            ' QDBI layout uses the HP unsigned number converters and the HP layout
                            ' uses the COMP converters, while text fields go through HPStrToVBStr
                            ' in both.
                            .AuditDate = QSSNBase.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                            ' With Option Strict Off, any narrowing of the converted value to
                            ' Integer happens at run time. A value that does not fit raises inside
                            ' the Try and is reported like any other decode error.
                            .AuditTime = QSSNBase.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                        End With
                    Case Else
                        ' Every format name other than QDBI, after trimming and upper-casing,
                        ' decodes through this layout.
                        sHPInt = sHPInt.FromString(str)
                        ' This block mirrors the QDBI block member for member; only the source
                        ' helper and the two audit converters differ.
                        With ReturnThis
                            ' Text members here use the same HPStrToVBStr converter as the QDBI
                            ' branch, so identical text field contents decode to the same value
                            ' under either format name.
                            .Freq = QSSNBase.HPStrToVBStr(New String(sHPInt.Freq))
                            .Name = QSSNBase.HPStrToVBStr(New String(sHPInt.Name))
                            .Abbr = QSSNBase.HPStrToVBStr(New String(sHPInt.Abbr))
                            .PayCycle = QSSNBase.HPStrToVBStr(New String(sHPInt.PayCycle))
                            .Flag2 = QSSNBase.HPStrToVBStr(New String(sHPInt.Flag2))
                            .Flag3 = QSSNBase.HPStrToVBStr(New String(sHPInt.Flag3))
                            .Flag4 = QSSNBase.HPStrToVBStr(New String(sHPInt.Flag4))


                            ' In VB, New String(51) {} sets the upper bound to 51 and so gives 52
                            ' elements, one for each of PeriodFlags_1 through PeriodFlags_52
                            ' below.
                            .PeriodFlags = New String(51) {}
                            ' Each slot is set exactly once. A slot left out would stay Nothing
                            ' rather than an empty String, because a new String array starts with
                            ' every element Nothing.
                            .PeriodFlags(0) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_1))
                            .PeriodFlags(1) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_2))
                            .PeriodFlags(2) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_3))
                            .PeriodFlags(3) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_4))
                            .PeriodFlags(4) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_5))
                            .PeriodFlags(5) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_6))
                            .PeriodFlags(6) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_7))
                            .PeriodFlags(7) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_8))
                            .PeriodFlags(8) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_9))
                            .PeriodFlags(9) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_10))
                            .PeriodFlags(10) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_11))
                            .PeriodFlags(11) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_12))
                            .PeriodFlags(12) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_13))
                            .PeriodFlags(13) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_14))
                            .PeriodFlags(14) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_15))
                            .PeriodFlags(15) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_16))
                            .PeriodFlags(16) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_17))
                            .PeriodFlags(17) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_18))
                            .PeriodFlags(18) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_19))
                            .PeriodFlags(19) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_20))
                            .PeriodFlags(20) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_21))
                            .PeriodFlags(21) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_22))
                            .PeriodFlags(22) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_23))
                            .PeriodFlags(23) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_24))
                            .PeriodFlags(24) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_25))
                            .PeriodFlags(25) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_26))
                            .PeriodFlags(26) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_27))
                            .PeriodFlags(27) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_28))
                            .PeriodFlags(28) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_29))
                            .PeriodFlags(29) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_30))
                            .PeriodFlags(30) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_31))
                            .PeriodFlags(31) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_32))
                            .PeriodFlags(32) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_33))
                            .PeriodFlags(33) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_34))
                            .PeriodFlags(34) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_35))
                            .PeriodFlags(35) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_36))
                            .PeriodFlags(36) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_37))
                            .PeriodFlags(37) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_38))
                            .PeriodFlags(38) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_39))
                            .PeriodFlags(39) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_40))
                            .PeriodFlags(40) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_41))
                            .PeriodFlags(41) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_42))
                            .PeriodFlags(42) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_43))
                            .PeriodFlags(43) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_44))
                            .PeriodFlags(44) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_45))
                            .PeriodFlags(45) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_46))
                            .PeriodFlags(46) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_47))
                            .PeriodFlags(47) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_48))
                            .PeriodFlags(48) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_49))
                            .PeriodFlags(49) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_50))
                            .PeriodFlags(50) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_51))
                            ' This assigns the final slot, so after this line every index from 0
                            ' to 51 has been written in this branch, just as in the QDBI branch.
                            .PeriodFlags(51) = QSSNBase.HPStrToVBStr(New String(sHPInt.PeriodFlags_52))

                            ' Unused goes through HPStrToVBStr here too, matching the QDBI branch.
                            .Unused = QSSNBase.HPStrToVBStr(New String(sHPInt.Unused))
                            ' AuditId is still text in this layout; only the date and time below
                            ' switch converters.
                            .AuditId = QSSNBase.HPStrToVBStr(New String(sHPInt.AuditId))
                            ' These are the same audit fields as in the QDBI branch, read with the
                            ' COMP converters instead. Keep the two branches in step field for
                            ' field when the record changes.
                            .AuditDate = QSSNBase.COMPToVBDate(New String(sHPInt.AuditDate))
                            ' The second argument 0 is passed the same way as to
                            ' HPUnsignedNumToVar in the QDBI branch. The result is converted to
                            ' AuditTime's type at run time under Option Strict Off.
                            .AuditTime = QSSNBase.COMPToVar(New String(sHPInt.AuditTime), 0)
                        End With
                End Select
                ' ReturnThis is returned only after its branch has finished every assignment. If
                ' any conversion throws, control jumps to the Catch and the partly filled value is
                ' discarded.
                Return ReturnThis
            Catch ex As Exception
                ' MsgBox is modal, so the rethrow below waits until the box is dismissed.
                Call MsgBox("Error in Public FromString.  Class>PERPAY and structure>VOLDED_FREQ." & _
                    "  message>" & ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                ' Callers get an ApplicationException whose message embeds the original message
                ' and stack trace as text. The original exception is not attached as
                ' InnerException, so its type is visible only in that text.
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>VOLDED_FREQ." & _
                            "  message>" & ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' ObjectToString formats the instance it is called on, through AsString with the same
        ''' format name. The obj argument is not read, so passing a different record here does not
        ''' change the output.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' The format name is passed through unchanged; any trimming or case handling of it is
            ' left to AsString.
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' StringToObject is the interface entry point for reading and adds no handling of its own.
        ''' A bad record therefore reaches the caller as the ApplicationException thrown by
        ''' FromString, after the message box has been closed.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Me's Freq, PeriodFlags and other decoded members are not set from str; only the
            ' returned value holds the decoded record.
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure
End Class
