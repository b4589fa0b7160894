Option Strict Off
Option Explicit On

Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS


    Partial Public Structure PO_PAYMENT
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Gets a dump of the QDBI struct as a single string.
            ''' </summary>
            ''' <returns>A string containing the exact payload of the Quest database datafile.  In other words if the .ds file was opened in notepad to look at it directly it would be the exact same set of characters.</returns>
            Friend Function AsString() As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte

                    Dim buf As IntPtr = Marshal.AllocHGlobal(structSize)

                    Try
                        Marshal.StructureToPtr(Me, buf, True)
                        Marshal.Copy(buf, byteArray, 0, structSize)
                    Finally
                        Marshal.FreeHGlobal(buf)
                    End Try

                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Fills a QDBI structure using a string with the exact payload of a Quest datafile.   In other words if the .ds file was opened in notepad directly and a section of it copied out of notepad as a string .....
            ''' </summary>
            ''' <param name="str">A string with the exact payload of a Quest datafile.   In other words if the .ds file was opened in notepad directly and a section of it copied out of notepad as a string would be the exact same set of characters.</param>
            ''' <returns>A filled QDBI structure giving easy access to the properties of the payload.</returns> 
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    ' A shorter input is padded with spaces to this record's length: PtrToStructure
                    ' reads the full marshalled size from the ANSI copy of str.
                    Dim buf As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    Dim newStruct = CType(Marshal.PtrToStructure(buf, Me.GetType), QDBIStruct)
                    ' The buffer is freed only after PtrToStructure has copied its bytes into the
                    ' new structure.
                    Marshal.FreeHGlobal(buf)
                    Return newStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim length As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' A Nothing array gives a blank string as wide as the QDBI record instead
                        ' of throwing.
                        Return New String(CChar(Space(1)), length)
                    End If
                    Dim returnStr As String = ""
                    For Each byt As Byte In byteArray
                        ' Chr maps each byte through the system ANSI code page, which is the same
                        ' one StringToHGlobalAnsi uses when FromString reads the string back.
                        returnStr = returnStr & Chr(byt).ToString
                    Next
                    Return returnStr
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As System.Text.UnicodeEncoding

                Try
                    encoding = New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_PAYMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure


    Partial Public Structure PO_REQ_ACCT
        Implements IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        Public RefDist As String
        Public RefYear As String
        Public PrNo As String
        Public LineNo As String
        Public AcctLine As String
        Public Percent As Double
        Public Amount As Double
        Public Tax As Double
        Public AuditDate As Date
        Public AuditTime As Integer
        Public AuditId As String

        Private Shared sHPInt As HPStruct
        ''' <summary>
        ''' All instances share these two scratch records. Every AsString or FromString call
        ''' overwrites the record for its format and then reads it back, so no value carries over
        ''' from one call to the next.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' Constructs and initializes an MPE Struct object in a single statement.
        ''' </summary>
        ''' <param name="dummy">Can be anything, even null; causes any instance to not have all 0's and blank strings</param>
        Public Sub New(ByVal dummy As String)
            ' A VB structure cannot declare a parameterless Sub New, so this constructor takes a
            ' dummy argument. A default instance leaves Tag and ExtraData as Nothing.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Gets the Size of this structure for a read/write operation
        ''' </summary>
        ''' <param name="DataFormatString">Takes a string as the DataFormatString.  "QDBI" for Q QDBI format, all other values assumed to be an MPE file descriptor.</param>
        ''' <returns>Returns the size of the structure in bytes including any filler bytes</returns>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' The format is trimmed and upper-cased before matching, as in AsString and
            ' FromString, so "qdbi" or " QDBI" gets the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then

                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            Else

                Try
                    ' The HP record is the sum of the SizeConst widths: 2+2+6+4+4+4+8+8+4+4+4 = 50
                    ' bytes. Each Char marshals as one byte because the structure uses the default
                    ' Ansi character set.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End If

        End Function

        ''' <summary>
        ''' Takes a structure instance filled with vb data and turns it into an HP string
        ''' </summary>
        ''' <param name="DataFormatString">Takes a string as the DataFormatString.  "QDBI" for Q QDBI format, all other values assumed to be an MPE file descriptor.</param>
        ''' <returns>A string containing the data in the particular structure instance</returns>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' The format is trimmed and upper-cased, so " qdbi " selects the QDBI layout. Any
            ' other value, including an empty string or Nothing, falls through to the HP layout.
            Select Case Trim(UCase(DataFormatString))

                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' A Nothing field is written as blanks of the field width. PadRight
                            ' makes a value at least that wide but never shortens a longer value,
                            ' so trimming to width is left to the conversion call.
                            If RefDist IsNot Nothing Then
                                ' QDBI holds RefDist in 3 characters, while the HP layout holds it
                                ' in 2. FromString deflates it back to 2 with the same "0" fill,
                                ' so keep the fill and the widths paired.
                                .RefDist = QSSHPNET.InflateString(RefDist.PadRight(3), 3, "0", False)
                            Else
                                .RefDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If RefYear IsNot Nothing Then
                                ' The year is written with the four-place pattern "XXXX" and read
                                ' back in FromString with "XX", so change the two patterns
                                ' together.
                                .RefYear = QSSHPNET.VBStrToQDBIYear(RefYear.PadRight(4), "XXXX")
                            Else
                                .RefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            If PrNo IsNot Nothing Then
                                .PrNo = QSSHPNET.VBStrToHPStr(PrNo.PadRight(6), 6)
                            Else
                                .PrNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If LineNo IsNot Nothing Then
                                .LineNo = QSSHPNET.VBStrToHPStr(LineNo.PadRight(4), 4)
                            Else
                                .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If AcctLine IsNot Nothing Then
                                .AcctLine = QSSHPNET.VBStrToHPStr(AcctLine.PadRight(4), 4)
                            Else
                                .AcctLine = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' The last argument given to each signed number here (4, 2, 2) is also
                            ' passed by QDBISignedNumToVar in FromString. Keep each pair matched.
                            .Percent = QSSHPNET.VarToQDBISignedNum(Percent, 3, 4)
                            .Amount = QSSHPNET.VarToQDBISignedNum(Amount, 13, 2)
                            .Tax = QSSHPNET.VarToQDBISignedNum(Tax, 13, 2)
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                            ' AuditId takes 8 characters in QDBI but only 4 in the HP record
                            ' (SizeConst 4). An id written in the HP format comes back with at
                            ' most 4 characters.
                            If AuditId IsNot Nothing Then
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If

                            ' This returns the shared record just filled above, so the string
                            ' reflects only this instance's values.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The message box blocks until it is dismissed, and the method then
                        ' throws. Callers receive an ApplicationException that keeps the original
                        ' message and stack trace only as text in its message, not as the inner
                        ' exception.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                Case Else
                    Try
                        With sHPInt
                            If RefDist IsNot Nothing Then
                                .RefDist = QSSHPNET.VBStrToHPStr(RefDist.PadRight(2), 2)
                            Else
                                .RefDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If RefYear IsNot Nothing Then
                                .RefYear = QSSHPNET.VBStrToHPStr(RefYear.PadRight(2), 2)
                            Else
                                .RefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If PrNo IsNot Nothing Then
                                .PrNo = QSSHPNET.VBStrToHPStr(PrNo.PadRight(6), 6)
                            Else
                                .PrNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                            End If
                            If LineNo IsNot Nothing Then
                                .LineNo = QSSHPNET.VBStrToHPStr(LineNo.PadRight(4), 4)
                            Else
                                .LineNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If AcctLine IsNot Nothing Then
                                .AcctLine = QSSHPNET.VBStrToHPStr(AcctLine.PadRight(4), 4)
                            Else
                                .AcctLine = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Packed decimal stores two digits per byte, with the last half-byte
                            ' holding the sign. Amount and Tax take 13 + 2 = 15 digits plus the
                            ' sign, which is 16 half-bytes and fills their 8-byte fields exactly.
                            ' Percent takes 3 + 4 = 7 digits plus the sign, which fills 4 bytes.
                            ' If a digit count is widened, widen the SizeConst too. FromString
                            ' reads with the same pairs.
                            .Percent = QSSHPNET.VarToCOMP3(Percent, 3, 4)
                            .Amount = QSSHPNET.VarToCOMP3(Amount, 13, 2)
                            .Tax = QSSHPNET.VarToCOMP3(Tax, 13, 2)
                            ' AuditDate and AuditTime each take 4 bytes in the HP record.
                            ' FromString reads them back with COMPToVBDate and COMPToVar.
                            .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                            .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                            If AuditId IsNot Nothing Then
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

            End Select

        End Function

        ''' <summary>
        ''' Fills a structure instance with data from a string, very useful and fast for turning hp padded strings into easy to manipulate data
        ''' </summary>
        ''' <param name="str">A string, usually with extra hp padding making a structure exactly the right size.  The size of this string can be looked up using GetSize</param>
        ''' <param name="DataFormatString">Takes a string as the DataFormatString.  "QDBI" for Q QDBI format, all other values assumed to be an MPE file descriptor.</param>
        ''' <returns>An instance of a structure filled with data from the string passed in</returns>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PO_REQ_ACCT

            Try
                ' The result is built fresh: none of Me's fields, Tag or ExtraData are copied into
                ' it, and IsDirty starts False.
                Dim ret As New PO_REQ_ACCT(Nothing)
                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"

                        ' FromString returns a new structure rather than filling the one it is
                        ' called on. This assignment is what puts the parsed data into the shared
                        ' record read below.
                        sQDBIInt = sQDBIInt.FromString(str)

                        With ret
                            .RefDist = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                            .RefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                            .PrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PrNo))
                            .LineNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LineNo))
                            .AcctLine = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcctLine))
                            .Percent = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Percent), 4)
                            .Amount = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Amount), 2)
                            .Tax = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Tax), 2)
                            .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                            .AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                            .AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        End With

                    Case Else

                        ' The same applies here: without the assignment, the fields below would
                        ' still hold whatever the last call left in the shared record.
                        sHPInt = sHPInt.FromString(str)

                        With ret
                            .RefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDist))
                            .RefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYear))
                            .PrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PrNo))
                            .LineNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.LineNo))
                            .AcctLine = QSSHPNET.HPStrToVBStr(New String(sHPInt.AcctLine))
                            .Percent = QSSHPNET.COMP3ToVar(New String(sHPInt.Percent), 3, 4)
                            .Amount = QSSHPNET.COMP3ToVar(New String(sHPInt.Amount), 13, 2)
                            .Tax = QSSHPNET.COMP3ToVar(New String(sHPInt.Tax), 13, 2)
                            .AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                            .AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                            .AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        End With

                End Select

                Return ret

            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>" & _
                       "GLDSYS" & _
                       " and structure>" & _
                       "PO_REQ_ACCT" & _
                       ".  message>" & _
                       ex.Message.ToString & _
                       "<stacktrace>" & _
                       ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>" & _
                                            "GLDSYS" & _
                                            " and structure>" & _
                                            "PO_REQ_ACCT" & _
                                            ".  message>" & _
                                            ex.Message.ToString & _
                                            "<stacktrace>" & _
                                            ex.StackTrace.ToString)
            End Try

        End Function

        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

            Return AsString(DataFormatString)

        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject

            ' Returns a new boxed record and leaves Me unchanged, so callers must use the returned
            ' value.
            Return FromString(str, DataFormatString)

        End Function

        Partial Private Structure HPStruct
            ''' <summary>
            ''' SizeConst fixes each field's width in the record. These widths must match the
            ''' lengths AsString pads to and the sizes GetSize reports.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefDist() As Char '        BYTE ;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefYear() As Char '        BYTE ;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PrNo() As Char '        BYTE ;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LineNo() As Char '        BYTE ;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcctLine() As Char '        BYTE ;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Percent() As Char '        BYTE ;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Amount() As Char '        BYTE ;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Tax() As Char '        BYTE ;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate() As Char '        BYTE ;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime() As Char '        BYTE ;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId() As Char '        BYTE ;   

            ''' <summary>
            ''' Gets a dump of the HP struct as a single string.
            ''' </summary>
            ''' <returns>A string containing the exact payload of the datafile.  In other words if the file was opened in notepad to look at it directly it would be the exact same set of characters.</returns>
            Friend Function AsString() As String

                Try
                    ' The buffer is exactly the record's marshalled size, so the returned string
                    ' has one character per record byte (50 for the HP layout).
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte

                    Dim buf As IntPtr = Marshal.AllocHGlobal(structSize)

                    Try
                        Marshal.StructureToPtr(Me, buf, True)
                        ' The bytes are copied out before FreeHGlobal because the buffer is invalid
                        ' after it is freed.
                        Marshal.Copy(buf, byteArray, 0, structSize)
                    Finally
                        Marshal.FreeHGlobal(buf)
                    End Try

                    ' Each byte becomes one character through Chr, which uses the system ANSI code
                    ' page. FromString uses the same code page through StringToHGlobalAnsi, so a
                    ' string produced here reads back through it.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Fills an HP structure using a string with the exact payload of a datafile.   In other words if the file was opened in notepad directly and a section of it copied out of notepad as a string .....
            ''' </summary>
            ''' <param name="str">A string with the exact payload of a datafile.   In other words if the file was opened in notepad directly and a section of it copied out of notepad as a string would be the exact same set of characters.</param>
            ''' <returns>A filled HP structure giving easy access to the properties of the payload.</returns> 
            Friend Function FromString(ByVal str As String) As HPStruct

                Try

                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character through the ANSI code
                    ' page. PtrToStructure then reads the full record size from that buffer, so a
                    ' shorter str is first padded with spaces to GetSize("HP-format") characters.
                    Dim buf As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    Dim newStruct = CType(Marshal.PtrToStructure(buf, Me.GetType), HPStruct)
                    ' PtrToStructure has already copied the arrays into managed memory, so the
                    ' buffer can be freed before returning.
                    Marshal.FreeHGlobal(buf)
                    Return newStruct

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim length As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields a blank record of full width instead of throwing.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), length)
                    End If
                    ' A StringBuilder avoids building a new string for every byte. For a 50-byte
                    ' record that would be 50 intermediate strings.
                    Dim sb As New System.Text.StringBuilder
                    For Each byt As Byte In byteArray
                        sb.Append(Chr(byt))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & _
                           ex.Message.ToString & _
                           "<stacktrace>" & _
                           ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & _
                                                    ex.Message.ToString & _
                                                    "<stacktrace>" & _
                                                    ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
End Class
