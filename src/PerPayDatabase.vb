' Converts an employee teaching-history record between its public fields and fixed-width text in
' one of two layouts, chosen by a format string: "QDBI" selects QDBIStruct and any other value
' selects HPStruct. On output, AsString pads each public field and converts it through QSSHPNET
' helpers into the matching Char-array field of the chosen private structure. That structure is
' then marshaled to unmanaged memory and read back as one character per byte. On input, FromString
' copies the text into unmanaged memory, marshals it into the private structure and converts each
' field back into a fresh D_EMP_TEACH_HIST. The sHPInt and sQDBIInt fields are the working buffers
' for both directions, and the IMasterfileRetriever methods forward to this pair.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure D_EMP_TEACH_HIST
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " Public Field Layout "
        'Audit Trail Variables
#End Region

#Region " QDBI & InfoHiway Structures "
#Region " Structures "
        ''' <summary>
        ''' Fixed-width layout used for every format string other than QDBI. Field order here is the
        ''' order in the text, and the sizeconst widths total 44 characters
        ''' (2+1+9+2+4+2+4+4+2+2+4+4+4), so reordering or resizing any field shifts every field
        ''' after it.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend Ssn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> _
            Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Subject() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend YrsExp() As Char
            ''' <summary>
            ''' DateStamp, AuditDate and AuditTime are four wide here and are filled by the COMP
            ''' helpers in the public AsString, whereas QDBIStruct gives each of them eight
            ''' characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend DateStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Site() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend GradeLo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend GradeHi() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditTime() As Char

            ''' <summary>
            ''' Marshals the structure into a newly allocated unmanaged block of Marshal.SizeOf
            ''' bytes, copies that block into a managed array, and turns the array into text. The
            ''' Finally frees the block even if StructureToPtr or Copy throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim DataSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pDest As IntPtr = Marshal.AllocHGlobal(DataSize)
                    Try
                        Marshal.StructureToPtr(Me, pDest, True)
                        Marshal.Copy(pDest, byteArray, 0, DataSize)
                    Finally
                        Marshal.FreeHGlobal(pDest)
                    End Try
                    ' Each byte becomes one character, so the returned string is exactly
                    ' Marshal.SizeOf long, which is the length FromString pads input to.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' The error is shown in a modal box and then rethrown as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace; every method below follows the same pattern.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to a character with Chr, one for one. Given Nothing, it returns a run
            ''' of spaces as long as the marshaled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim NumChars As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), NumChars)
                    Else
                        Dim sb As New Text.StringBuilder
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return (sb.ToString)
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure parsed from str; Me only supplies the size and the type, and
            ''' its own fields are not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim DataSize As Integer = Marshal.SizeOf(Me)
                    ' Padding to DataSize keeps the ANSI buffer at least as long as the structure,
                    ' so PtrToStructure has that many bytes to read. A longer string is not cut,
                    ' and its extra characters are simply not read. For example, if SizeOf is 44,
                    ' a 30-character string gets 14 trailing spaces.
                    Dim pDest As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(DataSize)))
                    Dim sysEmailTemp As Object = Marshal.PtrToStructure(pDest, Me.GetType())
                    ' A Nothing result from PtrToStructure becomes a default structure instead of
                    ' a failed cast.
                    Dim sysEmail As HPStruct = If(sysEmailTemp Is Nothing, New HPStruct, CType(sysEmailTemp, HPStruct))
                    Marshal.FreeHGlobal(pDest)
                    Return sysEmail
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 through UnicodeEncoding, two bytes per character, so "AB" yields
            ''' four bytes, unlike the one-byte-per-character form that AsString produces.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Layout used when the format string is QDBI, with widths totalling 58 characters
            ''' (3+9+4+2+8+4+2+2+8+8+8). It has no Ssn0 or Dist field, and DiSsn, DateStamp and the
            ''' three audit fields are wider than in HPStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> _
            Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> _
            Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Subject() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend YrsExp() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend DateStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Site() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend GradeLo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend GradeHi() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditTime() As Char
            ''' <summary>
            ''' Uses the same allocate, marshal, copy and free sequence as HPStruct.AsString, giving
            ''' a string as long as this structure's marshaled size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim DataSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte

                    Dim pDest As IntPtr = Marshal.AllocHGlobal(DataSize)
                    Try
                        Marshal.StructureToPtr(Me, pDest, True)
                        Marshal.Copy(pDest, byteArray, 0, DataSize)
                    Finally
                        Marshal.FreeHGlobal(pDest)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses str into a new QDBIStruct the same way as HPStruct.FromString, padding first
            ''' to this structure's own size.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim DataSize As Integer = Marshal.SizeOf(Me)
                    Dim pDest As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(DataSize)))
                    Dim sysEmailTemp As Object = Marshal.PtrToStructure(pDest, Me.GetType())
                    Dim sysEmail As QDBIStruct = If(sysEmailTemp Is Nothing, New QDBIStruct, CType(sysEmailTemp, QDBIStruct))
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pDest)
                    Return sysEmail
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
#End Region

