' Converts account records between fixed-width text in two layouts, HP (108 characters) and QDBI
' (150 characters), and the field values of D_PAY_ACCOUNT. StringToObject passes the text to
' FromString. FromString picks a layout from the format name, lets the matching private structure
' marshal the text onto fixed-size char arrays, and then runs each field through a QSSHPNET
' converter into LocObj. Each private structure's AsString goes the other way: it marshals its
' arrays to bytes and maps each byte back to a character. The parsed layout records live in shared
' fields, so each call replaces the last record read in that format. A failure at any step shows a
' message box and is rethrown as an ApplicationException.
Imports System.Runtime.InteropServices
Imports System.Text

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure D_PAY_ACCOUNT
        Implements IMasterfileRetriever


        ''' <summary>
        ''' Builds a D_PAY_ACCOUNT from one fixed-width record. The record is first marshaled into
        ''' the layout structure chosen by DataFormatString, and then each raw field goes through
        ''' the converter that matches its storage form. Changing a field's width or form therefore
        ''' means changing both the layout structure and the matching line here.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PAY_ACCOUNT

            Try

                ' Passing Nothing calls the one-argument constructor instead of the default one,
                ' which in a structure only zeroes the fields.
                Dim LocObj As New D_PAY_ACCOUNT(Nothing)

                ' Trimming and upper-casing let " qdbi " match. Every other value, including an
                ' empty string or Nothing, takes the HP branch below.
                Dim myDataFormatString As String = Trim(UCase(DataFormatString))

                If myDataFormatString = "QDBI" Then

                    ' Parses str as the 150-character QDBI layout. The result is written back into
                    ' the shared sQDBIInt, so that field holds the last QDBI record read and is
                    ' seen by every caller.
                    sQDBIInt = sQDBIInt.FromString(str)

                    LocObj.PpaDiSsn = QSSHPNET.DeflateString(sQDBIInt.PpaDiSsn, 2, "0", True)
                    ' QDBIStruct has no PpaSsn0 field, so in this branch LocObj.PpaSsn0 is never
                    ' assigned and keeps its value from construction.
                    LocObj.PpaSsn = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PpaSsn, 0)
                    LocObj.PpaYrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.PpaYrNo, "XX")
                    LocObj.PpaSeqNo = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PpaSeqNo, 0)
                    LocObj.PpaAcctSeqNo = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PpaAcctSeqNo, 0)
                    ' The audit date and time are read from eight-character fields here, while the
                    ' HP branch reads them from four-character fields through the COMP converters.
                    LocObj.PpaAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PpaAuditDate)
                    LocObj.PpaAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.PpaAuditTime, 0)
                    LocObj.PpaAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.PpaAuditId)
                    LocObj.PpaAcctclass = QSSHPNET.HPStrToVBStr(sQDBIInt.PpaAcctclass)
                    ' All four amounts pass 2 as the last argument in both branches; in the HP
                    ' branch the same four fields go through COMP3ToVar instead.
                    LocObj.PpaPercent = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PpaPercent, 2)
                    LocObj.PpaUnits = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PpaUnits, 2)
                    LocObj.PpaFtdPaid = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PpaFtdPaid, 2)
                    LocObj.PpaFtdUnits = QSSHPNET.QDBISignedNumToVar(sQDBIInt.PpaFtdUnits, 2)
                    LocObj.PpaActive = QSSHPNET.HPStrToVBStr(sQDBIInt.PpaActive)
                    LocObj.PpaType = QSSHPNET.HPStrToVBStr(sQDBIInt.PpaType)
                    LocObj.PpaSui = QSSHPNET.HPStrToVBStr(sQDBIInt.PpaSui)
                    LocObj.PpaBen = QSSHPNET.HPStrToVBStr(sQDBIInt.PpaBen)
                    LocObj.PpaFicaGroup = QSSHPNET.HPStrToVBStr(sQDBIInt.PpaFicaGroup)
                    LocObj.PpaAdj = QSSHPNET.HPStrToVBStr(sQDBIInt.PpaAdj)
                    LocObj.PpaTwin = QSSHPNET.HPStrToVBStr(sQDBIInt.PpaTwin)
                    LocObj.PpaSource = QSSHPNET.HPStrToVBStr(sQDBIInt.PpaSource)
                    LocObj.PpaMf = QSSHPNET.HPStrToVBStr(sQDBIInt.PpaMf)
                Else

                    ' Parses str as the 108-character HP layout and, like the QDBI branch,
                    ' overwrites the shared sHPInt with the result.
                    sHPInt = sHPInt.FromString(str)

                    ' Here PpaDiSsn is a plain two-character text field, whereas the QDBI branch
                    ' passes its three-character field through DeflateString.
                    LocObj.PpaDiSsn = QSSHPNET.HPStrToVBStr(sHPInt.PpaDiSsn)
                    LocObj.PpaSsn0 = QSSHPNET.HPUnsignedNumToVar(sHPInt.PpaSsn0, 0)
                    LocObj.PpaSsn = QSSHPNET.HPUnsignedNumToVar(sHPInt.PpaSsn, 0)
                    LocObj.PpaYrNo = QSSHPNET.HPStrToVBStr(sHPInt.PpaYrNo)
                    LocObj.PpaSeqNo = QSSHPNET.HPUnsignedNumToVar(sHPInt.PpaSeqNo, 0)
                    LocObj.PpaAcctSeqNo = QSSHPNET.HPUnsignedNumToVar(sHPInt.PpaAcctSeqNo, 0)
                    ' Audit date and time are four-character fields in this layout and go through
                    ' COMPToVBDate and COMPToVar instead of the text converters of the QDBI
                    ' branch.
                    LocObj.PpaAuditDate = QSSHPNET.COMPToVBDate(sHPInt.PpaAuditDate)
                    LocObj.PpaAuditTime = QSSHPNET.COMPToVar(sHPInt.PpaAuditTime, 0)
                    LocObj.PpaAuditId = QSSHPNET.HPStrToVBStr(sHPInt.PpaAuditId)
                    LocObj.PpaAcctclass = QSSHPNET.HPStrToVBStr(sHPInt.PpaAcctclass)
                    ' PpaFtdPaid is the only amount with a six-character field, and it is also the
                    ' only one that passes 9 instead of 5 to COMP3ToVar. Keep the field width and
                    ' this argument in step.
                    LocObj.PpaPercent = QSSHPNET.COMP3ToVar(sHPInt.PpaPercent, 5, 2)
                    LocObj.PpaUnits = QSSHPNET.COMP3ToVar(sHPInt.PpaUnits, 5, 2)
                    LocObj.PpaFtdPaid = QSSHPNET.COMP3ToVar(sHPInt.PpaFtdPaid, 9, 2)
                    LocObj.PpaFtdUnits = QSSHPNET.COMP3ToVar(sHPInt.PpaFtdUnits, 5, 2)
                    LocObj.PpaActive = QSSHPNET.HPStrToVBStr(sHPInt.PpaActive)
                    LocObj.PpaType = QSSHPNET.HPStrToVBStr(sHPInt.PpaType)
                    LocObj.PpaSui = QSSHPNET.HPStrToVBStr(sHPInt.PpaSui)
                    LocObj.PpaBen = QSSHPNET.HPStrToVBStr(sHPInt.PpaBen)
                    LocObj.PpaFicaGroup = QSSHPNET.HPStrToVBStr(sHPInt.PpaFicaGroup)
                    LocObj.PpaAdj = QSSHPNET.HPStrToVBStr(sHPInt.PpaAdj)
                    LocObj.PpaTwin = QSSHPNET.HPStrToVBStr(sHPInt.PpaTwin)
                    LocObj.PpaSource = QSSHPNET.HPStrToVBStr(sHPInt.PpaSource)
                    LocObj.PpaMf = QSSHPNET.HPStrToVBStr(sHPInt.PpaMf)
                End If

                ' Assigning to the function name sets the return value; the structure is returned
                ' by value.
                FromString = LocObj

            Catch objException As Exception
                ' If a nested FromString failed, its own Catch has already shown a message box and
                ' thrown. The user then sees a second box here, and the message text is wrapped a
                ' second time. The new ApplicationException carries that text but not the original
                ' exception as its InnerException.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  " &
                      "message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
            End Try
        End Function


        ''' <summary>
        ''' The obj argument is never read. The text comes from AsString on this instance, so
        ''' callers must call this on the value they want written.
        ''' </summary>
        Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function


        ''' <summary>
        ''' The structure returned by FromString is boxed into the interface type, so changes made
        ''' through that reference do not reach any other copy.
        ''' </summary>
        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


        ''' <summary>
        ''' Sequential layout with an ANSI character set makes each Char element marshal as one byte
        ''' in declaration order. Field offsets are therefore running sums of the SizeConst values,
        ''' and the record is 108 bytes with no padding.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Structure HPStruct
            ''' <summary>
            ''' The widths add up to 108; for example, PpaAcctclass starts at byte 30, after
            ''' 2+1+9+2+2+2+4+4+4. Changing any SizeConst shifts every later field and changes the
            ''' record length that FromString and ByteArrayToString rely on.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpaDiSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpaSsn0 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PpaSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpaYrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpaSeqNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpaAcctSeqNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpaAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpaAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpaAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend PpaAcctclass As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpaPercent As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpaUnits As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpaFtdPaid As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpaFtdUnits As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpaActive As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpaType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpaSui As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpaBen As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpaFicaGroup As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpaAdj As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpaTwin As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpaSource As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PpaMf As Char()


            ''' <summary>
            ''' Serializes the structure back into one record string. The fields are marshaled into
            ''' unmanaged memory, copied into a byte array of the record size, and each byte is then
            ''' turned into a character.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim objSize As Integer
                    Dim byteArray() As Byte
                    Dim Buffer As IntPtr

                    ' Marshal.SizeOf and StructureToPtr each box Me, so they work on a copy. The
                    ' size gives both the byte array bounds and the allocation size.
                    objSize = Marshal.SizeOf(Me)
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)
                    Buffer = Marshal.AllocHGlobal(objSize)
                    Try
                        ' Each char array is written as SizeConst ANSI bytes at its offset in the
                        ' buffer.
                        Marshal.StructureToPtr(Me, Buffer, True)
                        Marshal.Copy(Buffer, byteArray, 0, objSize)
                    Finally
                        ' The Finally frees the unmanaged buffer even when StructureToPtr or Copy
                        ' throws.
                        Marshal.FreeHGlobal(Buffer)
                    End Try

                    AsString = ByteArrayToString(byteArray)

                Catch objException As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  " &
                          "message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                End Try


            End Function


            ''' <summary>
            ''' Only Me's type and size are read, and the fields are filled from str starting at
            ''' offset 0. A str longer than 108 characters is not cut, but only its first 108 bytes
            ''' are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try

                    Dim sHPTemp As New HPStruct()

                    Dim objSize As Integer = Marshal.SizeOf(Me)
                    ' Each character is converted to one byte in the system ANSI code page,
                    ' and a terminating null is added. PtrToStructure then reads the full
                    ' record size from offset 0, so a shorter str is first padded with spaces to 108
                    ' characters.
                    Dim strBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(objSize)))

                    ' With a Nothing str, StringToHGlobalAnsi gives a zero pointer and
                    ' PtrToStructure returns Nothing. The fallback then yields a new HPStruct
                    ' whose arrays are all Nothing.
                    Dim sTempHP As Object = Marshal.PtrToStructure(strBuffer, Me.GetType())
                    sHPTemp = If(sTempHP Is Nothing, New HPStruct(), DirectCast(sTempHP, HPStruct))
                    ' PtrToStructure copies the bytes into new managed arrays, so the buffer can
                    ' be freed once it returns; freeing a zero pointer does nothing.
                    Marshal.FreeHGlobal(strBuffer)

                    FromString = sHPTemp

                Catch objException As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  " &
                          "message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                End Try

            End Function


            ''' <summary>
            ''' Turns each byte into one character with Chr, so the string length equals the array
            ''' length. Bytes below 128 map to ASCII, and bytes 128 and up are decoded with an ANSI
            ''' code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String

                Try

                    ' Marshal.SizeOf of the shared sHPInt is 108, the record length, and it is
                    ' used only when byteArray is Nothing.
                    Dim totalSize As Integer = Marshal.SizeOf(sHPInt)

                    If (Not byteArray Is Nothing) Then


                        Dim sTemp As New StringBuilder
                        For Each e As Byte In byteArray
                            sTemp.Append(Chr(e))
                        Next


                        ByteArrayToString = sTemp.ToString()
                    Else
                        ' A Nothing array yields a blank record of 108 spaces. AsString always
                        ' passes an allocated array, so that call never takes this path.
                        ByteArrayToString = New String(CChar(Space(1)), totalSize)
                    End If

                Catch objException As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  " &
                          "message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                End Try


            End Function


            ''' <summary>
            ''' Encodes str as UTF-16 little-endian at two bytes per character, so "AB" becomes the
            ''' four bytes 41 00 42 00. This does not match the one-byte-per-character ANSI form
            ''' used by FromString and AsString, and a 108-character record gives 216 bytes. A
            ''' Nothing str makes GetBytes throw, which ends in the Catch below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As UnicodeEncoding = New UnicodeEncoding()
                    StringToByteArray = enc.GetBytes(str)
                Catch objException As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_ACCOUNT.  " &
                          "message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_ACCOUNT.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                End Try
            End Function
        End Structure


        ''' <summary>
        ''' Uses the same marshaling as HPStruct but with the QDBI widths, which add up to 150
        ''' bytes. There is no PpaSsn0 field, and most fields are wider; for example, PpaAcctclass
        ''' holds 50 characters instead of 40 and the audit fields hold 8 instead of 4.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' PpaAcctclass starts at byte 44, after 3+9+4+2+2+8+8+8. Any SizeConst change moves
            ''' the later offsets and the 150-byte length.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PpaDiSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PpaSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpaYrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpaSeqNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpaAcctSeqNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpaAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpaAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpaAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PpaAcctclass As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpaPercent As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpaUnits As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PpaFtdPaid As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PpaFtdUnits As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpaActive As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpaType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpaSui As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpaBen As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpaFicaGroup As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpaAdj As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpaTwin As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpaSource As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PpaMf As Char()


            ''' <summary>
            ''' Works exactly as HPStruct.AsString but produces a 150-character string.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    Dim objSize As Integer
                    Dim byteArray() As Byte
                    Dim Buffer As IntPtr

                    objSize = Marshal.SizeOf(Me)
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)
                    Buffer = Marshal.AllocHGlobal(objSize)
                    Try
                        Marshal.StructureToPtr(Me, Buffer, True)
                        Marshal.Copy(Buffer, byteArray, 0, objSize)
                    Finally
                        Marshal.FreeHGlobal(Buffer)
                    End Try

                    AsString = ByteArrayToString(byteArray)

                Catch objException As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  " &
                          "message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                End Try


            End Function


            ''' <summary>
            ''' Only Me's type and size are used here. The fields are filled from str starting
            ''' at offset 0, and a shorter str is first padded with spaces to 150 characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try

                    Dim sQDBITemp As New QDBIStruct()

                    Dim objSize As Integer = Marshal.SizeOf(Me)
                    Dim strBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(objSize)))

                    ' As in HPStruct, a Nothing str gives a zero pointer, PtrToStructure returns
                    ' Nothing, and the result is a new QDBIStruct with all arrays Nothing. A
                    ' longer str is not cut; only its first 150 bytes are read.
                    Dim sTempQDBI As Object = Marshal.PtrToStructure(strBuffer, Me.GetType())
                    sQDBITemp = If(sTempQDBI Is Nothing, New QDBIStruct(), DirectCast(sTempQDBI, QDBIStruct))
                    Marshal.FreeHGlobal(strBuffer)

                    FromString = sQDBITemp

                Catch objException As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  " &
                          "message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                End Try

            End Function


            ''' <summary>
            ''' Uses the same byte-to-Chr mapping as HPStruct.ByteArrayToString. The blank fallback
            ''' here is 150 spaces, taken from Marshal.SizeOf of the shared sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String


                Try

                    Dim totalSize As Integer = Marshal.SizeOf(sQDBIInt)

                    If (Not byteArray Is Nothing) Then
                        Dim sTemp As New StringBuilder
                        For Each e As Byte In byteArray
                            sTemp.Append(Chr(e))
                        Next

                        ByteArrayToString = sTemp.ToString()
                    Else
                        ByteArrayToString = New String(CChar(Space(1)), totalSize)
                    End If

                Catch objException As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  " &
                          "message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_ACCOUNT.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                End Try


            End Function


            ''' <summary>
            ''' Uses the same UTF-16 encoding as HPStruct.StringToByteArray, so a 150-character
            ''' record gives 300 bytes, twice the marshaled layout size.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As UnicodeEncoding = New UnicodeEncoding()
                    StringToByteArray = enc.GetBytes(str)
                Catch objException As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_ACCOUNT.  " &
                          "message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_ACCOUNT.  message>" & objException.Message.ToString() & "<stacktrace>" & objException.StackTrace.ToString())
                End Try
            End Function
        End Structure


    End Structure


    Partial Public Structure D_PAY_ADJUSTMENT
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are set only by the one-argument constructor. A value made with the
        ''' default New, or a zeroed array element, has both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' These fields hold already converted values. An unset Date field holds Date.MinValue, an
        ''' unset Integer or Double holds 0, and an unset String holds Nothing.
        ''' </summary>
        Public PpjDiSsn As String
        Public PpjSsn0 As Integer
        Public PpjSsn As Integer
        Public PpjYrNo As String
        Public PpjSeqNo As Integer
        Public PpjAdjSeqNo As Integer
        Public PpjAuditDate As Date
        Public PpjAuditTime As Integer
        Public PpjAuditId As String
        Public PpjPosition As Integer
        Public PpjJobCode As Integer
        Public PpjRate As Double
        Public PpjUnits As Double
        Public PpjRateType As String
        Public PpjUnitType As String
        Public PpjPayType As String
        Public PpjStaDedProfile As String
        Public PpjPaySchedule As String
        Public PpjPayrollBeg As String
        Public PpjPayrollEnd As String
        Public PpjRetBase As Double
        Public PpjRetCodes As String
        Public PpjDateBegin As Date
        Public PpjDateEnd As Date
        Public PpjActive As String
        Public PpjDisposition As String
        Public PpjMf As String

        ' Initializes a new instance of the <see cref="D_PAY_ADJUSTMENT" /> structure.
        ' 
        ' <param name="dummy">The dummy.</param>
        Public Sub New(dummy As String)
            ' dummy is never read. Visual Basic structures cannot declare a parameterless
            ' constructor, so this one takes an argument, and callers must pass something, even
            ' Nothing, to get Tag and ExtraData created.
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
        End Sub


        ''' <summary>
        ''' Shared fields belong to the D_PAY_ADJUSTMENT type, not to any instance, so every value
        ''' of the structure and every thread sees the same two layout records.
        ''' </summary>
        Private Shared sHPInt As New D_PAY_ADJUSTMENT.HPStruct
        Private Shared sQDBIInt As New D_PAY_ADJUSTMENT.QDBIStruct


    End Structure


End Class
