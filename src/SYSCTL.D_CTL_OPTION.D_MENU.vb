' Converts SYSCTL records between .NET values and fixed-width text in two layouts, chosen by a
' format string: "QDBI", or the HP layout for anything else. D_MENU holds a menu record as plain
' public fields. Its AsString pads or converts those fields with QSSHPNET helpers into one of two
' shared layout records and returns that record's own text, and GetSize reports the marshaled byte
' size of the same layout. For D_CTL_OPTION's QDBI record, FromString goes the other way: it
' copies a string's ANSI bytes into unmanaged memory and marshals them back into a structure.
' Every method catches any exception, shows it in a message box and rethrows it as an
' ApplicationException carrying the original message and stack trace.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Runtime.CompilerServices
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class SYSCTL
    'Declare Structure
    Partial Public Structure D_CTL_OPTION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Reads a record from the string's ANSI bytes, taken from the start of the string. A
            ''' shorter string is first padded with spaces to a full record, because PtrToStructure
            ''' reads the whole layout from the buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As SYSCTL.D_CTL_OPTION.QDBIStruct
                Try

                    ' Marshal.SizeOf(Me) is the unmanaged size of the layout in bytes. With a
                    ' single-byte ANSI code page, one character becomes one byte, so padding to
                    ' this many characters covers the whole record: if the record were 200 bytes,
                    ' a 10-character string would get 190 spaces appended.
                    Dim strRecSize As Integer = Marshal.SizeOf(Me)

                    ' A Nothing string is passed on without padding. PadRight only lengthens, so a
                    ' string longer than the record is not cut here.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(strRecSize)))
                    'Type of structure
                    Dim result As SYSCTL.D_CTL_OPTION.QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)

                    ' PtrToStructure has already copied the fields into result, so the unmanaged
                    ' buffer is no longer needed and is released before returning.
                    Marshal.FreeHGlobal(ptr)
                    Return result
                Catch e As System.Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                    ' The caller sees only this ApplicationException, after the user has dismissed
                    ' the box above, and the original exception survives only as text in its
                    ' message.
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into one character with Chr, so the result has one character per
            ''' byte. VB's Chr maps byte values above 127 through the current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The record size is taken here only for the Nothing case below.
                    Dim strRecSize As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' Space(1) becomes its single space character here, so the result is
                        ' strRecSize spaces. An empty array is not Nothing, so it skips this line
                        ' and gives an empty string.
                        Return New String(Space(1), strRecSize)
                    End If

                    Dim str As New System.Text.StringBuilder

                    ' Example: the bytes 65, 66, 32 give "AB ".
                    For Each Ascii As Byte In byteArray
                        str.Append(Chr(Ascii))
                    Next

                    Return str.ToString

                Catch e As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding gives UTF-16 little-endian with no byte-order mark, two bytes per
            ''' character, so this is not the reverse of ByteArrayToString. "AB" becomes 65, 0, 66,
            ''' 0, which ByteArrayToString would turn into four characters, with Chr(0) after each
            ''' letter.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding

                    ' A Nothing string makes GetBytes throw, which ends in the
                    ' ApplicationException below.
                    Return encoding.GetBytes(str)

                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_CTL_OPTION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure
    End Structure
    Partial Public Structure D_MENU
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are allocated only by the String constructor. Neither they nor IsDirty
        ''' are read by AsString.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' The fields from UserId through Filler make up the record. AsString writes each string
        ''' field at a fixed width, and a Nothing field is written as spaces, exactly like an empty
        ''' one.
        ''' </summary>
        Public UserId As String
        Public GroupId As String
        ''' <summary>
        ''' The user-group fields UserGroupUser through UgmMenuId, like Pic, are written only in the
        ''' HP layout. Filler is written only in the QDBI layout.
        ''' </summary>
        Public UserGroupUser As String
        Public UserGroupGroup As String
        Public UgmUser As String
        Public UgmGroup As String
        Public UgmMenuId As String
        Public MenuId As String
        Public Desc As String
        Public AbbrDesc As String
        Public AuditId As String
        ''' <summary>
        ''' AuditDate, AuditTime and Seq are passed to QSSHPNET converters instead of being padded.
        ''' AuditTime and Seq go with the same arguments 8 and 0 in both layouts.
        ''' </summary>
        Public AuditDate As Date
        Public AuditTime As Integer
        Public RecType As String
        Public MenuType As String
        Public Level As String
        Public EnabledFlag As String
        Public Pic As String
        Public Rfu50 As String
        Public Seq As Integer
        Public Filler As String
        ''' <summary>
        ''' One shared scratch record per layout serves every D_MENU value. AsString overwrites it
        ''' and serializes it within a single call, so two AsString calls for the same layout must
        ''' not overlap across threads.
        ''' </summary>
        Private Shared sHPInt As New SYSCTL.D_MENU.HPStruct
        Private Shared sQDBIInt As New SYSCTL.D_MENU.QDBIStruct

        ''' <summary>
        ''' A structure can't declare a parameterless Sub New, so this overload is how callers get
        ''' Tag and ExtraData allocated. A default D_MENU leaves both Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The argument is trimmed and uppercased first, as AsString does. "qdbi" therefore
            ' gets the QDBI size here and the QDBI layout from AsString. Any other value,
            ' including Nothing, gives the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' This is the marshaled unmanaged byte size of the shared QDBI record, not a
                    ' count of its fields.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch e As System.Exception
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_MENU.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_MENU.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any format other than QDBI reports the HP record's marshaled size, matching
                    ' the layout AsString builds for that format.
                    Return Marshal.SizeOf(sHPInt)
                Catch e As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_MENU.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                    Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_MENU.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Fills the shared record for the chosen layout field by field, then returns that record's
        ''' own AsString text. The format test is the same as in GetSize, so GetSize with the same
        ''' argument describes the same layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' Each string field is right-padded to its width, and VBStrToHPStr
                            ' gets the same width: UserId "ADMIN" becomes ADMIN plus 25 spaces. A
                            ' value longer than its width reaches the helper unshortened, so the
                            ' helper decides what happens to the excess.
                            If UserId IsNot Nothing Then
                                .UserId = QSSHPNET.VBStrToHPStr(UserId.PadRight(30), 30)
                            Else
                                .UserId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If GroupId IsNot Nothing Then
                                .GroupId = QSSHPNET.VBStrToHPStr(GroupId.PadRight(48), 48)
                            Else
                                .GroupId = QSSHPNET.VBStrToHPStr(Space(48), 48)
                            End If
                            If MenuId IsNot Nothing Then
                                .MenuId = QSSHPNET.VBStrToHPStr(MenuId.PadRight(48), 48)
                            Else
                                .MenuId = QSSHPNET.VBStrToHPStr(Space(48), 48)
                            End If
                            If Desc IsNot Nothing Then
                                .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(60), 60)
                            Else
                                .Desc = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If
                            If AbbrDesc IsNot Nothing Then
                                .AbbrDesc = QSSHPNET.VBStrToHPStr(AbbrDesc.PadRight(12), 12)
                            Else
                                .AbbrDesc = QSSHPNET.VBStrToHPStr(Space(12), 12)
                            End If
                            If AuditId IsNot Nothing Then
                                ' AuditId is 8 wide in this layout but only 4 wide in the HP
                                ' branch.
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' The date, time and sequence use the unsigned-number converters here,
                            ' while the HP branch uses the COMP converters for the same three
                            ' fields.
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                            If RecType IsNot Nothing Then
                                .RecType = QSSHPNET.VBStrToHPStr(RecType.PadRight(1), 1)
                            Else
                                .RecType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If MenuType IsNot Nothing Then
                                .MenuType = QSSHPNET.VBStrToHPStr(MenuType.PadRight(1), 1)
                            Else
                                .MenuType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Level IsNot Nothing Then
                                .Level = QSSHPNET.VBStrToHPStr(Level.PadRight(1), 1)
                            Else
                                .Level = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If EnabledFlag IsNot Nothing Then
                                .EnabledFlag = QSSHPNET.VBStrToHPStr(EnabledFlag.PadRight(1), 1)
                            Else
                                .EnabledFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Rfu50 IsNot Nothing Then
                                .Rfu50 = QSSHPNET.VBStrToHPStr(Rfu50.PadRight(50), 50)
                            Else
                                .Rfu50 = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            .Seq = QSSHPNET.VarToHPUnsignedNum(Seq, 8, 0)
                            ' Filler is the last field written in this layout. The HP branch
                            ' writes no Filler but does write Pic and the five user-group fields,
                            ' which this branch leaves out.
                            If Filler IsNot Nothing Then
                                .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(16), 16)
                            Else
                                .Filler = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                        End With
                        ' The returned text comes from the shared record just filled, so it
                        ' reflects only this call's field values.
                        Return sQDBIInt.AsString()
                    Catch e As System.Exception
                        ' Reached if any padding or conversion above throws. The shared QDBI
                        ' record is then left only partly refilled.
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_MENU.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                        Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_MENU.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    End Try
                ' Everything except a trimmed, uppercased "QDBI" lands here, including Nothing, an
                ' empty string and misspellings.
                Case Else
                    Try
                        With sHPInt
                            If UserId IsNot Nothing Then
                                .UserId = QSSHPNET.VBStrToHPStr(UserId.PadRight(30), 30)
                            Else
                                .UserId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If GroupId IsNot Nothing Then
                                .GroupId = QSSHPNET.VBStrToHPStr(GroupId.PadRight(48), 48)
                            Else
                                .GroupId = QSSHPNET.VBStrToHPStr(Space(48), 48)
                            End If
                            ' UserGroupUser is the first of the five user-group fields that only
                            ' this layout carries. Like the others, it is padded to its width or
                            ' written as spaces when Nothing.
                            If UserGroupUser IsNot Nothing Then
                                .UserGroupUser = QSSHPNET.VBStrToHPStr(UserGroupUser.PadRight(30), 30)
                            Else
                                .UserGroupUser = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If UserGroupGroup IsNot Nothing Then
                                .UserGroupGroup = QSSHPNET.VBStrToHPStr(UserGroupGroup.PadRight(48), 48)
                            Else
                                .UserGroupGroup = QSSHPNET.VBStrToHPStr(Space(48), 48)
                            End If
                            If UgmUser IsNot Nothing Then
                                .UgmUser = QSSHPNET.VBStrToHPStr(UgmUser.PadRight(30), 30)
                            Else
                                .UgmUser = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If
                            If UgmGroup IsNot Nothing Then
                                .UgmGroup = QSSHPNET.VBStrToHPStr(UgmGroup.PadRight(48), 48)
                            Else
                                .UgmGroup = QSSHPNET.VBStrToHPStr(Space(48), 48)
                            End If
                            If UgmMenuId IsNot Nothing Then
                                .UgmMenuId = QSSHPNET.VBStrToHPStr(UgmMenuId.PadRight(48), 48)
                            Else
                                .UgmMenuId = QSSHPNET.VBStrToHPStr(Space(48), 48)
                            End If
                            If MenuId IsNot Nothing Then
                                .MenuId = QSSHPNET.VBStrToHPStr(MenuId.PadRight(48), 48)
                            Else
                                .MenuId = QSSHPNET.VBStrToHPStr(Space(48), 48)
                            End If
                            If Desc IsNot Nothing Then
                                .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(60), 60)
                            Else
                                .Desc = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If
                            If AbbrDesc IsNot Nothing Then
                                .AbbrDesc = QSSHPNET.VBStrToHPStr(AbbrDesc.PadRight(12), 12)
                            Else
                                .AbbrDesc = QSSHPNET.VBStrToHPStr(Space(12), 12)
                            End If
                            If AuditId IsNot Nothing Then
                                ' With a width of 4, an AuditId such as "ABCDEF" is passed whole
                                ' with width 4, because PadRight never shortens a string.
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' The COMP converters take the place of the unsigned-number converters
                            ' used for these fields in the QDBI branch.
                            .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                            .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                            If RecType IsNot Nothing Then
                                .RecType = QSSHPNET.VBStrToHPStr(RecType.PadRight(1), 1)
                            Else
                                .RecType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If MenuType IsNot Nothing Then
                                .MenuType = QSSHPNET.VBStrToHPStr(MenuType.PadRight(1), 1)
                            Else
                                .MenuType = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Level IsNot Nothing Then
                                .Level = QSSHPNET.VBStrToHPStr(Level.PadRight(1), 1)
                            Else
                                .Level = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If EnabledFlag IsNot Nothing Then
                                .EnabledFlag = QSSHPNET.VBStrToHPStr(EnabledFlag.PadRight(1), 1)
                            Else
                                .EnabledFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            ' Pic is 16 wide and appears only in this layout.
                            If Pic IsNot Nothing Then
                                .Pic = QSSHPNET.VBStrToHPStr(Pic.PadRight(16), 16)
                            Else
                                .Pic = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If
                            If Rfu50 IsNot Nothing Then
                                .Rfu50 = QSSHPNET.VBStrToHPStr(Rfu50.PadRight(50), 50)
                            Else
                                .Rfu50 = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            ' Seq is the last field this layout writes.
                            .Seq = QSSHPNET.VarToCOMP(Seq, 8, 0)
                        End With
                        ' As in the QDBI branch, the text comes from the shared record that this
                        ' call has just overwritten.
                        Return sHPInt.AsString()
                    Catch e As System.Exception
                        ' A failure in any HP conversion above lands here and leaves the shared HP
                        ' record only partly refilled.
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_MENU.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                        Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_MENU.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    End Try
            End Select
        End Function

    End Structure
End Class
