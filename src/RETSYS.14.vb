' Converts cross-reference records between structure values with typed public fields and
' fixed-width character records in one of two layouts, chosen by a format string: QDBI, or the
' HPStruct layout for any other value. AsString copies the public fields into a shared private
' marshaling structure, padding strings and converting the audit date and time. It then marshals
' that structure to unmanaged memory and reads the bytes back as one string. FromString runs the
' other way: it pads the text, copies it to unmanaged memory, marshals it into the same shared
' structure, and converts each character array into a new value. Each call overwrites these shared
' structures. On failure every method shows a message box, then throws an ApplicationException
' that carries the original message and stack trace as text.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class RETSYS

      ' Structure D_Strs_ID_XREF
      Partial Public Structure D_STRS_ID_XREF
            Implements IMasterfileRetriever

#Region " Properties "

#End Region

#Region " Constructors/Destructors "
            ''' <summary>
            ''' Visual Basic structures can't declare a parameterless Sub New, so a caller must pass
            ''' an argument to run this constructor; the string's value is never read. A value made
            ''' with Dim, or with New and no argument, leaves Tag and ExtraData as Nothing.
            ''' </summary>
            Public Sub New(ByVal dummy As String)
                Tag = New Object
                ' Each constructed value gets its own empty dictionary. Copying the structure
                ' copies only the reference, so the copies then share one dictionary.
                ExtraData = New Dictionary(Of String, Object)
            End Sub

#End Region

#Region " GetSize "
            ''' <summary>
            ''' Like AsString and FromString, the format is trimmed and upper-cased first, so the
            ''' text QDBI in any case, "qdbi" or " QDBI" included, picks the QDBI size. Any other
            ''' value returns the HP size.
            ''' </summary>
            Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    Try
                        ' The nine, ten and three eight-character arrays of QDBIStruct marshal one
                        ' byte per character, so this returns 9+10+8+8+8 = 43.
                        Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                    Catch ex As Exception
                        ' MsgBox is modal, so the exception below is thrown only after the user
                        ' dismisses the dialog.
                        MsgBox("Error in GetSizeQDBI. " & _
                        " Class>RETSYS" & _
                        " and structure>D_STRS_ID_XREF" & _
                        ".  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                        ' The new exception holds only the original message and stack trace as
                        ' text, not the original exception object.
                        Throw New ApplicationException("Error in GetSizeQDBI. " & _
                         " Class>RETSYS" & _
                         " and structure>D_STRS_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Else
                    Try
                        ' HPStruct marshals to 1+9+10+4+4+4 = 32 bytes.
                        Return Marshal.SizeOf(Of HPStruct)(sHPInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeMPE. " & _
                        " Class>RETSYS" & _
                        " and structure>D_STRS_ID_XREF" & _
                        ".  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeMPE. " & _
                         " Class>RETSYS" & _
                         " and structure>D_STRS_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                End If
            End Function

#End Region

#Region " ToString "
            Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
                ' Normalising once here means "qdbi", " QDBI " and "QDBI" all take the QDBI
                ' branch; everything else, including Nothing, builds the HPStruct record.
                Dim format As String = Trim(UCase(DataFormatString))

                If format = "QDBI" Then
                    Try
#Disable Warning BC42016 ' Conversion from 'String' to 'Char()' is not supported.
                        ' With on the shared field edits that field in place, not a copy, so the
                        ' values set below are the ones serialised at the Return.
                        With sQDBIInt
                            If Me.SxrfSsn IsNot Nothing Then
                                ' PadRight fills the field to its full array width, so "12345"
                                ' becomes "12345" plus four spaces; a Nothing field becomes nine
                                ' spaces instead of failing.
                                .SxrfSsn = QSSHPNET.VBStrToHPStr(Me.SxrfSsn.PadRight(9), 9)
                            Else
                                .SxrfSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            If Me.SxrfStrsId IsNot Nothing Then
                                .SxrfStrsId = QSSHPNET.VBStrToHPStr(Me.SxrfStrsId.PadRight(10), 10)
                            Else
                                .SxrfStrsId = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            If Me.SxrfAuditId IsNot Nothing Then
                                .SxrfAuditId = QSSHPNET.VBStrToHPStr(Me.SxrfAuditId.PadRight(8), 8)
                            Else
                                .SxrfAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            ' The date and time go through the unsigned-number converters and land
                            ' in the eight-character arrays of QDBIStruct.
                            .SxrfAuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.SxrfAuditDate)
                            .SxrfAuditTime = QSSHPNET.VarToHPUnsignedNum(Me.SxrfAuditTime, 8, 0)
                        End With
#Enable Warning BC42016 ' Conversion from 'String' to 'Char()' is not supported.
                        ' Only the shared struct's content counts here; any field not set above
                        ' keeps whatever an earlier call left in it.
                        Return sQDBIInt.AsString
                    Catch ex As Exception
                        ' If the failure came from QDBIStruct.AsString, that method has already
                        ' shown its own dialog, so the user sees two message boxes and the thrown
                        ' text nests both messages.
                        MsgBox("Error in public AsString. " & _
                        " Class>RETSYS" & _
                        " and structure>D_Strs_ID_XREF" & _
                        ".  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Else
                    Try
#Disable Warning BC42016 ' Conversion from 'String' to 'Char()' is not supported.
                        With sHPInt
                            If Me.SxrfSsn0 IsNot Nothing Then
                                ' SxrfSsn0 exists only in HPStruct; the QDBI branch never writes
                                ' it.
                                .SxrfSsn0 = QSSHPNET.VBStrToHPStr(Me.SxrfSsn0.PadRight(1), 1)
                            Else
                                .SxrfSsn0 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            If Me.SxrfSsn IsNot Nothing Then
                                .SxrfSsn = QSSHPNET.VBStrToHPStr(Me.SxrfSsn.PadRight(9), 9)
                            Else
                                .SxrfSsn = QSSHPNET.VBStrToHPStr(Space(9), 9)
                            End If
                            If Me.SxrfStrsId IsNot Nothing Then
                                .SxrfStrsId = QSSHPNET.VBStrToHPStr(Me.SxrfStrsId.PadRight(10), 10)
                            Else
                                .SxrfStrsId = QSSHPNET.VBStrToHPStr(Space(10), 10)
                            End If
                            If Me.SxrfAuditId IsNot Nothing Then
                                ' The audit id is four characters wide in this layout against
                                ' eight in QDBI, so "AB" is padded to "AB  ".
                                .SxrfAuditId = QSSHPNET.VBStrToHPStr(Me.SxrfAuditId.PadRight(4), 4)
                            Else
                                .SxrfAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            ' In this layout the date and time use the COMP converters and fill
                            ' four-character arrays, not the eight-character QDBI ones.
                            .SxrfAuditDate = QSSHPNET.VBDateToCOMP(Me.SxrfAuditDate)
                            .SxrfAuditTime = QSSHPNET.VarToCOMP(Me.SxrfAuditTime, 8, 0)
                        End With
#Enable Warning BC42016 ' Conversion from 'String' to 'Char()' is not supported.
                        Return sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString. " & _
                        " Class>RETSYS" & _
                        " and structure>D_Strs_ID_XREF" & _
                        ".  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End If
            End Function

#End Region

#Region " Structure QDBIStruct "
            ''' <summary>
            ''' With sequential layout the record offsets are SxrfSsn 0, SxrfStrsId 9, SxrfAuditId
            ''' 19, SxrfAuditDate 27 and SxrfAuditTime 35, for 43 bytes.
            ''' </summary>
            Private Structure QDBIStruct
#Disable Warning BC42016 ' Conversion from 'String' to 'Char()' is not supported.
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
                Friend SxrfSsn() As Char
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
                Friend SxrfStrsId() As Char
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
                Friend SxrfAuditId() As Char
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
                Friend SxrfAuditDate() As Char
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
                Friend SxrfAuditTime() As Char
#Enable Warning BC42016 ' Conversion from 'String' to 'Char()' is not supported.

#Region " QDBI structure AsString "
                ''' <summary>
                ''' Marshals this value into a scratch unmanaged block and returns its bytes as a
                ''' string of the same length, one character per byte.
                ''' </summary>
                Friend Function AsString() As String
                    Try
                        Dim lSize As Integer
                        Dim byBuff() As Byte
                        Dim ptrBuff As IntPtr = IntPtr.Zero
                        ' The size is computed from the MarshalAs declarations, 43 here, not from
                        ' the current array contents.
                        lSize = Marshal.SizeOf(Of QDBIStruct)(Me)
                        ReDim byBuff(Marshal.SizeOf(Of QDBIStruct)(Me) - 1)
                        ptrBuff = Marshal.AllocHGlobal(lSize)
                        Try
                            ' StructureToPtr writes each character array as ANSI bytes at its
                            ' fixed offset in the block.
                            Marshal.StructureToPtr(Of QDBIStruct)(Me, ptrBuff, True)
                            Marshal.Copy(ptrBuff, byBuff, 0, lSize)
                        Finally
                            ' The block is freed in Finally, so a failing StructureToPtr or Copy
                            ' still releases it before the outer Catch runs.
                            Marshal.FreeHGlobal(ptrBuff)
                        End Try
                        ' A 43-byte buffer yields a 43-character string, which the public AsString
                        ' returns unchanged.
                        Return ByteArrayToString(byBuff)
                    Catch ex As Exception
                        MsgBox("Error in Internal AsString. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in Internal AsString. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function

#End Region

#Region " QDBI structure FromString "
                ''' <summary>
                ''' Returns a new QDBIStruct parsed from the text and leaves Me unchanged, so the
                ''' caller must assign the result, as the public FromString does.
                ''' </summary>
                Friend Function FromString(ByVal str As String) As QDBIStruct
                    Try
                        Dim lSize As Integer
                        Dim ptrBuff As IntPtr = IntPtr.Zero
                        lSize = Marshal.SizeOf(Of QDBIStruct)(Me)
                        ' The string is copied as ANSI bytes, one per character, plus a
                        ' terminating null. A shorter string is first padded with spaces to the full
                        ' layout (43 characters), because PtrToStructure below reads that many bytes
                        ' from this buffer.
                        ptrBuff = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                        ' PtrToStructure reads exactly 43 bytes and cuts them at the offsets 0, 9,
                        ' 19, 27 and 35, so characters past position 43 in a longer input are
                        ' ignored.
                        Dim retVal As QDBIStruct = CType(Marshal.PtrToStructure(ptrBuff, Me.GetType), QDBIStruct)
                        Marshal.FreeHGlobal(ptrBuff)
                        Return retVal
                    Catch ex As Exception
                        MsgBox("Error in Internal FromString. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in Internal FromString. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function

#End Region

#Region " QDBI structure Array functions "

                ''' <summary>
                ''' Chr maps bytes 0 to 127 to the same code, while 128 to 255 depend on the current
                ''' ANSI code page. A Nothing array returns a string of 43 spaces, the width
                ''' measured from sQDBIInt.
                ''' </summary>
                Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                    Try
                        Dim lSize As Integer = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                        If byteArray Is Nothing Then
                            Return New String(Space(1), lSize)
                        End If
                        Dim sOut As String = ""
                        For Each by As Byte In byteArray
                            sOut = sOut & Chr(by).ToString
                        Next
                        Return sOut
                    Catch ex As Exception
                        MsgBox("Error in ByteArrayToString. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in ByteArrayToString. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function

                ''' <summary>
                ''' UnicodeEncoding is UTF-16 little-endian, two bytes per character, so "AB" gives
                ''' four bytes, unlike the one byte per character the marshaling uses.
                ''' </summary>
                Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                    Try
                        Dim byteConverter As New System.Text.UnicodeEncoding()
                        Return byteConverter.GetBytes(str)
                    Catch ex As Exception
                        MsgBox("Error in StringToByteArray. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in StringToByteArray. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function

#End Region

            End Structure

#End Region

#Region " Structure HPStruct "
            ''' <summary>
            ''' Offsets are SxrfSsn0 0, SxrfSsn 1, SxrfStrsId 10, SxrfAuditId 20, SxrfAuditDate 24
            ''' and SxrfAuditTime 28, for 32 bytes.
            ''' </summary>
            Private Structure HPStruct
#Disable Warning BC42016 ' Conversion from 'String' to 'Char()' is not supported.
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
                Friend SxrfSsn0() As Char
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
                Friend SxrfSsn() As Char
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
                Friend SxrfStrsId() As Char
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
                Friend SxrfAuditId() As Char
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
                Friend SxrfAuditDate() As Char
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
                Friend SxrfAuditTime() As Char

#Enable Warning BC42016 ' Conversion from 'String' to 'Char()' is not supported.
#Region " MPE structure AsString "
                ''' <summary>
                ''' Same unmanaged round trip as QDBIStruct.AsString, over the 32-byte layout.
                ''' </summary>
                Friend Function AsString() As String
                    Try
                        Dim lSize As Integer
                        Dim byBuff() As Byte
                        Dim ptrBuff As IntPtr = IntPtr.Zero
                        lSize = Marshal.SizeOf(Of HPStruct)(Me)
                        ReDim byBuff(Marshal.SizeOf(Of HPStruct)(Me) - 1)
                        ptrBuff = Marshal.AllocHGlobal(lSize)
                        Try
                            ' The six arrays are written as ANSI bytes at their offsets, from 0 to
                            ' 28.
                            Marshal.StructureToPtr(Of HPStruct)(Me, ptrBuff, True)
                            Marshal.Copy(ptrBuff, byBuff, 0, lSize)
                        Finally
                            Marshal.FreeHGlobal(ptrBuff)
                        End Try
                        ' The 32 bytes become a 32-character string, one character per byte.
                        Return ByteArrayToString(byBuff)
                    Catch ex As Exception
                        MsgBox("Error in Internal AsString. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in Internal AsString. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function

#End Region

#Region " MPE structure FromString "
                ''' <summary>
                ''' Returns a new HPStruct and leaves Me unchanged; the caller stores the result.
                ''' </summary>
                Friend Function FromString(ByVal str As String) As HPStruct
                    Try
                        Dim lSize As Integer
                        Dim ptrBuff As IntPtr = IntPtr.Zero
                        lSize = Marshal.SizeOf(Of HPStruct)(Me)
                        ' A shorter input is first padded with spaces to the 32 characters of the HP
                        ' layout, because PtrToStructure reads that many bytes from the copied
                        ' buffer.
                        ptrBuff = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                        ' Only the first 32 bytes are read and split at offsets 0, 1, 10, 20, 24
                        ' and 28; any longer tail is ignored.
                        Dim retVal As HPStruct = CType(Marshal.PtrToStructure(ptrBuff, Me.GetType), HPStruct)
                        Marshal.FreeHGlobal(ptrBuff)
                        Return retVal
                    Catch ex As Exception
                        MsgBox("Error in Internal FromString. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in Internal FromString. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function

#End Region

#Region " MPE structure Array functions "

                ''' <summary>
                ''' A Nothing array gives 32 spaces, the width measured from sHPInt. Otherwise each
                ''' byte becomes one character through Chr.
                ''' </summary>
                Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                    Try
                        Dim lSize As Integer = Marshal.SizeOf(Of HPStruct)(sHPInt)
                        If byteArray Is Nothing Then
                            Return New String(Space(1), lSize)
                        End If
                        Dim sOut As String = ""
                        For Each by As Byte In byteArray
                            sOut = sOut & Chr(by).ToString
                        Next
                        Return sOut
                    Catch ex As Exception
                        MsgBox("Error in ByteArrayToString. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in ByteArrayToString. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function

                ''' <summary>
                ''' Produces two bytes per character, UTF-16 little-endian, so a 32-character string
                ''' gives 64 bytes.
                ''' </summary>
                Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                    Try
                        Dim byteConverter As New System.Text.UnicodeEncoding()
                        Return byteConverter.GetBytes(str)
                    Catch ex As Exception
                        MsgBox("Error in StringToByteArray. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in StringToByteArray. " & _
                         " Class>RETSYS" & _
                         " and structure>D_Strs_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                End Function

#End Region

            End Structure

#End Region

#Region " FromString "
            ''' <summary>
            ''' Builds and returns a new value; Me's own fields are not read or changed. The shared
            ''' struct keeps the parsed record until the next call.
            ''' </summary>
            Public Function FromString(ByVal str As String, DataFormatString As String) As D_STRS_ID_XREF
                Try
                    ' The string argument only selects the constructor, so Tag and ExtraData start
                    ' out non-Nothing in the result.
                    Dim retVal As New D_STRS_ID_XREF(vbNullString)
                    Dim format As String = Trim(UCase(DataFormatString))
                    If format = "QDBI" Then
                        ' QDBI record case
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' New String turns each fixed-width array back into text before
                        ' HPStrToVBStr converts it into the field's value.
                        retVal.SxrfSsn = HPStrToVBStr(New String(sQDBIInt.SxrfSsn))
                        retVal.SxrfStrsId = HPStrToVBStr(New String(sQDBIInt.SxrfStrsId))
                        retVal.SxrfAuditId = HPStrToVBStr(New String(sQDBIInt.SxrfAuditId))
                        retVal.SxrfAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.SxrfAuditDate))
                        ' CInt rounds a fractional result to the nearest even integer and throws
                        ' OverflowException outside the Int32 range; the Catch below reports that
                        ' like any other failure.
                        retVal.SxrfAuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.SxrfAuditTime), 0))
                    Else
                        ' MPE record case
                        sHPInt = sHPInt.FromString(str)
                        ' Only this branch sets SxrfSsn0, so a value parsed as QDBI has SxrfSsn0
                        ' left as Nothing.
                        retVal.SxrfSsn0 = HPStrToVBStr(New String(sHPInt.SxrfSsn0))
                        retVal.SxrfSsn = HPStrToVBStr(New String(sHPInt.SxrfSsn))
                        retVal.SxrfStrsId = HPStrToVBStr(New String(sHPInt.SxrfStrsId))
                        retVal.SxrfAuditId = HPStrToVBStr(New String(sHPInt.SxrfAuditId))
                        retVal.SxrfAuditDate = COMPToVBDate(New String(sHPInt.SxrfAuditDate))
                        retVal.SxrfAuditTime = CInt(COMPToVar(New String(sHPInt.SxrfAuditTime), 0))
                    End If
                    Return retVal
                Catch ex As Exception
                    ' A failure inside the nested FromString has already shown its own dialog, so
                    ' the user sees it twice.
                    MsgBox("Error in Public FromString. " & _
                     " Class>RETSYS" & _
                     " and structure>D_Strs_ID_XREF" & _
                     ".  message>" & ex.Message.ToString & _
                     "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Public FromString. " & _
                     " Class>RETSYS" & _
                     " and structure>D_Strs_ID_XREF" & _
                     ".  message>" & ex.Message.ToString & _
                     "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region

#Region " Other Functions "
            ''' <summary>
            ''' The result is this instance's record in the requested format, built by the same
            ''' branch logic as AsString.
            ''' </summary>
            Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
                Return Me.AsString(DataFormatString)
            End Function

            ''' <summary>
            ''' Casting the structure to the interface boxes a copy, so later changes to the
            ''' returned object don't reach the original value.
            ''' </summary>
            Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
                Return CType(Me.FromString(str, DataFormatString), IMasterfileRetriever)
            End Function

#End Region

      End Structure


      Partial Public Structure D_PERS_ID_XREF
            Implements IMasterfileRetriever

#Region " Properties "
            Public Tag As Object
            Public ExtraData As Dictionary(Of String, Object)
            Public IsDirty As Boolean
            Public PxrfSsn0 As String
            Public PxrfSsn As String
            Public PxrfPersId As String
            Public PxrfAuditId As String
            Public PxrfAuditDate As Date
            Public PxrfAuditTime As Int32

            ''' <summary>
            ''' Being Shared, one instance of each struct serves every D_PERS_ID_XREF value. New
            ''' gives it default contents, with its array fields set to Nothing until a call fills
            ''' them.
            ''' </summary>
            Private Shared sHPInt As HPStruct = New HPStruct
            Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

#End Region

#Region " Constructors/Destructors "
            ''' <summary>
            ''' As in D_STRS_ID_XREF, the argument's only role is to run this constructor. Tag and
            ''' ExtraData stay Nothing on values made any other way.
            ''' </summary>
            Public Sub New(ByVal dummy As String)
                Tag = New Object
                ExtraData = New Dictionary(Of String, Object)
            End Sub

#End Region

#Region " GetSize "
            ''' <summary>
            ''' Same trimmed, upper-cased match as in D_STRS_ID_XREF: QDBI in any case selects
            ''' sQDBIInt. Every other value measures sHPInt.
            ''' </summary>
            Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
                ' The format test matches GetSize in D_STRS_ID_XREF, but the sizes come from this
                ' structure's own QDBIStruct and HPStruct.
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    Try
                        ' The result depends on the MarshalAs sizes of this structure's
                        ' QDBIStruct, not on what sQDBIInt currently holds.
                        Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeQDBI. " & _
                        " Class>RETSYS" & _
                        " and structure>D_PERS_ID_XREF" & _
                        ".  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeQDBI. " & _
                         " Class>RETSYS" & _
                         " and structure>D_PERS_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Else
                    Try
                        ' Any format other than QDBI, including Nothing or an empty string,
                        ' measures sHPInt here.
                        Return Marshal.SizeOf(Of HPStruct)(sHPInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeMPE. " & _
                        " Class>RETSYS" & _
                        " and structure>D_PERS_ID_XREF" & _
                        ".  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeMPE. " & _
                         " Class>RETSYS" & _
                         " and structure>D_PERS_ID_XREF" & _
                         ".  message>" & ex.Message.ToString & _
                         "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                End If
            End Function

#End Region

      End Structure

End Class