#Region " Public FromString and AsString "
        ''' <summary>
        ''' Fills the private structure for the chosen layout from the public fields, then returns
        ''' its text. The format name is upper-cased and trimmed, so " qdbi " selects QDBI, while
        ''' any other value, an empty one included, selects the HPStruct layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' Each string field is padded with spaces to its width before
                            ' conversion, and a Nothing field becomes all spaces, so a short value
                            ' such as "7" enters as "7  ". PadRight never truncates, so an
                            ' over-long value reaches the helper at full length, with only the
                            ' width argument to limit it.
                            If DiSsn IsNot Nothing Then
                                .DiSsn = QSSHPNET.InflateString(DiSsn.PadRight(3), 3, "0", False)
                            Else
                                .DiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            ' Numeric fields go through VarToHPUnsignedNum with a digit width,
                            ' nine for Ssn, and dates go through VBDateToHPUnsignedNum. Ssn0 and
                            ' Dist have no place in this layout, so this branch does not write
                            ' them.
                            .Ssn = QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0)
                            If Subject IsNot Nothing Then
                                .Subject = QSSHPNET.VBStrToHPStr(Subject.PadRight(4), 4)
                            Else
                                .Subject = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If YrsExp IsNot Nothing Then
                                .YrsExp = QSSHPNET.VBStrToHPStr(YrsExp.PadRight(2), 2)
                            Else
                                .YrsExp = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            .DateStamp = QSSHPNET.VBDateToHPUnsignedNum(DateStamp)
                            If Site IsNot Nothing Then
                                .Site = QSSHPNET.VBStrToHPStr(Site.PadRight(4), 4)
                            Else
                                .Site = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If GradeLo IsNot Nothing Then
                                .GradeLo = QSSHPNET.VBStrToHPStr(GradeLo.PadRight(2), 2)
                            Else
                                .GradeLo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If GradeHi IsNot Nothing Then
                                .GradeHi = QSSHPNET.VBStrToHPStr(GradeHi.PadRight(2), 2)
                            Else
                                .GradeHi = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If AuditId IsNot Nothing Then
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                        End With
                        ' After this call, sQDBIInt still holds the values just set.
                        Return sQDBIInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        With sHPInt
                            If DiSsn IsNot Nothing Then
                                .DiSsn = QSSHPNET.VBStrToHPStr(DiSsn.PadRight(2), 2)
                            Else
                                .DiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Ssn0 holds one digit and Ssn nine, giving ten numeric positions in
                            ' this layout against nine in QDBI.
                            .Ssn0 = QSSHPNET.VarToHPUnsignedNum(Ssn0, 1, 0)
                            .Ssn = QSSHPNET.VarToHPUnsignedNum(Ssn, 9, 0)
                            If Dist IsNot Nothing Then
                                .Dist = QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2)
                            Else
                                .Dist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If Subject IsNot Nothing Then
                                .Subject = QSSHPNET.VBStrToHPStr(Subject.PadRight(4), 4)
                            Else
                                .Subject = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If YrsExp IsNot Nothing Then
                                .YrsExp = QSSHPNET.VBStrToHPStr(YrsExp.PadRight(2), 2)
                            Else
                                .YrsExp = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            ' Dates and AuditTime use the COMP helpers here and go into
                            ' four-character fields, rather than the eight-character
                            ' unsigned-number form that QDBI uses. AuditId is likewise four wide
                            ' here rather than eight.
                            .DateStamp = QSSHPNET.VBDateToCOMP(DateStamp)
                            If Site IsNot Nothing Then
                                .Site = QSSHPNET.VBStrToHPStr(Site.PadRight(4), 4)
                            Else
                                .Site = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            If GradeLo IsNot Nothing Then
                                .GradeLo = QSSHPNET.VBStrToHPStr(GradeLo.PadRight(2), 2)
                            Else
                                .GradeLo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If GradeHi IsNot Nothing Then
                                .GradeHi = QSSHPNET.VBStrToHPStr(GradeHi.PadRight(2), 2)
                            Else
                                .GradeHi = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            If AuditId IsNot Nothing Then
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                            .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                        End With
                        Return sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Builds and returns a new D_EMP_TEACH_HIST from str in the named layout. The public
        ''' fields of Me stay as they were, but the working structure for that layout is overwritten
        ''' with the parsed text.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_TEACH_HIST
            Try
                'we do not want to change data to the instance, we just want to return data from this instance.
                'return the information in a new instance instead.
                Dim holding As D_EMP_TEACH_HIST = New D_EMP_TEACH_HIST
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed structure is kept in sQDBIInt, and each of its fields is then
                        ' converted back into holding. Ssn0 has no field in this layout and stays
                        ' at its default in holding.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With holding
                            .DiSsn = QSSHPNET.DeflateString((sQDBIInt.DiSsn), 2, "0")
                            ' CInt has room for these values: nine digits top out at 999,999,999,
                            ' below Integer's 2,147,483,647, and AuditTime's eight digits fit as
                            ' well. A value that cannot be converted makes CInt throw, which lands
                            ' in the Catch.
                            .Ssn = CInt(QSSHPNET.HPUnsignedNumToVar(CStr(sQDBIInt.Ssn), 0))
                            .Dist = QSSHPNET.DeflateString((sQDBIInt.DiSsn), 2, "0")
                            .Subject = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Subject))
                            .YrsExp = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.YrsExp))
                            .DateStamp = QSSHPNET.HPUnsignedNumToVBDate(CStr(sQDBIInt.DateStamp))
                            .Site = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.Site))
                            .GradeLo = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.GradeLo))
                            .GradeHi = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.GradeHi))
                            .AuditId = QSSHPNET.HPStrToVBStr(CStr(sQDBIInt.AuditId))
                            .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(CStr(sQDBIInt.AuditDate))
                            .AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(CStr(sQDBIInt.AuditTime), 0))
                        End With
                    Case Else
                        ' Follows the same pattern for the HPStruct layout. Ssn0 and Dist are read
                        ' from their own fields, and dates and AuditTime are decoded with the COMP
                        ' helpers that AsString uses to encode them.
                        sHPInt = sHPInt.FromString(str)
                        With holding
                            .DiSsn = QSSHPNET.HPStrToVBStr(CStr(sHPInt.DiSsn))
                            .Ssn0 = CInt(QSSHPNET.HPUnsignedNumToVar(CStr(sHPInt.Ssn0), 0))
                            .Ssn = CInt(QSSHPNET.HPUnsignedNumToVar(CStr(sHPInt.Ssn), 0))
                            .Dist = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Dist))
                            .Subject = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Subject))
                            .YrsExp = QSSHPNET.HPStrToVBStr(CStr(sHPInt.YrsExp))
                            .DateStamp = QSSHPNET.COMPToVBDate(CStr(sHPInt.DateStamp))
                            .Site = QSSHPNET.HPStrToVBStr(CStr(sHPInt.Site))
                            .GradeLo = QSSHPNET.HPStrToVBStr(CStr(sHPInt.GradeLo))
                            .GradeHi = QSSHPNET.HPStrToVBStr(CStr(sHPInt.GradeHi))
                            .AuditId = QSSHPNET.HPStrToVBStr(CStr(sHPInt.AuditId))
                            .AuditDate = QSSHPNET.COMPToVBDate(CStr(sHPInt.AuditDate))
                            .AuditTime = CInt(QSSHPNET.COMPToVar(CStr(sHPInt.AuditTime), 0))
                        End With
                End Select
                Return holding
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_TEACH_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
#End Region

#Region " IMasterfileRetriever "
        ''' <summary>
        ''' The obj argument is not used; the text is always built from Me's own fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Returns the new instance built by FromString, boxed as the interface, so the caller
            ' receives a separate value and Me's public fields are unchanged.
            Return CType(CType(FromString(str, DataFormatString), D_EMP_TEACH_HIST), TELTANORNetBase.IMasterfileRetriever)
        End Function
#End Region
    End Structure
End Class
