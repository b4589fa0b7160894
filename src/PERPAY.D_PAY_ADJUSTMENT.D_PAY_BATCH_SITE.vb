' Converts the pay batch site record between its public .NET fields and two fixed-width record
' layouts, QDBI and HP, each held in a shared private structure. AsString copies every public
' field into the chosen layout structure, padding or blank-filling strings to that layout's width,
' and then returns the text produced by that structure's own AsString. GetSize reports the
' marshaled byte size of the same two layouts. The D_PAY_ADJUSTMENT part adds byte/string helpers
' to that structure's private QDBI layout. Every error path shows a message box and then throws an
' ApplicationException.
Imports System
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetShared.TELTANOREnums
Imports LorroZo.TELTANORNetShared.TELTANORFlags
Imports LorroZo.TELTANORNetShared.TELTANORMessages

Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase.QSSDBIOps
Imports System.Data
Imports LorroZo.TELTANORNetShared.TELTANORRecords


Partial Public Class PERPAY

    Partial Public Structure D_PAY_ADJUSTMENT
        Implements IMasterfileRetriever

        ''' <summary>
        ''' a set of structure handling routines in a private structure
        ''' </summary>
        ''' <remarks></remarks>
        Partial Private Structure QDBIStruct
#Region "string conversion"
            ''' <summary>
            ''' convert byte array to string
            ''' </summary>
            ''' <param name="byteArray"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                ' Filled by either the Nothing branch or the byte loop; the catch always rethrows,
                ' so the final Return only runs after one of those succeeds.
                Dim strTmp As String

                ' Any failure inside shows a message box and is rethrown as an
                ' ApplicationException carrying the original message and stack trace as text, not
                ' as an inner exception.
                Try
                    'this function is incapable of zero byte detection and so just copies a raw byte stream to fixed field

                    'get the target size of the fixed string
                    Dim strSize As Integer = Marshal.SizeOf(sQDBIInt)

                    ' A missing array gives a blank string exactly as long as the marshaled
                    ' layout, so callers still get a full-width field.
                    If byteArray Is Nothing Then
                        ' Space(1) converts to a single space character here, so the result is
                        ' strSize spaces.
                        strTmp = New String(Space(1), strSize)
                        Return strTmp
                    End If

                    'create an empty string builder
                    Dim sb As New System.Text.StringBuilder

                    'convert bytes to chars AND append
                    'byte array copy and zero char detection not necessary because packed directly to structure
                    'if actual array length is not same as called size then declared structure call byte array must be declared differently
                    For Each ch As Byte In byteArray
                        ' Each byte becomes one character through Chr, so a 10-byte array yields a
                        ' 10-character string whatever strSize is.
                        sb.Append(Chr(ch))
                    Next ch

                    'reload the file object
                    strTmp = sb.ToString

                Catch ex As System.Exception
                    ' The message box is modal, so the throw below waits until a user dismisses
                    ' it.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_ADJUSTMENT.  message>" _
                        & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)

                    'rethrow
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_ADJUSTMENT.  message>" _
                    & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

                ' Reached only when the loop completes, because the catch block never falls
                ' through.
                Return strTmp

            End Function

            ''' <summary>
            ''' convert string to byte array
            ''' </summary>
            ''' <param name="str"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                ' A Nothing argument makes GetBytes throw, which lands in the catch below and
                ' comes back as an ApplicationException.
                Try
                    'this function is incapable of zero byte detection and so just copies a raw byte stream to fixed field
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' UnicodeEncoding writes UTF-16 little-endian with two bytes per character and
                    ' no byte order mark, so "AB" becomes 4 bytes.
                    Return encoding.GetBytes(str)

                Catch ex As System.Exception
                    ' Shown before rethrowing, so a failure in a non-interactive run still waits
                    ' on this dialog.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_ADJUSTMENT.  message>" _
                        & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)

                    'rethrow
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_ADJUSTMENT.  message>" _
                    & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function
