' Turns one record's field values into a fixed-width character string by copying them into a
' marshaled layout structure and reading that structure's bytes back as one character per byte.
' XPI_D_BELRERA_RET_B holds the values in ordinary .NET fields. Its AsString pads or converts each
' field through the QSSHPNET helpers into the shared sHPInt layout, then returns sHPInt.AsString;
' GetSize reports a layout's byte length. The nested QDBIStruct does the general struct-to-string
' and string-to-struct marshaling for its layout. sHPInt and sQDBIInt are Shared, so every record
' instance fills and reads the same storage, and every failure is shown in a message box before
' being rethrown as ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.QSSNETBase
Imports LorroZo.QSSNETShared

Partial Public Class PERPAY

#Region "Structures"
    '====================================================================
    'Data Retrieval Structure XPI_D_BELRERA_RET_A
    'This is designed to hold a result set.
    '====================================================================
    Partial Public Structure XPI_D_BELRERA_RET_A
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "QDBI"
        Partial Private Structure QDBIStruct
#Region "Format String Requests"
            ''' <summary>
            ''' Serializes the struct by value. Its marshaled image is copied into a temporary
            ''' unmanaged block and read back as a byte array, and each byte becomes one character,
            ''' so the result has exactly Marshal.SizeOf characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The byte array on the next line is sized from a second SizeOf call on the
                    ' same value, which gives the same count, so the array, the unmanaged block
                    ' and the copy length all agree.
                    Dim intStructSize As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    ' AllocHGlobal memory is not garbage collected, so the inner Finally frees it
                    ' even when marshaling or copying throws.
                    Dim ptrStruct As IntPtr = Marshal.AllocHGlobal(intStructSize)
                    Try
                        Marshal.StructureToPtr(Me, ptrStruct, True)
                        ' Copies exactly intStructSize bytes into the managed array, including any
                        ' padding the marshaler puts between fields.
                        Marshal.Copy(ptrStruct, bytes, 0, intStructSize)
                    Finally
                        Marshal.FreeHGlobal(ptrStruct)
                    End Try
                    ' Conversion runs after the block is freed because it needs only the managed
                    ' copy.
                    AsString = ByteArrayToString(bytes)
                Catch ex As Exception
                    ' The same report-then-rethrow pattern is used in every catch in this file.
                    ' The error is shown in a modal message box, then a new ApplicationException
                    ' carries the original message and stack trace only as text, with no inner
                    ' exception, so callers cannot catch by the original exception type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" _
                        & ex.Message.ToString & "<stacktrace>" _
                        & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" _
                        & ex.Message.ToString & "<stacktrace>" _
                        & ex.StackTrace.ToString)
                End Try
            End Function 'AsString
            '=======================
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    ' The struct size sets the minimum length of the ANSI buffer, because
                    ' PtrToStructure reads that many bytes from it.
                    Dim intStructSize As Integer = Marshal.SizeOf(Me)
                    ' A short string is padded on the right with spaces: for a 10-byte struct,
                    ' "AB" becomes "AB" plus eight spaces. A longer string is not cut, and only
                    ' its first intStructSize bytes are read. Nothing is passed through unpadded,
                    ' and StringToHGlobalAnsi returns IntPtr.Zero for it.
                    Dim ptrStruct As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intStructSize)))
                    ' PtrToStructure builds a new QDBIStruct from the buffer, so the result is a
                    ' fresh value and Me itself is left unchanged.
                    FromString = CType(System.Runtime.InteropServices.Marshal.PtrToStructure _
                        (ptrStruct, Me.GetType), _
                        QDBIStruct)
                    ' The buffer is freed only after PtrToStructure has finished reading from it.
                    Marshal.FreeHGlobal(ptrStruct)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" _
                                    & ex.Message.ToString & "<stacktrace>" _
                                    & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" _
                        & ex.Message.ToString & "<stacktrace>" _
                        & ex.StackTrace.ToString)
                End Try
            End Function 'FromString
            '=======================
            '=======================
            '=======================
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The struct size is used only for the Nothing case below.
                    Dim intStructSize As Integer = _
                                Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    ' With no array, the method returns a blank string of the layout's full length
                    ' rather than an empty one, so callers still get a full-width record. If
                    ' SizeOf(sQDBIInt) were 20, the result would be 20 spaces.
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), intStructSize)
                    End If
                    Dim str As String = ""
                    ' Each byte goes through VB's Chr, so N bytes give an N-character string.
                    ' Values 0 to 127 map to the same code, while 128 to 255 depend on the current
                    ' code page.
                    For Each chr As Byte In byteArray
                        str += Microsoft.VisualBasic.Chr(chr).ToString
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" _
                        & ex.Message.ToString & "<stacktrace>" _
                        & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" _
                        & ex.Message.ToString & "<stacktrace>" _
                        & ex.StackTrace.ToString)
                End Try
            End Function 'ByteArrayToString
            '=======================
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding defaults to little-endian UTF-16, and GetBytes writes no
                    ' byte-order mark, so "AB" yields 4 bytes. That makes this method not the
                    ' inverse of ByteArrayToString, which reads one byte per character.
                    Dim enc As UnicodeEncoding = New UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" _
                        & ex.Message.ToString & "<stacktrace>" _
                        & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" _
                        & ex.Message.ToString & "<stacktrace>" _
                        & ex.StackTrace.ToString)
                End Try
            End Function 'StringToByteArray
