' Converts PERPAY records between .NET fields and fixed-length character strings for network
' transfer, in two layouts: QDBI, and an HP layout used for every other format name. The nested
' QDBIStruct inside TXOHSTRS marshals itself to and from an ANSI byte record through unmanaged
' memory. TXORRET keeps two shared buffers, sQDBIInt and sHPInt. Its AsString encodes the public
' fields into one of them and returns that buffer's string form, while its FromString parses a
' string into a buffer and decodes it into a new TXORRET. Failures in the conversion methods show
' a message box and are then rethrown as ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

#Region " TXOHSTRS Structure Definition "

    Partial Public Structure TXOHSTRS
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "    Internal Structure TXOHSTRS QDBI (interface to database) structure. "

        ''' <summary>
        ''' Sequential layout with Pack:=1 and ANSI chars puts the fields back to back, one byte per
        ''' char, so the record length is the sum of the SizeConst values: 8+8+8+30+6 = 60, plus
        ''' 12×2 = 24, plus two groups of 12×1 = 24, plus two groups of 12×6 = 144, giving 252.
        ''' Resizing, reordering or adding a field shifts every later byte of the string form.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxohstrsEffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxohstrsAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxohstrsAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxohstrsComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsErRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxohstrsAc_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxohstrsAc_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxohstrsAc_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxohstrsAc_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxohstrsAc_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxohstrsAc_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxohstrsAc_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxohstrsAc_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxohstrsAc_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxohstrsAc_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxohstrsAc_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TxohstrsAc_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsTs_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsTs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsTs_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsTs_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsTs_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsTs_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsTs_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsTs_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsTs_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsTs_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsTs_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsTs_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsIc_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsIc_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsIc_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsIc_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsIc_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsIc_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsIc_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsIc_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsIc_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsIc_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsIc_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TxohstrsIc_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmpeRate_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmpeRate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmpeRate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmpeRate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmpeRate_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmpeRate_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmpeRate_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmpeRate_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmpeRate_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmpeRate_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmpeRate_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmpeRate_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmprRate_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmprRate_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmprRate_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmprRate_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmprRate_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmprRate_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmprRate_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmprRate_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmprRate_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmprRate_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmprRate_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxohstrsEmprRate_12() As Char

            ''' <summary>
            ''' The bytes come from marshalling the structure into unmanaged memory and copying them
            ''' back into a managed array; each byte then becomes one character.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim SizeOfQDBIInt As Integer = Marshal.SizeOf(Me)
                    ' The array is declared with an upper bound one less than the unmanaged size,
                    ' so it holds exactly SizeOf bytes (252).
                    Dim QDBI((Marshal.SizeOf(Me) - 1)) As Byte
                    ' AllocHGlobal memory is not collected by the garbage collector, so the
                    ' Finally frees it whether or not the copy throws.
                    Dim QDBIIntPtr As IntPtr = Marshal.AllocHGlobal(SizeOfQDBIInt)

                    Try
                        Marshal.StructureToPtr(Me, QDBIIntPtr, True)
                        Marshal.Copy(QDBIIntPtr, QDBI, 0, SizeOfQDBIInt)
                    Finally
                        Marshal.FreeHGlobal(QDBIIntPtr)
                    End Try

                    ' ByteArrayToString appends one character per byte, so the returned string is
                    ' as long as the byte array.
                    Return ByteArrayToString(QDBI)

                Catch e As Exception

                    ' The message box blocks until it is dismissed. The ApplicationException that
                    ' follows carries the message and stack trace as text, but not the original
                    ' exception object.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXOHSTRS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXOHSTRS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Me is not changed; a new QDBIStruct is returned, so the caller must assign the
            ''' result, as TXORRET.FromString does with its shared buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Dim conv As QDBIStruct

                Try

                    Dim SizeOfQDBIInt As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads Marshal.SizeOf(Me) bytes (252) from this ANSI copy, so
                    ' a shorter str is first padded with spaces to a full record's length.
                    Dim QDBIIntPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(SizeOfQDBIInt)))

                    ' PtrToStructure fills each char array with SizeConst characters in
                    ' declaration order. A string longer than the record therefore contributes
                    ' only the first 252 bytes of its ANSI copy.
                    conv = CType(Marshal.PtrToStructure(QDBIIntPtr, Me.GetType), QDBIStruct)
                    ' The returned structure holds its own arrays, so the unmanaged copy can be
                    ' freed at once.
                    Marshal.FreeHGlobal(QDBIIntPtr)
                    Return conv

                Catch e As Exception

                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXOHSTRS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXOHSTRS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Each byte becomes one character through Chr. AsString always passes an allocated
            ''' array, so from there only the loop runs; the Nothing branch returns spaces of the
            ''' length Marshal.SizeOf gives for sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String

                Try

                    Dim SizeOfQDBIInt As Integer = Marshal.SizeOf(sQDBIInt)

                    If (byteArray Is Nothing) Then

                        Return StrDup(SizeOfQDBIInt, " ")

                    Else

                        ' A StringBuilder collects the characters, so the string is built once
                        ' rather than once per byte.
                        Dim ans As System.Text.StringBuilder = New System.Text.StringBuilder
                        For Each x As Byte In byteArray
                            ans.Append(Chr(x))
                        Next
                        Return ans.ToString

                    End If

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXOHSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXOHSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' UnicodeEncoding's default is little-endian, and GetBytes writes no byte-order mark,
            ''' so each character gives two bytes; for example, "AB" gives 41 00 42 00. This is not
            ''' the one-byte-per-character form that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try

                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)

                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXOHSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXOHSTRS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

        End Structure
#End Region


    End Structure

#End Region    ' TXOHSTRS Structure

#Region " TXORRET Structure Definition "

    Partial Public Structure TXORRET
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "    Internal data structure definitions, both QDBI and HP3000 compatible types. "

        ''' <summary>
        ''' Every TXORRET instance and every call to AsString, FromString and GetSize reads or
        ''' writes these same two values. Between calls they hold the last record encoded or
        ''' decoded.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing

#End Region

#Region "    Class Variables and Objects "

        ' Other Internal Variables used for bookkeeping purposes.
        Public Tag As Object
        ''' <summary>
        ''' Tag and ExtraData are set only by the one-argument constructor; a TXORRET made with Dim
        ''' or New TXORRET() leaves them Nothing.
        ''' </summary>
        Public ExtraData As Generic.Dictionary(Of String, Object)
        ''' <summary>
        ''' No shown method sets IsDirty, so the record that FromString returns has it False.
        ''' </summary>
        Public IsDirty As Boolean

