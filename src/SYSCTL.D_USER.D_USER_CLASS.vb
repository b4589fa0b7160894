' Turns a D_USER_CLASS record's public fields into a fixed-width record string in one of two
' layouts: QDBI, or a default layout held in an HPStruct. AsString copies each field into a shared
' layout structure, padding it to its column width or filling it with spaces when it is Nothing,
' and then returns that structure's own AsString. GetSize reports the marshalled byte size of the
' same structure. Both methods choose the layout by trimming and upper-casing the format name, so
' a given format string selects the same layout in each. The String constructor must run before
' AsString, because AsString indexes the SecYr and SecYrFlag arrays. Each method shows any error
' in a message box and then rethrows it as an ApplicationException.
Imports System.Text
Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.Cursors
Imports LorroZo.TELTANORNetBase.MasterfileInfo
Imports QSSNETSharedModule
Imports LorroZo.TELTANORNetData
Imports LorroZo.VelraVel.DataAccessLayer

Partial Public Class SYSCTL

#Region "     Module: SYSCTL.VB -----------------------------------------------------------------"

#Region "     Structures: QSSNETBase Interface Methods ------------------------------------------"

    'Implemented below is a structure which holds the procedures for the QSSNET base master file
    'methods.
    'For the public interface structure..
    Partial Public Structure D_USER
        Implements IMasterfileRetriever

#Region "     Inner Structures --------------------------------------------------------------------"
#Region "     QDBI Structure ----------------------------------------------------------------------"

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Method to return a byte array to a converted string
            ''' </summary>
            ''' <param name="byteArray"></param>
            ''' <returns>String</returns>
            ''' <remarks></remarks>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The blank result for a Nothing input is as long as the marshalled size of
                    ' sQDBIInt, so a missing buffer still yields a full-width record of spaces.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If

                    ' Each byte becomes exactly one character through Chr, so the result has one
                    ' character per input byte; for example, a 3-byte array gives a 3-character
                    ' string.
                    Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()

                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next

                    Return sb.ToString()

                Catch e As System.Exception
                    ' MsgBox blocks until the user closes it. Only then is the error rethrown, and
                    ' the caller always receives an ApplicationException whatever the original
                    ' exception type was, with the original message and stack trace copied into
                    ' its text.
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_USER." &
                    "  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_USER." &
                                                   "  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Method to return a converted String to a byte array
            ''' </summary>
            ''' <param name="str"></param>
            ''' <returns>Byte Array</returns>
            ''' <remarks></remarks>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 with two bytes per character, so "AB" gives
                    ' 4 bytes. ByteArrayToString reads one character per byte, so feeding this
                    ' output back to it would not give the same string.
                    Return New UnicodeEncoding().GetBytes(str)
                Catch e As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_USER." &
                    "  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_USER." &
                                                   "  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End Function

        End Structure

#End Region 'End QDBI Structure -------------------------------------------------------------------
#End Region 'End Inner Structures =================================================================

    End Structure

#End Region 'Structures --------------------------------------------------------------------------

#Region "     Structures: D_USER_CLASS ----------------------------------------------------------"

    Partial Public Structure D_USER_CLASS
        Implements IMasterfileRetriever