#End Region

        End Structure

    End Structure

    Partial Public Structure D_PAY_BATCH_SITE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' only generic property and used only for inserting database reference if needed
        ''' </summary>
        ''' <remarks></remarks>
        Public Tag As Object

        ''' <summary>
        ''' key value pairs of name of column e.g. "RECORDKEY" and an extra data object to go with it
        ''' allows for any added column to a masterfile since columns are dynamically added
        ''' the column name must be a database fieldname e.g. for AUDHEAD filename is ETRACE and fieldname is EHINFL
        ''' </summary>
        ''' <remarks>
        ''' see item "ExtraColumns as string" as a bson string parameter
        ''' </remarks>
        Public ExtraData As Dictionary(Of String, Object)

        Public IsDirty As Boolean

        ''' <summary>
        ''' Every string field below is right-padded to its layout width before conversion, and a
        ''' Nothing field is sent as the same number of spaces, so AsString never fails on an unset
        ''' string.
        ''' </summary>
        Public PbsRefDist As String
        Public PbsRefYear As String
        Public PbsNo As String
        Public PbsRefDist2 As String
        ''' <summary>
        ''' These second and third reference fields are written only by the HP branch of AsString;
        ''' the QDBI branch does not touch them.
        ''' </summary>
        Public PbsRefYear2 As String
        Public PbsNo2 As String
        Public PbsSite As String
        Public PbsRefDist3 As String
        Public PbsRefYear3 As String
        Public PbsSite3 As String
        Public PbsStatus As String
        Public PbsBalanceFlag As String
        Public PbsType As String
        ''' <summary>
        ''' Date fields are value types, so an unset one holds Date.MinValue and is still converted
        ''' in both layouts.
        ''' </summary>
        Public PbsDateOpen As Date
        Public PbsDateClosed As Date
        Public PbsDateReleased As Date
        Public PbsDateProcessed As Date
        Public PbsDateRfu1 As Date
        ''' <summary>
        ''' Time fields default to 0 when unset and are passed to the converters with the arguments
        ''' 8 and 0 in both layouts.
        ''' </summary>
        Public PbsTimeOpen As Integer
        Public PbsTimeClosed As Integer
        Public PbsTimeReleased As Integer
        Public PbsTimeProcessed As Integer
        Public PbsTimeRfu1 As Integer
        ''' <summary>
        ''' ID fields are 8 characters wide in the QDBI layout but 4 wide in the HP layout.
        ''' </summary>
        Public PbsIdOpen As String
        Public PbsIdClosed As String
        Public PbsIdReleased As String
        Public PbsIdProcessed As String
        Public PbsIdRfu1 As String

        ''' <summary>
        ''' Shared across all instances: each AsString call overwrites its fields, so its contents
        ''' reflect only the most recent HP conversion.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        ''' <summary>
        ''' Also shared and overwritten by each QDBI conversion; GetSize and the byte helper size it
        ''' with Marshal.SizeOf, which depends on its layout, not its contents.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' only one constructor allowed to be used and so need one arg
        ''' </summary>
        ''' <param name="dummy"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal dummy As String)

            'this ensures the tag is not nothing or has unused extra data
            Tag = New Object
            ' A structure created without this constructor keeps Tag and ExtraData as Nothing, so
            ' code that adds to ExtraData relies on this overload having been used.
            ExtraData = New Dictionary(Of String, Object)

        End Sub

        ''' <summary>
        ''' Shared, so it needs no instance; the size returned matches the layout that AsString with
        ''' the same argument fills.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' The argument is trimmed and upper-cased first, as in AsString, so "qdbi" gets the
            ' QDBI size here, matching the QDBI layout in AsString. Any
            ' value other than "QDBI", Nothing included, returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Measures the QDBI layout instance; any marshaling error goes to the catch
                    ' below.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As System.Exception
                    ' The GetSizeQDBI label lets the message tell which of the two branches
                    ' failed.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" _
                        & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)

                    'rethrow
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" _
                    & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            Else
                ' Reached for every argument other than QDBI, matching the Case Else branch of
                ' AsString.
                Try
                    ' Measures the HP layout instance held in sHPInt.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As System.Exception
                    ' Labelled GetSizeMPE to mark the non-QDBI branch in the error text.
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" _
                        & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)

                    'rethrow
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" _
                    & ex.Message.ToString _
                    & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End If
        End Function
        ''' <summary>
        ''' Fills the shared layout structure field by field from this instance and returns that
        ''' structure's text, so the result depends only on this instance's public fields and the
        ''' chosen format.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Trimming and upper-casing let " qdbi " select the QDBI layout; Nothing or any other
            ' value falls to the HP layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    ' Covers every field conversion, so one failing converter aborts the whole
                    ' record rather than leaving a partial result returned.
                    Try
                        With sQDBIInt
                            ' The QDBI district is 3 wide and goes through InflateString with "0";
                            ' for example "7" is padded to "7  " first, while Nothing is sent as
                            ' three spaces.
                            If Not PbsRefDist Is Nothing Then .PbsRefDist = InflateString(PbsRefDist.PadRight(3), 3, "0", False) Else .PbsRefDist = InflateString(Space(3), 3, "0", False)
                            ' The QDBI year is 4 wide and converted by VBStrToQDBIYear with
                            ' "XXXX", unlike the 2-wide plain string used in the HP layout.
                            If Not PbsRefYear Is Nothing Then .PbsRefYear = VBStrToQDBIYear(PbsRefYear.PadRight(4), "XXXX") Else .PbsRefYear = VBStrToQDBIYear(Space(4), "XXXX")
                            ' PadRight never shortens, so a value longer than 4 reaches the
                            ' converter unchanged along with the width 4.
                            If Not PbsNo Is Nothing Then .PbsNo = VBStrToHPStr(PbsNo.PadRight(4), 4) Else .PbsNo = VBStrToHPStr(Space(4), 4)
                            If Not PbsSite Is Nothing Then .PbsSite = VBStrToHPStr(PbsSite.PadRight(4), 4) Else .PbsSite = VBStrToHPStr(Space(4), 4)
                            If Not PbsStatus Is Nothing Then .PbsStatus = VBStrToHPStr(PbsStatus.PadRight(1), 1) Else .PbsStatus = VBStrToHPStr(Space(1), 1)
                            If Not PbsBalanceFlag Is Nothing Then .PbsBalanceFlag = VBStrToHPStr(PbsBalanceFlag.PadRight(1), 1) Else .PbsBalanceFlag = VBStrToHPStr(Space(1), 1)
                            If Not PbsType Is Nothing Then .PbsType = VBStrToHPStr(PbsType.PadRight(2), 2) Else .PbsType = VBStrToHPStr(Space(2), 2)
                            ' QDBI dates use VBDateToHPUnsignedNum, whereas the HP branch uses
                            ' VBDateToCOMP for the same fields.
                            .PbsDateOpen = VBDateToHPUnsignedNum(PbsDateOpen)
                            .PbsDateClosed = VBDateToHPUnsignedNum(PbsDateClosed)
                            .PbsDateReleased = VBDateToHPUnsignedNum(PbsDateReleased)
                            .PbsDateProcessed = VBDateToHPUnsignedNum(PbsDateProcessed)
                            .PbsDateRfu1 = VBDateToHPUnsignedNum(PbsDateRfu1)
                            ' Times use VarToHPUnsignedNum here and VarToCOMP in the HP branch,
                            ' both with 8 and 0.
                            .PbsTimeOpen = VarToHPUnsignedNum(PbsTimeOpen, 8, 0)
                            .PbsTimeClosed = VarToHPUnsignedNum(PbsTimeClosed, 8, 0)
                            .PbsTimeReleased = VarToHPUnsignedNum(PbsTimeReleased, 8, 0)
                            .PbsTimeProcessed = VarToHPUnsignedNum(PbsTimeProcessed, 8, 0)
                            .PbsTimeRfu1 = VarToHPUnsignedNum(PbsTimeRfu1, 8, 0)
                            ' QDBI IDs are padded to 8; for example "AB" is sent as "AB" followed
                            ' by six spaces.
                            If Not PbsIdOpen Is Nothing Then .PbsIdOpen = VBStrToHPStr(PbsIdOpen.PadRight(8), 8) Else .PbsIdOpen = VBStrToHPStr(Space(8), 8)
                            If Not PbsIdClosed Is Nothing Then .PbsIdClosed = VBStrToHPStr(PbsIdClosed.PadRight(8), 8) Else .PbsIdClosed = VBStrToHPStr(Space(8), 8)
                            If Not PbsIdReleased Is Nothing Then .PbsIdReleased = VBStrToHPStr(PbsIdReleased.PadRight(8), 8) Else .PbsIdReleased = VBStrToHPStr(Space(8), 8)
                            If Not PbsIdProcessed Is Nothing Then .PbsIdProcessed = VBStrToHPStr(PbsIdProcessed.PadRight(8), 8) Else .PbsIdProcessed = VBStrToHPStr(Space(8), 8)
                            If Not PbsIdRfu1 Is Nothing Then .PbsIdRfu1 = VBStrToHPStr(PbsIdRfu1.PadRight(8), 8) Else .PbsIdRfu1 = VBStrToHPStr(Space(8), 8)
                        End With

                        ' Returns the text of the shared QDBI structure just filled; a later call
                        ' on any instance replaces those fields.
                        Return sQDBIInt.AsString

                    Catch ex As System.Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" & ex.StackTrace.ToString)

                        'rethrow
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" _
                        & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)

                    End Try
                ' Default layout for any format string other than QDBI, Nothing included.
                Case Else
                    Try
                        With sHPInt
                            ' The HP district and year are each 2 wide, so "7" is padded to "7 "
                            ' here versus "7  " in QDBI.
                            If Not PbsRefDist Is Nothing Then .PbsRefDist = VBStrToHPStr(PbsRefDist.PadRight(2), 2) Else .PbsRefDist = VBStrToHPStr(Space(2), 2)
                            If Not PbsRefYear Is Nothing Then .PbsRefYear = VBStrToHPStr(PbsRefYear.PadRight(2), 2) Else .PbsRefYear = VBStrToHPStr(Space(2), 2)
                            If Not PbsNo Is Nothing Then .PbsNo = VBStrToHPStr(PbsNo.PadRight(4), 4) Else .PbsNo = VBStrToHPStr(Space(4), 4)
                            ' Only this layout carries the second and third reference groups, each
                            ' with the same widths as the first group.
                            If Not PbsRefDist2 Is Nothing Then .PbsRefDist2 = VBStrToHPStr(PbsRefDist2.PadRight(2), 2) Else .PbsRefDist2 = VBStrToHPStr(Space(2), 2)
                            If Not PbsRefYear2 Is Nothing Then .PbsRefYear2 = VBStrToHPStr(PbsRefYear2.PadRight(2), 2) Else .PbsRefYear2 = VBStrToHPStr(Space(2), 2)
                            If Not PbsNo2 Is Nothing Then .PbsNo2 = VBStrToHPStr(PbsNo2.PadRight(4), 4) Else .PbsNo2 = VBStrToHPStr(Space(4), 4)
                            If Not PbsSite Is Nothing Then .PbsSite = VBStrToHPStr(PbsSite.PadRight(4), 4) Else .PbsSite = VBStrToHPStr(Space(4), 4)
                            If Not PbsRefDist3 Is Nothing Then .PbsRefDist3 = VBStrToHPStr(PbsRefDist3.PadRight(2), 2) Else .PbsRefDist3 = VBStrToHPStr(Space(2), 2)
                            If Not PbsRefYear3 Is Nothing Then .PbsRefYear3 = VBStrToHPStr(PbsRefYear3.PadRight(2), 2) Else .PbsRefYear3 = VBStrToHPStr(Space(2), 2)
                            If Not PbsSite3 Is Nothing Then .PbsSite3 = VBStrToHPStr(PbsSite3.PadRight(4), 4) Else .PbsSite3 = VBStrToHPStr(Space(4), 4)
                            If Not PbsStatus Is Nothing Then .PbsStatus = VBStrToHPStr(PbsStatus.PadRight(1), 1) Else .PbsStatus = VBStrToHPStr(Space(1), 1)
                            If Not PbsBalanceFlag Is Nothing Then .PbsBalanceFlag = VBStrToHPStr(PbsBalanceFlag.PadRight(1), 1) Else .PbsBalanceFlag = VBStrToHPStr(Space(1), 1)
                            If Not PbsType Is Nothing Then .PbsType = VBStrToHPStr(PbsType.PadRight(2), 2) Else .PbsType = VBStrToHPStr(Space(2), 2)
                            ' HP dates go through VBDateToCOMP, so an unset field passes
                            ' Date.MinValue to it.
                            .PbsDateOpen = VBDateToCOMP(PbsDateOpen)
                            .PbsDateClosed = VBDateToCOMP(PbsDateClosed)
                            .PbsDateReleased = VBDateToCOMP(PbsDateReleased)
                            .PbsDateProcessed = VBDateToCOMP(PbsDateProcessed)
                            .PbsDateRfu1 = VBDateToCOMP(PbsDateRfu1)
                            ' HP times use VarToCOMP with the same 8 and 0 arguments the QDBI
                            ' branch passes to its converter.
                            .PbsTimeOpen = VarToCOMP(PbsTimeOpen, 8, 0)
                            .PbsTimeClosed = VarToCOMP(PbsTimeClosed, 8, 0)
                            .PbsTimeReleased = VarToCOMP(PbsTimeReleased, 8, 0)
                            .PbsTimeProcessed = VarToCOMP(PbsTimeProcessed, 8, 0)
                            .PbsTimeRfu1 = VarToCOMP(PbsTimeRfu1, 8, 0)
                            ' HP IDs are only 4 wide; an 8-character ID is passed unshortened with
                            ' width 4, and what happens to the extra characters rests with
                            ' VBStrToHPStr.
                            If Not PbsIdOpen Is Nothing Then .PbsIdOpen = VBStrToHPStr(PbsIdOpen.PadRight(4), 4) Else .PbsIdOpen = VBStrToHPStr(Space(4), 4)
                            If Not PbsIdClosed Is Nothing Then .PbsIdClosed = VBStrToHPStr(PbsIdClosed.PadRight(4), 4) Else .PbsIdClosed = VBStrToHPStr(Space(4), 4)
                            If Not PbsIdReleased Is Nothing Then .PbsIdReleased = VBStrToHPStr(PbsIdReleased.PadRight(4), 4) Else .PbsIdReleased = VBStrToHPStr(Space(4), 4)
                            If Not PbsIdProcessed Is Nothing Then .PbsIdProcessed = VBStrToHPStr(PbsIdProcessed.PadRight(4), 4) Else .PbsIdProcessed = VBStrToHPStr(Space(4), 4)
                            If Not PbsIdRfu1 Is Nothing Then .PbsIdRfu1 = VBStrToHPStr(PbsIdRfu1.PadRight(4), 4) Else .PbsIdRfu1 = VBStrToHPStr(Space(4), 4)
                        End With

                        ' Returns the text of the shared HP structure as just filled by this call.
                        Return sHPInt.AsString

                    Catch ex As System.Exception
                        ' Uses the same label as the QDBI branch, so the message itself does not
                        ' say which layout failed.
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" _
                            & ex.Message.ToString _
                            & "<stacktrace>" & ex.StackTrace.ToString)

                        'rethrow
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_PAY_BATCH_SITE.  message>" _
                        & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)

                    End Try
            End Select

        End Function

    End Structure

End Class