#End Region
        End Structure
#End Region

    End Structure
    '====================================================================
    '====================================================================
    Partial Public Structure XPI_D_BELRERA_RET_B
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Non- Mapped Storage"
        ''' <summary>
        ''' AsString never writes these fields into the layout; they stay with the record in memory
        ''' only. Tag and ExtraData are Nothing unless the String constructor ran.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
#End Region

#Region "Constructor"
        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless instance constructor, so this one
        ''' takes a String only so that it can initialize the members below; the argument's value is
        ''' ignored. A structure created without it has Tag and ExtraData set to Nothing and IsDirty
        ''' set to False.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object()
            ' ExtraData starts as an empty dictionary rather than Nothing, so keys can be added
            ' right after this constructor runs.
            Me.ExtraData = New Dictionary(Of String, Object)()
        End Sub 'New
#End Region

#Region "Fields in Database Order"
        ''' <summary>
        ''' AsString writes each string field at a fixed width, for example PilbDiNo 2, PilbSsn 9,
        ''' PilbJobClass 6 and PilbRfu 50. A Nothing value goes out as that many spaces.
        ''' </summary>
        Public PilbDiNo As String
        Public PilbYrNo As String
        Public PilbIdNo As String
        Public PilbSsn0 As String
        Public PilbSsn As String
        Public PilbWrNo As String
        Public PilbSeqNo As String
        ''' <summary>
        ''' Date fields go through VBDateTOCOMP rather than the string path. Since Date is a value
        ''' type, an unset field holds Date's default value and is converted like any other date.
        ''' </summary>
        Public PilbDateStart As Date
        Public PilbDateEnd As Date
        Public PilbJobClass As String
        Public PilbEarnType As String
        ''' <summary>
        ''' Double fields go through VarToCOMP3 with two size arguments. Each one passes 5, 2 except
        ''' PilbRetAnnualBase, which passes 9, 2.
        ''' </summary>
        Public PilbUnits As Double
        Public PilbPayRate As Double
        Public PilbEarnAmount As Double
        Public PilbEarnTransCode As String
        Public PilbRetPlanCode As String
        Public PilbRetAnnualBase As Double
        Public PilbRetEarnAmount As Double
        Public PilbEarningMonths As String
        Public PilbPayBasis As String
        Public PilbRetStatus As String
        Public PilbRetSpecInd As String
        Public PilbTypeCd As String
        Public PilbSessionType As String
        Public PilbSubInd As String
        Public PilbMiscFlagRfu As String
        Public PilbFiller As String
        Public PilbDSeqNo As String
        Public PilbPercent As Double
        Public PilbRfu As String
        Public PilbAuditId As String
        Public PilbAuditDate As Date
        ''' <summary>
        ''' PilbAuditTime is the only field converted with VarToCOMP, using 8, 0, and as an Int32 it
        ''' has no Nothing case.
        ''' </summary>
        Public PilbAuditTime As Int32
#End Region

#Region "Shared Interface"
        ''' <summary>
        ''' There is one shared layout instance per format for the whole structure type. AsString
        ''' overwrites sHPInt on every call, and GetSize only measures these fields, so their
        ''' contents never change the reported size.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
#End Region

