' Converts employee credential master records between fixed-width record strings and typed
' D_EMP_CRED_MAIN values, in one of two record layouts picked by a format name. FromString hands
' the raw string to one of two private marshalling structures, HPStruct or QDBIStruct, which
' overlay the chars onto fixed-size char arrays. Each array is then turned into a typed member
' through QSSHPNET helpers. StringToObject and ObjectToString let generic IMasterfileRetriever
' callers reach that parse and AsString. D_EMP_CRED_SUBJ holds the fields of a related subject
' record, plus its own shared layout instances and a constructor that sets up its reference
' fields.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

#Region "Structures and Classes for Remote RPG Calls QPPX and QPPR"
    Partial Public Structure D_EMP_CRED_MAIN
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "MasterfileRetrieverImplementation"

        ''' <summary>
        '''  Method for converting from string to struct.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_CRED_MAIN
            ' Parses str as one record in the layout named by DataFormatString and returns a new
            ' value. No instance field of Me is read, so any instance, even a default one, can
            ' serve as the parser.
            Try
                Dim m As New D_EMP_CRED_MAIN
                ' The name is upper-cased and trimmed before matching, so " qdbi " selects the
                ' QDBI layout. Every other value, including an empty or Nothing name, falls to the
                ' HP layout in Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is stored in sQDBIInt before its fields are read, so
                        ' each call overwrites what the previous call left there.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The QDBI layout has a 3-char EcrmDiSsn and no separate EcrmDiNo or
                        ' EcrmSsn0. Both EcrmDiSsn and EcrmDiNo are therefore built from this same
                        ' field through DeflateString with 2 and "0", and EcrmSsn0 keeps the value
                        ' a new structure starts with.
                        m.EcrmDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.EcrmDiSsn), 2, "0")
                        ' EcrmSsn spans 9 chars, so its largest numeric value, 999,999,999, stays
                        ' below Integer's 2,147,483,647 limit for this CType.
                        m.EcrmSsn = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.EcrmSsn)), Integer)
                        m.EcrmDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.EcrmDiSsn), 2, "0")
                        m.EcrmLastName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EcrmLastName))
                        m.EcrmFirstName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EcrmFirstName))
                        m.EcrmMidInit = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EcrmMidInit))
                        m.EcrmSoundex = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EcrmSoundex))
                        ' QDBI dates are 8-char fields read with HPUnsignedNumToVBDate, while the
                        ' HP branch reads 4-char date fields with COMPToVBDate. The converters
                        ' belong to their layouts and cannot be swapped between branches.
                        m.EcrmBirthDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EcrmBirthDate))
                        m.EcrmRegDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EcrmRegDate))
                        m.EcrmOrigHireDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EcrmOrigHireDate))
                        m.EcrmHireDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EcrmHireDate))
                        m.EcrmCbestDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EcrmCbestDate))
                        m.EcrmCbestStat = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EcrmCbestStat))
                        m.EcrmRehireDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EcrmRehireDate))
                        m.EcrmDateRfu2 = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EcrmDateRfu2))
                        m.EcrmDateRfu3 = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EcrmDateRfu3))
                        m.EcrmDateRfu4 = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EcrmDateRfu4))
                        m.EcrmAutoLoadFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EcrmAutoLoadFlag))
                        m.EcrmRfuFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EcrmRfuFlag))
                        m.EcrmRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EcrmRfu))
                        m.EcrmAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EcrmAuditId))
                        m.EcrmAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EcrmAuditDate))
                        ' The audit time comes back from HPUnsignedNumToVar untyped and is
                        ' narrowed to Integer here. A value CType cannot convert raises an
                        ' exception, which the Catch below reports.
                        m.EcrmAuditTime = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.EcrmAuditTime)), Integer)
                    Case Else
                        ' The HP layout carries EcrmDiSsn, EcrmSsn0 and EcrmDiNo as distinct
                        ' fields. Each is read directly as a string or number, with no
                        ' DeflateString step.
                        sHPInt = sHPInt.FromString(str)
                        m.EcrmDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.EcrmDiSsn))
                        m.EcrmSsn0 = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EcrmSsn0)), Integer)
                        m.EcrmSsn = CType(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EcrmSsn)), Integer)
                        m.EcrmDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.EcrmDiNo))
                        m.EcrmLastName = QSSHPNET.HPStrToVBStr(New String(sHPInt.EcrmLastName))
                        m.EcrmFirstName = QSSHPNET.HPStrToVBStr(New String(sHPInt.EcrmFirstName))
                        m.EcrmMidInit = QSSHPNET.HPStrToVBStr(New String(sHPInt.EcrmMidInit))
                        m.EcrmSoundex = QSSHPNET.HPStrToVBStr(New String(sHPInt.EcrmSoundex))
                        ' HP dates are only 4 chars wide and go through COMPToVBDate, unlike the
                        ' 8-char QDBI dates above.
                        m.EcrmBirthDate = QSSHPNET.COMPToVBDate(New String(sHPInt.EcrmBirthDate))
                        m.EcrmRegDate = QSSHPNET.COMPToVBDate(New String(sHPInt.EcrmRegDate))
                        m.EcrmOrigHireDate = QSSHPNET.COMPToVBDate(New String(sHPInt.EcrmOrigHireDate))
                        m.EcrmHireDate = QSSHPNET.COMPToVBDate(New String(sHPInt.EcrmHireDate))
                        m.EcrmCbestDate = QSSHPNET.COMPToVBDate(New String(sHPInt.EcrmCbestDate))
                        m.EcrmCbestStat = QSSHPNET.HPStrToVBStr(New String(sHPInt.EcrmCbestStat))
                        m.EcrmRehireDate = QSSHPNET.COMPToVBDate(New String(sHPInt.EcrmRehireDate))
                        m.EcrmDateRfu2 = QSSHPNET.COMPToVBDate(New String(sHPInt.EcrmDateRfu2))
                        m.EcrmDateRfu3 = QSSHPNET.COMPToVBDate(New String(sHPInt.EcrmDateRfu3))
                        m.EcrmDateRfu4 = QSSHPNET.COMPToVBDate(New String(sHPInt.EcrmDateRfu4))
                        m.EcrmAutoLoadFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.EcrmAutoLoadFlag))
                        m.EcrmRfuFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.EcrmRfuFlag))
                        m.EcrmRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.EcrmRfu))
                        m.EcrmAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.EcrmAuditId))
                        m.EcrmAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.EcrmAuditDate))
                        ' Audit time in this layout uses COMPToVar rather than HPUnsignedNumToVar,
                        ' matching the date converters of this branch.
                        m.EcrmAuditTime = CType(QSSHPNET.COMPToVar(New String(sHPInt.EcrmAuditTime)), Integer)
                End Select
                ' m is a fresh structure, so the caller gets its own copy and nothing else holds
                ' this result.
                Return m
            Catch x As Exception
                ' Any failure is shown in a message box and then rethrown as an
                ' ApplicationException carrying the original message and stack trace as text. The
                ' original exception is not attached as InnerException. Every other Catch in this
                ' structure follows the same pattern.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        '''  Method for converting structure to string, implementation of IMasterfileRetriever interface.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' The obj argument is not used. The string comes from this instance's AsString for the
            ' given format, so callers must invoke it on the very record they want written.
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        '''  Method for converting string To structure, implementation of IMasterfileRetriever interface.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' D_EMP_CRED_MAIN is a structure, so returning it as the interface boxes a copy;
            ' changes made through the returned reference affect only that boxed copy.
            Return FromString(str, DataFormatString)
        End Function
#End Region

        ''' <summary>
        ''' HP record layout. Each Char array marshals as a ByValArray of SizeConst one-byte chars
        ''' in declaration order, so a field's offset is the sum of the sizes before it. For
        ''' example, EcrmSsn starts at char 3 and EcrmLastName at char 14. Changing any SizeConst or
        ''' the field order shifts every later field.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrmDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EcrmSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EcrmSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrmDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend EcrmLastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend EcrmFirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrmMidInit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrmSoundex() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrmBirthDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrmRegDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrmOrigHireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrmHireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrmCbestDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrmCbestStat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrmRehireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrmDateRfu2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrmDateRfu3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrmDateRfu4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrmAutoLoadFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrmRfuFlag() As Char
            ''' <summary>
            ''' EcrmRfu starts at char 98 and runs 50 chars, leaving the three 4-char audit fields
            ''' in the last 12 chars of the layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend EcrmRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrmAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrmAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EcrmAuditTime() As Char

            ''' <summary>
            ''' Marshals this structure into a block of unmanaged memory and copies those bytes into
            ''' a managed array. The Finally frees the block even when marshalling fails.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptrStr As IntPtr = Marshal.AllocHGlobal(structSize)

                    ' Copy the struct to unmanaged memory.
                    Try
                        Marshal.StructureToPtr(Me, ptrStr, True)

                        ' Offset zero in the unamanged memory equals the start of the struct, copy it starting at offset 0. 
                        ' You can use this to copy parts of the memory which belongs to the struct instance.
                        Marshal.Copy(ptrStr, byteArray, 0, structSize)
                    Finally
                        Marshal.FreeHGlobal(ptrStr)
                    End Try

                    ' Each marshalled byte becomes one char, so the returned string is as long as
                    ' the layout, 160 chars here.
                    Return ByteArrayToString(byteArray)
                Catch x As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new HPStruct from a record string. Me only supplies the size and the type,
            ''' and its own fields stay unchanged; storing the result in sHPInt is left to the
            ''' caller.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' structSize is the padding target. PadRight never truncates, so a string
                    ' longer than the layout is copied whole, and PtrToStructure reads just the
                    ' first structSize bytes, ignoring the trailing chars.
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    ' Get a pointer to unmanaged memory.
                    Dim ptrStr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))

                    ' Use Marshal.PtrToStructure to create a managed structure and marshal data from the unmanaged
                    ' memory to the structure.
                    Dim retStruct As HPStruct
                    ' PtrToStructure reads Marshal.SizeOf(HPStruct) bytes from the ANSI buffer and
                    ' fills the char arrays in declaration order. The record string is therefore
                    ' expected to have each field at its fixed offset, and a shorter one is first
                    ' padded with spaces to the full 160-char layout.
                    retStruct = CType(Marshal.PtrToStructure(ptrStr, Me.GetType()), HPStruct)
                    ' The ANSI copy can be freed here because PtrToStructure has already copied
                    ' its bytes into the managed char arrays of retStruct.
                    Marshal.FreeHGlobal(ptrStr)

                    Return retStruct
                Catch x As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Chr maps each byte through the current ANSI code page, so bytes 0 to 127 come back
            ''' as the same ASCII chars. A Nothing array gives a run of spaces as long as the sHPInt
            ''' layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), structSize)
                    End If

                    Dim ba As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ba.Append(Chr(b))
                    Next

                    Return ba.ToString()
                Catch x As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch x As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI record layout, wider than HPStruct: EcrmDiSsn is 3 chars, dates and audit fields
        ''' are 8 chars each, and there is no EcrmSsn0 or EcrmDiNo. Offsets therefore differ from
        ''' the HP layout after the first field; for example, EcrmSsn starts at char 3, EcrmLastName
        ''' at 12 and EcrmBirthDate at 54.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend EcrmDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend EcrmSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend EcrmLastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend EcrmFirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrmMidInit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrmSoundex() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrmBirthDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrmRegDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrmOrigHireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrmHireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrmCbestDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrmCbestStat() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrmRehireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrmDateRfu2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrmDateRfu3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrmDateRfu4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrmAutoLoadFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EcrmRfuFlag() As Char
            ''' <summary>
            ''' EcrmRfu occupies chars 132 to 181, followed by EcrmAuditId at 182, EcrmAuditDate at
            ''' 190 and EcrmAuditTime at 198.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend EcrmRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrmAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrmAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EcrmAuditTime() As Char

            ''' <summary>
            ''' Same marshalling steps as the HP AsString, so the result here is 206 chars, one per
            ''' marshalled byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptrStr As IntPtr = Marshal.AllocHGlobal(structSize)

                    ' Copy the struct to unmanaged memory.
                    Try
                        Marshal.StructureToPtr(Me, ptrStr, True)

                        ' Offset zero in the unamanged memory equals the start of the struct, copy it starting at offset 0. 
                        ' You can use this to copy parts of the memory which belongs to the struct instance.
                        Marshal.Copy(ptrStr, byteArray, 0, structSize)
                    Finally
                        Marshal.FreeHGlobal(ptrStr)
                    End Try

                    Return ByteArrayToString(byteArray)
                Catch x As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses with the same steps as the HP version. For example, a 150-char string gets 56
            ''' trailing spaces: EcrmRfu ends in spaces from char 150, and all three audit fields
            ''' read as spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    ' Get a pointer to unmanaged memory.
                    Dim ptrStr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))

                    ' Use Marshal.PtrToStructure to create a managed structure and marshal data from the unmanaged
                    ' memory to the structure.
                    Dim retStruct As QDBIStruct
                    ' Same rule as the HP layout, but a shorter record string is padded to all
                    ' 206 chars of the QDBI layout.
                    retStruct = CType(Marshal.PtrToStructure(ptrStr, Me.GetType()), QDBIStruct)
                    ' The unmanaged copy is released once PtrToStructure has filled retStruct's
                    ' arrays.
                    Marshal.FreeHGlobal(ptrStr)

                    Return retStruct
                Catch x As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' The all-spaces fallback here takes its length from sQDBIInt, so it matches this
            ''' 206-char layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim structSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), structSize)
                    End If

                    Dim ba As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        ba.Append(Chr(b))
                    Next

                    Return ba.ToString()
                Catch x As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch x As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_CRED_MAIN.  message>" + x.Message.ToString + "<stacktrace>" + x.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure D_EMP_CRED_SUBJ
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData hold references. Copying a D_EMP_CRED_SUBJ value copies only the
        ''' references, so both copies share one tag object and one dictionary.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public EcrsDiNo As String 'A x2
        ''' <summary>
        ''' The SSN arrives in two Integer fields, a single leading digit and a 9-digit part; each
        ''' fits well inside Integer's range.
        ''' </summary>
        Public EcrsSsn0 As Integer '0 9(01)
        Public EcrsSsn As Integer '9(09)
        Public EcrsSeqNo As String 'A x02
        Public EcrsCertLevel As String 'A x20
        Public EcrsSubjType1 As String 'A x02
        Public EcrsSubjType2 As String 'A x02
        Public EcrsSubjCode As String 'A x06
        Public EcrsSubjDesc As String 'A x30
        Public EcrsAutoLoadFlag As String
        Public EcrsRfuFlag1 As String
        Public EcrsAuditId As String
        ''' <summary>
        ''' A value whose audit date was never assigned keeps Date's default, DateTime.MinValue.
        ''' </summary>
        Public EcrsAuditDate As Date
        Public EcrsAuditTime As Integer

        ''' <summary>
        ''' A single HPStruct instance, not a per-record copy, held in one field shared by every
        ''' D_EMP_CRED_SUBJ value.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct

        ''' <summary>
        ''' Likewise, one QDBIStruct instance shared across all D_EMP_CRED_SUBJ values.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so this one takes a
        ''' dummy argument it never reads. It is the only shown way to get Tag and ExtraData
        ''' created. A value made with New D_EMP_CRED_SUBJ() or a plain Dim leaves both as Nothing,
        ''' and ExtraData must be created before any Add.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

    End Structure
#End Region

End Class
