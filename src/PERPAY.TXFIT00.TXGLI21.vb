' Converts records between .NET field values and fixed-length strings that mirror two packed byte
' layouts: one chosen by the format name "QDBI" and another used for every other name. Inside
' TXFIT00, a nested layout structure copies itself into unmanaged memory and reads each byte back
' as one character, and it rebuilds itself from such a string through an ANSI copy. TXGLI21 holds
' dates, texts, amounts and three eleven-entry arrays. Its AsString converts each field into a
' Shared layout instance and returns that instance's string, and GetSize reports the byte length
' of the layout for the same format name. Every failure is shown in a message box and then
' rethrown as an ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY
    Partial Public Structure TXFIT00
        Implements IMasterfileRetriever

        Private Partial Structure QDBIStruct
            ''' <summary>
            ''' Copies the marshaled layout into a byte array and maps each byte to one character,
            ''' so the string has exactly as many characters as the layout has bytes. Chr uses the
            ''' current ANSI code page for bytes 128 to 255, so a round trip through FromString
            ''' depends on that code page mapping each such byte to one character and back.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim retstr As String
                    Dim dataLength As Integer = Marshal.SizeOf(Me)
                    ' A VB array bound is the last index, so SizeOf minus one gives exactly
                    ' dataLength bytes.
                    Dim dataAsBytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(dataLength)

                    ' The Finally frees the unmanaged block even when StructureToPtr or Copy
                    ' throws, before control reaches the outer Catch.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, dataAsBytes, 0, dataLength)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    retstr = ByteArrayToString(dataAsBytes)
                    Return retstr
                Catch ex As Exception

                    ' The message box appears before the rethrow. The new ApplicationException
                    ' carries the original message and stack text only inside its own message,
                    ' because the original is not set as its InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXFIT00.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXFIT00.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Rebuilds the record layout from a string that AsString produced. A shorter string
            ''' is first padded with spaces to as many characters as the record has bytes, because
            ''' PtrToStructure reads that many bytes from the start of the ANSI copy.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim dataLength As Integer = Marshal.SizeOf(Me)
                    ' A Nothing string is passed on unpadded. PadRight only lengthens, so a string
                    ' longer than the layout keeps its extra characters, and PtrToStructure reads
                    ' only the first dataLength bytes. Example: for a 10-byte layout, "ABC"
                    ' becomes "ABC" followed by seven spaces.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(dataLength)))
                    Dim qdbi As QDBIStruct = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' The ANSI copy is freed only after PtrToStructure has copied its bytes into
                    ' the managed value that is returned.
                    Marshal.FreeHGlobal(ptr)
                    Return qdbi
                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXFIT00.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXFIT00.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A Nothing array yields spaces as long as the byte size of the shared sQDBIInt
            ''' layout. Otherwise each byte becomes one character, in order; for example, bytes 65,
            ''' 66, 32 give "AB ".
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim strLength As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return (New String(CChar(Space(1)), strLength))
                    End If

                    ' Because this starts empty, an empty array returns an empty string rather
                    ' than a run of spaces.
                    Dim strRtn As String = ""

                    For Each b As Byte In byteArray
                        ' Each += builds a new string, so the time taken grows with the square of
                        ' the record length.
                        strRtn += Chr(b).ToString
                    Next
                    Return strRtn

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXFIT00.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXFIT00.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Encodes as UTF-16 little-endian with two bytes per character, so "AB" gives
                    ' 65, 0, 66, 0. These bytes do not match the one-byte-per-character form that
                    ' AsString reads from the layout.
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXFIT00.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXFIT00.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


        End Structure
    End Structure 'TXFIT00
    Partial Public Structure TXGLI21
        Implements IMasterfileRetriever

        ''' <summary>
        ''' AsString never reads Tag, ExtraData or IsDirty, so these values never reach either
        ''' layout.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' For both dates, the QDBI branch uses VBDateToHPUnsignedNum and the other branch uses
        ''' VBDateToCOMP.
        ''' </summary>
        Public Txgli21EffDate As Date

        Public Txgli21AuditDate As Date

        ''' <summary>
        ''' Padded to 8 characters for QDBI and to 4 for the other layout; Nothing becomes all
        ''' spaces of that width.
        ''' </summary>
        Public Txgli21AuditId As String

        Public Txgli21Comment As String

        Public Txgli21CutOff As Double

        Public Txgli21SalPct As Double

        ''' <summary>
        ''' The constructor allocates a bound of 10, which in VB means eleven elements with indices
        ''' 0 to 10, and AsString copies all eleven into the fields numbered _1 to _11.
        ''' </summary>
        <ArraySize(10)>
        Public Txgli21Over() As Integer

        <ArraySize(10)>
        Public Txgli21NotOver() As Integer

        <ArraySize(10)>
        Public Txgli21Cost() As Double

        ''' <summary>
        ''' Both layout instances are Shared, so every TXGLI21 value fills and serializes the same
        ''' two copies. AsString must set every layout field on each call, or a field it skips keeps
        ''' the previous record's value. Two calls running at once would also write into the same
        ''' copy.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
        ''' <summary>
        ''' The dummy argument is never read; calling this constructor is what allocates Tag,
        ''' ExtraData and the three arrays. A TXGLI21 left at its default value has Nothing arrays,
        ''' so AsString fails when it indexes them and ends in its Catch.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            Txgli21Over = New Integer(10) {}
            Txgli21NotOver = New Integer(10) {}
            Txgli21Cost = New Double(10) {}
        End Sub

        ''' <summary>
        ''' Returns the byte length of the chosen layout. This comparison trims and upper-cases
        ''' first, like AsString, so "qdbi" or " QDBI" gets the QDBI size. Any value
        ''' other than "QDBI" gives the HP size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            Dim piSize As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf measures the marshaled layout of the shared instance rather than this
                    ' record's managed fields, so the result never depends on the record's values.
                    piSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception

                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXGLI21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXGLI21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    piSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception

                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXGLI21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXGLI21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return piSize
        End Function

        ''' <summary>
        ''' Selects the layout by the trimmed, upper-cased format name, fills the matching shared
        ''' instance field by field, and then returns that instance's string. Any other name,
        ''' including an empty string, takes Case Else.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim psRtnString As String
            Dim lsFormatString As String = Trim(UCase(DataFormatString))
            Select Case lsFormatString

                Case "QDBI"
                    Try
                        With sQDBIInt
                            .Txgli21EffDate = VBDateToHPUnsignedNum(Txgli21EffDate)
                            .Txgli21AuditDate = VBDateToHPUnsignedNum(Txgli21AuditDate)
                            ' PadRight only lengthens, so a longer id reaches VBStrToHPStr at its
                            ' full length. For example, "AB12" becomes "AB12" followed by four
                            ' spaces here, but it stays "AB12" in the other layout, which pads to
                            ' 4.
                            If Txgli21AuditId IsNot Nothing Then
                                .Txgli21AuditId = VBStrToHPStr(Txgli21AuditId.PadRight(8), 8)
                            Else
                                .Txgli21AuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            If Txgli21Comment IsNot Nothing Then
                                .Txgli21Comment = VBStrToHPStr(Txgli21Comment.PadRight(30), 30)
                            Else
                                .Txgli21Comment = VBStrToHPStr(Space(30), 30)
                            End If
                            ' CutOff and the three arrays use the signed QDBI converter, and
                            ' SalPct alone uses VarToHPUnsignedNum. The numeric arguments are the
                            ' same as in the other branch: 5,2 for CutOff, 2,2 for SalPct and
                            ' Cost, and 3,0 for Over and NotOver.
                            .Txgli21CutOff = VarToQDBISignedNum(Txgli21CutOff, 5, 2)
                            .Txgli21SalPct = VarToHPUnsignedNum(Txgli21SalPct, 2, 2)
                            ' Array index i goes to field _(i+1), so Txgli21Over(0) fills
                            ' Txgli21Over_1 and Txgli21Over(10) fills Txgli21Over_11. Each array
                            ' therefore needs at least eleven elements, or the indexing throws
                            ' into the Catch below.
                            .Txgli21Over_1 = VarToQDBISignedNum(Txgli21Over(0), 3, 0)
                            .Txgli21Over_2 = VarToQDBISignedNum(Txgli21Over(1), 3, 0)
                            .Txgli21Over_3 = VarToQDBISignedNum(Txgli21Over(2), 3, 0)
                            .Txgli21Over_4 = VarToQDBISignedNum(Txgli21Over(3), 3, 0)
                            .Txgli21Over_5 = VarToQDBISignedNum(Txgli21Over(4), 3, 0)
                            .Txgli21Over_6 = VarToQDBISignedNum(Txgli21Over(5), 3, 0)
                            .Txgli21Over_7 = VarToQDBISignedNum(Txgli21Over(6), 3, 0)
                            .Txgli21Over_8 = VarToQDBISignedNum(Txgli21Over(7), 3, 0)
                            .Txgli21Over_9 = VarToQDBISignedNum(Txgli21Over(8), 3, 0)
                            .Txgli21Over_10 = VarToQDBISignedNum(Txgli21Over(9), 3, 0)
                            .Txgli21Over_11 = VarToQDBISignedNum(Txgli21Over(10), 3, 0)
                            .Txgli21NotOver_1 = VarToQDBISignedNum(Txgli21NotOver(0), 3, 0)
                            .Txgli21NotOver_2 = VarToQDBISignedNum(Txgli21NotOver(1), 3, 0)
                            .Txgli21NotOver_3 = VarToQDBISignedNum(Txgli21NotOver(2), 3, 0)
                            .Txgli21NotOver_4 = VarToQDBISignedNum(Txgli21NotOver(3), 3, 0)
                            .Txgli21NotOver_5 = VarToQDBISignedNum(Txgli21NotOver(4), 3, 0)
                            .Txgli21NotOver_6 = VarToQDBISignedNum(Txgli21NotOver(5), 3, 0)
                            .Txgli21NotOver_7 = VarToQDBISignedNum(Txgli21NotOver(6), 3, 0)
                            .Txgli21NotOver_8 = VarToQDBISignedNum(Txgli21NotOver(7), 3, 0)
                            .Txgli21NotOver_9 = VarToQDBISignedNum(Txgli21NotOver(8), 3, 0)
                            .Txgli21NotOver_10 = VarToQDBISignedNum(Txgli21NotOver(9), 3, 0)
                            .Txgli21NotOver_11 = VarToQDBISignedNum(Txgli21NotOver(10), 3, 0)
                            .Txgli21Cost_1 = VarToQDBISignedNum(Txgli21Cost(0), 2, 2)
                            .Txgli21Cost_2 = VarToQDBISignedNum(Txgli21Cost(1), 2, 2)
                            .Txgli21Cost_3 = VarToQDBISignedNum(Txgli21Cost(2), 2, 2)
                            .Txgli21Cost_4 = VarToQDBISignedNum(Txgli21Cost(3), 2, 2)
                            .Txgli21Cost_5 = VarToQDBISignedNum(Txgli21Cost(4), 2, 2)
                            .Txgli21Cost_6 = VarToQDBISignedNum(Txgli21Cost(5), 2, 2)
                            .Txgli21Cost_7 = VarToQDBISignedNum(Txgli21Cost(6), 2, 2)
                            .Txgli21Cost_8 = VarToQDBISignedNum(Txgli21Cost(7), 2, 2)
                            .Txgli21Cost_9 = VarToQDBISignedNum(Txgli21Cost(8), 2, 2)
                            .Txgli21Cost_10 = VarToQDBISignedNum(Txgli21Cost(9), 2, 2)
                            .Txgli21Cost_11 = VarToQDBISignedNum(Txgli21Cost(10), 2, 2)
                        End With
                        ' Serialization runs inside the same Try as the conversions, so a failure
                        ' in any converter or in serialization is reported under the public
                        ' AsString label.
                        psRtnString = sQDBIInt.AsString()
                    Catch ex As Exception

                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXGLI21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXGLI21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                ' Fields are set in the same order as the QDBI branch, but the dates use
                ' VBDateToCOMP, every number including SalPct uses VarToCOMP3, and AuditId is 4
                ' characters wide.
                Case Else
                    Try
                        With sHPInt
                            .Txgli21EffDate = VBDateToCOMP(Txgli21EffDate)
                            .Txgli21AuditDate = VBDateToCOMP(Txgli21AuditDate)
                            If Txgli21AuditId IsNot Nothing Then
                                ' A 4-character id passes through unchanged, and a shorter one is
                                ' padded with spaces to 4.
                                .Txgli21AuditId = VBStrToHPStr(Txgli21AuditId.PadRight(4), 4)
                            Else
                                .Txgli21AuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            If Txgli21Comment IsNot Nothing Then
                                .Txgli21Comment = VBStrToHPStr(Txgli21Comment.PadRight(30), 30)
                            Else
                                .Txgli21Comment = VBStrToHPStr(Space(30), 30)
                            End If
                            .Txgli21CutOff = VarToCOMP3(Txgli21CutOff, 5, 2)
                            .Txgli21SalPct = VarToCOMP3(Txgli21SalPct, 2, 2)
                            .Txgli21Over_1 = VarToCOMP3(Txgli21Over(0), 3, 0)
                            .Txgli21Over_2 = VarToCOMP3(Txgli21Over(1), 3, 0)
                            .Txgli21Over_3 = VarToCOMP3(Txgli21Over(2), 3, 0)
                            .Txgli21Over_4 = VarToCOMP3(Txgli21Over(3), 3, 0)
                            .Txgli21Over_5 = VarToCOMP3(Txgli21Over(4), 3, 0)
                            .Txgli21Over_6 = VarToCOMP3(Txgli21Over(5), 3, 0)
                            .Txgli21Over_7 = VarToCOMP3(Txgli21Over(6), 3, 0)
                            .Txgli21Over_8 = VarToCOMP3(Txgli21Over(7), 3, 0)
                            .Txgli21Over_9 = VarToCOMP3(Txgli21Over(8), 3, 0)
                            .Txgli21Over_10 = VarToCOMP3(Txgli21Over(9), 3, 0)
                            .Txgli21Over_11 = VarToCOMP3(Txgli21Over(10), 3, 0)
                            .Txgli21NotOver_1 = VarToCOMP3(Txgli21NotOver(0), 3, 0)
                            .Txgli21NotOver_2 = VarToCOMP3(Txgli21NotOver(1), 3, 0)
                            .Txgli21NotOver_3 = VarToCOMP3(Txgli21NotOver(2), 3, 0)
                            .Txgli21NotOver_4 = VarToCOMP3(Txgli21NotOver(3), 3, 0)
                            .Txgli21NotOver_5 = VarToCOMP3(Txgli21NotOver(4), 3, 0)
                            .Txgli21NotOver_6 = VarToCOMP3(Txgli21NotOver(5), 3, 0)
                            .Txgli21NotOver_7 = VarToCOMP3(Txgli21NotOver(6), 3, 0)
                            .Txgli21NotOver_8 = VarToCOMP3(Txgli21NotOver(7), 3, 0)
                            .Txgli21NotOver_9 = VarToCOMP3(Txgli21NotOver(8), 3, 0)
                            .Txgli21NotOver_10 = VarToCOMP3(Txgli21NotOver(9), 3, 0)
                            .Txgli21NotOver_11 = VarToCOMP3(Txgli21NotOver(10), 3, 0)
                            .Txgli21Cost_1 = VarToCOMP3(Txgli21Cost(0), 2, 2)
                            .Txgli21Cost_2 = VarToCOMP3(Txgli21Cost(1), 2, 2)
                            .Txgli21Cost_3 = VarToCOMP3(Txgli21Cost(2), 2, 2)
                            .Txgli21Cost_4 = VarToCOMP3(Txgli21Cost(3), 2, 2)
                            .Txgli21Cost_5 = VarToCOMP3(Txgli21Cost(4), 2, 2)
                            .Txgli21Cost_6 = VarToCOMP3(Txgli21Cost(5), 2, 2)
                            .Txgli21Cost_7 = VarToCOMP3(Txgli21Cost(6), 2, 2)
                            .Txgli21Cost_8 = VarToCOMP3(Txgli21Cost(7), 2, 2)
                            .Txgli21Cost_9 = VarToCOMP3(Txgli21Cost(8), 2, 2)
                            .Txgli21Cost_10 = VarToCOMP3(Txgli21Cost(9), 2, 2)
                            .Txgli21Cost_11 = VarToCOMP3(Txgli21Cost(10), 2, 2)
                        End With
                        psRtnString = sHPInt.AsString
                    Catch ex As Exception

                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXGLI21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXGLI21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
            ' Each Case either assigns psRtnString or throws, so the returned value has always
            ' been set by the branch that ran.
            Return psRtnString
        End Function


    End Structure 'TXGLI21
End Class
