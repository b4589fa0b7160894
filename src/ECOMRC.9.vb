' Converts an ECOM ID master record between its fields and two fixed-width text layouts chosen by
' a format name: "QDBI" (case and outer spaces ignored) selects a 122-character layout, and any
' other name selects a 110-character one. To write a record, each field is padded or converted
' with the QSSHPNET helpers into the matching private layout structure, held in the shared sHPInt
' or sQDBIInt field. That structure is then marshalled to ANSI bytes, and each byte is mapped to
' one character. Parsing runs the other way: the text is padded and marshalled into the layout,
' and each fixed array becomes a field of a new M_ECOM_ID_MASTER. The interface members forward to
' these methods, and conversion failures show a message box before being rethrown as
' ApplicationException.
Imports System.Text
Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class ECOMRC

    ''' <summary>
    ''' Class/Structure ECOMRC.M_ECOM_ID_MASTER
    ''' </summary>
    Partial Public Structure M_ECOM_ID_MASTER
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Structures"

        ''' <summary>
        ''' Structure M_ECOM_ID_MASTER.HPStruct
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Each field is a fixed-width character array, and field order fixes the byte offsets.
            ''' Under the structure's default ANSI marshalling each char takes one byte, so this
            ''' layout is 8+30+8+2+50+4+4+4 = 110 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcidId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend EcidName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcidNameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcidUserLength() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend EcidRfu() As Char
            ''' <summary>
            ''' The three audit fields are 4 characters wide in this layout, against 8 in
            ''' QDBIStruct; the public AsString pads the audit ID to 4 and fills date and time
            ''' through the COMP conversions.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcidAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcidAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcidAuditTime() As Char

            ''' <summary>
            ''' Function HPStruct.AsString
            ''' </summary>
            Friend Function AsString() As String

                Dim mystr As String

                Try
                    ' Marshal.SizeOf gives the unmanaged size of the layout, 110 here, which sets
                    ' both the byte array length and the buffer length.
                    Dim myMarshalSize As Integer = Marshal.SizeOf(Me)
                    Dim theBytes(0 To Marshal.SizeOf(Me) - 1) As Byte
                    ' The record passes through unmanaged memory because that is where the
                    ' MarshalAs layout is applied; the Finally frees the buffer even when
                    ' StructureToPtr or Copy throws.
                    Dim myBuffer As IntPtr = Marshal.AllocHGlobal(myMarshalSize)
                    Try
                        Marshal.StructureToPtr(Me, myBuffer, True)
                        Marshal.Copy(myBuffer, theBytes, 0, myMarshalSize)
                    Finally
                        Marshal.FreeHGlobal(myBuffer)
                    End Try
                    ' Each byte becomes exactly one character, so the returned string is as long
                    ' as the record.
                    mystr = ECOMRC.M_ECOM_ID_MASTER.HPStruct.ByteArrayToString(theBytes)
                Catch ex As Exception
                    ' The message box blocks until dismissed, and the rethrown exception is caught
                    ' again by the public AsString, which shows a second box and embeds this
                    ' message in its own.
                    MsgBox("Error in Internal AsString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return mystr

            End Function

            ''' <summary>
            ''' Function HPStruct.FromString
            ''' </summary>
            Friend Function FromString(ByVal str As String) As ECOMRC.M_ECOM_ID_MASTER.HPStruct

                ' obj receives a fresh value and Me is used only for its size and type, so the
                ' caller must store the result itself, as the public FromString does with sHPInt.
                Dim obj As ECOMRC.M_ECOM_ID_MASTER.HPStruct

                Try
                    Dim myMarshalSize As Integer = Marshal.SizeOf(Me)
                    ' Padding to the record size (110) makes the ANSI buffer at least as long as
                    ' the structure, so PtrToStructure never reads past its end; characters beyond
                    ' position 110 are copied into the buffer but never read.
                    Dim myBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myMarshalSize)))
                    ' PtrToStructure reads the bytes back in field order, giving each array as
                    ' many characters as its SizeConst.
                    obj = CType(Marshal.PtrToStructure(myBuffer, Me.GetType), ECOMRC.M_ECOM_ID_MASTER.HPStruct)
                    Marshal.FreeHGlobal(myBuffer)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return obj

            End Function

            ''' <summary>
            ''' Function HPStruct.ByteArrayToString
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Dim str As String

                Try
                    ' The size is taken from the shared sHPInt field, which has this same layout,
                    ' so it equals the size that AsString used.
                    Dim myMarshalSize As Integer = Marshal.SizeOf(ECOMRC.M_ECOM_ID_MASTER.sHPInt)
                    ' A Nothing array yields a record-length run of spaces (110) rather than an
                    ' empty string.
                    If byteArray Is Nothing Then
                        str = New String(Space(1), myMarshalSize)
                        Return str
                    End If
                    str = ""
                    ' Chr maps each byte through the current ANSI code page, reversing the ANSI
                    ' marshalling; for example, byte 65 gives "A".
                    For Each b As Byte In byteArray
                        str &= Chr(b).ToString
                    Next
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return str

            End Function

            ''' <summary>
            ''' Function HPStruct.StringToByteArray
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    ' UnicodeEncoding gives two bytes per character, so a 110-character record
                    ' would become 220 bytes, not the one-byte-per-character form that
                    ' ByteArrayToString reads.
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' Structure M_ECOM_ID_MASTER.QDBIStruct
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Same field order as HPStruct, but the three audit fields are 8 characters wide,
            ''' giving 8+30+8+2+50+8+8+8 = 122 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcidId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend EcidName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcidNameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcidUserLength() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend EcidRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcidAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcidAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcidAuditTime() As Char

            ''' <summary>
            ''' Function QDBIStruct.AsString
            ''' </summary>
            Friend Function AsString() As String

                Dim mystr As String

                Try
                    ' Here the size is 122; the remaining steps mirror HPStruct.AsString.
                    Dim myMarshalSize As Integer = Marshal.SizeOf(Me)
                    Dim theBytes(0 To Marshal.SizeOf(Me) - 1) As Byte
                    Dim myBuffer As IntPtr = Marshal.AllocHGlobal(myMarshalSize)
                    Try
                        Marshal.StructureToPtr(Me, myBuffer, True)
                        Marshal.Copy(myBuffer, theBytes, 0, myMarshalSize)
                    Finally
                        Marshal.FreeHGlobal(myBuffer)
                    End Try
                    mystr = ECOMRC.M_ECOM_ID_MASTER.QDBIStruct.ByteArrayToString(theBytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return mystr

            End Function

            ''' <summary>
            ''' Function QDBIStruct.FromString
            ''' </summary>
            Friend Function FromString(ByVal str As String) As ECOMRC.M_ECOM_ID_MASTER.QDBIStruct

                Dim obj As ECOMRC.M_ECOM_ID_MASTER.QDBIStruct

                Try
                    Dim myMarshalSize As Integer = Marshal.SizeOf(Me)
                    ' A shorter string is first padded with spaces to the full 122-character QDBI
                    ' record, as in HPStruct.FromString.
                    Dim myBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(myMarshalSize)))
                    ' The result is returned without changing Me; the public FromString stores it
                    ' in sQDBIInt.
                    obj = CType(Marshal.PtrToStructure(myBuffer, Me.GetType), ECOMRC.M_ECOM_ID_MASTER.QDBIStruct)
                    Marshal.FreeHGlobal(myBuffer)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return obj

            End Function

            ''' <summary>
            ''' Function QDBIStruct.ByteArrayToString
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Dim str As String

                Try
                    ' Measured from the shared sQDBIInt, so a Nothing array gives 122 spaces.
                    Dim myMarshalSize As Integer = Marshal.SizeOf(ECOMRC.M_ECOM_ID_MASTER.sQDBIInt)
                    If byteArray Is Nothing Then
                        str = New String(Space(1), myMarshalSize)
                        Return str
                    End If
                    str = ""
                    For Each b As Byte In byteArray
                        str &= Chr(b).ToString
                    Next
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                Return str

            End Function

            ''' <summary>
            ''' Function QDBIStruct.StringToByteArray
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    ' As in HPStruct, this gives two bytes per character.
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

