' Maps fixed-length personnel and employer-transmission records onto .NET structures that can be
' marshaled to and from a flat byte layout. D_MASTER_PERS holds a private QDBIStruct whose
' fixed-size Char arrays set every field's byte offset. AsString copies that layout out through
' unmanaged memory into a string with one character per byte. FromString pads incoming text to the
' record length and marshals it back into a new structure. D_MR87_TRANS keeps shared, empty layout
' instances so that GetSize can measure the record length for a format name, and each routine here
' reports a failure in a message box before rethrowing it.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase


Partial Public Class RETSYS

#Region "  Master Files  "

#Region "  MASTER_PERS  "
    ''' <summary>
    ''' Contain data from PERSONNEL file, D-MASTER-PERS
    ''' </summary>
    ''' <remarks>
    ''' Accoring to the COBOL copybooks:
    ''' D-MASTER-PERS.CPY
    ''' </remarks>
    Partial Public Structure D_MASTER_PERS
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Contain data from QDBI file
        ''' </summary>
        ''' <remarks>
        ''' Accoring to the COBOL copybooks:
        ''' D-MASTER-PERS.CPY
        ''' </remarks>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Fields are laid out in declaration order. Under the structure's default ANSI
            ''' character set each Char marshals as one byte, so the record is 108 bytes of key,
            ''' period and names (9+3+4+2+30+30+30), then 72 bytes of flags, codes and periods
            ''' (4+24+24+20), then 50 reserved and 24 audit bytes: 254 in all. Reordering or
            ''' resizing any field shifts every later offset.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend RmpSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RmpDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RmpRepYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RmpRepMonth() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend RmpLastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend RmpFirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend RmpMid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpRetireeFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpRetireeFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpRetireeFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpRetireeFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RmpRetireeCovCode_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RmpRetireeCovCode_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RmpRetireeCovCode_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RmpRetireeCovCode_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RmpRetireeEffRp_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RmpRetireeEffRp_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RmpRetireeEffRp_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RmpRetireeEffRp_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RmpMiscFlag_20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend RmpRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RmpAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RmpAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RmpAuditTime() As Char

            ''' <summary>
            ''' Converts structure to string
            ''' </summary>
            ''' <returns>String</returns>
            Friend Function AsString() As String
                Dim retVal As String = Nothing

                Try
                    ' Get size of structure 
                    Dim Size As Integer = Marshal.SizeOf(Me)

                    ' Create byte array for structure
                    Dim bytes As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}

                    ' Allocate memory
                    Dim ptr As System.IntPtr = Marshal.AllocHGlobal(Size)

                    ' Convert structure to IntPtr and copy to byte array
                    Try
                        ' Writes the fields into the unmanaged block in their marshaled byte form,
                        ' then copies all Size bytes into the managed array so they can be turned
                        ' into text.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, Size)

                        ' Free allocated memory
                    Finally
                        ' Runs whether or not marshaling throws, so the block from AllocHGlobal is
                        ' released on both paths before the outer handler runs.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' The result has one character per byte, so the 254-byte record becomes a
                    ' 254-character string whose positions match the field offsets above.
                    retVal = ByteArrayToString(bytes)
                Catch ex As Exception
                    ' The user sees the failure first, then callers get a new ApplicationException
                    ' whose message embeds the original message and stack trace as text; the
                    ' original exception is not attached as its InnerException.
                    MsgBox("Error in Internal AsString.  " & _
                           "Class>RETSYS " & _
                           "and structure>D_MASTER_PERS.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  " & _
                                                   "Class>RETSYS " & _
                                "and structure>D_MASTER_PERS.  " & _
                                "message>" & ex.Message.ToString & _
                                "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return retVal
            End Function

            ''' <summary>
            ''' Converts string to structure
            ''' </summary>
            ''' <param name="str">String to convert</param>
            ''' <returns>Structure</returns>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' Me supplies only the size and the type to build. The parsed record comes back as
                ' a new value and the current instance is left unchanged, so callers must use the
                ' return value.
                Dim retVal As QDBIStruct

                Try
                    ' Get size of structure 
                    Dim Size As Integer = Marshal.SizeOf(Me)

                    ' Allocate memory
                    Dim pStr As IntPtr
                    ' The text is converted to ANSI, one byte per character, and PtrToStructure
                    ' then reads the full structure size from that buffer, so a shorter string is
                    ' first padded with spaces to the record length.
                    pStr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))

                    ' Reads exactly Size bytes from the ANSI buffer into a new boxed QDBIStruct;
                    ' characters past Size in a longer string are never read. A Nothing string is
                    ' passed through unpadded, so the buffer pointer is zero.
                    Dim ret As Object = Marshal.PtrToStructure(pStr, Me.GetType)
                    ' Unboxes the parsed record; a null result becomes the default structure,
                    ' whose Char arrays are all Nothing.
                    retVal = If(ret Is Nothing, Nothing, CType(ret, QDBIStruct))


                    ' Free allocated memory
                    Marshal.FreeHGlobal(pStr)

                    ' For example, a 10-character input is padded to 254 characters. RmpSsn takes
                    ' its first 9 characters, RmpDiNo takes the 10th plus two spaces, and every
                    ' later field is all spaces.
                    Return retVal
                Catch ex As Exception
                    ' Same reporting as AsString, with the method name in the text so the two
                    ' conversion directions can be told apart in logs or dialogs.
                    MsgBox("Error in Internal FromString.  " & _
                           "Class>RETSYS " & _
                           "and structure>D_MASTER_PERS.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  " & _
                                                   "Class>RETSYS " & _
                                "and structure>D_MASTER_PERS.  " & _
                                "message>" & ex.Message.ToString & _
                                "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Converts byte array to a string
            ''' </summary>
            ''' <param name="byteArray">Byte array</param>
            ''' <returns>String</returns>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim retVal As String

                Try
                    ' A null array yields a blank string as long as the marshaled size of
                    ' sQDBIInt, so callers still get a full-width record rather than Nothing.
                    Dim sQDBIInt_len As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        retVal = New String(CChar(Space(1)), sQDBIInt_len)
                        Return retVal
                    End If
                    Dim retj As String = ""
                    ' Chr maps each byte through the current ANSI code page, with bytes below 128
                    ' as plain ASCII. Zero bytes left in unused positions become Chr(0), not
                    ' spaces, so trimming spaces alone will not clear them.
                    For Each j As Byte In byteArray
                        retj = retj & Chr(CInt(j)).ToString
                    Next
                    retVal = retj
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " & _
                           "Class>RETSYS " & _
                           "and structure>D_MASTER_PERS.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  " & _
                                                   "Class>RETSYS " & _
                                "and structure>D_MASTER_PERS.  " & _
                                "message>" & ex.Message.ToString & _
                                "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return retVal
            End Function

            ''' <summary>
            ''' Converts string to byte array
            ''' </summary>
            ''' <param name="str">String to convert</param>
            ''' <returns>Byte array</returns>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes UTF-16 little-endian with no byte order mark, two
                    ' bytes per character. Its output is twice as long as the
                    ' one-byte-per-character text that AsString produces, so it does not reproduce
                    ' the record's marshaled byte layout.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " & _
                           "Class>RETSYS " & _
                           "and structure>D_MASTER_PERS.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  " & _
                                                   "Class>RETSYS " & _
                                "and structure>D_MASTER_PERS.  " & _
                                "message>" & ex.Message.ToString & _
                                "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
        End Structure

    End Structure
#End Region 'D_MASTER_PERS

#Region "  MR87_TRANS  "
    ''' <summary>
    ''' Captures transmission data from employers.
    ''' The electronic transmission could be from computer tape or diskette.
    ''' </summary>
    Partial Public Structure D_MR87_TRANS
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty are caller-owned state that is never part of the marshaled
        ''' record. Only the String constructor creates Tag and ExtraData, so a default-constructed
        ''' structure has both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' These shared instances are never filled in; they exist so Marshal.SizeOf can measure
        ''' each layout without building a new value per call, and their contents do not matter.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Create structure
        ''' </summary>
        ''' <param name="dummy">Not used</param>
        Public Sub New(ByVal dummy As String)
            ' VB structures cannot declare a parameterless Sub New, so the unused argument is what
            ' lets callers get an instance with these two references already created.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Gets the record size for the given data format
        ''' </summary>
        ''' <param name="DataFormatString">Data format (QDBI or MPE)</param>
        ''' <returns>Size in bytes</returns>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim retVal As Integer

            ' Any value that is not "QDBI" after trimming and upper-casing, including Nothing or
            ' an empty string, gets the MPE size from HPStruct.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf returns the unmanaged byte size of the layout, which is the
                    ' fixed length of one record in this format and the size a reader should step
                    ' by.
                    retVal = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message names GetSizeQDBI or GetSizeMPE so the failing branch can be
                    ' told apart; as elsewhere, the original exception survives only as text in
                    ' the new message.
                    MsgBox("Error in GetSizeQDBI.  " & _
                           "Class>RETSYS " & _
                           "and structure>D_MR87_TRANS.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  " & _
                                                   "Class>RETSYS " & _
                                "and structure>D_MR87_TRANS.  " & _
                                "message>" & ex.Message.ToString & _
                                "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' For example, GetSize(" mpe "), GetSize("MPE"), GetSize("") and
                    ' GetSize(Nothing) all land here and return the HPStruct size.
                    retVal = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  " & _
                           "Class>RETSYS " & _
                           "and structure>D_MR87_TRANS.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  " & _
                                                   "Class>RETSYS " & _
                                "and structure>D_MR87_TRANS.  " & _
                                "message>" & ex.Message.ToString & _
                                "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            ' Each branch either assigns retVal or throws, so a caller never receives an unset
            ' size from a failed measurement.
            Return retVal
        End Function

    End Structure
#End Region 'D_MR87_TRANS

#End Region 'Master Files

End Class
