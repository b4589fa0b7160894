' Converts payroll deduction records between .NET fields and fixed-length text records in two
' layouts: "QDBI" and an HP3000 layout, which is used for any other format name. For
' D_PAY_DED_EFT, AsString runs each field through a QSSHPNET encoder into one of two record
' structures and returns that structure's text. FromString loads text into the matching structure
' and decodes each field into a new instance, and GetSize reports either layout's length.
' ObjectToString and StringToObject expose these through IMasterfileRetriever. Both record
' structures are Shared, so every conversion on any instance reads and writes the same storage;
' the D_PAY_DED_ACCUM part only adds text and byte helpers to its own QDBI record structure.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Imports SpecialTools = LorroZo.TELTANORNetBase


Partial Public Class PERPAY

#Region "Lay-Away Payroll (PAY-DED-ACCUM)"
    Partial Public Structure D_PAY_DED_ACCUM

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Copies the text into unmanaged memory as one ANSI byte per character and reads it
            ''' back as this structure's layout, so the string must be laid out as the QDBI record;
            ''' a shorter one is first padded with spaces to the record length.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' Any failure in padding, marshalling or unboxing ends up in the shared Catch
                ' below, which reports it and rethrows.
                Try
                    Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character, so the padded length
                    ' equals Marshal.SizeOf(Me) and fills the whole record. A longer string is not
                    ' cut here, and only the first SizeOf bytes are read into the structure.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' PtrToStructure returns a boxed copy of the record built from the unmanaged
                    ' bytes, and the next line unboxes it into a QDBIStruct value.
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim result As QDBIStruct = CType(obj, QDBIStruct)
                    ' The unmanaged block is freed only after PtrToStructure has copied its bytes,
                    ' so result holds its own data and does not point into that memory.
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    ' The message box blocks until it is dismissed. The rethrown
                    ' ApplicationException carries the original message and stack trace only as
                    ' text, without an InnerException, so callers cannot catch by the original
                    ' exception type.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, so {65, 66} gives "AB". Bytes above 127
            ''' map through the current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size of the enclosing structure's shared sQDBIInt record is used only
                    ' when byteArray is Nothing.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A missing array becomes a blank record, with one space for each byte of
                        ' the QDBI layout.
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    ' The output has exactly one character per input byte, so an empty array gives
                    ' an empty string rather than a blank record.
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding is UTF-16 little-endian with two bytes per character and no
            ''' byte-order mark from GetBytes, so "AB" gives 65, 0, 66, 0. This is twice the length
            ''' ByteArrayToString expects for the same text, so the two functions are not inverses.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_DED_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure
#End Region 'Lay-Away Payroll (PAY-DED-ACCUM))

#Region "Payroll-Deduction Electronic Funds Transfer (PAY-DED-EFT)"
    Partial Public Structure D_PAY_DED_EFT
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are set only by the constructor that takes an argument. An instance
        ''' made with Dim or New without arguments has both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Nothing in the conversion code here reads or sets this flag.
        ''' </summary>
        Public IsDirty As Boolean

        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
#Region "Variables and constructor"
        ' Variables 
        Public PdeDiSsnVd As Integer '[PDE-DI-SSN-VD] PDE-DI-SSN-VD 9(02).
        ''' <summary>
        ''' PdeSsn0 and PdeSsn20 are written and read only in the HP layout. A record read from QDBI
        ''' leaves them at 0.
        ''' </summary>
        Public PdeSsn0 As Integer '[PDE-SSN-0] PDE-SSN-0 9(01).
        Public PdeSsn As Integer        '[PDE-SSN] PDE-SSN 9(09).
        Public PdeVdNo As Integer '[PDE-VD-NO] PDE-VD-NO 9(04).
        Public PdeDiSsn As Integer    '[PDE-DI-SSN] PDE-DI-SSN 9(02).          9/2007
        Public PdeSsn20 As Integer    '[PDE-SSN-2-0] PDE-SSN-2-0 9(01).          9/2007
        Public PdeSsn2 As Integer        '[PDE-SSN-2] PDE-SSN-2 9(09).
        Public PdeDiVd As Integer            '[PDE-DI-VD] PDE-DI-VD 9(02).          9/2007
        Public PdeVdNo2 As Integer        '[PDE-VD-NO-2] PDE-VD-NO-2 9(04).
        Public PdeDiNo As Integer            '[PDE-DI-NO] PDE-DI-NO 9(02).      9/2007 
        ''' <summary>
        ''' String fields are padded to their picture width when written. Nothing is written as that
        ''' many spaces, so an absent comment becomes 60 spaces.
        ''' </summary>
        Public PdeIgnoreFlag As String            '[PDE-IGNORE-FLAG] PDE-IGNORE-FLAG X(01).
        Public PdeFlagRfu As String            '[PDE-FLAG-RFU] PDE-FLAG-RFU X(09).
        ''' <summary>
        ''' Holds the decimal value. Scale comes from the conversion calls, which use 2 decimals for
        ''' this field and 4 for PdeCasePercent in both layouts.
        ''' </summary>
        Public PdeCaseAmount As Double        '[PDE-CASE-AMOUNT] PDE-CASE-AMOUNT SV-9(02)V99.
        Public PdeCasePercent As Double        '[PDE-CASE-PERCENT] PDE-CASE-PERCENT SV-9(02)V9(4).              9/2007
        Public PdeCaseIdentifier As String            '[PDE-CASE-IDENTIFIER] PDE-CASE-IDENTIFIER X(30).
        Public PdeComment As String            '[PDE-COMMENT] PDE-COMMENT X(60).
        Public PdeRfu As String            '[PDE-RFU] PDE-RFU X(50).              9/2007
        Public PdeAuditId As String            '[PDE-AUDIT-ID] PDE-AUDIT-ID X(08). 08/2016 see ASF-ID4 in copybook
        ''' <summary>
        ''' Stored in the record as an unsigned number in QDBI and as COMP in HP. The QSSHPNET date
        ''' converters do the mapping both ways.
        ''' </summary>
        Public PdeAuditDate As DateTime        '[PDE-AUDIT-DATE] PDE-AUDIT-DATE 9(08). QC17562 08/2016
        Public PdeAuditTime As Integer            '[PDE-AUDIT-TIME] PDE-AUDIT-TIME 9(08). QC17562 08/2016

        ' Constructor
        Public Sub New(ByVal dummy As String)
            ' VB structures cannot declare a parameterless Sub New, so the unused argument lets
            ' callers get initialized Tag and ExtraData; FromString passes Nothing for it.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Scratch record for the HP layout, shared by all instances. AsString fills it through
        ''' With and FromString overwrites it, so its contents are whatever the last conversion
        ''' left.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' Scratch record for the QDBI layout, shared in the same way. GetSize measures it, and
        ''' both conversion paths overwrite it.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct
#End Region
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
#Region "size function"

        ''' <summary>
        ''' The name is trimmed and upper-cased first, as in AsString and FromString, so " qdbi"
        ''' measures the QDBI record here and converts as QDBI there.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Only the exact name QDBI, after trimming and upper-casing, selects QDBI; any other
            ' value measures the HP record.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf gives the unmanaged record size, which equals the text length because
                    ' the records map one ANSI byte to one character.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_DED_EFT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_DED_EFT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else 'HP3000 (and 9/2007 default)
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_DED_EFT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_DED_EFT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

#End Region
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
#Region "ToString"
        ''' <summary>
        ''' Encodes this instance's fields into a shared record structure and returns that record as
        ''' text. Any format name other than QDBI uses the HP layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' With works on the shared field itself, not on a copy, so each assignment
                        ' below changes the record that AsString serializes at the end.
                        With sQDBIInt

                            ' The QDBI layout holds one digit group, one SSN and one number. The
                            ' second set of key fields (PdeDiSsn, PdeSsn2, PdeDiVd, PdeVdNo2,
                            ' PdeDiNo) is not written here, and FromString fills those fields from
                            ' this first set.
                            .PdeDiSsnVd = QSSHPNET.InflateString(PdeDiSsnVd, 3, "0", False)
                            .PdeSsn = QSSHPNET.VarToHPUnsignedNum(PdeSsn, 9, 0)
                            .PdeVdNo = QSSHPNET.VarToHPUnsignedNum(PdeVdNo, 4, 0)
                            ' Padding to the field width before the HP string conversion keeps a
                            ' short value such as "Y" from leaving the fixed record short. Nothing
                            ' becomes one space.
                            If PdeIgnoreFlag IsNot Nothing Then
                                .PdeIgnoreFlag = QSSHPNET.VBStrToHPStr(PdeIgnoreFlag.PadRight(1), 1)
                            Else
                                .PdeIgnoreFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If PdeFlagRfu IsNot Nothing Then
                                .PdeFlagRfu = QSSHPNET.VBStrToHPStr(PdeFlagRfu.PadRight(9), 9)
                            Else
                                .PdeFlagRfu = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            ' QDBI keeps amounts in its own signed numeric text form, while the HP
                            ' branch packs the same fields as COMP-3.
                            .PdeCaseAmount = QSSHPNET.VarToQDBISignedNum(PdeCaseAmount, 9, 2)
                            .PdeCasePercent = QSSHPNET.VarToQDBISignedNum(PdeCasePercent, 3, 4)
                            If PdeCaseIdentifier IsNot Nothing Then
                                .PdeCaseIdentifier = QSSHPNET.VBStrToHPStr(PdeCaseIdentifier.PadRight(30), 30)
                            Else
                                .PdeCaseIdentifier = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If PdeComment IsNot Nothing Then
                                .PdeComment = QSSHPNET.VBStrToHPStr(PdeComment.PadRight(60), 60)
                            Else
                                .PdeComment = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If
                            If PdeRfu IsNot Nothing Then
                                .PdeRfu = QSSHPNET.VBStrToHPStr(PdeRfu.PadRight(50), 50)
                            Else
                                .PdeRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            ' The QDBI record holds an 8-character audit ID, but the HP record
                            ' holds only 4 (see the other branch).
                            If PdeAuditId IsNot Nothing Then
                                .PdeAuditId = QSSHPNET.VBStrToHPStr(PdeAuditId.PadRight(8), 8)
                            Else
                                .PdeAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' Date and time are written as unsigned numeric text here; the HP
                            ' branch writes them as COMP.
                            .PdeAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PdeAuditDate)
                            .PdeAuditTime = QSSHPNET.VarToHPUnsignedNum(PdeAuditTime, 8, 0)

                            ' Returns the text of the shared record, so the output reflects every
                            ' field set above and any QDBI field left from an earlier call.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_DED_EFT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_DED_EFT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Reached for every format name except QDBI. It writes all ten key fields
                ' separately, including both SSN-0 digits.
                Case Else ' HP3000
                    Try
                        With sHPInt

                            ' The digit and decimal arguments follow each field's picture, so a
                            ' 9(09) SSN is written with 9 digits and no decimals.
                            .PdeDiSsnVd = QSSHPNET.VarToHPUnsignedNum(PdeDiSsnVd, 2, 0)
                            .PdeSsn0 = QSSHPNET.VarToHPUnsignedNum(PdeSsn0, 1, 0)
                            .PdeSsn = QSSHPNET.VarToHPUnsignedNum(PdeSsn, 9, 0)
                            .PdeVdNo = QSSHPNET.VarToHPUnsignedNum(PdeVdNo, 4, 0)
                            .PdeDiSsn = QSSHPNET.VarToHPUnsignedNum(PdeDiSsn, 2, 0)
                            .PdeSsn20 = QSSHPNET.VarToHPUnsignedNum(PdeSsn20, 1, 0)
                            .PdeSsn2 = QSSHPNET.VarToHPUnsignedNum(PdeSsn2, 9, 0)
                            .PdeDiVd = QSSHPNET.VarToHPUnsignedNum(PdeDiVd, 2, 0)
                            .PdeVdNo2 = QSSHPNET.VarToHPUnsignedNum(PdeVdNo2, 4, 0)
                            .PdeDiNo = QSSHPNET.VarToHPUnsignedNum(PdeDiNo, 2, 0)
                            If PdeIgnoreFlag IsNot Nothing Then
                                .PdeIgnoreFlag = QSSHPNET.VBStrToHPStr(PdeIgnoreFlag.PadRight(1), 1)
                            Else
                                .PdeIgnoreFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If PdeFlagRfu IsNot Nothing Then
                                .PdeFlagRfu = QSSHPNET.VBStrToHPStr(PdeFlagRfu.PadRight(9), 9)
                            Else
                                .PdeFlagRfu = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            ' COMP-3 packed decimal with the same digit and scale arguments that
                            ' COMP3ToVar uses when reading back, so both sides must change
                            ' together.
                            .PdeCaseAmount = QSSHPNET.VarToCOMP3(PdeCaseAmount, 9, 2)
                            .PdeCasePercent = QSSHPNET.VarToCOMP3(PdeCasePercent, 3, 4)
                            If PdeCaseIdentifier IsNot Nothing Then
                                .PdeCaseIdentifier = QSSHPNET.VBStrToHPStr(PdeCaseIdentifier.PadRight(30), 30)
                            Else
                                .PdeCaseIdentifier = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If PdeComment IsNot Nothing Then
                                .PdeComment = QSSHPNET.VBStrToHPStr(PdeComment.PadRight(60), 60)
                            Else
                                .PdeComment = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If
                            If PdeRfu IsNot Nothing Then
                                .PdeRfu = QSSHPNET.VBStrToHPStr(PdeRfu.PadRight(50), 50)
                            Else
                                .PdeRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            ' Padded to 4, the HP audit ID width, against 8 in QDBI.
                            If PdeAuditId IsNot Nothing Then
                                .PdeAuditId = QSSHPNET.VBStrToHPStr(PdeAuditId.PadRight(4), 4)
                            Else
                                .PdeAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' Date and time go in as binary COMP values, which FromString reads
                            ' back with COMPToVBDate and COMPToVar.
                            .PdeAuditDate = QSSHPNET.VBDateToCOMP(PdeAuditDate)
                            .PdeAuditTime = QSSHPNET.VarToCOMP(PdeAuditTime, 8, 0)

                            ' Serializes the shared HP record after all its fields have been
                            ' assigned above.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_DED_EFT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_DED_EFT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

        End Function

        ''' <summary>
        ''' Does not read this instance's fields; it decodes the text into a fresh instance. Any
        ''' instance, including a default one, can therefore parse a record.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PAY_DED_EFT
            Try
                ' Passing Nothing only selects the constructor, which gives the result new Tag and
                ' ExtraData objects.
                Dim newData As New D_PAY_DED_EFT(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"

                        ' The parsed record replaces the shared QDBI scratch structure, and the
                        ' fields below are decoded from it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The record's character arrays are turned into strings before each
                        ' QSSHPNET decoder is called.
                        newData.PdeDiSsnVd = CInt(QSSHPNET.DeflateString(New String(sQDBIInt.PdeDiSsnVd), 2))
                        newData.PdeSsn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PdeSsn))
                        newData.PdeVdNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PdeVdNo))
                        ' PdeDiSsn, PdeDiVd and PdeDiNo all come from the single PdeDiSsnVd group
                        ' in QDBI, just as PdeSsn2 and PdeVdNo2 copy PdeSsn and PdeVdNo. A record
                        ' with SSN 123456789 therefore sets both PdeSsn and PdeSsn2 to 123456789.
                        newData.PdeDiSsn = CInt(QSSHPNET.DeflateString(New String(sQDBIInt.PdeDiSsnVd), 2))
                        newData.PdeSsn2 = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PdeSsn))
                        newData.PdeDiVd = CInt(QSSHPNET.DeflateString(New String(sQDBIInt.PdeDiSsnVd), 2))
                        newData.PdeVdNo2 = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PdeVdNo))
                        newData.PdeDiNo = CInt(QSSHPNET.DeflateString(New String(sQDBIInt.PdeDiSsnVd), 2))
                        newData.PdeIgnoreFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdeIgnoreFlag))
                        newData.PdeFlagRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdeFlagRfu))
                        newData.PdeCaseAmount = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PdeCaseAmount), 2)
                        newData.PdeCasePercent = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.PdeCasePercent), 4)
                        newData.PdeCaseIdentifier = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdeCaseIdentifier))
                        newData.PdeComment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdeComment))
                        newData.PdeRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdeRfu))
                        newData.PdeAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdeAuditId))
                        newData.PdeAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PdeAuditDate))
                        newData.PdeAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PdeAuditTime), 0)

                    ' Every format name other than QDBI parses the text as an HP record.
                    Case Else 'HP3000 (and 9/2007 default)
                        ' Loads the text into the shared HP scratch structure before the fields
                        ' below are decoded from it.
                        sHPInt = sHPInt.FromString(str)
                        newData.PdeDiSsnVd = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdeDiSsnVd))
                        newData.PdeSsn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdeSsn0))
                        newData.PdeSsn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdeSsn))
                        newData.PdeVdNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdeVdNo))
                        newData.PdeDiSsn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdeDiSsn))
                        newData.PdeSsn20 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdeSsn20))
                        newData.PdeSsn2 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdeSsn2))
                        newData.PdeDiVd = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdeDiVd))
                        newData.PdeVdNo2 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdeVdNo2))
                        newData.PdeDiNo = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PdeDiNo))
                        newData.PdeIgnoreFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdeIgnoreFlag))
                        newData.PdeFlagRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdeFlagRfu))
                        ' The digit and scale arguments must match VarToCOMP3 in AsString, or the
                        ' packed value is read with the wrong decimal scale.
                        newData.PdeCaseAmount = QSSHPNET.COMP3ToVar(New String(sHPInt.PdeCaseAmount), 9, 2)
                        newData.PdeCasePercent = QSSHPNET.COMP3ToVar(New String(sHPInt.PdeCasePercent), 3, 4)
                        newData.PdeCaseIdentifier = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdeCaseIdentifier))
                        newData.PdeComment = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdeComment))
                        newData.PdeRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdeRfu))
                        newData.PdeAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdeAuditId))
                        ' Decodes the binary COMP date written by AsString's HP branch back into a
                        ' DateTime.
                        newData.PdeAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PdeAuditDate))
                        newData.PdeAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.PdeAuditTime), 0)

                End Select
                ' Returns the new instance; only the shared scratch record changed along the way,
                ' and this instance's fields did not.
                Return newData
            Catch ex As Exception
                ' The error is reported and rethrown, so the caller never receives a partly filled
                ' instance.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PAY_DED_EFT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PAY_DED_EFT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function


        ''' <summary>
        ''' Ignores obj and converts this instance, so callers must invoke it on the record they
        ''' want written.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String _
            Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever _
            Implements IMasterfileRetriever.StringToObject
            ' The structure returned by FromString is boxed into the interface, so changes made
            ' through the returned reference do not reach any unboxed copy.
            Return FromString(str, DataFormatString)
        End Function

#End Region
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    End Structure
#End Region


End Class