#Region "     Public Fields -----------------------------------------------------------------------"

        ''' <summary>
        ''' Tag and ExtraData are not used by AsString, so they never appear in either record
        ''' layout.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' UciUserId and UciClassId are written only in the non-QDBI layout; the QDBI branch of
        ''' AsString ignores them.
        ''' </summary>
        Public UciUserId As String
        Public UciClassId As String
        Public UserId As String
        Public ClassId As String
        Public FiscalYear As String
        Public AuditId As String
        ''' <summary>
        ''' A DateTime that was never assigned still holds DateTime.MinValue, and AsString converts
        ''' it like any other date.
        ''' </summary>
        Public AuditDate As DateTime
        Public AuditTime As Integer
        Public EnabledFlag As String
        Public AccessFlag As String
        Public Filler As String
        Public Priority As Integer
        ''' <summary>
        ''' SecYr and SecYrFlag are read at indexes 0 through 5 by AsString and mapped to the _1
        ''' through _6 fields of the layout.
        ''' </summary>
        <ArraySize(5)> Public SecYr() As String
        <ArraySize(5)> Public SecYrFlag() As String

#End Region 'Public Fields ------------------------------------------------------------------------
#Region "     Fields ------------------------------------------------------------------------------"

        ''' <summary>
        ''' These two buffers are shared by every D_USER_CLASS value. AsString overwrites the fields
        ''' it sets and then reads the whole structure back, and GetSize measures their marshalled
        ''' size.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing

#End Region 'Fields -------------------------------------------------------------------------------
#Region "     Constructor -------------------------------------------------------------------------"

        ''' <summary>
        ''' The argument is never read, so any value, Nothing included, works. A D_USER_CLASS
        ''' created without this constructor has Nothing arrays, and AsString would then fail when
        ''' it indexes SecYr.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with an upper bound of 5 gives six elements, indexes 0 to 5, which is exactly
            ' what AsString reads.
            ReDim SecYr(5)
            ReDim SecYrFlag(5)
        End Sub

#End Region 'Constructor --------------------------------------------------------------------------
#Region "     Methods -----------------------------------------------------------------------------"
#Region "     Public Methods ----------------------------------------------------------------------"
#Region "     GetSize -----------------------------------------------------------------------------"

        ''' <summary>
        ''' Returns the length of the data returned.
        ''' Note: string length is can be increased 
        ''' using padding
        ''' </summary>
        ''' <returns>System.Int32 - sHPInt</returns>
        ''' <remarks></remarks>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Int32
            ' The value is the unmanaged byte size that Marshal.SizeOf reports for the layout
            ' structure, not the length of any string.
            Dim value As System.Int32

            ' The name is trimmed and upper-cased first, as in AsString, so "qdbi" or " QDBI"
            ' here also selects the QDBI layout. Any other value, including Nothing, returns the
            ' sHPInt size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    value = Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    ' The message text says GetSizeQDBI in this branch and GetSizeMPE in the
                    ' other, which shows which layout failed.
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_USER_CLASS." &
                           "  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_USER_CLASS." &
                                                   "  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try

            Else
                Try
                    value = Marshal.SizeOf(sHPInt)
                Catch e As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_USER_CLASS." &
                           "  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_USER_CLASS." &
                                                   "  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try
            End If
            Return value

        End Function

