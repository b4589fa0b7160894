' Converts one name-history record of a code master between its in-memory .NET fields and a
' fixed-width record string, in one of two layouts chosen by a format name. AsString pads each
' string field and fills absent ones with spaces. It converts the dates and the audit time, then
' hands everything to the sQDBIInt or sHPInt buffer, which builds the string. FromString runs the
' reverse path: it parses through the same buffer and converts each field back into a fresh
' structure. Both methods overwrite the buffer they use, so it holds the last record processed,
' and ObjectToString and StringToObject only forward to these two methods for callers that hold
' the interface.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    Partial Public Structure CODE_MSTR_NAME_HIST
        Implements TELTANORNetBase.IMasterfileRetriever

#Region " IMasterfileRetriever Support"

        ''' <summary>
        ''' Builds the record string from this instance's fields. The format name is compared after
        ''' trimming and upper-casing, so "qdbi" and " QDBI " both pick the QDBI layout, while any
        ''' other value falls to the HP layout. The two layouts do not share widths: the division
        ''' number is 3 characters in QDBI and 2 in HP. Each of the nine extra flags is 1 character
        ''' in QDBI and 9 in HP, and the audit id is 8 in QDBI and 4 in HP.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            Dim Temp As String

            Temp = Trim(UCase$(DataFormatString))
            If Temp = "QDBI" Then

                Try

                    With sQDBIInt
                        ' The division number goes through InflateString rather than VBStrToHPStr,
                        ' with a "0" fill argument and width 3, and FromString reverses it with
                        ' DeflateString. A Nothing value is replaced by three spaces before the
                        ' same call, so the call receives a value of the field width either way.
                        If CmnhDiNo IsNot Nothing Then .CmnhDiNo = QSSHPNET.InflateString(CmnhDiNo.PadRight(3), 3, "0", False)
                        If CmnhDiNo Is Nothing Then .CmnhDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)

                        ' Each string field follows the same pattern: a set value is right-padded
                        ' with spaces to the field width, and a Nothing value becomes that many
                        ' spaces. For example, a code type of "AB" reaches VBStrToHPStr as "AB"
                        ' plus two spaces. PadRight never shortens, so a value longer than the
                        ' width reaches the converter at its full length.
                        If CmnhCodeType IsNot Nothing Then .CmnhCodeType = QSSHPNET.VBStrToHPStr(CmnhCodeType.PadRight(4), 4)
                        If CmnhCodeType Is Nothing Then .CmnhCodeType = QSSHPNET.VBStrToHPStr(Space(4), 4)

                        If CmnhCodeValue IsNot Nothing Then .CmnhCodeValue = QSSHPNET.VBStrToHPStr(CmnhCodeValue.PadRight(16), 16)
                        If CmnhCodeValue Is Nothing Then .CmnhCodeValue = QSSHPNET.VBStrToHPStr(Space(16), 16)

                        ' A 60-character field: a name of "Payroll" (7 characters) is passed as
                        ' "Payroll" followed by 53 spaces.
                        If CmnhName IsNot Nothing Then .CmnhName = QSSHPNET.VBStrToHPStr(CmnhName.PadRight(60), 60)
                        If CmnhName Is Nothing Then .CmnhName = QSSHPNET.VBStrToHPStr(Space(60), 60)

                        If CmnhAbbr IsNot Nothing Then .CmnhAbbr = QSSHPNET.VBStrToHPStr(CmnhAbbr.PadRight(16), 16)
                        If CmnhAbbr Is Nothing Then .CmnhAbbr = QSSHPNET.VBStrToHPStr(Space(16), 16)

                        ' Dates are not padded; in the QDBI layout they go through
                        ' VBDateToHPUnsignedNum, whereas the HP branch uses VBDateToCOMP for the
                        ' same fields.
                        .CmnhDateStart = QSSHPNET.VBDateToHPUnsignedNum(CmnhDateStart)
                        .CmnhDateEnd = QSSHPNET.VBDateToHPUnsignedNum(CmnhDateEnd)

                        ' The active flag is 1 character in both layouts; the nine flags after it
                        ' are 1 character here but 9 in the HP branch.
                        If CmnhActiveFlag IsNot Nothing Then .CmnhActiveFlag = QSSHPNET.VBStrToHPStr(CmnhActiveFlag.PadRight(1), 1)
                        If CmnhActiveFlag Is Nothing Then .CmnhActiveFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)

                        If CmnhFlag02 IsNot Nothing Then .CmnhFlag02 = QSSHPNET.VBStrToHPStr(CmnhFlag02.PadRight(1), 1)
                        If CmnhFlag02 Is Nothing Then .CmnhFlag02 = QSSHPNET.VBStrToHPStr(Space(1), 1)

                        If CmnhFlag03 IsNot Nothing Then .CmnhFlag03 = QSSHPNET.VBStrToHPStr(CmnhFlag03.PadRight(1), 1)
                        If CmnhFlag03 Is Nothing Then .CmnhFlag03 = QSSHPNET.VBStrToHPStr(Space(1), 1)

                        If CmnhFlag04 IsNot Nothing Then .CmnhFlag04 = QSSHPNET.VBStrToHPStr(CmnhFlag04.PadRight(1), 1)
                        If CmnhFlag04 Is Nothing Then .CmnhFlag04 = QSSHPNET.VBStrToHPStr(Space(1), 1)

                        If CmnhFlag05 IsNot Nothing Then .CmnhFlag05 = QSSHPNET.VBStrToHPStr(CmnhFlag05.PadRight(1), 1)
                        If CmnhFlag05 Is Nothing Then .CmnhFlag05 = QSSHPNET.VBStrToHPStr(Space(1), 1)

                        If CmnhFlag06 IsNot Nothing Then .CmnhFlag06 = QSSHPNET.VBStrToHPStr(CmnhFlag06.PadRight(1), 1)
                        If CmnhFlag06 Is Nothing Then .CmnhFlag06 = QSSHPNET.VBStrToHPStr(Space(1), 1)

                        If CmnhFlag07 IsNot Nothing Then .CmnhFlag07 = QSSHPNET.VBStrToHPStr(CmnhFlag07.PadRight(1), 1)
                        If CmnhFlag07 Is Nothing Then .CmnhFlag07 = QSSHPNET.VBStrToHPStr(Space(1), 1)

                        If CmnhFlag08 IsNot Nothing Then .CmnhFlag08 = QSSHPNET.VBStrToHPStr(CmnhFlag08.PadRight(1), 1)
                        If CmnhFlag08 Is Nothing Then .CmnhFlag08 = QSSHPNET.VBStrToHPStr(Space(1), 1)

                        If CmnhFlag09 IsNot Nothing Then .CmnhFlag09 = QSSHPNET.VBStrToHPStr(CmnhFlag09.PadRight(1), 1)
                        If CmnhFlag09 Is Nothing Then .CmnhFlag09 = QSSHPNET.VBStrToHPStr(Space(1), 1)

                        If CmnhFlag10 IsNot Nothing Then .CmnhFlag10 = QSSHPNET.VBStrToHPStr(CmnhFlag10.PadRight(1), 1)
                        If CmnhFlag10 Is Nothing Then .CmnhFlag10 = QSSHPNET.VBStrToHPStr(Space(1), 1)

                        ' The audit id is 8 characters wide here, against 4 in the HP branch.
                        If CmnhAuditId IsNot Nothing Then .CmnhAuditId = QSSHPNET.VBStrToHPStr(CmnhAuditId.PadRight(8), 8)
                        If CmnhAuditId Is Nothing Then .CmnhAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)

                        .CmnhAuditDate = QSSHPNET.VBDateToHPUnsignedNum(CmnhAuditDate)
                        ' The audit time uses the Var conversion, not the date conversion, with
                        ' the arguments 8 and 0; FromString reads it back with HPUnsignedNumToVar
                        ' and 0.
                        .CmnhAuditTime = QSSHPNET.VarToHPUnsignedNum(CmnhAuditTime, 8, 0)
                    End With

                    'Use AsString defined in the structure
                    Return sQDBIInt.AsString

                Catch ex As Exception

                    ' On any failure in the conversions, the error text is first shown in a modal
                    ' message box that waits for the user; it includes the original message and
                    ' stack trace. The same text is then thrown as an ApplicationException, and
                    ' the original exception is not attached as its inner exception, so callers
                    ' get its details only as text.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            Else
                Try

                    ' The HP branch fills sHPInt with the same fields in the same order, using
                    ' plain VBStrToHPStr for every string field and the COMP conversions for dates
                    ' and the audit time.
                    With sHPInt
                        ' Here the division number is 2 characters, padded with spaces rather than
                        ' inflated, and FromString reads it back with HPStrToVBStr.
                        If CmnhDiNo IsNot Nothing Then .CmnhDiNo = QSSHPNET.VBStrToHPStr(CmnhDiNo.PadRight(2), 2)
                        If CmnhDiNo Is Nothing Then .CmnhDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)

                        If CmnhCodeType IsNot Nothing Then .CmnhCodeType = QSSHPNET.VBStrToHPStr(CmnhCodeType.PadRight(4), 4)
                        If CmnhCodeType Is Nothing Then .CmnhCodeType = QSSHPNET.VBStrToHPStr(Space(4), 4)

                        If CmnhCodeValue IsNot Nothing Then .CmnhCodeValue = QSSHPNET.VBStrToHPStr(CmnhCodeValue.PadRight(16), 16)
                        If CmnhCodeValue Is Nothing Then .CmnhCodeValue = QSSHPNET.VBStrToHPStr(Space(16), 16)

                        If CmnhName IsNot Nothing Then .CmnhName = QSSHPNET.VBStrToHPStr(CmnhName.PadRight(60), 60)
                        If CmnhName Is Nothing Then .CmnhName = QSSHPNET.VBStrToHPStr(Space(60), 60)

                        If CmnhAbbr IsNot Nothing Then .CmnhAbbr = QSSHPNET.VBStrToHPStr(CmnhAbbr.PadRight(16), 16)
                        If CmnhAbbr Is Nothing Then .CmnhAbbr = QSSHPNET.VBStrToHPStr(Space(16), 16)

                        .CmnhDateStart = QSSHPNET.VBDateToCOMP(CmnhDateStart)
                        .CmnhDateEnd = QSSHPNET.VBDateToCOMP(CmnhDateEnd)

                        If CmnhActiveFlag IsNot Nothing Then .CmnhActiveFlag = QSSHPNET.VBStrToHPStr(CmnhActiveFlag.PadRight(1), 1)
                        If CmnhActiveFlag Is Nothing Then .CmnhActiveFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)

                        ' Flags 02 through 10 are 9 characters wide in this layout: a flag of "Y"
                        ' is passed as "Y" plus eight spaces, where the QDBI branch would pass
                        ' just "Y".
                        If CmnhFlag02 IsNot Nothing Then .CmnhFlag02 = QSSHPNET.VBStrToHPStr(CmnhFlag02.PadRight(9), 9)
                        If CmnhFlag02 Is Nothing Then .CmnhFlag02 = QSSHPNET.VBStrToHPStr(Space(9), 9)

                        If CmnhFlag03 IsNot Nothing Then .CmnhFlag03 = QSSHPNET.VBStrToHPStr(CmnhFlag03.PadRight(9), 9)
                        If CmnhFlag03 Is Nothing Then .CmnhFlag03 = QSSHPNET.VBStrToHPStr(Space(9), 9)

                        If CmnhFlag04 IsNot Nothing Then .CmnhFlag04 = QSSHPNET.VBStrToHPStr(CmnhFlag04.PadRight(9), 9)
                        If CmnhFlag04 Is Nothing Then .CmnhFlag04 = QSSHPNET.VBStrToHPStr(Space(9), 9)

                        If CmnhFlag05 IsNot Nothing Then .CmnhFlag05 = QSSHPNET.VBStrToHPStr(CmnhFlag05.PadRight(9), 9)
                        If CmnhFlag05 Is Nothing Then .CmnhFlag05 = QSSHPNET.VBStrToHPStr(Space(9), 9)

                        If CmnhFlag06 IsNot Nothing Then .CmnhFlag06 = QSSHPNET.VBStrToHPStr(CmnhFlag06.PadRight(9), 9)
                        If CmnhFlag06 Is Nothing Then .CmnhFlag06 = QSSHPNET.VBStrToHPStr(Space(9), 9)

                        If CmnhFlag07 IsNot Nothing Then .CmnhFlag07 = QSSHPNET.VBStrToHPStr(CmnhFlag07.PadRight(9), 9)
                        If CmnhFlag07 Is Nothing Then .CmnhFlag07 = QSSHPNET.VBStrToHPStr(Space(9), 9)

                        If CmnhFlag08 IsNot Nothing Then .CmnhFlag08 = QSSHPNET.VBStrToHPStr(CmnhFlag08.PadRight(9), 9)
                        If CmnhFlag08 Is Nothing Then .CmnhFlag08 = QSSHPNET.VBStrToHPStr(Space(9), 9)

                        If CmnhFlag09 IsNot Nothing Then .CmnhFlag09 = QSSHPNET.VBStrToHPStr(CmnhFlag09.PadRight(9), 9)
                        If CmnhFlag09 Is Nothing Then .CmnhFlag09 = QSSHPNET.VBStrToHPStr(Space(9), 9)

                        If CmnhFlag10 IsNot Nothing Then .CmnhFlag10 = QSSHPNET.VBStrToHPStr(CmnhFlag10.PadRight(9), 9)
                        If CmnhFlag10 Is Nothing Then .CmnhFlag10 = QSSHPNET.VBStrToHPStr(Space(9), 9)

                        If CmnhAuditId IsNot Nothing Then .CmnhAuditId = QSSHPNET.VBStrToHPStr(CmnhAuditId.PadRight(4), 4)
                        If CmnhAuditId Is Nothing Then .CmnhAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)

                        .CmnhAuditDate = QSSHPNET.VBDateToCOMP(CmnhAuditDate)
                        ' VarToCOMP takes the same 8 and 0 arguments as VarToHPUnsignedNum in the
                        ' QDBI branch.
                        .CmnhAuditTime = QSSHPNET.VarToCOMP(CmnhAuditTime, 8, 0)
                    End With

                    'Use AsString defined in the structure
                    Return sHPInt.AsString

                Catch ex As Exception

                    ' Same reporting as in the QDBI branch: a blocking message box followed by an
                    ' ApplicationException with the identical text.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End If

        End Function

        ''' <summary>
        ''' Parses a record string in the named layout and returns a new structure holding the
        ''' converted fields. The fields of this instance are not read; only the sQDBIInt or sHPInt
        ''' buffer changes, by parsing str into it. The format name is matched exactly as in
        ''' AsString, and the widths differ, so a string written under one format name must be read
        ''' with a name that selects the same layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As CODE_MSTR_NAME_HIST

            Try

                Dim Temp As String
                ' Rtn is a fresh value, so nothing from this instance is carried into the result.
                Dim Rtn As New PERPAY.CODE_MSTR_NAME_HIST

                Temp = Trim(UCase$(DataFormatString))
                If Temp = "QDBI" Then

                    ' The buffer's own FromString splits str into its fixed-width fields; the
                    ' result is assigned back to sQDBIInt, which the With block below then reads.
                    sQDBIInt = sQDBIInt.FromString(str)

                    With sQDBIInt
                        ' New String turns each fixed-width field back into a String before
                        ' conversion. The division number goes through DeflateString with width 2,
                        ' "0" and True, the reverse direction of the 3-wide InflateString call in
                        ' AsString.
                        Rtn.CmnhDiNo = QSSHPNET.DeflateString(New String(.CmnhDiNo), 2, "0", True)
                        Rtn.CmnhCodeType = QSSHPNET.HPStrToVBStr(New String(.CmnhCodeType))
                        Rtn.CmnhCodeValue = QSSHPNET.HPStrToVBStr(New String(.CmnhCodeValue))
                        Rtn.CmnhName = QSSHPNET.HPStrToVBStr(New String(.CmnhName))
                        Rtn.CmnhAbbr = QSSHPNET.HPStrToVBStr(New String(.CmnhAbbr))
                        ' Dates are read with HPUnsignedNumToVBDate, pairing with
                        ' VBDateToHPUnsignedNum on write.
                        Rtn.CmnhDateStart = QSSHPNET.HPUnsignedNumToVBDate(New String(.CmnhDateStart))
                        Rtn.CmnhDateEnd = QSSHPNET.HPUnsignedNumToVBDate(New String(.CmnhDateEnd))
                        Rtn.CmnhActiveFlag = QSSHPNET.HPStrToVBStr(New String(.CmnhActiveFlag))
                        Rtn.CmnhFlag02 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag02))
                        Rtn.CmnhFlag03 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag03))
                        Rtn.CmnhFlag04 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag04))
                        Rtn.CmnhFlag05 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag05))
                        Rtn.CmnhFlag06 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag06))
                        Rtn.CmnhFlag07 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag07))
                        Rtn.CmnhFlag08 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag08))
                        Rtn.CmnhFlag09 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag09))
                        Rtn.CmnhFlag10 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag10))
                        Rtn.CmnhAuditId = QSSHPNET.HPStrToVBStr(New String(.CmnhAuditId))
                        Rtn.CmnhAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(.CmnhAuditDate))
                        ' The audit time is read back with the Var conversion and 0, pairing with
                        ' VarToHPUnsignedNum in AsString.
                        Rtn.CmnhAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(.CmnhAuditTime), 0)
                    End With

                Else

                    ' Any other format name parses through sHPInt instead, and every field, the
                    ' division number included, goes through HPStrToVBStr or the COMP readers.
                    sHPInt = sHPInt.FromString(str)

                    With sHPInt
                        Rtn.CmnhDiNo = QSSHPNET.HPStrToVBStr(New String(.CmnhDiNo))
                        Rtn.CmnhCodeType = QSSHPNET.HPStrToVBStr(New String(.CmnhCodeType))
                        Rtn.CmnhCodeValue = QSSHPNET.HPStrToVBStr(New String(.CmnhCodeValue))
                        Rtn.CmnhName = QSSHPNET.HPStrToVBStr(New String(.CmnhName))
                        Rtn.CmnhAbbr = QSSHPNET.HPStrToVBStr(New String(.CmnhAbbr))
                        Rtn.CmnhDateStart = QSSHPNET.COMPToVBDate(New String(.CmnhDateStart))
                        Rtn.CmnhDateEnd = QSSHPNET.COMPToVBDate(New String(.CmnhDateEnd))
                        Rtn.CmnhActiveFlag = QSSHPNET.HPStrToVBStr(New String(.CmnhActiveFlag))
                        Rtn.CmnhFlag02 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag02))
                        Rtn.CmnhFlag03 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag03))
                        Rtn.CmnhFlag04 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag04))
                        Rtn.CmnhFlag05 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag05))
                        Rtn.CmnhFlag06 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag06))
                        Rtn.CmnhFlag07 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag07))
                        Rtn.CmnhFlag08 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag08))
                        Rtn.CmnhFlag09 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag09))
                        Rtn.CmnhFlag10 = QSSHPNET.HPStrToVBStr(New String(.CmnhFlag10))
                        Rtn.CmnhAuditId = QSSHPNET.HPStrToVBStr(New String(.CmnhAuditId))
                        Rtn.CmnhAuditDate = QSSHPNET.COMPToVBDate(New String(.CmnhAuditDate))
                        Rtn.CmnhAuditTime = QSSHPNET.COMPToVar(New String(.CmnhAuditTime), 0)
                    End With

                End If

                ' Both branches reach here with Rtn filled; an exception in parsing or conversion
                ' jumps to the handler instead.
                Return Rtn

            Catch e As Exception

                ' Failures are shown in a blocking message box and then thrown as an
                ' ApplicationException carrying the original message and stack trace as text.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>CODE_MSTR_NAME_HIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

            End Try

        End Function

        '------------------------------------------------------------------------------------------
        'Name: ObjectToString
        '  Purpose: This is a dumb wrapper for the AsString function defined above.    
        '  Parameters:
        '           obj (in) - object of type IMasterFileRetriever
        '           DataFormatString (in) - QDBI for the QDBI layout, any other value for the HP layout
        '   Returns
        '           string containing the structure data
        '
        '------------------------------------------------------------------------------------------

        Public Function ObjectToString(ByVal obj As QSSNETBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements QSSNETBase.IMasterfileRetriever.ObjectToString

            ' Serialises this instance through AsString, with the same format-name rule.
            Return Me.AsString(DataFormatString)

        End Function

        '------------------------------------------------------------------------------------------
        'Name: StringToObject
        '  Purpose: This is a dumb wrapper for the FromString function defined above.    
        '  Parameters:
        '           str (in) - string containing database data to load into one of the IMasterfileRetriever
        '                       structures.
        '           DataFormatString (in) - QDBI for the QDBI layout, any other value for the HP layout
        '   Returns
        '           Object of type IMasterFileRetriever
        '
        '------------------------------------------------------------------------------------------

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As QSSNETBase.IMasterfileRetriever Implements QSSNETBase.IMasterfileRetriever.StringToObject
            ' Returns the parsed structure through the interface type, which boxes it, so the
            ' returned copy is independent of this instance.
            Return Me.FromString(str, DataFormatString)
        End Function

#End Region

    End Structure

End Class
