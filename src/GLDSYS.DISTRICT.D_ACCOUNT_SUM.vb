' Moves records between .NET fields and fixed-width strings laid out in one of two binary formats.
' In DISTRICT's private layout structure, AsString marshals the structure to unmanaged memory,
' copies the bytes out and turns each byte into one character. Its FromString pads a string to the
' structure size and marshals it back through the ANSI code page. D_ACCOUNT_SUM picks a layout
' from a format name and converts each field through TELTANORNetBase routines into one of two
' Shared layout buffers, then serializes that buffer; on the way back it parses a string into a
' buffer and converts the fields into a new record. Because the buffers are Shared, every instance
' and every call reuses and overwrites them. ObjectToString and StringToObject forward to AsString
' and FromString.
Option Strict Off
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Text

Partial Public Class GLDSYS

    Partial Public Structure DISTRICT
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Marshals the structure into an unmanaged block of exactly Marshal.SizeOf(Me) bytes,
            ''' copies those bytes into a managed array and hands it to ByteArrayToString, so the
            ''' result has one character per byte of the marshalled layout.
            ''' </summary>
            Friend Function AsString() As String

                Dim bufferSize As Integer
                Dim byteArray() As Byte
                Dim ptrBuffer As IntPtr

                Try
                    ' Return the structure as a byte array.'
                    bufferSize = Marshal.SizeOf(Me)
                    ' The array length equals bufferSize, so Marshal.Copy fills it completely and
                    ' leaves no trailing zero bytes.
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)

                    ' From the managed to the unmanaged memory.'
                    ptrBuffer = Marshal.AllocHGlobal(bufferSize)
                    Try
                        Marshal.StructureToPtr(Me, ptrBuffer, True)

                        ' From the unmanaged memory to the managed array.'
                        Marshal.Copy(ptrBuffer, byteArray, 0, bufferSize)

                        ' Release allocated unmanaged and managed memory.'
                    Finally
                        ' Runs whether or not StructureToPtr or Copy throws, so the unmanaged
                        ' block is released before the outer Catch sees the error.
                        Marshal.FreeHGlobal(ptrBuffer)
                    End Try

                    ' The unmanaged block is already freed at this point; only the managed copy is
                    ' converted.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' Every failure shows a message box, which waits for the user, and then is
                    ' rethrown as an ApplicationException that carries the original message and
                    ' stack trace as text.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new QDBIStruct from a string and returns it. Me supplies only the size and
            ''' the type, and its own fields stay unchanged, so callers must use the return value.
            ''' </summary>
            Friend Function FromString(
                    ByVal str As String) As QDBIStruct

                Dim buffer As Object = Nothing
                Dim iSize As Integer
                Dim ptrStructure As IntPtr
                Dim tempStruct As QDBIStruct

                Try
                    ' PadRight adds spaces only when str is shorter than this size; a longer str
                    ' is copied in full, and PtrToStructure reads just the first iSize bytes of
                    ' it.
                    iSize = Marshal.SizeOf(Me)

                    ' The string goes back to bytes through the system ANSI code page, the reverse
                    ' of the Chr calls in ByteArrayToString. A stored string only round-trips when
                    ' both sides run under the same code page, because packed-decimal bytes above
                    ' 127 pass through it. PtrToStructure then reads Marshal.SizeOf(Me) bytes, so
                    ' a shorter str is first padded with spaces to that length.
                    ptrStructure = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' PtrToStructure creates a boxed QDBIStruct from the unmanaged bytes, and
                    ' CType unboxes it on the next line.
                    buffer = Marshal.PtrToStructure(ptrStructure, (Me.GetType))
                    tempStruct = CType(buffer, QDBIStruct)

                    Marshal.FreeHGlobal(ptrStructure)

                    Return tempStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Maps each byte to the character Chr gives for it, so three bytes give a
            ''' three-character string. A Nothing array instead yields a string of spaces as long as
            ''' sQDBIInt marshals.
            ''' </summary>
            Private Shared Function ByteArrayToString(
                    ByVal byteArray() As Byte
                    ) As String

                'This function returns the byte array from a structure into a string.'

                Dim iLen As Integer
                Dim byteElement As Byte
                Dim stringBuilder As StringBuilder

                Try
                    iLen = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' Space(1) is a single space, so this returns iLen spaces.
                        Return New String(CChar(Space(1)), iLen)
                    Else
                        stringBuilder = New StringBuilder()

                        Dim arrTypeA() As Byte = byteArray
                        For j As Int32 = 0 To arrTypeA.Length - 1
                            byteElement = arrTypeA(j)
                            stringBuilder.Append(Chr(byteElement))
                        Next

                        Return stringBuilder.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian code units without a byte order mark, so
            ''' the result has two bytes per character; for example, "AB" gives four bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(
                    ByVal str As String) As Byte()

                Dim encoding As UnicodeEncoding

                Try
                    encoding = New UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>DISTRICT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure D_ACCOUNT_SUM
        Implements IMasterfileRetriever
        Public Tag As Object ' In case you need custom data collected from an outside source
        Public ExtraData As Generic.Dictionary(Of String, Object) ' Only used for extra data collected from extended SQL database
        Public IsDirty As Boolean ' Can be set to determine if a row needs updating
        ''' <summary>
        ''' Key and text fields. AsString pads each one to its layout width and writes spaces when
        ''' the field is Nothing.
        ''' </summary>
        Public AcsDist As String
        Public AcsYear As String
        Public AcsAcctclass As String
        Public AcsDiNo As String
        Public AcsYrNo As String
        ''' <summary>
        ''' The seven amounts are written with 13 and 2 as arguments in both layouts: zoned signed
        ''' digits in one layout and COMP-3 in the other. On read they come back through CDbl.
        ''' </summary>
        Public AcsApp As Double
        Public AcsRev As Double
        Public AcsWork As Double
        Public AcsExp As Double
        Public AcsPend As Double
        Public AcsEnc As Double
        Public AcsPreEnc As Double
        Public AcsRfu As String
        Public AcsAuditId As String
        ''' <summary>
        ''' The audit date and time go through unsigned-number routines in the zoned layout and COMP
        ''' routines in the packed one. The time is written with 8 and 0 as arguments.
        ''' </summary>
        Public AcsAuditDate As Date
        Public AcsAuditTime As Integer

        ''' <summary>
        ''' Shared layout buffers used by every instance. AsString writes into them before
        ''' serializing, and FromString replaces them with the parsed value, so calls made at the
        ''' same time from different threads use the same buffers.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The argument is ignored. This constructor gives Tag a new Object and ExtraData an empty
        ''' dictionary, which a default D_ACCOUNT_SUM leaves as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object()
            ExtraData = New Generic.Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshalled byte count of the layout that the format name selects. For
        ''' example, " mssql " trims and upper-cases to MSSQL and takes the zoned size, while
        ''' Nothing or any unlisted name takes the packed size.
        ''' </summary>
        Public Shared Function GetSize(
                ByVal DataFormatString As String
                ) As Integer

            Dim iLen As Integer
            ' The name is trimmed and upper-cased, and the same names as in AsString and
            ' FromString select the zoned-layout size.
            If Array.IndexOf(New String() {"QDBI", "DISKHP_IMAGE", "DISKWIN", "MSSQL", "INFORMIX"}, Trim(UCase(DataFormatString))) >= 0 Then
                Try
                    iLen = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    iLen = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            Return iLen

        End Function

        ''' <summary>
        ''' Fills the Shared buffer for the chosen layout field by field and returns that buffer's
        ''' string form. The fields of Me are only read, and Tag, ExtraData and IsDirty play no
        ''' part.
        ''' </summary>
        Public Function AsString(
                ByVal DataFormatString As String
                ) As String Implements IMasterfileRetriever.AsString

            ' QDBI, DISKHP_IMAGE, DISKWIN, MSSQL and INFORMIX, after trimming and upper-casing,
            ' select the zoned-decimal layout, as in FromString. Any other value, including an
            ' empty string, writes the packed layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI", "DISKHP_IMAGE", "DISKWIN", "MSSQL",
                        "INFORMIX"
                    Try
                        With sQDBIInt
                            If Not AcsDist Is Nothing Then
                                ' PadRight only lengthens. For example, "7" becomes "7  " before
                                ' InflateString is given width 3 and fill "0"; a longer value is
                                ' passed on as is.
                                .AcsDist = CType(QSSHPNET.InflateString(AcsDist.PadRight(3), 3, "0", False), Char())
                            Else
                                .AcsDist = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            End If
                            If Not AcsYear Is Nothing Then
                                ' The year goes through VBStrToQDBIYear with the pattern "XXXX",
                                ' and FromString reads it back with "XX".
                                .AcsYear = CType(QSSHPNET.VBStrToQDBIYear(AcsYear.PadRight(4), "XXXX"), Char())
                            Else
                                .AcsYear = CType(QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                            End If
                            If Not AcsAcctclass Is Nothing Then
                                .AcsAcctclass = CType(QSSHPNET.VBStrToHPStr(AcsAcctclass.PadRight(50), 50), Char())
                            Else
                                .AcsAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                            End If
                            ' AcsDiNo and AcsYrNo are not written in this layout. FromString fills
                            ' them from the AcsDist and AcsYear slots instead.
                            .AcsApp = CType(QSSHPNET.VarToQDBISignedNum(AcsApp, 13, 2), Char())
                            .AcsRev = CType(QSSHPNET.VarToQDBISignedNum(AcsRev, 13, 2), Char())
                            .AcsWork = CType(QSSHPNET.VarToQDBISignedNum(AcsWork, 13, 2), Char())
                            .AcsExp = CType(QSSHPNET.VarToQDBISignedNum(AcsExp, 13, 2), Char())
                            .AcsPend = CType(QSSHPNET.VarToQDBISignedNum(AcsPend, 13, 2), Char())
                            .AcsEnc = CType(QSSHPNET.VarToQDBISignedNum(AcsEnc, 13, 2), Char())
                            .AcsPreEnc = CType(QSSHPNET.VarToQDBISignedNum(AcsPreEnc, 13, 2), Char())
                            If Not AcsRfu Is Nothing Then
                                .AcsRfu = CType(QSSHPNET.VBStrToHPStr(AcsRfu.PadRight(50), 50), Char())
                            Else
                                .AcsRfu = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                            End If
                            If Not AcsAuditId Is Nothing Then
                                .AcsAuditId = CType(QSSHPNET.VBStrToHPStr(AcsAuditId.PadRight(8), 8), Char())
                            Else
                                .AcsAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            .AcsAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AcsAuditDate), Char())
                            .AcsAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AcsAuditTime, 8, 0), Char())
                        End With

                        Return sQDBIInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        ' The packed layout uses narrower text widths than the zoned one (district
                        ' 2, year 2, class 40, audit id 4) and has its own slots for AcsDiNo and
                        ' AcsYrNo.
                        With sHPInt
                            If Not AcsDist Is Nothing Then
                                ' For example, "7" pads to "7 " and "07" stays as is, while
                                ' Nothing becomes two spaces.
                                .AcsDist = CType(QSSHPNET.VBStrToHPStr(AcsDist.PadRight(2), 2), Char())
                            Else
                                .AcsDist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Not AcsYear Is Nothing Then
                                .AcsYear = CType(QSSHPNET.VBStrToHPStr(AcsYear.PadRight(2), 2), Char())
                            Else
                                .AcsYear = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Not AcsAcctclass Is Nothing Then
                                .AcsAcctclass = CType(QSSHPNET.VBStrToHPStr(AcsAcctclass.PadRight(40), 40), Char())
                            Else
                                .AcsAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                            End If
                            If Not AcsDiNo Is Nothing Then
                                .AcsDiNo = CType(QSSHPNET.VBStrToHPStr(AcsDiNo.PadRight(2), 2), Char())
                            Else
                                .AcsDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Not AcsYrNo Is Nothing Then
                                .AcsYrNo = CType(QSSHPNET.VBStrToHPStr(AcsYrNo.PadRight(2), 2), Char())
                            Else
                                .AcsYrNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' Amounts go out as COMP-3 with 13 and 2, and FromString reads them
                            ' back with the same 13 and 2.
                            .AcsApp = CType(QSSHPNET.VarToCOMP3(AcsApp, 13, 2), Char())
                            .AcsRev = CType(QSSHPNET.VarToCOMP3(AcsRev, 13, 2), Char())
                            .AcsWork = CType(QSSHPNET.VarToCOMP3(AcsWork, 13, 2), Char())
                            .AcsExp = CType(QSSHPNET.VarToCOMP3(AcsExp, 13, 2), Char())
                            .AcsPend = CType(QSSHPNET.VarToCOMP3(AcsPend, 13, 2), Char())
                            .AcsEnc = CType(QSSHPNET.VarToCOMP3(AcsEnc, 13, 2), Char())
                            .AcsPreEnc = CType(QSSHPNET.VarToCOMP3(AcsPreEnc, 13, 2), Char())
                            If Not AcsRfu Is Nothing Then
                                .AcsRfu = CType(QSSHPNET.VBStrToHPStr(AcsRfu.PadRight(50), 50), Char())
                            Else
                                .AcsRfu = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                            End If
                            If Not AcsAuditId Is Nothing Then
                                .AcsAuditId = CType(QSSHPNET.VBStrToHPStr(AcsAuditId.PadRight(4), 4), Char())
                            Else
                                .AcsAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' Date and time use the COMP routines, which COMPToVBDate and
                            ' COMPToVar read back.
                            .AcsAuditDate = CType(QSSHPNET.VBDateToCOMP(AcsAuditDate), Char())
                            .AcsAuditTime = CType(QSSHPNET.VarToCOMP(AcsAuditTime, 8, 0), Char())
                        End With

                        Return sHPInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

        End Function

        ''' <summary>
        ''' Parses str into the Shared buffer for the layout the format name picks, then builds a
        ''' new record from it. Me's fields play no part; the result has a fresh Tag and ExtraData
        ''' and IsDirty False.
        ''' </summary>
        Public Function FromString(
                ByVal str As String,
                ByVal DataFormatString As String
                ) As D_ACCOUNT_SUM

            Try

                ' New(Nothing) is used rather than a default value, so the returned record has Tag
                ' and ExtraData set.
                Dim tempData As New D_ACCOUNT_SUM(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI", "DISKHP_IMAGE", "DISKWIN", "MSSQL",
                            "INFORMIX"
                        ' The buffer is replaced by the parsed value before any field is read from
                        ' it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With tempData
                            ' DeflateString is given width 2 and fill "0", which matches on the
                            ' read side the width-3 InflateString in AsString.
                            .AcsDist = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.AcsDist), 2, "0", True)
                            .AcsYear = TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.AcsYear), "XX")
                            .AcsAcctclass = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcsAcctclass))
                            ' This layout has no slots of its own for these fields, so AcsDiNo
                            ' copies the AcsDist slot and AcsYrNo copies the AcsYear slot.
                            .AcsDiNo = TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.AcsDist), 2, "0", True)
                            .AcsYrNo = TELTANORNetBase.QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.AcsYear), "XX")
                            ' Only the scale 2 is passed here, and CDbl turns the returned value
                            ' into the Double field.
                            .AcsApp = CDbl(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AcsApp), 2))
                            .AcsRev = CDbl(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AcsRev), 2))
                            .AcsWork = CDbl(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AcsWork), 2))
                            .AcsExp = CDbl(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AcsExp), 2))
                            .AcsPend = CDbl(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AcsPend), 2))
                            .AcsEnc = CDbl(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AcsEnc), 2))
                            .AcsPreEnc = CDbl(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AcsPreEnc), 2))
                            .AcsRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcsRfu))
                            .AcsAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AcsAuditId))
                            ' CDate and CInt convert the library results into the Date and Integer
                            ' fields, and they throw if a value cannot be converted.
                            .AcsAuditDate = CDate(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AcsAuditDate)))
                            .AcsAuditTime = CInt(TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AcsAuditTime), 0))
                        End With
                    Case Else
                        ' In the packed layout every field has its own slot, so AcsDiNo and
                        ' AcsYrNo are read directly.
                        sHPInt = sHPInt.FromString(str)
                        With tempData
                            .AcsDist = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AcsDist))
                            .AcsYear = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AcsYear))
                            .AcsAcctclass = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AcsAcctclass))
                            .AcsDiNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AcsDiNo))
                            .AcsYrNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AcsYrNo))
                            .AcsApp = CDbl(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.AcsApp), 13, 2))
                            .AcsRev = CDbl(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.AcsRev), 13, 2))
                            .AcsWork = CDbl(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.AcsWork), 13, 2))
                            .AcsExp = CDbl(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.AcsExp), 13, 2))
                            .AcsPend = CDbl(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.AcsPend), 13, 2))
                            .AcsEnc = CDbl(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.AcsEnc), 13, 2))
                            .AcsPreEnc = CDbl(TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.AcsPreEnc), 13, 2))
                            .AcsRfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AcsRfu))
                            .AcsAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AcsAuditId))
                            .AcsAuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.AcsAuditDate))
                            .AcsAuditTime = CInt(TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.AcsAuditTime), 0))
                        End With
                End Select
                Return tempData

            Catch ex As Exception
                ' Every failure, including one rethrown by the buffer's FromString, is shown in a
                ' message box and then rethrown as a new ApplicationException whose text holds the
                ' caught message and stack trace.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_ACCOUNT_SUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ' Masterfile Retriever functions
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' obj is not used; Me is the record that gets serialized.
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The new record is a structure, so it is returned boxed as IMasterfileRetriever, and
            ' Me is not changed.
            Return FromString(str, DataFormatString)
        End Function
    End Structure

End Class
