Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
#Region "Class Attributes"
#Region "Delegates"

#End Region ' Delegates

#Region "Declared Types"

    ''': Contains information about the DBI administrator
    Partial Public Structure M_CREDENTIAL
        Implements IMasterfileRetriever


#Region "HP-Specific Structures"

        ''': <summary>
        ''': Used to allow this Structure to have a message pumped to it by Progress 4GL
        ''' </summary>
        ''': <remarks>
        ''': The following HP-Writer extensions will be generated in this Structure:
        ''': <example>PUBLIC STRING AsString</example>
        ''': <para>
        ''': Also, the empty StringToObject and ObjectToString subs in the IMasterfileRetriever Interface will be populated.
        ''' </para>
        ''' </remarks>

#Region "HP-Internal Structures"

        ''' <summary>
        ''' Sequential layout with the Ansi character set makes each Char field one byte, in
        ''' declaration order, so the fields must stay in the order and widths of the record. The
        ''' widths sum to 134: 8+30+8+2+2 = 50, plus 18 subject fields of 4 bytes (72), plus three
        ''' audit fields of 4 bytes (12).
        ''' </summary>
        <StructLayoutAttribute(LayoutKind.Sequential, Charset:=CharSet.Ansi)> _
        Private Structure HPStruct

            ''' <summary>
            ''' HP Definition:  Code    C 8
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  CHAR FORMAT 'x(8)'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Code() As Char

            ''' <summary>
            ''' HP Definition:  Name    C 30
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  CHAR FORMAT 'x(30)'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend Name() As Char

            ''' <summary>
            ''' HP Definition:  NameAbbr    C 8
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  CHAR FORMAT 'x(8)'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend NameAbbr() As Char

            ''' <summary>
            ''' HP Definition:  Kind    C 2
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  CHAR FORMAT 'XX'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Kind() As Char

            ''' <summary>
            ''' HP Definition:  Level    C 2
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  CHAR FORMAT 'XX'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Level() As Char

            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_1() As Char
            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_2() As Char
            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_3() As Char
            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_4() As Char
            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_5() As Char
            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_6() As Char
            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_7() As Char
            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_8() As Char
            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_9() As Char
            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_10() As Char
            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_11() As Char
            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_12() As Char
            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_13() As Char
            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_14() As Char
            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_15() As Char
            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_16() As Char
            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_17() As Char
            ''' <summary>
            ''' HP Definition:  Subject    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>99'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_18() As Char
            ''' <summary>
            ''' HP Definition:  AuditId    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '>>>'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditId() As Char
            ''' <summary>
            ''' HP Definition:  AuditDate    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  DATE
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditDate() As Char

            ''' <summary>
            ''' HP Definition:  AuditTime    I/U 32
            ''' </summary>
            ''' <remarks>
            ''' Original definition in the Progress 4GL:  INT FORMAT '99999'
            ''' </remarks>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditTime() As Char


            ''' <summary>
            ''' Copies the structure's bytes out as a string, one character per byte, so the result
            ''' is 134 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Dim l_Return As String
                Try
                    ' SizeOf gives the width from the marshaling attributes, not the managed array
                    ' lengths. A field array whose length differs from its SizeConst cannot be
                    ' laid out, and the call fails into the handler below.
                    Dim l_StructLen As Integer = Marshal.SizeOf(Me)
                    Dim l_buf(Marshal.SizeOf(Me) - 1) As Byte
                    Dim p_buf As IntPtr = Marshal.AllocHGlobal(l_StructLen)
                    Try
                        Marshal.StructureToPtr(Me, p_buf, True)
                        Marshal.Copy(p_buf, l_buf, 0, l_StructLen)
                        ' The string is built from the managed copy, so the unmanaged block can be
                        ' freed before conversion.
                    Finally
                        Marshal.FreeHGlobal(p_buf)
                    End Try
                    l_Return = ByteArrayToString(l_buf)
                Catch objException As Exception
                    ' Every handler in this structure shows the error to the user and then throws
                    ' again. Only the original message and stack trace text are carried forward;
                    ' callers see an ApplicationException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                End Try
                Return l_Return
            End Function

            ''' <summary>
            ''' Rebuilds an HPStruct from a record string. The string is taken as one byte per
            ''' character in the ANSI code page, and field boundaries are byte offsets. Example:
            ''' Code is bytes 0-7, Subject_1 is bytes 50-53, and AuditTime is bytes 130-133.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim l_Return As HPStruct
                Try
                    Dim l_tempPtr As IntPtr
                    Dim l_Length As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi copies the text and adds one terminating zero.
                    ' PtrToStructure then reads the full 134 bytes from that block, so shorter
                    ' input is first padded with spaces to 134 characters.
                    l_tempPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(l_Length)))
                    Dim l_temp As HPStruct
                    Dim l_tempObject As Object
                    ' Each ByValArray field is copied into a new managed array, so the result does
                    ' not depend on the unmanaged block after this call.
                    l_tempObject = Marshal.PtrToStructure(l_tempPtr, Me.GetType())
                    If l_tempObject Is Nothing Then
                        l_temp = Nothing
                    Else
                        l_temp = DirectCast(l_tempObject, HPStruct)
                    End If
                    ' Freed only after PtrToStructure has copied every field out.
                    Marshal.FreeHGlobal(l_tempPtr)
                    l_Return = l_temp
                Catch objException As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                End Try
                Return l_Return
            End Function

            ''' <summary>
            ''' Turns each byte into one character with Chr, which uses the current ANSI code page.
            ''' A byte above 127 can therefore give a different character on another code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim l_Return As String
                Try
                    ' The width for the Nothing case always comes from the HPStruct layout (134),
                    ' whichever structure calls this.
                    Dim length As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' When the input is Nothing, the result is a record of blanks of that
                        ' width, not an empty string.
                        l_Return = New String(CChar(Space(1)), length)
                    Else
                        Dim localBuilder As StringBuilder = New StringBuilder
                        Dim b As Byte
                        For Each b In byteArray
                            localBuilder.Append(Chr(b))
                        Next
                        l_Return = localBuilder.ToString
                    End If
                Catch objException As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                End Try
                Return l_Return
            End Function


            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch objException As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                End Try
            End Function

        End Structure ' HPStruct

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Second record layout. Its first 50 bytes and its 18 subject fields match HPStruct.
            ''' The last three fields are 8 characters instead of 4, so the record is 146
            ''' characters. AuditId is bytes 122-129, AuditDate is bytes 130-137 and AuditTime is
            ''' bytes 138-145.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Kind() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Level() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Subject_18() As Char
            ''' <summary>
            ''' These three fields are wider here than in HPStruct. A string cut for one layout and
            ''' parsed with the other misplaces these fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditTime() As Char


            ''' <summary>
            ''' Same conversion as HPStruct.AsString, with a 146-character result for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Dim l_Return As String
                Try
                    Dim l_StructLen As Integer = Marshal.SizeOf(Me)
                    Dim l_buf(Marshal.SizeOf(Me) - 1) As Byte
                    Dim p_buf As IntPtr = Marshal.AllocHGlobal(l_StructLen)
                    Try
                        Marshal.StructureToPtr(Me, p_buf, True)
                        Marshal.Copy(p_buf, l_buf, 0, l_StructLen)
                    Finally
                        Marshal.FreeHGlobal(p_buf)
                    End Try
                    l_Return = ByteArrayToString(l_buf)
                Catch objException As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                End Try
                Return l_Return
            End Function

            ''' <summary>
            ''' Same parsing as HPStruct.FromString, but it reads 146 bytes, so shorter
            ''' input is first padded with spaces to 146 characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim l_Return As QDBIStruct
                Try
                    Dim l_tempPtr As IntPtr
                    Dim l_Length As Integer = Marshal.SizeOf(Me)
                    l_tempPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(l_Length)))
                    Dim l_temp As QDBIStruct
                    Dim l_tempObject As Object
                    l_tempObject = Marshal.PtrToStructure(l_tempPtr, Me.GetType())
                    If l_tempObject Is Nothing Then
                        l_temp = Nothing
                    Else
                        l_temp = DirectCast(l_tempObject, QDBIStruct)
                    End If
                    Marshal.FreeHGlobal(l_tempPtr)
                    l_Return = l_temp
                Catch objException As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                End Try
                Return l_Return
            End Function

        End Structure ' QDBIStruct

