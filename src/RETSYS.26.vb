' Converts D_RCA_ACCUM and D_RCA_COMMENT records between their .NET fields and fixed-width record
' images in two layouts, QDBI and HP. For D_RCA_COMMENT, AsString picks a layout from the format
' string, blanks or pads each field to its width, writes the converted values into one of two
' shared layout instances, and returns that instance's own string form. GetSize measures the same
' shared instance that AsString would fill for the same format string, so a caller can size a
' buffer to match. The layout structures' FromString methods go the other way, reading a padded
' ANSI copy of a string into a new structure. Every failure shows a message box and is then
' rethrown as an ApplicationException whose text names the method and the structure.
Imports System.Text
Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.TELTANORNetBaseShared
Imports LorroZo.TELTANORNetBase.QSSHPNET

Imports QDBIFunctions

Partial Public Class RETSYS

    Partial Public Structure D_RCA_ACCUM
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Builds a new HPStruct from a string and leaves this instance unchanged, because Me
            ''' supplies only the marshaled size and the type. The string is right-padded with
            ''' spaces to that size before being copied to unmanaged ANSI memory, so PtrToStructure
            ''' has enough bytes to read. A longer string is copied whole, but only its first
            ''' BufferSize bytes reach the fields. For example, with a size of 10 and single-byte
            ''' text, "AB" becomes "AB" followed by eight spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim BufferSize = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(BufferSize)))
                    Dim tStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' The unmanaged copy can be released here because PtrToStructure has already
                    ' copied its bytes into the managed value that is returned.
                    Marshal.FreeHGlobal(ptr)
                    FromString = tStruct

                Catch ex As Exception
                    ' The message box is modal and blocks until it is dismissed. The thrown
                    ' exception then carries the same text, including message and stack trace, so
                    ' callers still see the failure.
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Turns a marshaled byte image back into a string with one character per byte through
            ''' Chr. Bytes 0 to 127 keep their code, and higher bytes go through the current ANSI
            ''' code page, so {65, 66} gives "AB". A Nothing array instead yields a blank record:
            ''' spaces as many as the marshaled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim BufferSize As Integer

                Try
                    BufferSize = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), BufferSize)
                    End If

                    Dim tString As String = ""
                    For Each byteData As Byte In byteArray
                        tString &= Chr(byteData).ToString
                    Next

                    Return tString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian with two bytes per character, so "AB" gives {65, 0,
            ''' 66, 0}. That makes it no inverse of ByteArrayToString, which reads one byte per
            ''' character. A Nothing string raises ArgumentNullException, which the Catch reports
            ''' and rethrows.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim b1() As Byte

                Try
                    b1 = (New System.Text.UnicodeEncoding()).GetBytes(str)

                    Return b1
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI image of a D_RCA_ACCUM record: ten character arrays marshaled inline, in declared
        ''' order and with no separators, 62 characters in all. Field order and each SizeConst
        ''' together fix the byte layout, so changing either one shifts every later field.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DraDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend DraSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DraRetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DraRetAc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DraDatePaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend DraPayName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DraAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DraAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DraAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DraAuditTime() As Char

            ''' <summary>
            ''' Marshals this structure into a freshly allocated unmanaged block of its own size,
            ''' copies that block into a byte array of the same length, and hands the array to
            ''' ByteArrayToString. The result therefore has one character per marshaled byte.
            ''' </summary>
            Friend Function AsString() As String
                Dim QDBIByteArray() As Byte
                Dim BufferSize As Integer
                Dim ptr As IntPtr

                Try
                    BufferSize = Marshal.SizeOf(Me)
                    ' VB array bounds give the upper index, so the minus one yields exactly
                    ' BufferSize elements for Marshal.Copy to fill.
                    ReDim QDBIByteArray(Marshal.SizeOf(Me) - 1)
                    ptr = Marshal.AllocHGlobal(BufferSize)

                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, QDBIByteArray, 0, BufferSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(QDBIByteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Follows the same approach as HPStruct.FromString: a new QDBIStruct is read from a
            ''' space-padded ANSI copy of the string, and this instance supplies only its size and
            ''' type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim BufferSize = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(BufferSize)))
                    Dim tStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    FromString = tStruct

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Works like HPStruct.ByteArrayToString, except that a Nothing array yields spaces to
            ''' the marshaled width of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim BufferSize As Integer

                Try
                    BufferSize = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), BufferSize)
                    End If

                    Dim tString As String = ""
                    For Each byteData As Byte In byteArray
                        tString &= Chr(byteData).ToString
                    Next

                    Return tString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Uses the same UTF-16 encoding as HPStruct.StringToByteArray, two bytes per
            ''' character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim b1() As Byte

                Try
                    b1 = (New System.Text.UnicodeEncoding()).GetBytes(str)

                    Return b1
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_RCA_ACCUM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure D_RCA_COMMENT
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are created only by the String constructor, so a D_RCA_COMMENT made by
        ''' default leaves both as Nothing. AsString reads neither of them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean           '4-20-05
        ''' <summary>
        ''' AsString serializes the fields from here to DrcSeqNo. DrcSsn0, DrcDiSsn2, DrcSsn02 and
        ''' DrcSsn2 are written only in the HP layout, and the rest in both layouts.
        ''' </summary>
        Public DrcDiSsn As String
        Public DrcSsn0 As String            '5-31-17
        Public DrcSsn As String
        Public DrcDiSsn2 As String          '5-31-17
        Public DrcSsn02 As String           '5-31-17
        Public DrcSsn2 As String            '5-31-17
        Public DrcCommentType As String
        Public DrcComment As String
        Public DrcComDate As Date
        Public DrcAuditId As String
        Public DrcAuditDate As Date
        Public DrcAuditTime As Integer
        Public DrcSeqNo As Integer      '5-10-21

        ''' <summary>
        ''' A single shared pair of layout instances serves every D_RCA_COMMENT value. AsString
        ''' overwrites their fields just before serializing, and GetSize measures them, so they hold
        ''' only the values from the most recent AsString call.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The dummy parameter is never read. A VB structure cannot declare a parameterless Sub
        ''' New, so a parameter is needed for a constructor that creates Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshaled size of whichever shared layout instance AsString fills for the
        ''' same format string.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This comparison trims and upper-cases first, like AsString. "qdbi" therefore gets
            ' the QDBI size here and the QDBI string there. Every other value, including an empty
            ' string, gets the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Fills the shared layout for the chosen format from this record and returns that layout's
        ''' string form. The selection is trimmed and upper-cased exactly as in GetSize, so " qdbi "
        ''' picks QDBI in both places. Any other value, Nothing included, falls to the HP branch.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' A Nothing string field becomes spaces of the field width, and a
                            ' non-null one is right-padded to that width. PadRight never shortens,
                            ' so a longer value reaches QSSHPNET at full length together with the
                            ' width argument. For example, DrcCommentType "A" becomes "A " for
                            ' width 2.
                            If DrcDiSsn IsNot Nothing Then
                                ' DrcDiSsn is the only field passed through InflateString, with
                                ' "0" and width 3 here, against VBStrToHPStr at width 2 in the HP
                                ' layout.
                                .DrcDiSsn = QSSHPNET.InflateString(DrcDiSsn.PadRight(3), 3, "0", False)
                            Else
                                .DrcDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            If DrcSsn IsNot Nothing Then
                                .DrcSsn = QSSHPNET.VBStrToHPStr(DrcSsn.PadRight(9), 9)
                            Else
                                .DrcSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            If DrcCommentType IsNot Nothing Then
                                .DrcCommentType = QSSHPNET.VBStrToHPStr(DrcCommentType.PadRight(2), 2)
                            Else
                                .DrcCommentType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If DrcComment IsNot Nothing Then
                                .DrcComment = QSSHPNET.VBStrToHPStr(DrcComment.PadRight(50), 50)
                            Else
                                .DrcComment = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            ' In this layout, dates and integers go through the HPUnsignedNum
                            ' converters, where the HP layout uses the COMP converters.
                            ' DrcAuditTime gets width argument 8 and DrcSeqNo gets 4, with 0 as
                            ' the last argument, in both layouts.
                            .DrcComDate = QSSHPNET.VBDateToHPUnsignedNum(DrcComDate)
                            If DrcAuditId IsNot Nothing Then
                                ' DrcAuditId is 8 wide here but only 4 in the HP layout.
                                .DrcAuditId = QSSHPNET.VBStrToHPStr(DrcAuditId.PadRight(8), 8)
                            Else
                                .DrcAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .DrcAuditDate = QSSHPNET.VBDateToHPUnsignedNum(DrcAuditDate)
                            .DrcAuditTime = QSSHPNET.VarToHPUnsignedNum(DrcAuditTime, 8, 0)
                            .DrcSeqNo = QSSHPNET.VarToHPUnsignedNum(DrcSeqNo, 4, 0)
                        End With
                        ' The string comes from the shared instance just filled, so it reflects
                        ' exactly the values set in the With block above.
                        Return sQDBIInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' The HP layout also writes the four second-identity fields, keeps DrcDiSsn at
                ' width 2 without inflation, and narrows DrcAuditId to 4.
                Case Else
                    Try
                        With sHPInt
                            If DrcDiSsn IsNot Nothing Then
                                .DrcDiSsn = QSSHPNET.VBStrToHPStr(DrcDiSsn.PadRight(2), 2)
                            Else
                                .DrcDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' This is a one-character field: Nothing gives a single space, and a
                            ' non-null value, even an empty string, is padded to one character.
                            If DrcSsn0 IsNot Nothing Then
                                .DrcSsn0 = QSSHPNET.VBStrToHPStr(DrcSsn0.PadRight(1), 1)
                            Else
                                .DrcSsn0 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If DrcSsn IsNot Nothing Then
                                .DrcSsn = QSSHPNET.VBStrToHPStr(DrcSsn.PadRight(9), 9)
                            Else
                                .DrcSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            If DrcDiSsn2 IsNot Nothing Then
                                .DrcDiSsn2 = QSSHPNET.VBStrToHPStr(DrcDiSsn2.PadRight(2), 2)
                            Else
                                .DrcDiSsn2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If DrcSsn02 IsNot Nothing Then
                                .DrcSsn02 = QSSHPNET.VBStrToHPStr(DrcSsn02.PadRight(1), 1)
                            Else
                                .DrcSsn02 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If DrcSsn2 IsNot Nothing Then
                                .DrcSsn2 = QSSHPNET.VBStrToHPStr(DrcSsn2.PadRight(9), 9)
                            Else
                                .DrcSsn2 = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            If DrcCommentType IsNot Nothing Then
                                .DrcCommentType = QSSHPNET.VBStrToHPStr(DrcCommentType.PadRight(2), 2)
                            Else
                                .DrcCommentType = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If DrcComment IsNot Nothing Then
                                .DrcComment = QSSHPNET.VBStrToHPStr(DrcComment.PadRight(50), 50)
                            Else
                                .DrcComment = QSSHPNET.VBStrToHPStr(Space(50), 50)
                            End If
                            ' Dates and integers use the COMP converters in this layout, with the
                            ' same width arguments of 8 and 4 as in the QDBI branch.
                            .DrcComDate = QSSHPNET.VBDateToCOMP(DrcComDate)
                            If DrcAuditId IsNot Nothing Then
                                .DrcAuditId = QSSHPNET.VBStrToHPStr(DrcAuditId.PadRight(4), 4)
                            Else
                                .DrcAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            .DrcAuditDate = QSSHPNET.VBDateToCOMP(DrcAuditDate)
                            .DrcAuditTime = QSSHPNET.VarToCOMP(DrcAuditTime, 8, 0)
                            .DrcSeqNo = QSSHPNET.VarToCOMP(DrcSeqNo, 4, 0)
                        End With
                        ' As in the QDBI branch, the result is read from the shared instance right
                        ' after it is filled.
                        Return sHPInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>D_RCA_COMMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

    End Structure

End Class
