' Describes one control record in two fixed-width character layouts, HP at 114 characters and QDBI
' at 120, and converts each layout between a flat string and its fields. Each layout's FromString
' pads the text to the layout width, copies it into unmanaged memory as ANSI bytes and reads it
' back as a new structure. AsString marshals the structure out and turns each byte back into one
' character, so the string it returns is as wide as the layout. Both layouts are private to
' D_RCA_CONTROL, and field order and widths alone fix every offset. D_RCA_PRL_CODES sets up its
' holder fields through a one-argument constructor and reports its record width for a named
' format.
Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.TeltanorCommonTypes

Partial Public Class RETSYS


    Partial Public Structure D_RCA_CONTROL
        Implements IMasterfileRetriever


        ''' <summary>
        ''' HP layout: 23 Char arrays marshaled inline at one ANSI byte each, in declaration order,
        ''' for 114 bytes. A field's offset is the sum of the widths before it, so RcmSsn starts at
        ''' 2+1 = 3 and ends at 11, and RcmRetSystem sits at 24 to 25. Changing any SizeConst shifts
        ''' every later field and changes the width that FromString and AsString work with.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RcmDiSsn() As Char
            ''' <summary>
            ''' One character at offset 2 sits between the two-character RcmDiSsn and the
            ''' nine-character RcmSsn; RcmSsn02 and RcmSsn2 repeat the same 1+9 pattern at offsets
            ''' 14 to 23.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RcmSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend RcmSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RcmYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RcmSsn02() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend RcmSsn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RcmRetSystem() As Char
            ''' <summary>
            ''' The control hours, payback amount and each date or audit field take four characters
            ''' here, half the eight that QDBI gives them, so the two layouts cannot be swapped
            ''' character for character.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RcmStrsControlHours() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RcmPersControlHours() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RcmOverrideFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RcmMr87Flag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RcmPaybacks() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RcmPaybackAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RcmPaybackStartDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RcmPaybackEndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RcmLeaveAbsenceStartDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RcmLeaveAbsenceEndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RcmMemberDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RcmRetireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RcmAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RcmAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RcmAuditTime() As Char
            ''' <summary>
            ''' The trailing 36 characters fill offsets 78 to 113, bringing the record to 114.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)>
            Friend RcmRfu() As Char

            ''' <summary>
            ''' Marshals Me into an unmanaged block of exactly Marshal.SizeOf(Me) bytes, copies
            ''' those bytes into a managed buffer and turns them into a string with one character
            ''' per byte, so the result here is 114 characters. The block is freed in Finally even
            ''' when marshaling throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim mySize As Integer = Marshal.SizeOf(Me)
                    Dim myBuffer(Marshal.SizeOf(Me) - 1) As Byte

                    ' Allocate the memory to the pointer.
                    Dim myPointermem As IntPtr = Marshal.AllocHGlobal(mySize)

                    ' Create a pointer to the structure
                    Try
                        Marshal.StructureToPtr(Me, myPointermem, True)

                        ' Now copy from the pointer to the buffer
                        Marshal.Copy(myPointermem, myBuffer, 0, mySize)

                        ' Free the pointer 
                    Finally
                        Marshal.FreeHGlobal(myPointermem)
                    End Try

                    ' Convert to string
                    AsString = ByteArrayToString(myBuffer)
                Catch ex As Exception
                    ' Every failure is shown in a blocking message box and then thrown again as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace; the original exception is not attached as the inner exception.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses str into a new HPStruct and returns it. Me supplies only the size and type
            ''' and is not changed, so callers must use the returned value.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim datasize As Integer = Marshal.SizeOf(Me) ' supposed to be fixed length!!!????
                    Dim MyData As HPStruct
                    ' StringToHGlobalAnsi turns each character into one ANSI byte to match the
                    ' layout. PtrToStructure then reads only Marshal.SizeOf(Me) bytes, 114 here,
                    ' so a shorter str is first padded with spaces to that length and anything
                    ' past that width is ignored.
                    Dim SourcePtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(datasize)))
                    ' A Nothing str reaches StringToHGlobalAnsi unpadded and gives a zero pointer,
                    ' for which PtrToStructure returns Nothing; the next line then falls back to a
                    ' default HPStruct whose arrays are unset.
                    Dim Source As Object = Marshal.PtrToStructure(SourcePtr, Me.GetType)
                    MyData = If(Source Is Nothing, New HPStruct, CType(Source, HPStruct))
                    Marshal.FreeHGlobal(SourcePtr)
                    Return MyData
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds the string one character per byte through Chr, so a 114-byte buffer gives a
            ''' 114-character string; bytes above 127 map through the current code page. A Nothing
            ''' buffer instead gives a run of spaces as long as Marshal.SizeOf(sHPInt).
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Dim ItemSize As Integer
                Try
                    ItemSize = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), ItemSize)
                        Exit Function
                    End If
                    Dim sTemp As String = ""
                    For Each bb As Byte In byteArray
                        sTemp &= Chr(bb).ToString
                    Next
                    ByteArrayToString = sTemp
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes str as UTF-16 with two bytes per character, so "AB" gives four bytes, unlike
            ''' the one-byte-per-character ANSI form that FromString and AsString use for the
            ''' layout.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI (Editor) layout (typically string character data from display)
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI layout: 19 Char arrays at one ANSI byte each, for 120 bytes. RcmDiSsn takes 0
            ''' to 2, RcmSsn 3 to 11, RcmYrNo 12 to 15 and RcmRetSystem 16 to 17, and the two
            ''' control-hour fields then fill 18 to 33.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend RcmDiSsn() As Char
            ''' <summary>
            ''' There is a single nine-character RcmSsn here, with no one-character prefix fields
            ''' and no second SSN pair as in HP.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend RcmSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RcmYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RcmRetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RcmStrsControlHours() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RcmPersControlHours() As Char
            ''' <summary>
            ''' The two one-character flags land at offsets 34 and 35, the same positions as in HP,
            ''' because both layouts have used exactly 34 characters by this point.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RcmOverrideFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RcmMr87Flag() As Char
            ''' <summary>
            ''' RcmPaybacks takes 36 to 39, and the ten eight-character fields from RcmPaybackAmount
            ''' through RcmAuditTime fill 40 to 119; there is no reserved tail as in HP.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RcmPaybacks() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RcmPaybackAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RcmPaybackStartDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RcmPaybackEndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RcmLeaveAbsenceStartDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RcmLeaveAbsenceEndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RcmMemberDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RcmRetireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RcmAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RcmAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RcmAuditTime() As Char

            ''' <summary>
            ''' Same steps as HP's AsString, giving a 120-character string for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim mySize As Integer = Marshal.SizeOf(Me)
                    Dim myBuffer(Marshal.SizeOf(Me) - 1) As Byte

                    ' Allocate the memory to the pointer.
                    Dim myPointermem As IntPtr = Marshal.AllocHGlobal(mySize)

                    ' Create a pointer to the structure
                    Try
                        Marshal.StructureToPtr(Me, myPointermem, True)

                        ' Now copy from the pointer to the buffer
                        Marshal.Copy(myPointermem, myBuffer, 0, mySize)

                        ' Free the pointer 
                    Finally
                        Marshal.FreeHGlobal(myPointermem)
                    End Try

                    ' Convert to string
                    AsString = ByteArrayToString(myBuffer)
                Catch ex As Exception
                    ' The messages name D_RCA_CONTROL but not the nested layout, so an HP failure
                    ' and a QDBI failure read alike.
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new QDBIStruct parsed from str and leaves Me unchanged; a Nothing str
            ''' yields a default structure, as in HP.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim datasize As Integer = Marshal.SizeOf(Me) ' supposed to be fixed length!!!????
                    Dim MyData As QDBIStruct
                    ' As in HP, each character becomes one ANSI byte. Only the first 120 bytes are
                    ' read, so a shorter str is first padded with spaces to that length and
                    ' anything longer is ignored.
                    Dim SourcePtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(datasize)))
                    Dim Source As Object = Marshal.PtrToStructure(SourcePtr, Me.GetType)
                    MyData = If(Source Is Nothing, New QDBIStruct, CType(Source, QDBIStruct))
                    Marshal.FreeHGlobal(SourcePtr)
                    Return MyData
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same as HP's helper, except that a Nothing buffer gives spaces sized by
            ''' Marshal.SizeOf(sQDBIInt).
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Dim ItemSize As Integer
                Try
                    ItemSize = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), ItemSize)
                        Exit Function
                    End If
                    Dim sTemp As String = ""
                    For Each bb As Byte In byteArray
                        sTemp &= Chr(bb).ToString
                    Next
                    ByteArrayToString = sTemp
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same UTF-16 encoding as HP's helper, so the output is twice the character count, for
            ''' example 240 bytes for a 120-character string.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure D_RCA_PRL_CODES
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are created only by the New(String) constructor. A structure made by
        ''' Dim alone or by New with no argument leaves them Nothing and IsDirty False.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' VB structures cannot declare a parameterless Sub New, so the ignored dummy argument is
        ''' what lets callers run this setup. DrpStatDedProfile is resized to four elements, indices
        ''' 0 to 3.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ReDim DrpStatDedProfile(3)
        End Sub

        ''' <summary>
        ''' The name is trimmed and upper-cased, and then only "QDBI" selects the QDBI width. Any
        ''' other value, including Nothing or an empty string, returns the HP width.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Trimming and upper-casing let a value such as " qdbi " select the QDBI branch.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_RCA_PRL_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_RCA_PRL_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Both branches measure a sample value with Marshal.SizeOf, so the width
                    ' follows whichever layout sHPInt or sQDBIInt holds. Any failure is shown and
                    ' rethrown as in the other helpers, with the HP branch's messages labelled
                    ' GetSizeMPE.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>D_RCA_PRL_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>D_RCA_PRL_CODES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure

End Class