#End Region 'GetSize ------------------------------------------------------------------------------
#Region "     AsString ----------------------------------------------------------------------------"
        ''' <summary>
        ''' To convert data to a string
        ''' </summary>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Dim value As String
            ' Trimming and upper-casing first means " qdbi " selects the QDBI layout. Every other
            ' value, including an empty string, falls through to the HPStruct layout.
            Dim sDataFormatString As String = Trim(UCase(DataFormatString))
            If sDataFormatString = "QDBI" Then
                Try
                    ' The QDBI layout leaves out UciUserId and UciClassId. It also uses different
                    ' widths and converters from the other layout: 4 characters for FiscalYear
                    ' through VBStrToQDBIYear, 8 for AuditId, and HP unsigned-number converters
                    ' for the date, time and priority.
                    With sQDBIInt
                        ' PadRight only lengthens. "ADMIN" becomes "ADMIN" followed by 25 spaces,
                        ' but a value already longer than 30 characters reaches VBStrToHPStr
                        ' unchanged, and the converter decides what happens to it. A Nothing value
                        ' becomes 30 spaces instead.
                        If UserId IsNot Nothing Then .UserId = VBStrToHPStr(UserId.PadRight(30), 30) Else .UserId = VBStrToHPStr(Space(30), 30)
                        If ClassId IsNot Nothing Then .ClassId = VBStrToHPStr(ClassId.PadRight(30), 30) Else .ClassId = VBStrToHPStr(Space(30), 30)

                        ' FiscalYear is padded to 4 characters and passed with "XXXX" as the
                        ' format argument of the QDBI year converter. A Nothing value is passed as
                        ' 4 spaces.
                        If FiscalYear IsNot Nothing Then .FiscalYear = VBStrToQDBIYear(FiscalYear.PadRight(4), "XXXX") Else .FiscalYear = VBStrToQDBIYear(Space(4), "XXXX")

                        ' AuditId is 8 characters wide here, twice the 4 characters used in the
                        ' other layout.
                        If AuditId IsNot Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = VBStrToHPStr(Space(8), 8)
                        ' AuditDate and AuditTime have no Nothing check because DateTime and
                        ' Integer are value types and always hold a value.
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)

                        ' PadRight(1) turns an empty flag into a single space, so an empty string
                        ' and Nothing produce the same column.
                        If EnabledFlag IsNot Nothing Then .EnabledFlag = VBStrToHPStr(EnabledFlag.PadRight(1), 1) Else .EnabledFlag = VBStrToHPStr(Space(1), 1)
                        If AccessFlag IsNot Nothing Then .AccessFlag = VBStrToHPStr(AccessFlag.PadRight(1), 1) Else .AccessFlag = VBStrToHPStr(Space(1), 1)
                        If Filler IsNot Nothing Then .Filler = VBStrToHPStr(Filler.PadRight(18), 18) Else .Filler = VBStrToHPStr(Space(18), 18)

                        .Priority = VarToHPUnsignedNum(Priority, 4, 0)
                        ' Array index n goes to layout field n+1, so SecYr(0) fills SecYr_1 and
                        ' SecYr(5) fills SecYr_6. Each entry is padded to 4 characters or replaced
                        ' by 4 spaces.
                        If SecYr(0) IsNot Nothing Then .SecYr_1 = VBStrToHPStr(SecYr(0).PadRight(4), 4) Else .SecYr_1 = VBStrToHPStr(Space(4), 4)
                        If SecYr(1) IsNot Nothing Then .SecYr_2 = VBStrToHPStr(SecYr(1).PadRight(4), 4) Else .SecYr_2 = VBStrToHPStr(Space(4), 4)
                        If SecYr(2) IsNot Nothing Then .SecYr_3 = VBStrToHPStr(SecYr(2).PadRight(4), 4) Else .SecYr_3 = VBStrToHPStr(Space(4), 4)
                        If SecYr(3) IsNot Nothing Then .SecYr_4 = VBStrToHPStr(SecYr(3).PadRight(4), 4) Else .SecYr_4 = VBStrToHPStr(Space(4), 4)
                        If SecYr(4) IsNot Nothing Then .SecYr_5 = VBStrToHPStr(SecYr(4).PadRight(4), 4) Else .SecYr_5 = VBStrToHPStr(Space(4), 4)
                        If SecYr(5) IsNot Nothing Then .SecYr_6 = VBStrToHPStr(SecYr(5).PadRight(4), 4) Else .SecYr_6 = VBStrToHPStr(Space(4), 4)

                        ' Each flag takes one column, and the index-to-field mapping matches
                        ' SecYr, so SecYrFlag(0) pairs with SecYr_1's year.
                        If SecYrFlag(0) IsNot Nothing Then .SecYrFlag_1 = VBStrToHPStr(SecYrFlag(0).PadRight(1), 1) Else .SecYrFlag_1 = VBStrToHPStr(Space(1), 1)
                        If SecYrFlag(1) IsNot Nothing Then .SecYrFlag_2 = VBStrToHPStr(SecYrFlag(1).PadRight(1), 1) Else .SecYrFlag_2 = VBStrToHPStr(Space(1), 1)
                        If SecYrFlag(2) IsNot Nothing Then .SecYrFlag_3 = VBStrToHPStr(SecYrFlag(2).PadRight(1), 1) Else .SecYrFlag_3 = VBStrToHPStr(Space(1), 1)
                        If SecYrFlag(3) IsNot Nothing Then .SecYrFlag_4 = VBStrToHPStr(SecYrFlag(3).PadRight(1), 1) Else .SecYrFlag_4 = VBStrToHPStr(Space(1), 1)
                        If SecYrFlag(4) IsNot Nothing Then .SecYrFlag_5 = VBStrToHPStr(SecYrFlag(4).PadRight(1), 1) Else .SecYrFlag_5 = VBStrToHPStr(Space(1), 1)
                        If SecYrFlag(5) IsNot Nothing Then .SecYrFlag_6 = VBStrToHPStr(SecYrFlag(5).PadRight(1), 1) Else .SecYrFlag_6 = VBStrToHPStr(Space(1), 1)

                    End With
                    ' The record string comes from the layout structure's own AsString after all
                    ' the fields above are set, so field order and total width follow that
                    ' structure and not the order of the statements here.
                    value = sQDBIInt.AsString
                Catch e As System.Exception
                    ' The message text is the same in both branches, so it does not show which
                    ' layout was being built.
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_USER_CLASS." &
                           "  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_USER_CLASS." &
                                                   "  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try

            Else
                Try
                    ' The default layout starts with UciUserId and UciClassId, each 30 characters,
                    ' before the same UserId and ClassId columns.
                    With sHPInt
                        If UciUserId IsNot Nothing Then .UciUserId = VBStrToHPStr(UciUserId.PadRight(30), 30) Else .UciUserId = VBStrToHPStr(Space(30), 30)
                        If UciClassId IsNot Nothing Then .UciClassId = VBStrToHPStr(UciClassId.PadRight(30), 30) Else .UciClassId = VBStrToHPStr(Space(30), 30)
                        If UserId IsNot Nothing Then .UserId = VBStrToHPStr(UserId.PadRight(30), 30) Else .UserId = VBStrToHPStr(Space(30), 30)
                        If ClassId IsNot Nothing Then .ClassId = VBStrToHPStr(ClassId.PadRight(30), 30) Else .ClassId = VBStrToHPStr(Space(30), 30)

                        ' FiscalYear is only 2 characters wide in this layout, and it goes through
                        ' the plain string converter instead of the year converter used for QDBI.
                        If FiscalYear IsNot Nothing Then .FiscalYear = VBStrToHPStr(FiscalYear.PadRight(2), 2) Else .FiscalYear = VBStrToHPStr(Space(2), 2)

                        ' AuditId is 4 characters wide in this layout, against 8 in QDBI.
                        If AuditId IsNot Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = VBStrToHPStr(Space(4), 4)
                        ' The date, time and priority values here go through the COMP converters,
                        ' while the QDBI branch uses the HP unsigned-number converters.
                        .AuditDate = VBDateToCOMP(AuditDate)
                        .AuditTime = VarToCOMP(AuditTime, 8, 0)

                        If EnabledFlag IsNot Nothing Then .EnabledFlag = VBStrToHPStr(EnabledFlag.PadRight(1), 1) Else .EnabledFlag = VBStrToHPStr(Space(1), 1)
                        If AccessFlag IsNot Nothing Then .AccessFlag = VBStrToHPStr(AccessFlag.PadRight(1), 1) Else .AccessFlag = VBStrToHPStr(Space(1), 1)
                        If Filler IsNot Nothing Then .Filler = VBStrToHPStr(Filler.PadRight(18), 18) Else .Filler = VBStrToHPStr(Space(18), 18)

                        .Priority = VarToCOMP(Priority, 4, 0)
                        ' The SecYr and SecYrFlag columns have the same widths and index mapping
                        ' as in the QDBI branch.
                        If SecYr(0) IsNot Nothing Then .SecYr_1 = VBStrToHPStr(SecYr(0).PadRight(4), 4) Else .SecYr_1 = VBStrToHPStr(Space(4), 4)
                        If SecYr(1) IsNot Nothing Then .SecYr_2 = VBStrToHPStr(SecYr(1).PadRight(4), 4) Else .SecYr_2 = VBStrToHPStr(Space(4), 4)
                        If SecYr(2) IsNot Nothing Then .SecYr_3 = VBStrToHPStr(SecYr(2).PadRight(4), 4) Else .SecYr_3 = VBStrToHPStr(Space(4), 4)
                        If SecYr(3) IsNot Nothing Then .SecYr_4 = VBStrToHPStr(SecYr(3).PadRight(4), 4) Else .SecYr_4 = VBStrToHPStr(Space(4), 4)
                        If SecYr(4) IsNot Nothing Then .SecYr_5 = VBStrToHPStr(SecYr(4).PadRight(4), 4) Else .SecYr_5 = VBStrToHPStr(Space(4), 4)
                        If SecYr(5) IsNot Nothing Then .SecYr_6 = VBStrToHPStr(SecYr(5).PadRight(4), 4) Else .SecYr_6 = VBStrToHPStr(Space(4), 4)

                        If SecYrFlag(0) IsNot Nothing Then .SecYrFlag_1 = VBStrToHPStr(SecYrFlag(0).PadRight(1), 1) Else .SecYrFlag_1 = VBStrToHPStr(Space(1), 1)
                        If SecYrFlag(1) IsNot Nothing Then .SecYrFlag_2 = VBStrToHPStr(SecYrFlag(1).PadRight(1), 1) Else .SecYrFlag_2 = VBStrToHPStr(Space(1), 1)
                        If SecYrFlag(2) IsNot Nothing Then .SecYrFlag_3 = VBStrToHPStr(SecYrFlag(2).PadRight(1), 1) Else .SecYrFlag_3 = VBStrToHPStr(Space(1), 1)
                        If SecYrFlag(3) IsNot Nothing Then .SecYrFlag_4 = VBStrToHPStr(SecYrFlag(3).PadRight(1), 1) Else .SecYrFlag_4 = VBStrToHPStr(Space(1), 1)
                        If SecYrFlag(4) IsNot Nothing Then .SecYrFlag_5 = VBStrToHPStr(SecYrFlag(4).PadRight(1), 1) Else .SecYrFlag_5 = VBStrToHPStr(Space(1), 1)
                        If SecYrFlag(5) IsNot Nothing Then .SecYrFlag_6 = VBStrToHPStr(SecYrFlag(5).PadRight(1), 1) Else .SecYrFlag_6 = VBStrToHPStr(Space(1), 1)

                    End With
                    value = sHPInt.AsString
                Catch e As System.Exception
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_USER_CLASS." &
                           "  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_USER_CLASS." &
                                                   "  message>" & e.Message.ToString() & "<stacktrace>" & e.StackTrace.ToString())
                End Try

            End If
            ' Both branches either assign value or throw, so value is always set when this line is
            ' reached.
            Return value
        End Function

#End Region 'AsString -----------------------------------------------------------------------------
#End Region ' Public Methods
#End Region 'Methods ------------------------------------------------------------------------------

    End Structure

#End Region '=============================================================================================

#End Region 'Module -------------------------------------------------------------------------------

End Class