#End Region ' HP-Internal Structures

#End Region ' HP-Specific Structures


#Region " Standard Structure Functions "

        ''' <summary>
        ''' Builds a new M_CREDENTIAL from one fixed-width record and leaves the current instance's
        ''' fields unchanged. The format name is upper-cased and trimmed, so " qdbi " selects the
        ''' QDBI layout. Every other value is parsed with the HP layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_CREDENTIAL
            Dim l_Return As M_CREDENTIAL
            Try
                l_Return = New M_CREDENTIAL(Nothing)
                ' Only "QDBI" is tested by name. A misspelled format silently falls to the HP
                ' layout and reads the audit fields at the wrong widths.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record goes through the shared field, so it stays readable
                        ' there until the next QDBI parse.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With l_Return
                            .Code = QSSHPNET.HPStrToVBStr(sQDBIInt.Code)
                            .Name = QSSHPNET.HPStrToVBStr(sQDBIInt.Name)
                            .NameAbbr = QSSHPNET.HPStrToVBStr(sQDBIInt.NameAbbr)
                            .Kind = QSSHPNET.HPStrToVBStr(sQDBIInt.Kind)
                            .Level = QSSHPNET.HPStrToVBStr(sQDBIInt.Level)
                            ' Subject_n goes to Subject(n - 1). For example, Subject_1 goes to
                            ' Subject(0) and Subject_18 goes to Subject(17), so the array must
                            ' accept indexes 0 through 17.
                            .Subject(0) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_1, 0), Integer)
                            .Subject(1) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_2, 0), Integer)
                            .Subject(2) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_3, 0), Integer)
                            .Subject(3) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_4, 0), Integer)
                            .Subject(4) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_5, 0), Integer)
                            .Subject(5) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_6, 0), Integer)
                            .Subject(6) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_7, 0), Integer)
                            .Subject(7) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_8, 0), Integer)
                            .Subject(8) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_9, 0), Integer)
                            .Subject(9) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_10, 0), Integer)
                            .Subject(10) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_11, 0), Integer)
                            .Subject(11) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_12, 0), Integer)
                            .Subject(12) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_13, 0), Integer)
                            .Subject(13) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_14, 0), Integer)
                            .Subject(14) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_15, 0), Integer)
                            .Subject(15) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_16, 0), Integer)
                            .Subject(16) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_17, 0), Integer)
                            .Subject(17) = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Subject_18, 0), Integer)

                            ' AuditId is read as text in both layouts, not as a number.
                            .AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                            ' The QDBI layout reads the date and time with the unsigned-number
                            ' conversions. The HP branch uses the COMP conversions for the same
                            ' two fields.
                            .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                            .AuditTime = CType(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0), Integer)
                        End With
                    Case Else
                        ' Any format other than QDBI reaches this branch, including an empty one.
                        sHPInt = sHPInt.FromString(str)
                        With l_Return
                            .Code = QSSHPNET.HPStrToVBStr(sHPInt.Code)
                            .Name = QSSHPNET.HPStrToVBStr(sHPInt.Name)
                            .NameAbbr = QSSHPNET.HPStrToVBStr(sHPInt.NameAbbr)
                            .Kind = QSSHPNET.HPStrToVBStr(sHPInt.Kind)
                            .Level = QSSHPNET.HPStrToVBStr(sHPInt.Level)
                            .Subject(0) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_1, 0), Integer)
                            .Subject(1) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_2, 0), Integer)
                            .Subject(2) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_3, 0), Integer)
                            .Subject(3) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_4, 0), Integer)
                            .Subject(4) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_5, 0), Integer)
                            .Subject(5) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_6, 0), Integer)
                            .Subject(6) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_7, 0), Integer)
                            .Subject(7) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_8, 0), Integer)
                            .Subject(8) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_9, 0), Integer)
                            .Subject(9) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_10, 0), Integer)
                            .Subject(10) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_11, 0), Integer)
                            .Subject(11) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_12, 0), Integer)
                            .Subject(12) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_13, 0), Integer)
                            .Subject(13) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_14, 0), Integer)
                            .Subject(14) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_15, 0), Integer)
                            .Subject(15) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_16, 0), Integer)
                            .Subject(16) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_17, 0), Integer)
                            .Subject(17) = CType(QSSHPNET.HPUnsignedNumToVar(sHPInt.Subject_18, 0), Integer)

                            .AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                            ' Here the audit date and time are 4-byte fields read with the COMP
                            ' conversions. The QDBI branch uses the unsigned-number conversions on
                            ' 8-character fields.
                            .AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                            .AuditTime = CType(QSSHPNET.COMPToVar(sHPInt.AuditTime, 0), Integer)
                        End With
                End Select
            Catch objException As Exception
                ' This handler also catches errors that the inner handlers already showed and
                ' threw again. One failure can therefore show two message boxes, and the final
                ' message wraps the inner ApplicationException text.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_CREDENTIAL.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
            End Try
            Return l_Return
        End Function

#Region "IMasterfileRetriever Functions"
        ''' <summary>
        ''' The obj argument is not read; the result comes from this instance's AsString for the
        ''' given format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new value parsed from str and does not change the instance it is called on.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
#End Region ' IMasterfileRetriever Functions

#End Region ' Standard Structure Functions

    End Structure ' M_CREDENTIAL 

#End Region ' Declared Types


#End Region ' Class Attributes

End Class ' PERPAY 
