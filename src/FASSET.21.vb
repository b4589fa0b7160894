' Converts records between a structure of public fields and fixed-width record text in two
' layouts, chosen by a format name: "QDBI", or the HP layout for any other name. For
' D_RCPT_GRP_DESC, AsString pads or blanks each field, converts it into a shared layout buffer and
' serializes that buffer. FromString parses text into the same buffer and converts each column
' back into a newly built record. Every instance uses the same two shared buffers, so each call
' overwrites what the previous call left there. The IMasterfileRetriever methods forward to
' AsString and FromString, and the helpers nested in D_INVENTORY move text into a layout through
' unmanaged memory and translate between bytes and strings.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class FASSET

#Region "Masterfile"

    Partial Structure D_INVENTORY
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Copies the text as one byte per character into unmanaged memory, then reads the
            ''' structure layout from that buffer. A string shorter than one full QDBI record is
            ''' first padded with spaces, so the layout never reads past the copied text.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim ans As QDBIStruct
                Try
                    Dim iSize As Integer
                    ' The unmanaged byte size of one record, which is also the width the text is
                    ' padded to so that the copy covers the whole layout.
                    iSize = Marshal.SizeOf(Me)

                    Dim iTemp As New IntPtr
                    iTemp = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' PtrToStructure builds a new QDBIStruct from the copied bytes. Me supplies
                    ' only the size and the type, and its own fields are not changed.
                    ans = CType(Marshal.PtrToStructure(iTemp, Me.GetType), QDBIStruct)
                    ' The structure returned by PtrToStructure holds its own copy of the data, so
                    ' the unmanaged buffer can be released before returning.
                    Marshal.FreeHGlobal(iTemp)

                    Return ans
                Catch ex As Exception
                    ' Every method here reports a failure in a message box and then rethrows it as
                    ' an ApplicationException whose text carries the original message and stack
                    ' trace. Because the box appears before the rethrow, an interactive user sees
                    ' the error even when a caller catches the exception.
                    MsgBox("Error in Internal FromString.  Class>FASSET and structure>D_INVENTORY." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>FASSET and structure>D_INVENTORY." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' This width is used only in the Nothing case, where a missing array yields a
                    ' string of spaces exactly one record long.
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), iSize)
                    End If

                    Dim sb As New StringBuilder
                    ' Chr maps each byte to the character with that code, so the result has one
                    ' character per byte and the same length as the array.
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>FASSET and structure>D_INVENTORY." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>FASSET and structure>D_INVENTORY." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding with default settings writes UTF-16 little-endian at two
                    ' bytes per character, so "AB" becomes four bytes. A Nothing string makes
                    ' GetBytes throw ArgumentNullException, which the handler turns into an
                    ' ApplicationException.
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>FASSET and structure>D_INVENTORY." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>FASSET and structure>D_INVENTORY." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure D_RCPT_GRP_DESC
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are created only by the String constructor, so a record declared
        ''' without it, or reset to its default, holds Nothing in both.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' Field values in the caller's form. AsString and FromString map each one to a fixed-width
        ''' column whose width depends on the format; for example, FardDescription is 60 characters
        ''' in QDBI and 40 in HP.
        ''' </summary>
        Public FardRefDi As String
        Public FardIdNo As String
        Public FardReqDist As String
        Public FardReqYear As String
        Public FardReqNo As String
        Public FardPoDist As String
        Public FardPoYear As String
        Public FardPoNo As String
        ''' <summary>
        ''' Date and Integer fields cannot be Nothing, so they are converted as they stand with no
        ''' blank fallback, and an unset FardAuditDate keeps Date's default value.
        ''' </summary>
        Public FardAuditDate As Date
        Public FardAuditTime As Integer
        Public FardAuditId As String
        Public FardItemNo As Integer
        Public FardSeqNo As Integer
        Public FardDescription As String
        Public FardSerial As String
        Public FardTag As String

        ''' <summary>
        ''' Shared layout buffers, one per format, reused by every instance. AsString fills one and
        ''' serializes it, and FromString parses into it, so each call replaces the contents left by
        ''' the last.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is never read. Visual Basic structures cannot declare a parameterless
        ''' constructor, so callers pass any string, even Nothing, to get Tag and an empty ExtraData
        ''' allocated.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The format name is trimmed and upper-cased before it is compared. Any value other than
        ''' "QDBI", including Nothing, returns the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim ans As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf measures the unmanaged layout, which is the number of bytes
                    ' one record of that format occupies.
                    ans = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>FASSET and structure>D_RCPT_GRP_DESC." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>FASSET and structure>D_RCPT_GRP_DESC." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ans = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>FASSET and structure>D_RCPT_GRP_DESC." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>FASSET and structure>D_RCPT_GRP_DESC." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return ans
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim ans As String
            ' Normalizing the name means " qdbi " also selects the QDBI branch, while any other
            ' value, including Nothing, falls through to the HP layout.
            Dim sFormat As String = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each string field is padded to its column width before conversion, or
                        ' replaced by that many spaces when it is Nothing; for example, FardIdNo
                        ' "A12" becomes "A12" plus seven spaces. PadRight never shortens a string,
                        ' so a value longer than the width reaches the converter at its full
                        ' length.
                        If FardRefDi IsNot Nothing Then
                            ' In QDBI, FardRefDi goes through InflateString into a three-character
                            ' column with "0" as its fill argument, while the HP layout stores it
                            ' in two characters. FromString reverses this with DeflateString.
                            .FardRefDi = CType(QSSHPNET.InflateString(FardRefDi.PadRight(3), 3, "0", False), Char())
                        Else
                            .FardRefDi = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If FardIdNo IsNot Nothing Then
                            .FardIdNo = CType(QSSHPNET.VBStrToHPStr(FardIdNo.PadRight(10), 10), Char())
                        Else
                            .FardIdNo = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
                        End If
                        If FardReqYear IsNot Nothing Then
                            ' The QDBI year goes through a four-character year conversion with
                            ' pattern "XXXX", whereas the HP branch keeps the year as two plain
                            ' characters.
                            .FardReqYear = CType(QSSHPNET.VBStrToQDBIYear(FardReqYear.PadRight(4), "XXXX"), Char())
                        Else
                            .FardReqYear = CType(QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                        End If
                        If FardReqNo IsNot Nothing Then
                            .FardReqNo = CType(QSSHPNET.VBStrToHPStr(FardReqNo.PadRight(6), 6), Char())
                        Else
                            .FardReqNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        ' FardReqDist, FardPoDist and FardPoYear are not written in this branch;
                        ' only the HP branch of AsString assigns them.
                        If FardPoNo IsNot Nothing Then
                            .FardPoNo = CType(QSSHPNET.VBStrToHPStr(FardPoNo.PadRight(6), 6), Char())
                        Else
                            .FardPoNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        ' Dates and numbers use the HP unsigned-number conversions here, where the
                        ' HP branch uses the COMP conversions with the same width arguments.
                        .FardAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(FardAuditDate), Char())
                        .FardAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(FardAuditTime, 8, 0), Char())
                        If FardAuditId IsNot Nothing Then
                            ' The audit id column is eight characters in QDBI but four in HP.
                            .FardAuditId = CType(QSSHPNET.VBStrToHPStr(FardAuditId.PadRight(8), 8), Char())
                        Else
                            .FardAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        .FardItemNo = CType(QSSHPNET.VarToHPUnsignedNum(FardItemNo, 4, 0), Char())
                        .FardSeqNo = CType(QSSHPNET.VarToHPUnsignedNum(FardSeqNo, 4, 0), Char())
                        If FardDescription IsNot Nothing Then
                            .FardDescription = CType(QSSHPNET.VBStrToHPStr(FardDescription.PadRight(60), 60), Char())
                        Else
                            .FardDescription = CType(QSSHPNET.VBStrToHPStr(Space(60), 60), Char())
                        End If
                        If FardSerial IsNot Nothing Then
                            .FardSerial = CType(QSSHPNET.VBStrToHPStr(FardSerial.PadRight(20), 20), Char())
                        Else
                            .FardSerial = CType(QSSHPNET.VBStrToHPStr(Space(20), 20), Char())
                        End If
                        If FardTag IsNot Nothing Then
                            .FardTag = CType(QSSHPNET.VBStrToHPStr(FardTag.PadRight(10), 10), Char())
                        Else
                            .FardTag = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
                        End If
                    End With
                    ' The shared buffer now holds every converted column and is turned into the
                    ' record text returned to the caller.
                    ans = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>FASSET and structure>D_RCPT_GRP_DESC." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>D_RCPT_GRP_DESC." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' In the HP layout, every string column is converted by VBStrToHPStr at
                        ' its HP width, including the district and year columns that the QDBI
                        ' branch skips.
                        If FardRefDi IsNot Nothing Then
                            .FardRefDi = CType(QSSHPNET.VBStrToHPStr(FardRefDi.PadRight(2), 2), Char())
                        Else
                            .FardRefDi = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If FardIdNo IsNot Nothing Then
                            .FardIdNo = CType(QSSHPNET.VBStrToHPStr(FardIdNo.PadRight(10), 10), Char())
                        Else
                            .FardIdNo = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
                        End If
                        If FardReqDist IsNot Nothing Then
                            .FardReqDist = CType(QSSHPNET.VBStrToHPStr(FardReqDist.PadRight(2), 2), Char())
                        Else
                            .FardReqDist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If FardReqYear IsNot Nothing Then
                            .FardReqYear = CType(QSSHPNET.VBStrToHPStr(FardReqYear.PadRight(2), 2), Char())
                        Else
                            .FardReqYear = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If FardReqNo IsNot Nothing Then
                            .FardReqNo = CType(QSSHPNET.VBStrToHPStr(FardReqNo.PadRight(6), 6), Char())
                        Else
                            .FardReqNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If FardPoDist IsNot Nothing Then
                            .FardPoDist = CType(QSSHPNET.VBStrToHPStr(FardPoDist.PadRight(2), 2), Char())
                        Else
                            .FardPoDist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If FardPoYear IsNot Nothing Then
                            .FardPoYear = CType(QSSHPNET.VBStrToHPStr(FardPoYear.PadRight(2), 2), Char())
                        Else
                            .FardPoYear = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If FardPoNo IsNot Nothing Then
                            .FardPoNo = CType(QSSHPNET.VBStrToHPStr(FardPoNo.PadRight(6), 6), Char())
                        Else
                            .FardPoNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        .FardAuditDate = CType(QSSHPNET.VBDateToCOMP(FardAuditDate), Char())
                        .FardAuditTime = CType(QSSHPNET.VarToCOMP(FardAuditTime, 8, 0), Char())
                        If FardAuditId IsNot Nothing Then
                            .FardAuditId = CType(QSSHPNET.VBStrToHPStr(FardAuditId.PadRight(4), 4), Char())
                        Else
                            .FardAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .FardItemNo = CType(QSSHPNET.VarToCOMP(FardItemNo, 4, 0), Char())
                        .FardSeqNo = CType(QSSHPNET.VarToCOMP(FardSeqNo, 4, 0), Char())
                        If FardDescription IsNot Nothing Then
                            ' A 50-character description fits QDBI's 60 columns with ten spaces of
                            ' padding, but here PadRight(40) leaves it at 50 characters.
                            .FardDescription = CType(QSSHPNET.VBStrToHPStr(FardDescription.PadRight(40), 40), Char())
                        Else
                            .FardDescription = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                        End If
                        If FardSerial IsNot Nothing Then
                            .FardSerial = CType(QSSHPNET.VBStrToHPStr(FardSerial.PadRight(20), 20), Char())
                        Else
                            .FardSerial = CType(QSSHPNET.VBStrToHPStr(Space(20), 20), Char())
                        End If
                        If FardTag IsNot Nothing Then
                            .FardTag = CType(QSSHPNET.VBStrToHPStr(FardTag.PadRight(10), 10), Char())
                        Else
                            .FardTag = CType(QSSHPNET.VBStrToHPStr(Space(10), 10), Char())
                        End If
                    End With
                    ' Serializes the shared HP buffer after all of its columns have been assigned
                    ' above.
                    ans = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>FASSET and structure>D_RCPT_GRP_DESC." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>FASSET and structure>D_RCPT_GRP_DESC." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return ans
        End Function

        ''' <summary>
        ''' Fills a new record rather than Me, so calling x.FromString leaves x unchanged and the
        ''' caller must use the returned value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_RCPT_GRP_DESC
            Dim ans As D_RCPT_GRP_DESC
            Try
                ' Built through the String constructor, so the returned record has Tag and an
                ' empty ExtraData, with IsDirty False.
                Dim rec As New D_RCPT_GRP_DESC(Nothing)
                Dim sFormat As String = Trim(UCase(DataFormatString))
                If sFormat = "QDBI" Then
                    ' Parses the text into the shared QDBI buffer, replacing whatever an earlier
                    ' AsString or FromString left there. Each column is then read back from that
                    ' buffer as a character array.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' DeflateString narrows the three-character QDBI column back to two, mirroring
                    ' the InflateString call in AsString.
                    rec.FardRefDi = QSSHPNET.DeflateString(New String(sQDBIInt.FardRefDi), 2, "0", True)
                    rec.FardIdNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FardIdNo))
                    rec.FardReqDist = QSSHPNET.DeflateString(New String(sQDBIInt.FardRefDi), 2, "0", True)
                    ' The four-character QDBI year is converted back with pattern "XX", matching
                    ' the two-character year that the HP layout uses.
                    rec.FardReqYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.FardReqYear), "XX")
                    rec.FardReqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FardReqNo))
                    rec.FardPoDist = QSSHPNET.DeflateString(New String(sQDBIInt.FardRefDi), 2, "0", True)
                    rec.FardPoYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.FardReqYear), "XX")
                    rec.FardPoNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FardPoNo))
                    rec.FardAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.FardAuditDate))
                    ' CInt converts the parsed value to Integer. It rounds any fraction and throws
                    ' OverflowException for values outside the Integer range, which the handler
                    ' rethrows as an ApplicationException.
                    rec.FardAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.FardAuditTime), 0))
                    rec.FardAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FardAuditId))
                    rec.FardItemNo = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.FardItemNo), 0))
                    rec.FardSeqNo = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.FardSeqNo), 0))
                    rec.FardDescription = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FardDescription))
                    rec.FardSerial = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FardSerial))
                    rec.FardTag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FardTag))
                Else
                    ' In the HP layout, strings come back through HPStrToVBStr and dates and
                    ' numbers through the COMP readers, the inverse of the HP branch of AsString.
                    sHPInt = sHPInt.FromString(str)
                    rec.FardRefDi = QSSHPNET.HPStrToVBStr(New String(sHPInt.FardRefDi))
                    rec.FardIdNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.FardIdNo))
                    rec.FardReqDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.FardReqDist))
                    rec.FardReqYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.FardReqYear))
                    rec.FardReqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.FardReqNo))
                    rec.FardPoDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.FardPoDist))
                    rec.FardPoYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.FardPoYear))
                    rec.FardPoNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.FardPoNo))
                    rec.FardAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.FardAuditDate))
                    rec.FardAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.FardAuditTime), 0))
                    rec.FardAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.FardAuditId))
                    rec.FardItemNo = CInt(QSSHPNET.COMPToVar(New String(sHPInt.FardItemNo), 0))
                    rec.FardSeqNo = CInt(QSSHPNET.COMPToVar(New String(sHPInt.FardSeqNo), 0))
                    rec.FardDescription = QSSHPNET.HPStrToVBStr(New String(sHPInt.FardDescription))
                    rec.FardSerial = QSSHPNET.HPStrToVBStr(New String(sHPInt.FardSerial))
                    rec.FardTag = QSSHPNET.HPStrToVBStr(New String(sHPInt.FardTag))
                End If
                ans = rec
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>FASSET and structure>D_RCPT_GRP_DESC." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>FASSET and structure>D_RCPT_GRP_DESC." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
            ' This line is reached only when no exception occurred, so ans is always the filled
            ' record.
            Return ans
        End Function

        ''' <summary>
        ''' Serializes this record's own fields; the obj argument is not read.
        ''' </summary>
        Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new record parsed from str, boxed as IMasterfileRetriever because it is a
        ''' structure. The instance it is called on is not modified.
        ''' </summary>
        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

#End Region
End Class
