' Converts contract-history records between their in-memory fields and fixed-width record strings
' in two layouts, and turns marshaled structures into such strings. D_CONT_HISTORY.AsString picks
' a layout from a format name. It copies each field into a shared layout structure through width-
' and type-specific helpers, then asks that structure for its string form. QDBIStruct under
' D_CALENDAR shows the underlying step: the structure is marshaled to unmanaged memory, copied out
' as bytes, and each byte becomes one character. FromString goes the other way through an ANSI
' copy of the text. GetSize reports the marshaled length of either layout, using the same format
' test as AsString.
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase.TELTANORHelpers
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase.TELTANORExtensions
Imports System.IO
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    ''' <include file="Documentation.xml" path="Documentation/Members/Member[@name='D_CALENDAR']/*" />
    Public Partial Structure D_CALENDAR : Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' A QDBI String Structure for the D_CALENDAR file
        ''' </summary>
        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Outputs this structure as a QDBI String
            ''' </summary>
            ''' <returns>String</returns>
            Friend Function AsString() As String
                Try
                    ' The marshaled size, not the managed size, sets the byte count. The buffer
                    ' and the copy both use it, so the returned string's length equals this size.
                    Dim intSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged block is freed in the Finally below, so it is released even
                    ' when StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(intSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, intSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Conversion runs after the unmanaged memory is freed, because it only reads
                    ' the managed byteArray copy.
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' On any failure the user first sees a message box. The caller then receives
                    ' an ApplicationException whose text carries the original message and stack
                    ' trace.
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "D_CALENDAR" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "D_CALENDAR" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts a string to this QDBIStruct
            ''' </summary>
            ''' <param name="str">String to convert</param>
            ''' <returns>QDBIStruct, filled in with the proper data</returns>
            Friend Function FromString(str As String) As QDBIStruct
                ' PtrToStructure reads as many bytes as the marshaled size of the structure from
                ' the ANSI copy of str, so a shorter str is first padded with spaces to that length.
                ' The result is a new QDBIStruct, and Me is left unchanged.
                Try
                    Dim intSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    'string to IntPtr
                    Dim i As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize)))
                    'string converted to structure
                    Dim q As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(i, Me.GetType), QDBIStruct)
                    ' The ANSI buffer is released only after PtrToStructure has built the managed
                    ' structure q from it.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(i)
                    Return q
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "D_CALENDAR" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "D_CALENDAR" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns a byte array into a string
            ''' </summary>
            ''' <returns></returns>
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                Try
                    ' size is used only when byteArray is Nothing. The result is then that many
                    ' spaces, the same length as a marshaled record.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim tmp As New System.Text.StringBuilder
                    ' Each byte gives one character, so the string length equals the byte count.
                    ' For example, bytes 65, 66, 67 give "ABC".
                    For Each b As Byte In byteArray
                        tmp.Append(Chr(b))
                    Next b
                    ByteArrayToString = tmp.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "D_CALENDAR" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "D_CALENDAR" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts the string to an array of bytes
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding writes UTF-16, two bytes per character, so "AB" gives 4
                    ' bytes. This is not the reverse of ByteArrayToString, which maps one byte to
                    ' one character.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "D_CALENDAR" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "D_CALENDAR" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    ''' <include file="Documentation.xml" path="Documentation/Members/Member[@name='D_CONT_HISTORY']/*" />
    Partial Public Structure D_CONT_HISTORY : Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag, ExtraData and IsDirty belong to neither record layout, and AsString never reads
        ''' them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        'variables for storing items for this contract history, all start with Pcnh
        Public PcnhWrNo As Integer
        ''' <summary>
        ''' Written as 3 characters through InflateString in the QDBI layout, and as 2 characters in
        ''' the other layout.
        ''' </summary>
        Public PcnhDiSsn As String
        ''' <summary>
        ''' PcnhSsn0, PcnhDiSsn2, PcnhSsn02 and PcnhSsn2 are written only in the non-QDBI layout.
        ''' The QDBI branch of AsString does not touch them.
        ''' </summary>
        Public PcnhSsn0 As Integer
        Public PcnhSsn As Integer
        Public PcnhDiSsn2 As String
        Public PcnhSsn02 As Integer
        Public PcnhSsn2 As Integer
        ''' <summary>
        ''' Passed to VBStrToQDBIYear at 4 characters in the QDBI layout, and written as a
        ''' 2-character string in the other layout.
        ''' </summary>
        Public PcnhYear As String
        ''' <summary>
        ''' Written at 8 characters in the QDBI layout and 4 in the other.
        ''' </summary>
        Public PcnhAuditId As String
        ''' <summary>
        ''' The four Date fields go through VBDateToHPUnsignedNum for QDBI and VBDateToCOMP
        ''' otherwise, and PcnhAuditTime through VarToHPUnsignedNum or VarToCOMP with 8 digits.
        ''' </summary>
        Public PcnhAuditDate As Date
        Public PcnhAuditTime As Integer
        Public PcnhDatePaid As Date
        Public PcnhDatePerStart As Date
        Public PcnhDatePerEnd As Date
        Public PcnhPostingCtl As String
        Public PcnhContractType As String
        Public PcnhContractNo As String
        Public PcnhContractRev As String
        Public PcnhContractEvent As String
        ''' <summary>
        ''' Passed with 9 and 2 in both layouts: to VarToQDBISignedNum for QDBI and to VarToCOMP3
        ''' otherwise.
        ''' </summary>
        Public PcnhContractPay As Double
        Public PcnhStatus As String
        Public PcnhRfu1 As String
        Public PcnhSource As String
        Public PcnhSeq As String
        Public PcnhPosition As Integer

        ''' <summary>
        ''' The parameter is never read. It only gives a way to run this setup, because a default
        ''' instance of the structure leaves Tag and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' One instance of each layout is shared by all D_CONT_HISTORY values. AsString fills it
        ''' field by field and then serializes it, so each call overwrites what the previous call
        ''' left.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <include file="Documentation.xml" path="Documentation/Members/Member[@name='GetSize']/*" />
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' This test trims and upper-cases, as AsString does. So "qdbi" or " QDBI" gets the QDBI
            ' size here and the QDBI layout there.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf depends only on the structure's layout, not on any field
                    ' values, so this is the fixed QDBI record length.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "D_CONT_HISTORY" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "D_CONT_HISTORY" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any other format name, including an empty one, gets the non-QDBI size, which
                    ' matches the Case Else branch of AsString.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "D_CONT_HISTORY" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "D_CONT_HISTORY" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        Public Function AsString(DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trim and UCase make the match forgiving, so "qdbi " selects QDBI. Anything else,
            ' such as "HP" or "", falls through to Case Else.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' The assignments below write into the shared sQDBIInt. They must all
                        ' finish before its AsString is called, or the string would mix in values
                        ' from an earlier record.
                        With sQDBIInt
                            .PcnhWrNo = VarToHPUnsignedNum(PcnhWrNo, 8, 0)
                            If PcnhDiSsn IsNot Nothing Then
                                ' A non-null value is padded to the field width first, so short
                                ' input reaches the helper at full width: "7" becomes "7  ".
                                ' Nothing becomes three spaces.
                                .PcnhDiSsn = InflateString(PcnhDiSsn.PadRight(3), 3, "0", False)
                            Else
                                .PcnhDiSsn = InflateString(Space(3), 3, "0", False)
                            End If
                            .PcnhSsn = VarToHPUnsignedNum(PcnhSsn, 9, 0)
                            If PcnhYear IsNot Nothing Then
                                ' A null year is sent as four spaces, and a short one is padded to
                                ' 4, so "98" arrives as "98  ".
                                .PcnhYear = VBStrToQDBIYear(PcnhYear.PadRight(4), "XXXX")
                            Else
                                .PcnhYear = VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            If PcnhAuditId IsNot Nothing Then
                                .PcnhAuditId = VBStrToHPStr(PcnhAuditId.PadRight(8), 8)
                            Else
                                .PcnhAuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            ' Dates are converted one by one with no range check here, so whatever
                            ' VBDateToHPUnsignedNum does with an unset Date applies to it.
                            .PcnhAuditDate = VBDateToHPUnsignedNum(PcnhAuditDate)
                            .PcnhAuditTime = VarToHPUnsignedNum(PcnhAuditTime, 8, 0)
                            .PcnhDatePaid = VBDateToHPUnsignedNum(PcnhDatePaid)
                            .PcnhDatePerStart = VBDateToHPUnsignedNum(PcnhDatePerStart)
                            .PcnhDatePerEnd = VBDateToHPUnsignedNum(PcnhDatePerEnd)
                            ' Every string field from here on follows the same rule: pad to width,
                            ' and use spaces for Nothing. PcnhPostingCtl "AB" reaches the helper
                            ' as "AB    " with width 6.
                            If PcnhPostingCtl IsNot Nothing Then
                                .PcnhPostingCtl = VBStrToHPStr(PcnhPostingCtl.PadRight(6), 6)
                            Else
                                .PcnhPostingCtl = VBStrToHPStr(Space(6), 6)
                            End If
                            If PcnhContractType IsNot Nothing Then
                                ' Example: a one-letter contract type "A" is sent as "A " with
                                ' width 2, and a null type as two spaces.
                                .PcnhContractType = VBStrToHPStr(PcnhContractType.PadRight(2), 2)
                            Else
                                .PcnhContractType = VBStrToHPStr(Space(2), 2)
                            End If
                            If PcnhContractNo IsNot Nothing Then
                                .PcnhContractNo = VBStrToHPStr(PcnhContractNo.PadRight(2), 2)
                            Else
                                .PcnhContractNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If PcnhContractRev IsNot Nothing Then
                                .PcnhContractRev = VBStrToHPStr(PcnhContractRev.PadRight(2), 2)
                            Else
                                .PcnhContractRev = VBStrToHPStr(Space(2), 2)
                            End If
                            If PcnhContractEvent IsNot Nothing Then
                                .PcnhContractEvent = VBStrToHPStr(PcnhContractEvent.PadRight(4), 4)
                            Else
                                .PcnhContractEvent = VBStrToHPStr(Space(4), 4)
                            End If
                            ' Unlike the integer fields, the pay amount goes through a signed
                            ' converter with 9 digits and 2 decimals.
                            .PcnhContractPay = VarToQDBISignedNum(PcnhContractPay, 9, 2)
                            If PcnhStatus IsNot Nothing Then
                                ' A one-character field: an empty string is padded to a single
                                ' space, the same result as Nothing.
                                .PcnhStatus = VBStrToHPStr(PcnhStatus.PadRight(1), 1)
                            Else
                                .PcnhStatus = VBStrToHPStr(Space(1), 1)
                            End If
                            If PcnhRfu1 IsNot Nothing Then
                                ' Five characters. A longer value is passed unpadded, so its
                                ' handling rests on VBStrToHPStr.
                                .PcnhRfu1 = VBStrToHPStr(PcnhRfu1.PadRight(5), 5)
                            Else
                                .PcnhRfu1 = VBStrToHPStr(Space(5), 5)
                            End If
                            If PcnhSource IsNot Nothing Then
                                .PcnhSource = VBStrToHPStr(PcnhSource.PadRight(2), 2)
                            Else
                                .PcnhSource = VBStrToHPStr(Space(2), 2)
                            End If
                            If PcnhSeq IsNot Nothing Then
                                .PcnhSeq = VBStrToHPStr(PcnhSeq.PadRight(2), 2)
                            Else
                                .PcnhSeq = VBStrToHPStr(Space(2), 2)
                            End If
                            ' Position uses 6 digits and 0 decimals, the same as in the non-QDBI
                            ' layout.
                            .PcnhPosition = VarToHPUnsignedNum(PcnhPosition, 6, 0)
                            ' Serializes the shared structure after all of the assignments above,
                            ' so it reflects only this record's values for those fields.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' Wraps any conversion failure in one error, reported first to the user
                        ' and then to the caller as an ApplicationException.
                        MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_CONT_HISTORY" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_CONT_HISTORY" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' The fallback layout for every format name that is not QDBI after trimming and
                ' upper-casing.
                Case Else
                    Try
                        With sHPInt
                            ' These assignments mirror the QDBI branch, but write into the shared
                            ' sHPInt with this layout's widths and numeric encodings.
                            .PcnhWrNo = VarToHPUnsignedNum(PcnhWrNo, 8, 0)
                            If PcnhDiSsn IsNot Nothing Then
                                ' Only 2 characters here, against 3 in the QDBI layout, and no
                                ' InflateString step.
                                .PcnhDiSsn = VBStrToHPStr(PcnhDiSsn.PadRight(2), 2)
                            Else
                                .PcnhDiSsn = VBStrToHPStr(Space(2), 2)
                            End If
                            ' A 1-digit value ahead of the 9-digit PcnhSsn, a pair the QDBI layout
                            ' does not carry.
                            .PcnhSsn0 = VarToHPUnsignedNum(PcnhSsn0, 1, 0)
                            .PcnhSsn = VarToHPUnsignedNum(PcnhSsn, 9, 0)
                            If PcnhDiSsn2 IsNot Nothing Then
                                .PcnhDiSsn2 = VBStrToHPStr(PcnhDiSsn2.PadRight(2), 2)
                            Else
                                .PcnhDiSsn2 = VBStrToHPStr(Space(2), 2)
                            End If
                            ' The second identifier set repeats the first one's widths: 2
                            ' characters, then 1 digit, then 9 digits.
                            .PcnhSsn02 = VarToHPUnsignedNum(PcnhSsn02, 1, 0)
                            .PcnhSsn2 = VarToHPUnsignedNum(PcnhSsn2, 9, 0)
                            If PcnhYear IsNot Nothing Then
                                ' Year is cut to a 2-character string in this layout, so "2024" is
                                ' passed with width 2.
                                .PcnhYear = VBStrToHPStr(PcnhYear.PadRight(2), 2)
                            Else
                                .PcnhYear = VBStrToHPStr(Space(2), 2)
                            End If
                            If PcnhAuditId IsNot Nothing Then
                                .PcnhAuditId = VBStrToHPStr(PcnhAuditId.PadRight(4), 4)
                            Else
                                .PcnhAuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            ' Dates and audit time use COMP converters here rather than the
                            ' unsigned-number ones used for QDBI.
                            .PcnhAuditDate = VBDateToCOMP(PcnhAuditDate)
                            .PcnhAuditTime = VarToCOMP(PcnhAuditTime, 8, 0)
                            .PcnhDatePaid = VBDateToCOMP(PcnhDatePaid)
                            .PcnhDatePerStart = VBDateToCOMP(PcnhDatePerStart)
                            .PcnhDatePerEnd = VBDateToCOMP(PcnhDatePerEnd)
                            If PcnhPostingCtl IsNot Nothing Then
                                .PcnhPostingCtl = VBStrToHPStr(PcnhPostingCtl.PadRight(6), 6)
                            Else
                                .PcnhPostingCtl = VBStrToHPStr(Space(6), 6)
                            End If
                            If PcnhContractType IsNot Nothing Then
                                .PcnhContractType = VBStrToHPStr(PcnhContractType.PadRight(2), 2)
                            Else
                                .PcnhContractType = VBStrToHPStr(Space(2), 2)
                            End If
                            If PcnhContractNo IsNot Nothing Then
                                .PcnhContractNo = VBStrToHPStr(PcnhContractNo.PadRight(2), 2)
                            Else
                                .PcnhContractNo = VBStrToHPStr(Space(2), 2)
                            End If
                            If PcnhContractRev IsNot Nothing Then
                                .PcnhContractRev = VBStrToHPStr(PcnhContractRev.PadRight(2), 2)
                            Else
                                .PcnhContractRev = VBStrToHPStr(Space(2), 2)
                            End If
                            If PcnhContractEvent IsNot Nothing Then
                                .PcnhContractEvent = VBStrToHPStr(PcnhContractEvent.PadRight(4), 4)
                            Else
                                .PcnhContractEvent = VBStrToHPStr(Space(4), 4)
                            End If
                            ' The pay amount keeps 9 digits and 2 decimals but goes through
                            ' VarToCOMP3 in this layout.
                            .PcnhContractPay = VarToCOMP3(PcnhContractPay, 9, 2)
                            If PcnhStatus IsNot Nothing Then
                                .PcnhStatus = VBStrToHPStr(PcnhStatus.PadRight(1), 1)
                            Else
                                .PcnhStatus = VBStrToHPStr(Space(1), 1)
                            End If
                            If PcnhRfu1 IsNot Nothing Then
                                .PcnhRfu1 = VBStrToHPStr(PcnhRfu1.PadRight(5), 5)
                            Else
                                .PcnhRfu1 = VBStrToHPStr(Space(5), 5)
                            End If
                            If PcnhSource IsNot Nothing Then
                                .PcnhSource = VBStrToHPStr(PcnhSource.PadRight(2), 2)
                            Else
                                .PcnhSource = VBStrToHPStr(Space(2), 2)
                            End If
                            If PcnhSeq IsNot Nothing Then
                                .PcnhSeq = VBStrToHPStr(PcnhSeq.PadRight(2), 2)
                            Else
                                .PcnhSeq = VBStrToHPStr(Space(2), 2)
                            End If
                            .PcnhPosition = VarToHPUnsignedNum(PcnhPosition, 6, 0)
                            ' Built from the shared sHPInt only after every assignment above, the
                            ' same order rule as the QDBI branch.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' The message is the same as in the QDBI branch, so the text does not show
                        ' which layout failed.
                        MsgBox("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_CONT_HISTORY" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>" & "PERPAY" & " and structure>" & "D_CONT_HISTORY" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
    End Structure

End Class
