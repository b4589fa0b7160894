Partial Public Class GLDSYS

    ''' <summary>
    ''' Container for a BAAN database table record.  You can declare instances of this structure
    ''' within your class that inherits the GLDSYS class (through an instance of the GLDSYS class).
    ''' </summary>
    ''' <remarks>
    ''' Inside your class, if you have a need to use this structure, here is an example of creating
    ''' an instance of this structure in your class:
    ''' Private MyRecord as Structures.GLDSYS_BAAN.D_PO_REQ_CHG_HDR
    ''' </remarks>
    Partial Public Structure D_PO_REQ_CHG_HDR
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Disable Warning SC0024 ' Potential uninitialized variables
#Disable Warning SC0021 ' Potential variables used before initialized
#Disable Warning SC0018 ' Non-static field used in static method
#Disable Warning SC0016 ' Potential use of UnInitialized variable in structure
        Partial Private Structure HPStruct

            ''' <summary>
            ''' Populates this structure based on a string.
            ''' </summary>
            ''' <param name="str">String containing this structure's contents</param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim RecSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    If str IsNot Nothing Then str = str.PadRight(RecSize)
                    ' The string is converted to ANSI bytes in unmanaged memory that only
                    ' FreeHGlobal releases.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str)
                    Dim aStruct As HPStruct
                    ' Only the type of Me matters here; the returned structure is built entirely
                    ' from the buffer contents.
                    aStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return aStruct
                Catch ex As Exception
                    ' The message box is shown first, then an ApplicationException still reaches
                    ' the caller. The original exception survives only as text in the message and
                    ' is not attached as the inner exception.
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts this binary array to a string.
            ''' </summary>
            ''' <param name="byteArray">Byte array</param>
            ''' <returns>String</returns>
            ''' <remarks></remarks>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim RecSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        ' A missing array becomes a blank record: RecSize space characters rather
                        ' than an empty string, so fixed-width parsing still finds every field.
                        ByteArrayToString = New String(CType(Space(1), Char), RecSize)
                    Else
                        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            ' Each byte becomes exactly one character, so byte offsets in the
                            ' record stay equal to character positions in the string.
                            sb.Append(Chr(b))
                        Next
                        ByteArrayToString = sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts a string to a byte array.
            ''' </summary>
            ''' <param name="str">String</param>
            ''' <returns>Byte array</returns>
            ''' <remarks></remarks>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    StringToByteArray = enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure ''  HP-specific structure

        ''' <summary>
        ''' Sequential layout puts the fields in declaration order with no gaps between these
        ''' one-byte Char arrays. Each field's offset is the sum of the sizes before it, so PociPoNo
        ''' starts at byte 7 (3 + 4). Reordering or resizing a field shifts every later offset.
        ''' </summary>
        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)>
        Private Structure QDBIStruct

            ''' <summary>
            ''' With the default ANSI character set each Char takes one byte, so this record is 231
            ''' bytes: 3+4+6+2+8+6+8+4×30+8+3+39+8+8+8. When written, each array must hold exactly
            ''' its SizeConst characters, or StructureToPtr refuses it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend PociDiNo() As Char ''  Bank Number (Usually 021)
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PociYrNo() As Char ''  Year received
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PociPoNo() As Char ''  PO number
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PociSeqNo() As Char ''     Change sequence number
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PociChgDate() As Char ''     Change date
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend PociChgType() As Char ''     Change Type
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PociChgUser() As Char ''     User ID
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend PociDesc_1() As Char '''     Description
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend PociDesc_2() As Char ''     Description
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend PociDesc_3() As Char ''     Description
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend PociDesc_4() As Char ''     Description
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PociDatePrinted() As Char ''     Date printed
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend PociVeCoNo() As Char ''     Vendor #
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=39)> Friend PociRfu() As Char '''     RFU
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PociAuditDate() As Char ''   TIMESTAMP
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PociAuditTime() As Char ''   TIMESTAMP
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PociAuditId() As Char ''   TIMESTAMP

            ''' <summary>
            ''' Converts this structure to a string.
            ''' </summary>
            ''' <returns>String</returns>
            ''' <remarks></remarks>
            Friend Function AsString() As String
                Try
                    Dim Size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim Arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim Ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Size)

                    ' The unmanaged buffer must be filled and copied into Arr before FreeHGlobal
                    ' runs. Arr is sized to Size so the copy takes the whole record.
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, Ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(Ptr, Arr, 0, Size)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(Ptr)
                    End Try
                    ' The resulting string has one character per record byte, so its length equals
                    ' the 231-byte record size.
                    Return ByteArrayToString(Arr)
                Catch ex As Exception
                    ' The user sees the error, and the caller must still handle the
                    ' ApplicationException thrown next.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Populates this structure based on a string.
            ''' </summary>
            ''' <param name="str">String containing this structure's contents</param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim RecSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    If str IsNot Nothing Then str = str.PadRight(RecSize)
                    ' StringToHGlobalAnsi converts through the system ANSI code page, the same one
                    ' Chr uses in ByteArrayToString, so bytes above 127 return to their original
                    ' value.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str)
                    Dim aStruct As QDBIStruct
                    ' PtrToStructure copies the bytes into a new managed structure, which is why
                    ' the unmanaged buffer can be freed on the next line. Me is used only for its
                    ' type; its field values are ignored.
                    aStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return aStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts this binary array to a string.
            ''' </summary>
            ''' <param name="byteArray">Byte array</param>
            ''' <returns>String</returns>
            ''' <remarks></remarks>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim RecSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        ' A missing array becomes a blank record of RecSize spaces, 231 for this
                        ' layout.
                        ByteArrayToString = New String(CType(Space(1), Char), RecSize)
                    Else
                        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            ' One character per byte keeps string positions aligned with the field
                            ' offsets above.
                            sb.Append(Chr(b))
                        Next
                        ByteArrayToString = sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts a string to a byte array.
            ''' </summary>
            ''' <param name="str">String</param>
            ''' <returns>Byte array</returns>
            ''' <remarks></remarks>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character, little-endian, so "AB"
                    ' becomes 41 00 42 00. The result is twice the string length, not the
                    ' one-byte-per-character record layout.
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    StringToByteArray = enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_PO_REQ_CHG_HDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure ''  QDBI-specific structure
#Enable Warning SC0016 ' Potential use of UnInitialized variable in structure
#Enable Warning SC0018 ' Non-static field used in static method
#Enable Warning SC0021 ' Potential variables used before initialized
#Enable Warning SC0024 ' Potential uninitialized variables

    End Structure  ''  D_PO_REQ_CHG_HDR
    ''' <summary>
    ''' Container for a BAAN database table record.  You can declare instances of this structure
    ''' within your class that inherits the GLDSYS class (through an instance of the GLDSYS class).
    ''' </summary>
    ''' <remarks>
    ''' Inside your class, if you have a need to use this structure, here is an example of creating
    ''' an instance of this structure in your class:
    ''' Private MyRecord as Structures.GLDSYS_BAAN.D_PO_REQ_CHG_LOG
    ''' </remarks>
    Partial Public Structure D_PO_REQ_CHG_LOG
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Disable Warning SC0024 ' Potential uninitialized variables
#Disable Warning SC0020 ' Public variable maybe uninitialized
#Disable Warning SC0021 ' Potential variables used before initialized
#Disable Warning SC0018 ' Non-static field used in static method
#Disable Warning SC0016 ' Potential use of UnInitialized variable in structure
        Public Tag As Object

        ''' <summary>
        ''' Like Tag, this is extra data for the caller and not a record column; it is Nothing
        ''' unless the New(dummy) constructor ran.
        ''' </summary>
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)

        ''' <summary>
        ''' Indicates if the class has a property that has been changed, but not yet saved.
        ''' </summary>
        ''' <remarks></remarks>
        Public IsDirty As Boolean

        Public PochDiNo As String  ''  CHAR 3 Bank Number (Hard-coded to 021)
        Public PochYrNo As String  ''  CHAR 4 Year received
        Public PochPoNo As String  ''  CHAR 6 PO number
        Public PochSeqNo As String  ''  CHAR 2 Change sequence number
        Public PochChgType As String  ''  CHAR 6 Change Type
        Public PochItemNo As String  ''  CHAR 2 Item Number
        Public PochLineNo As String  ''  CHAR 2 Attribute Number
        Public PochFromVal As String  ''  CHAR 40 From Value
        Public PochToVal As String  ''  CHAR 40 To Value
        Public PochChgUser As String  ''  CHAR Requester / Tracking User (0000000001)
        ''' <summary>
        ''' Stored as a Date although the record field is YYYYMMDD text, so conversion to and from
        ''' the 8-character form happens outside this structure.
        ''' </summary>
        Public PochAuditDate As Date  ''  CHAR Audit date (YYYYMMDD)
        ''' <summary>
        ''' The time is held as a number in HHMMSSHH form, so 13:45:30.25 is 13453025, and the
        ''' largest value, 23595999, fits in an Integer. Leading zeros are lost, so 09:05:00.00 is
        ''' stored as 9050000 and needs padding back to 8 digits for a CHAR field.
        ''' </summary>
        Public PochAuditTime As Integer  ''  CHAR Audit time (HHMMSSHH)
        Public PochAuditId As String  ''  CHAR Audit userid

        ''' <summary>
        ''' Marshal.SizeOf reads the size from the structure's type, not its contents, so a default
        ''' instance is enough to measure the HP layout.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing   ''  for getting the size

        ''' <summary>
        ''' A default instance is enough for SizeOf; this one yields the 231-byte QDBI size.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = Nothing   ''  for getting the size

        ''' <summary>
        ''' Constructor for this structure.  You should always name
        ''' your instance of this structure .MyRecord to maintain consistency.
        ''' </summary>
        ''' <param name="dummy">Dummy variable (needs to be passed but it isn't used)</param>
        ''' <remarks></remarks>
        Public Sub New(dummy As String)
            ' A structure always has a parameterless constructor that leaves Tag and ExtraData as
            ' Nothing. Only this constructor allocates them, so callers that use ExtraData must
            ' create the record through New(dummy).
            Me.Tag = New Object
            Me.ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Any value other than "QDBI", including Nothing or an empty string, selects the HP
            ' layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_PO_REQ_CHG_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function  ''  GetSize
#Enable Warning SC0016 ' Potential use of UnInitialized variable in structure
#Enable Warning SC0018 ' Non-static field used in static method
#Enable Warning SC0021 ' Potential variables used before initialized
#Enable Warning SC0020 ' Public variable maybe uninitialized
#Enable Warning SC0024 ' Potential uninitialized variables
    End Structure ''  D_PO_REQ_CHG_LOG

End Class     ''  GLDSYS