#Region "Factory retrieval Routines"
        ''' <summary>
        ''' Returns the marshaled byte size of a layout, not of any record's data. The text is
        ''' trimmed and upper-cased first, so "QDBI", "qdbi" or " QDBI" selects the QDBI layout; any
        ''' other value, including Nothing, returns the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Int32
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The two branches' messages differ only in GetSizeQDBI versus GetSizeMPE,
                    ' which shows which layout was being measured when the error came up.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" _
                        & ex.Message.ToString & "<stacktrace>" _
                        & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" _
                        & ex.Message.ToString & "<stacktrace>" _
                        & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" _
                       & ex.Message.ToString & "<stacktrace>" _
                       & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" _
                        & ex.Message.ToString & "<stacktrace>" _
                        & ex.StackTrace.ToString)
                End Try
            End If
        End Function
#End Region

#Region "Format String Requests"
        ''' <summary>
        ''' Works in a fixed order: check the format key, fill sHPInt from this instance, then
        ''' serialize sHPInt. Each of the 33 mapped fields is assigned on every call, so no value is
        ''' left over from an earlier record. Because sHPInt is Shared, instances that call at the
        ''' same time write into the same storage, and the result is whatever it holds when its
        ''' AsString runs.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' " qdbi" and "QDBI" both normalize to "QDBI". Any other key, including "HP", an empty
            ' string or Nothing, takes the layout path below.
            Dim Key As String = Trim(UCase(DataFormatString))
            ' This exception is thrown before the Try, so it reaches the caller directly, with no
            ' message box and no ApplicationException wrapping.
            If Key = "QDBI" Then
                Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
            End If
            Try
                With sHPInt
                    ' Every string field follows this pattern. PadRight widens a short value to
                    ' the layout width with trailing spaces, and Nothing becomes that many spaces.
                    ' PadRight never shortens, so a longer value reaches VBStrTOHPStr at full
                    ' length together with the width. For example, PilbDiNo "7" goes out as "7 "
                    ' with width 2.
                    If PilbDiNo IsNot Nothing Then
                        .PilbDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbDiNo.PadRight(2), 2)
                    Else
                        .PilbDiNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(2), 2)
                    End If
                    If PilbYrNo IsNot Nothing Then
                        .PilbYrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbYrNo.PadRight(2), 2)
                    Else
                        .PilbYrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(2), 2)
                    End If
                    If PilbIdNo IsNot Nothing Then
                        .PilbIdNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbIdNo.PadRight(4), 4)
                    Else
                        .PilbIdNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(4), 4)
                    End If
                    ' PilbSsn0 and PilbSsn are separate fields of widths 1 and 9, padded
                    ' independently. A PilbSsn of "123" is sent as "123" plus six spaces.
                    If PilbSsn0 IsNot Nothing Then
                        .PilbSsn0 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbSsn0.PadRight(1), 1)
                    Else
                        .PilbSsn0 = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(1), 1)
                    End If
                    If PilbSsn IsNot Nothing Then
                        .PilbSsn = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbSsn.PadRight(9), 9)
                    Else
                        .PilbSsn = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(9), 9)
                    End If
                    If PilbWrNo IsNot Nothing Then
                        .PilbWrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbWrNo.PadRight(8), 8)
                    Else
                        .PilbWrNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(8), 8)
                    End If
                    If PilbSeqNo IsNot Nothing Then
                        .PilbSeqNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbSeqNo.PadRight(2), 2)
                    Else
                        .PilbSeqNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(2), 2)
                    End If
                    .PilbDateStart = LorroZo.TELTANORNetBase.QSSHPNET.VBDateTOCOMP _
                        (PilbDateStart)
                    .PilbDateEnd = LorroZo.TELTANORNetBase.QSSHPNET.VBDateTOCOMP _
                        (PilbDateEnd)
                    If PilbJobClass IsNot Nothing Then
                        .PilbJobClass = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbJobClass.PadRight(6), 6)
                    Else
                        .PilbJobClass = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(6), 6)
                    End If
                    If PilbEarnType IsNot Nothing Then
                        .PilbEarnType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbEarnType.PadRight(4), 4)
                    Else
                        .PilbEarnType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(4), 4)
                    End If
                    ' Units, pay rate and earn amount all pass the same 5, 2 arguments to
                    ' VarToCOMP3.
                    .PilbUnits = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP3 _
                        (PilbUnits, 5, 2)
                    .PilbPayRate = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP3 _
                        (PilbPayRate, 5, 2)
                    .PilbEarnAmount = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP3 _
                        (PilbEarnAmount, 5, 2)
                    If PilbEarnTransCode IsNot Nothing Then
                        .PilbEarnTransCode = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbEarnTransCode.PadRight(2), 2)
                    Else
                        .PilbEarnTransCode = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(2), 2)
                    End If
                    If PilbRetPlanCode IsNot Nothing Then
                        .PilbRetPlanCode = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbRetPlanCode.PadRight(2), 2)
                    Else
                        .PilbRetPlanCode = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(2), 2)
                    End If
                    ' PilbRetAnnualBase is the only field that passes 9 rather than 5 as its first
                    ' argument; PilbRetEarnAmount right after it returns to 5, 2.
                    .PilbRetAnnualBase = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP3 _
                        (PilbRetAnnualBase, 9, 2)
                    .PilbRetEarnAmount = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP3 _
                        (PilbRetEarnAmount, 5, 2)
                    If PilbEarningMonths IsNot Nothing Then
                        .PilbEarningMonths = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbEarningMonths.PadRight(2), 2)
                    Else
                        .PilbEarningMonths = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(2), 2)
                    End If
                    If PilbPayBasis IsNot Nothing Then
                        .PilbPayBasis = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbPayBasis.PadRight(1), 1)
                    Else
                        .PilbPayBasis = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(1), 1)
                    End If
                    If PilbRetStatus IsNot Nothing Then
                        .PilbRetStatus = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbRetStatus.PadRight(1), 1)
                    Else
                        .PilbRetStatus = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(1), 1)
                    End If
                    If PilbRetSpecInd IsNot Nothing Then
                        .PilbRetSpecInd = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbRetSpecInd.PadRight(1), 1)
                    Else
                        .PilbRetSpecInd = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(1), 1)
                    End If
                    If PilbTypeCd IsNot Nothing Then
                        .PilbTypeCd = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbTypeCd.PadRight(1), 1)
                    Else
                        .PilbTypeCd = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(1), 1)
                    End If
                    If PilbSessionType IsNot Nothing Then
                        .PilbSessionType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbSessionType.PadRight(1), 1)
                    Else
                        .PilbSessionType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(1), 1)
                    End If
                    If PilbSubInd IsNot Nothing Then
                        .PilbSubInd = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbSubInd.PadRight(1), 1)
                    Else
                        .PilbSubInd = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(1), 1)
                    End If
                    If PilbMiscFlagRfu IsNot Nothing Then
                        .PilbMiscFlagRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbMiscFlagRfu.PadRight(4), 4)
                    Else
                        .PilbMiscFlagRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(4), 4)
                    End If
                    ' PilbFiller and PilbRfu are copied from this instance like any other field,
                    ' so whatever a caller stores in them reaches the output. Nothing gives 6 and
                    ' 50 blanks.
                    If PilbFiller IsNot Nothing Then
                        .PilbFiller = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbFiller.PadRight(6), 6)
                    Else
                        .PilbFiller = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(6), 6)
                    End If
                    If PilbDSeqNo IsNot Nothing Then
                        .PilbDSeqNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbDSeqNo.PadRight(2), 2)
                    Else
                        .PilbDSeqNo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(2), 2)
                    End If
                    .PilbPercent = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP3 _
                        (PilbPercent, 5, 2)
                    If PilbRfu IsNot Nothing Then
                        .PilbRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbRfu.PadRight(50), 50)
                    Else
                        .PilbRfu = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(50), 50)
                    End If
                    If PilbAuditId IsNot Nothing Then
                        .PilbAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                        (PilbAuditId.PadRight(4), 4)
                    Else
                        .PilbAuditId = LorroZo.TELTANORNetBase.QSSHPNET.VBStrTOHPStr _
                            (Space(4), 4)
                    End If
                    .PilbAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.VBDateTOCOMP _
                        (PilbAuditDate)
                    .PilbAuditTime = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP _
                        (PilbAuditTime, 8, 0)
                    ' Returns sHPInt exactly as filled above, handed back as a string by the
                    ' layout's own AsString.
                    Return sHPInt.AsString
                End With
            Catch ex As Exception
                ' When a helper fails, control lands here and no partial string is returned, but
                ' sHPInt keeps every field that was assigned before the failure until the next
                ' call overwrites it.
                MsgBox("Error in public AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" _
                    & ex.Message.ToString & "<stacktrace>" _
                    & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_B.  message>" _
                    & ex.Message.ToString & "<stacktrace>" _
                    & ex.StackTrace.ToString)
            End Try
        End Function 'AsString
#End Region

    End Structure 'XPI_D_BELRERA_RET_B
#End Region

End Class