#End Region

#Region "    Public Properties.  Note that these are the only way the class communicates with   "
#Region "    the outside world.  These object attributes are the user programmer's window "
#Region "    into the class. "


#Region "    Property for field TXORRET-EFF-DATE "
        ''' <summary>
        ''' Property TxorretEffDate uses TXORRET_EFF_DATE.
        ''' </summary>
#If TELTANOR_SQL <> 0 Then
    ' SqlServer Code
        Public TxorretEffDate As DateTime
#Else
        ''' <summary>
        ''' Both branches declare the same type, so TELTANOR_SQL does not change these fields.
        ''' </summary>
        Public TxorretEffDate As DateTime
#End If
#End Region

#Region "    Property for field TXORRET-AUDIT-DATE "
        ''' <summary>
        ''' Property TxorretAuditDate uses TXORRET_AUDIT_DATE.
        ''' </summary>
#If TELTANOR_SQL <> 0 Then
    ' SqlServer Code
        Public TxorretAuditDate As DateTime
#Else
        ''' <summary>
        ''' Dates pass through VBDateToHPUnsignedNum in the QDBI layout and VBDateToCOMP in the HP
        ''' layout, and back through the matching decoders.
        ''' </summary>
        Public TxorretAuditDate As DateTime
#End If
#End Region

#Region "    Property for field TXORRET-AUDIT-ID "
        ''' <summary>
        ''' Property TxorretAuditId uses TXORRET_AUDIT_ID.
        ''' </summary>
#If TELTANOR_SQL <> 0 Then
    ' SqlServer Code
        Public TxorretAuditId As String
#Else
        ''' <summary>
        ''' The audit id takes 8 characters in the QDBI layout but only 4 in the HP layout, so its
        ''' width depends on the format name used.
        ''' </summary>
        Public TxorretAuditId As String
#End If
#End Region

#Region "    Property for field TXORRET-COMMENT "
        ''' <summary>
        ''' Property TxorretComment uses TXORRET_COMMENT.
        ''' </summary>
#If TELTANOR_SQL <> 0 Then
    ' SqlServer Code
        Public TxorretComment As String
#Else
        ''' <summary>
        ''' The comment takes 30 characters in both layouts; a Nothing comment is sent as 30 spaces.
        ''' </summary>
        Public TxorretComment As String