#End Region

        ''' <summary>
        ''' Function M_ECOM_ID_MASTER.AsString
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString

            Dim mystr As String

            ' UCase(Trim(...)) makes the match ignore case and outer spaces, so " qdbi " selects
            ' the 122-character layout, while any other text, including an empty name, falls to
            ' the HP layout.
            Select Case UCase(Trim((DataFormatString)))
                Case Is = "QDBI"
                    Try
                        ' The shared sQDBIInt is overwritten field by field before serialising, so
                        ' after the call it holds the last record written.
                        With sQDBIInt
                            ' Each text field is padded to its width first, and a Nothing field is
                            ' sent as that many spaces instead.
                            If Me.EcidId IsNot Nothing Then .EcidId = VBStrToHPStr(Me.EcidId.PadRight(8), 8) Else .EcidId = VBStrToHPStr(Space(8), 8)
                            If Me.EcidName IsNot Nothing Then .EcidName = VBStrToHPStr(Me.EcidName.PadRight(30), 30) Else .EcidName = VBStrToHPStr(Space(30), 30)
                            If Me.EcidNameAbbr IsNot Nothing Then .EcidNameAbbr = VBStrToHPStr(Me.EcidNameAbbr.PadRight(8), 8) Else .EcidNameAbbr = VBStrToHPStr(Space(8), 8)
                            If Me.EcidUserLength IsNot Nothing Then .EcidUserLength = VBStrToHPStr(Me.EcidUserLength.PadRight(2), 2) Else .EcidUserLength = VBStrToHPStr(Space(2), 2)
                            If Me.EcidRfu IsNot Nothing Then .EcidRfu = VBStrToHPStr(Me.EcidRfu.PadRight(50), 50) Else .EcidRfu = VBStrToHPStr(Space(50), 50)
                            ' The audit ID is padded to 8 characters in this layout.
                            If Me.EcidAuditId IsNot Nothing Then .EcidAuditId = VBStrToHPStr(Me.EcidAuditId.PadRight(8), 8) Else .EcidAuditId = VBStrToHPStr(Space(8), 8)
                            ' Date and time use the unsigned-number conversions here, unlike the
                            ' HP branch, which uses the COMP ones.
                            .EcidAuditDate = VBDateToHPUnsignedNum(Me.EcidAuditDate)
                            .EcidAuditTime = VarToHPUnsignedNum(Me.EcidAuditTime, 8, 0)
                            ' The nested AsString produces the 122-character text that is returned
                            ' below.
                            mystr = sQDBIInt.AsString()
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Every format name other than QDBI, including an unknown one, uses the HP layout.
                Case Else
                    Try
                        With sHPInt
                            If Me.EcidId IsNot Nothing Then .EcidId = VBStrToHPStr(Me.EcidId.PadRight(8), 8) Else .EcidId = VBStrToHPStr(Space(8), 8)
                            If Me.EcidName IsNot Nothing Then .EcidName = VBStrToHPStr(Me.EcidName.PadRight(30), 30) Else .EcidName = VBStrToHPStr(Space(30), 30)
                            If Me.EcidNameAbbr IsNot Nothing Then .EcidNameAbbr = VBStrToHPStr(Me.EcidNameAbbr.PadRight(8), 8) Else .EcidNameAbbr = VBStrToHPStr(Space(8), 8)
                            If Me.EcidUserLength IsNot Nothing Then .EcidUserLength = VBStrToHPStr(Me.EcidUserLength.PadRight(2), 2) Else .EcidUserLength = VBStrToHPStr(Space(2), 2)
                            If Me.EcidRfu IsNot Nothing Then .EcidRfu = VBStrToHPStr(Me.EcidRfu.PadRight(50), 50) Else .EcidRfu = VBStrToHPStr(Space(50), 50)
                            ' Here the audit ID is padded to 4, matching HPStruct's narrower
                            ' field.
                            If Me.EcidAuditId IsNot Nothing Then .EcidAuditId = VBStrToHPStr(Me.EcidAuditId.PadRight(4), 4) Else .EcidAuditId = VBStrToHPStr(Space(4), 4)
                            ' Date and time use the COMP conversions instead of the
                            ' unsigned-number ones used for QDBI.
                            .EcidAuditDate = VBDateToCOMP(Me.EcidAuditDate)
                            .EcidAuditTime = VarToCOMP(Me.EcidAuditTime, 8, 0)
                            mystr = sHPInt.AsString()
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select

            ' mystr is set only on the success path of either branch; every failure leaves through
            ' a rethrow.
            Return mystr

        End Function

        ''' <summary>
        ''' Function M_ECOM_ID_MASTER.FromString
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As ECOMRC.M_ECOM_ID_MASTER

            Dim myStru As ECOMRC.M_ECOM_ID_MASTER

            Try
                ' The parsed values go into a new structure and Me's own fields are not changed,
                ' though the shared sHPInt or sQDBIInt is replaced by the parsed record.
                myStru = New ECOMRC.M_ECOM_ID_MASTER(Nothing)

                ' The layout choice matches AsString, so text must be parsed with the format name
                ' it was written with; a 122-character QDBI record read as HP would be split at
                ' the HP offsets, with the audit fields read from the wrong positions.
                Select Case UCase(Trim(DataFormatString))
                    Case Is = "QDBI"
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            ' New String turns each fixed array back into text before HPStrToVBStr
                            ' converts it.
                            myStru.EcidId = HPStrToVBStr(New String(.EcidId))
                            myStru.EcidName = HPStrToVBStr(New String(.EcidName))
                            myStru.EcidNameAbbr = HPStrToVBStr(New String(.EcidNameAbbr))
                            myStru.EcidUserLength = HPStrToVBStr(New String(.EcidUserLength))
                            myStru.EcidRfu = HPStrToVBStr(New String(.EcidRfu))
                            myStru.EcidAuditId = HPStrToVBStr(New String(.EcidAuditId))
                            ' Date and time are decoded with the inverse of the unsigned-number
                            ' conversions used by the QDBI branch of AsString.
                            myStru.EcidAuditDate = HPUnsignedNumToVBDate(New String(.EcidAuditDate))
                            myStru.EcidAuditTime = HPUnsignedNumToVar(New String(.EcidAuditTime), 0)
                        End With
                    Case Else
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            myStru.EcidId = HPStrToVBStr(New String(.EcidId))
                            myStru.EcidName = HPStrToVBStr(New String(.EcidName))
                            myStru.EcidNameAbbr = HPStrToVBStr(New String(.EcidNameAbbr))
                            myStru.EcidUserLength = HPStrToVBStr(New String(.EcidUserLength))
                            myStru.EcidRfu = HPStrToVBStr(New String(.EcidRfu))
                            myStru.EcidAuditId = HPStrToVBStr(New String(.EcidAuditId))
                            ' The COMP decoders mirror the HP branch of AsString.
                            myStru.EcidAuditDate = COMPToVBDate(New String(.EcidAuditDate))
                            myStru.EcidAuditTime = COMPToVar(New String(.EcidAuditTime), 0)
                        End With
                End Select

            Catch ex As Exception
                ' Errors from the nested FromString also arrive here, so the user sees a second
                ' message box with the first message embedded.
                MsgBox("Error in Public FromString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>ECOMRC and structure>M_ECOM_ID_MASTER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

            Return (myStru)

        End Function

        ''' <summary>
        ''' Function M_ECOM_ID_MASTER.ObjectToString
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString

            ' Serialises this instance with the given format name, giving the same result as
            ' calling AsString directly.
            Return AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Function M_ECOM_ID_MASTER.StringToObject
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject

            ' The parsed structure is boxed when returned as the interface type, so the caller
            ' holds a copy separate from this instance.
            Return FromString(str, DataFormatString)

        End Function

    End Structure

End Class
