' Converts D_EMP_TEST records to and from fixed-width text in two layouts, a 36-column HP layout
' and a 52-column QDBI layout. The format string is trimmed and upper-cased, and anything other
' than QDBI selects HP. AsString encodes each field through the imported conversion helpers into
' one of two Shared marshaling structures, copies that structure to unmanaged memory with
' StructureToPtr, and turns each byte into one character. FromString runs the reverse path: the
' text is padded, copied out as ANSI bytes, read back with PtrToStructure, and each column is
' decoded into a new record. The two Shared structures are overwritten by every call on any
' instance, so overlapping calls use the same buffer.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class PERPAY


    Partial Public Structure D_EMP_TEACH_HIST
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Turns each byte into one character with Chr, so the result has exactly as many
            ''' characters as the array has bytes. On Nothing it returns a run of spaces as long as
            ''' the marshaled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim sLen As Integer
                Try
                    sLen = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String((Space(1)), sLen)
                    End If

                    Dim tempBuilder As System.Text.StringBuilder = New System.Text.StringBuilder()

                    For Each b As Byte In byteArray
                        tempBuilder.Append(Chr(b))
                    Next b

                    Return tempBuilder.ToString()
                Catch ex As Exception
                    ' Every catch in this file first shows a message box, then throws a new
                    ' ApplicationException whose text carries the method and structure names, the
                    ' original message and its stack trace. Callers therefore see only
                    ' ApplicationException, never the original exception type.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two little-endian bytes per character, so this is not the
            ''' inverse of ByteArrayToString, which reads one byte per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure D_EMP_TEST
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty live only in memory; neither layout writes or reads them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DiSsn As String
        ''' <summary>
        ''' Only the HP layout has a column for Ssn0, one digit wide. A QDBI read leaves it at zero.
        ''' </summary>
        Public Ssn0 As Integer
        Public Ssn As Integer
        ''' <summary>
        ''' Only the HP layout writes DiNo. A QDBI read fills it from the DiSsn column.
        ''' </summary>
        Public DiNo As String
        Public Test As String
        Public DateStamp As Date
        Public Score As Integer
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer

        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless constructor, so the unused
        ''' argument is what lets callers get Tag and ExtraData created. A record made with Dim or
        ''' New D_EMP_TEST() has both as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' One instance shared by all D_EMP_TEST values serves as the scratch record for HP
        ''' encoding and decoding. AsString sets all ten of its fields, and FromString replaces it
        ''' whole.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        ''' <summary>
        ''' Scratch record for the QDBI layout. AsString sets all eight fields, and FromString
        ''' replaces it whole.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' The format is trimmed and upper-cased here before the compare, as in AsString
        ''' and FromString, so "qdbi" also selects QDBI. Any other text returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The marshaled size is the sum of the ByValArray widths, 52 here. It equals
                    ' the length of the string AsString returns for QDBI.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Nothing, empty or unrecognised format text reaches Case Else and produces the HP
            ' layout.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' A Nothing string is replaced by spaces of its column width, so a missing
                        ' value does not stop encoding. Other strings are space-padded first: Test
                        ' = "AB" goes in as "AB  ".
                        With sQDBIInt
                            If Not DiSsn Is Nothing Then
                                ' DiSsn is three columns wide in QDBI but two in HP. InflateString
                                ' widens it here using "0", and FromString narrows it back to two
                                ' with DeflateString.
                                .DiSsn = InflateString(DiSsn.PadRight(3), 3, "0", False).ToCharArray()
                            Else
                                .DiSsn = InflateString(Space(3), 3, "0", False).ToCharArray()
                            End If
                            ' QDBI keeps numbers and dates as unsigned digit text: Ssn in 9
                            ' columns, Score in 4, AuditTime in 8, and each date in an 8-column
                            ' field.
                            .Ssn = VarToHPUnsignedNum(Ssn, 9, 0).ToCharArray()
                            If Not Test Is Nothing Then
                                .Test = VBStrToHPStr(Test.PadRight(4), 4).ToCharArray()
                            Else
                                .Test = VBStrToHPStr(Space(4), 4).ToCharArray()
                            End If
                            .DateStamp = VBDateToHPUnsignedNum(DateStamp).ToCharArray()
                            .Score = VarToHPUnsignedNum(Score, 4, 0).ToCharArray()
                            If Not AuditId Is Nothing Then
                                ' AuditId takes eight columns in QDBI but four in HP.
                                .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8).ToCharArray()
                            Else
                                .AuditId = VBStrToHPStr(Space(8), 8).ToCharArray()
                            End If
                            .AuditDate = VBDateToHPUnsignedNum(AuditDate).ToCharArray()
                            .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0).ToCharArray()
                        End With
                        ' The text is read from the shared structure just filled, so its length is
                        ' the 52-byte record size.
                        Return sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        With sHPInt
                            If Not DiSsn Is Nothing Then
                                .DiSsn = VBStrtoHPStr(DiSsn.PadRight(2), 2).ToCharArray()
                            Else
                                .DiSsn = VBStrtoHPStr(Space(2), 2).ToCharArray()
                            End If
                            ' In HP, Ssn0 and Ssn stay as unsigned digit text, one column and nine
                            ' columns wide.
                            .Ssn0 = VarToHPUnsignedNum(Ssn0, 1, 0).ToCharArray()
                            .Ssn = VarToHPUnsignedNum(Ssn, 9, 0).ToCharArray()
                            If Not DiNo Is Nothing Then
                                .DiNo = VBStrtoHPStr(DiNo.PadRight(2), 2).ToCharArray()
                            Else
                                .DiNo = VBStrtoHPStr(Space(2), 2).ToCharArray()
                            End If
                            If Not Test Is Nothing Then
                                .Test = VBStrtoHPStr(Test.PadRight(4), 4).ToCharArray()
                            Else
                                .Test = VBStrtoHPStr(Space(4), 4).ToCharArray()
                            End If
                            ' HP dates and the remaining numbers are COMP-encoded into narrower
                            ' columns. DateStamp, AuditDate and AuditTime take 4 columns and Score
                            ' takes 2, as HPStruct declares, even though Score and AuditTime carry
                            ' 4 and 8 digits.
                            .DateStamp = VBDateToCOMP(DateStamp).ToCharArray()
                            .Score = VarToCOMP(Score, 4, 0).ToCharArray()
                            If Not AuditId Is Nothing Then
                                .AuditId = VBStrtoHPStr(AuditId.PadRight(4), 4).ToCharArray()
                            Else
                                .AuditId = VBStrtoHPStr(Space(4), 4).ToCharArray()
                            End If
                            .AuditDate = VBDateToCOMP(AuditDate).ToCharArray()
                            .AuditTime = VarToCOMP(AuditTime, 8, 0).ToCharArray()
                        End With
                        ' The result has one character per marshaled byte, 36 for this layout.
                        Return sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Builds and returns a new record and leaves the instance it is called on unchanged. The
        ''' result gets a fresh Tag and an empty ExtraData, and IsDirty is False.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_TEST
            Try
                Dim temp As D_EMP_TEST = New D_EMP_TEST(Nothing)

                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The shared QDBI structure is replaced by the decoded record before its
                        ' columns are read below.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With temp
                            ' DeflateString narrows the three-column DiSsn back to two, the width
                            ' the HP layout uses.
                            .DiSsn = DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                            .Ssn = HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0)
                            ' QDBI has no DiNo column, so DiNo is decoded from the same DiSsn
                            ' column as the line above.
                            .DiNo = DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True)
                            .Test = HPStrToVBStr(New String(sQDBIInt.Test))
                            .DateStamp = HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))
                            .Score = HPUnsignedNumToVar(New String(sQDBIInt.Score), 0)
                            .AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                            .AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                            .AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                        End With
                    Case Else
                        ' The shared HP structure is replaced by the decoded record before its
                        ' columns are read below.
                        sHPInt = sHPInt.FromString(str)
                        With temp
                            .DiSsn = HPStrToVBStr(New String(sHPInt.DiSsn))
                            .Ssn0 = HPUnsignedNumToVar(New String(sHPInt.Ssn0), 0)
                            .Ssn = HPUnsignedNumToVar(New String(sHPInt.Ssn), 0)
                            .DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
                            .Test = HPStrToVBStr(New String(sHPInt.Test))
                            ' The COMP decoders mirror VBDateToCOMP and VarToCOMP used in
                            ' AsString, and the decimal-places argument is 0 to match.
                            .DateStamp = COMPToVBDate(New String(sHPInt.DateStamp))
                            .Score = COMPToVar(New String(sHPInt.Score), 0)
                            .AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                            .AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                            .AuditTime = COMPToVar(New String(sHPInt.AuditTime), 0)
                        End With
                End Select

                ' Ssn0 is still zero when the QDBI branch was taken.
                Return temp
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The structure uses sequential layout, and each Char array marshals as ByValArray with
        ''' one byte per SizeConst element. The columns fall at DiSsn 0-1, Ssn0 2, Ssn 3-11, DiNo
        ''' 12-13, Test 14-17, DateStamp 18-21, Score 22-23, AuditId 24-27, AuditDate 28-31 and
        ''' AuditTime 32-35.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Ssn0 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend Ssn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Test As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateStamp As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Score As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime As Char()

            ''' <summary>
            ''' Copies the structure into freshly allocated unmanaged memory, then into a byte array
            ''' of the same size. The Finally releases that memory whether or not the copy throws.
            ''' </summary>
            Friend Function AsString() As String
                Dim sLen As Integer
                Try
                    sLen = Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(sLen)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, sLen)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' Converts the bytes to text one character per byte, so the string returned is
                    ' as long as the record.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new HPStruct and leaves Me unchanged, so callers must assign the result,
            ''' as D_EMP_TEST.FromString does with sHPInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim sLen As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes the string as ANSI bytes plus a terminating null.
                    ' PtrToStructure then reads the full record length from that pointer, so a
                    ' shorter str is first padded with spaces to 36 characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sLen)))
                    ' [GetType] is the type of Me, so the bytes are read as an HPStruct.
                    ' PtrToStructure reads only the record's 36 bytes, so characters past that
                    ' point in str are ignored.
                    Dim sHold As HPStruct = CType(Marshal.PtrToStructure(ptr, [GetType]), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return sHold
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Works the same way as the QDBI helper, but when the array is Nothing it returns
            ''' spaces to the HP record size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim sLen As Integer
                Try
                    sLen = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        Return New String((Space(1)), sLen)
                    End If

                    Dim tempBuilder As System.Text.StringBuilder = New System.Text.StringBuilder()

                    For Each b As Byte In byteArray
                        tempBuilder.Append(Chr(b))
                    Next b

                    Return tempBuilder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Produces two UTF-16 bytes per character, not the one-byte-per-character form that
            ''' AsString produces.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' The structure uses sequential layout with one byte per column. The columns fall at
            ''' DiSsn 0-2, Ssn 3-11, Test 12-15, DateStamp 16-23, Score 24-27, AuditId 28-35,
            ''' AuditDate 36-43 and AuditTime 44-51.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DiSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend Ssn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Test As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateStamp As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Score As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime As Char()

            ''' <summary>
            ''' Follows the same marshaling path as HPStruct.AsString, sized to the QDBI record.
            ''' </summary>
            Friend Function AsString() As String
                Dim sLen As Integer
                Try
                    sLen = Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(sLen)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, sLen)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new QDBIStruct and leaves Me unchanged, so the caller must assign the
            ''' result back to sQDBIInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim sLen As Integer = Marshal.SizeOf(Me)
                    ' Shorter input is first padded with spaces to 52 characters, since
                    ' PtrToStructure reads the whole record length from the copied ANSI bytes.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sLen)))
                    ' Only the first 52 bytes are read, so any characters in str beyond the record
                    ' length are ignored.
                    Dim sHold As QDBIStruct = CType(Marshal.PtrToStructure(ptr, [GetType]), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return sHold
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_TEST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' The obj argument is not used; the record serialized is Me, in the layout named by
        ''' DataFormatString.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new D_EMP_TEST built by FromString, boxed as IMasterfileRetriever; Me is not
        ''' modified.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function


    End Structure

End Class