#End If
#End Region

#Region "    Property for field TXORRET-CE-RATE "
        ''' <summary>
        ''' Property TxorretCeRate uses TXORRET_CE_RATE.
        ''' </summary>
#If TELTANOR_SQL <> 0 Then
    ' SqlServer Code
        Public TxorretCeRate As Object
#Else
        ''' <summary>
        ''' The rates are typed Object, so they hold whatever the Var/COMP converters accept and
        ''' whatever HPUnsignedNumToVar or COMPToVar return.
        ''' </summary>
        Public TxorretCeRate As Object
#End If
#End Region

#Region "    Property for field TXORRET-CR-RATE "
        ''' <summary>
        ''' Property TxorretCrRate uses TXORRET_CR_RATE.
        ''' </summary>
#If TELTANOR_SQL <> 0 Then
    ' SqlServer Code
        Public TxorretCrRate As Object
#Else
        Public TxorretCrRate As Object
#End If
#End Region


#End Region
#End Region
#End Region    ' Public Program Variable Definitions

#Region "    Public Class Methods "

        ''' <summary>
        ''' VB structures cannot declare a parameterless constructor, so this one takes a parameter
        ''' it never reads. FromString calls it with Nothing to get a record whose Tag and ExtraData
        ''' are already allocated.
        ''' </summary>
        Public Sub New(ByVal dummy As String)

            Tag = New Object
            ExtraData = New Generic.Dictionary(Of String, Object)

        End Sub

        ''' <summary>
        ''' Get the size of the data for the structure.
        ''' </summary>
        ''' <remarks>This size is expecially useful for working with lists and for efficient data transfer.</remarks>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' The name is trimmed and upper-cased first, as in AsString and FromString, so
            ' "qdbi" or " QDBI" gets the QDBI size here. Any other value, including Nothing,
            ' gets the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then

                Try

                    ' Marshal.SizeOf gives the unmanaged byte length of the buffer's structure
                    ' type, which does not depend on the field values it currently holds.
                    Return Marshal.SizeOf(sQDBIInt)

                Catch ex As Exception

                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            Else

                Try

                    ' The HP size comes from sHPInt's own structure type, so it is computed the
                    ' same way but from a different layout.
                    Return Marshal.SizeOf(sHPInt)

                Catch ex As Exception

                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End If

        End Function

        ''' <summary>
        ''' Produce and return a fixed length string for the structure for network transfer.
        ''' </summary>
        ''' <remarks>This structure can be cast back to a structure of the listed type by using FromString.</remarks>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' Only a trimmed, upper-cased "QDBI" selects the QDBI layout. Every other value,
            ' including the HP names listed at FromString, reaches Case Else.
            Select Case Trim(UCase(DataFormatString))

                Case "QDBI"

                    Try

                        ' The fields are written into the shared sQDBIInt and then serialized from
                        ' it, so these steps must run in this order with no other AsString or
                        ' FromString call in between.
                        With sQDBIInt
                            .TxorretEffDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(TxorretEffDate)
                            .TxorretAuditDate = TELTANORNetBase.QSSHPNET.VBDateToHPUnsignedNum(TxorretAuditDate)
                            ' A Nothing id becomes eight spaces. Otherwise PadRight(8) adds
                            ' trailing spaces, so "JS" becomes "JS" followed by six spaces.
                            ' PadRight never shortens, so a value longer than 8 characters reaches
                            ' VBStrToHPStr unchanged, together with the width 8.
                            If (TxorretAuditId IsNot Nothing) Then
                                .TxorretAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(TxorretAuditId.PadRight(8), 8)
                            Else
                                .TxorretAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(StrDup(8, " "), 8)
                            End If
                            If (TxorretComment IsNot Nothing) Then
                                .TxorretComment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(TxorretComment.PadRight(30), 30)
                            Else
                                .TxorretComment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(StrDup(30, " "), 30)
                            End If
                            ' Both rates go through the same converter with the same arguments 0
                            ' and 6, so CeRate and CrRate are encoded identically.
                            .TxorretCeRate = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(TxorretCeRate, 0, 6)
                            .TxorretCrRate = TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(TxorretCrRate, 0, 6)
                        End With

                        ' The string returned is the filled shared buffer's own string form, so
                        ' its length is set by that buffer's field widths, not by the public field
                        ' values.
                        Return sQDBIInt.AsString

                    Catch ex As Exception

                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    End Try

                Case Else

                    Try

                        With sHPInt
                            ' The HP layout uses the COMP converters for dates and rates instead
                            ' of the unsigned-number ones, so the same value gives different text
                            ' in each layout.
                            .TxorretEffDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(TxorretEffDate)
                            .TxorretAuditDate = TELTANORNetBase.QSSHPNET.VBDateToCOMP(TxorretAuditDate)
                            If (TxorretAuditId IsNot Nothing) Then
                                ' The width here is 4, not 8: a Nothing id becomes four spaces,
                                ' and "JS" becomes "JS" followed by two spaces.
                                .TxorretAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(TxorretAuditId.PadRight(4), 4)
                            Else
                                .TxorretAuditId = TELTANORNetBase.QSSHPNET.VBStrToHPStr(StrDup(4, " "), 4)
                            End If
                            If (TxorretComment IsNot Nothing) Then
                                .TxorretComment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(TxorretComment.PadRight(30), 30)
                            Else
                                .TxorretComment = TELTANORNetBase.QSSHPNET.VBStrToHPStr(StrDup(30, " "), 30)
                            End If
                            .TxorretCeRate = TELTANORNetBase.QSSHPNET.VarToCOMP(TxorretCeRate, 0, 6)
                            .TxorretCrRate = TELTANORNetBase.QSSHPNET.VarToCOMP(TxorretCrRate, 0, 6)
                        End With

                        ' The result has the HP layout; decoding it with FromString requires any
                        ' format name other than QDBI.
                        Return sHPInt.AsString

                    Catch ex As Exception

                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                    End Try

            End Select

        End Function

        ''' <summary>
        ''' Translate the incoming network string into the structure data variable.
        ''' </summary>
        ''' <param name="str"></param>
        ''' <param name="DataFormatString">This is the format variable.  Currently, QDBI is the common external format, "HP3000", "HPE3000", "MPE3000", "MPE/IX" (or nothing) are internal format types.</param>
        ''' <remarks>You'll need to cast the output to the Structure type for your program.</remarks>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXORRET

            Try

                ' conv is a fresh record with new Tag and ExtraData and IsDirty False. The fields
                ' of Me are neither read nor changed, so the result is independent of the instance
                ' it is called on.
                Dim conv As New TXORRET(Nothing)

                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"

                        ' The parsed record replaces the shared buffer, and the lines below read
                        ' from it; the buffer keeps this record until the next call.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' New String turns each fixed-width char array back into text, padding
                        ' included, before the decoder sees it.
                        conv.TxorretEffDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.TxorretEffDate))
                        conv.TxorretAuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.TxorretAuditDate))
                        conv.TxorretAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxorretAuditId))
                        conv.TxorretComment = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxorretComment))
                        ' The rate decoders receive the same 6 that AsString passed when encoding,
                        ' so the encode and decode arguments must stay paired if either is
                        ' changed.
                        conv.TxorretCeRate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxorretCeRate), 6)
                        conv.TxorretCrRate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxorretCrRate), 6)

                    Case Else

                        ' This mirrors AsString's Case Else. A string encoded as QDBI and decoded
                        ' with another format name is cut up along the HP field widths instead.
                        sHPInt = sHPInt.FromString(str)

                        conv.TxorretEffDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.TxorretEffDate))
                        conv.TxorretAuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.TxorretAuditDate))
                        conv.TxorretAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxorretAuditId))
                        conv.TxorretComment = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxorretComment))
                        conv.TxorretCeRate = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxorretCeRate), 6)
                        conv.TxorretCrRate = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxorretCrRate), 6)

                End Select

                ' TXORRET is a structure, so the caller receives a copy of conv.
                Return conv

            Catch ex As Exception

                ' Any failure in parsing or decoding lands here, after the shared buffer may
                ' already hold the new record.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

            End Try

        End Function


#Region " Functions supporting the IMasterfileRetriever "

        ''' <summary>
        ''' The obj argument is ignored; the string always comes from this instance's own fields.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

            Return AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' FromString returns a structure, so returning it as IMasterfileRetriever boxes a copy.
        ''' The caller must cast it back to TXORRET to reach the fields, and changes to the boxed
        ''' copy do not reach any other copy.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject

            Return FromString(str, DataFormatString)

        End Function

#End Region

#End Region    ' Public Class Methods


    End Structure

#End Region    ' TXORRET Structure

End Class
