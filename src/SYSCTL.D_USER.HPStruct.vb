' Defines two fixed-width user records inside D_USER, HPStruct of 778 one-byte characters and
' QDBIStruct of 900, and converts each between its .NET fields and one flat string. AsString
' writes the structure into a block of unmanaged memory, copies the bytes out and turns each byte
' into one character. FromString goes the other way: it converts a string to ANSI bytes in
' unmanaged memory and has PtrToStructure fill a new structure from them. Each field's offset is
' fixed by the MarshalAs SizeConst widths in declaration order, so inserting, removing or resizing
' a field moves every later field. Every failure shows a message box and then throws an
' ApplicationException carrying the original message and stack trace.
#Region "Imports"

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.TELTANORNetShared.TELTANORDateFunctions
Imports LorroZo.Constants
Imports LorroZo.DatabasesEnums

Imports System.Runtime.InteropServices
Imports System.Text

#End Region

Partial Public Class SYSCTL
    Partial Public Structure D_USER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "User-Defined Methods"

        ''' <summary>
        ''' Fields are laid out one after another with no gaps, one byte per character, so the
        ''' record is exactly 778 bytes wide; the trailing offset comments give each field's byte
        ''' positions.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend UserId() As Char '00-29
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UsUserUser() As Char '30-37
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UsUserAcct() As Char '38-45
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Password() As Char '46-75
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend ServerId() As Char '76-105
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char 'AIdNumb field in Security.  For research purposes only. '106-109
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char '110-113
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char '114-117
            ''' <summary>
            ''' The four one-byte flags sit at offsets 118, 119, 120 and 121. Pic follows at
            ''' 122-137.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EnabledFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend LockedFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AccessFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EncryptFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Pic() As Char
            ''' <summary>
            ''' CtlParms takes 138-217, CtlParmsRfu takes 218-297 and PrintDirectory takes 298-357.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)> Friend CtlParms() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)> Friend CtlParmsRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend PrintDirectory() As Char
            ''' <summary>
            ''' The eight 4-byte date and time fields fill 358-389 in pairs: LastPassChgDate at
            ''' 358-361, NextPassChgDate at 362-365, and so on to EndLoginTime at 386-389.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LastPassChgDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend NextPassChgDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LastLoginDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LastLoginTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StartLoginDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StartLoginTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EndLoginDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EndLoginTime() As Char
            ''' <summary>
            ''' The ten AllowedDi fields take 4 bytes each, 390-429; AllowedDi_n starts at 390 +
            ''' 4*(n-1), so AllowedDi_3 is at 398-401.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_10() As Char
            ''' <summary>
            ''' AllowedYr_1 through AllowedYr_10 take 430-469, 4 bytes each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_10() As Char
            ''' <summary>
            ''' AllowedSite_1 through AllowedSite_10 take 470-509, 4 bytes each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_10() As Char
            ''' <summary>
            ''' LoginCount is at 510-513 and LoginError at 514-517; each of the four bytes arrives
            ''' as its own character, not as a number.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LoginCount() As Char '4-byte integer - support as Char()  max=2,147,483,647
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LoginError() As Char '4-byte integer - support as Char()  max=2,147,483,647
            ''' <summary>
            ''' PasswordSalt, PasswordKey1 and PasswordKey2 take 8 bytes each at 518-525, 526-533
            ''' and 534-541.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PasswordSalt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PasswordKey1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PasswordKey2() As Char
            ''' <summary>
            ''' EmpNo takes 542-547 and Rfu1 takes 548-557.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EmpNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Rfu1() As Char
            ''' <summary>
            ''' UserDescription 558-617, Email 618-697, JobDescription 698-757 and Phone 758-777
            ''' close the record; Phone's last byte is byte 777, the 778th.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend UserDescription() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)> Friend Email() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend JobDescription() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Phone() As Char

            ''' <summary>
            ''' Produces the record as one string of Marshal.SizeOf(Me) characters, one character
            ''' per byte, so its width matches what FromString expects back.
            ''' </summary>
            Friend Function AsString() As String 'Convert native to C# string.
                Dim str As String
                Try
                    ' The size comes from the MarshalAs widths, so it stays correct when a field's
                    ' SizeConst changes; for this layout it is 778.
                    Dim arraySize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim structPointer As IntPtr = Marshal.AllocHGlobal(arraySize)
                    Try
                        ' Writes the fields in declaration order into the unmanaged block, each
                        ' Char array as one byte per character at its fixed offset.
                        Marshal.StructureToPtr(Me, structPointer, True)
                        Marshal.Copy(structPointer, arr, 0, arraySize)
                    Finally
                        ' Freed in Finally so the block is returned even when StructureToPtr or
                        ' Copy throws.
                        Marshal.FreeHGlobal(structPointer)
                    End Try
                    ' Each byte becomes one character, so 778 bytes give a 778-character string. A
                    ' zero byte becomes Chr(0), not a space.
                    str = ByteArrayToString(arr)
                Catch ex As System.Exception
                    ' MsgBox blocks until the user closes it. Only then is the exception raised,
                    ' and callers receive an ApplicationException whose original error survives
                    ' only as text.
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                ' Only reached after a successful conversion, because the Catch always throws.
                Return str
            End Function

            ''' <summary>
            ''' Precondition: each character of str must become one ANSI byte. A shorter str is
            ''' first padded with spaces to the record length, 778 characters, because
            ''' PtrToStructure reads the full record width from a buffer sized only to the converted
            ''' string plus its terminator. A character that converts to more than one byte shifts
            ''' every later field.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' Me is read only for its size and type and is never changed; the caller must use
                ' the returned copy.
                Dim s As HPStruct
                Try
                    Marshal.SizeOf(Me)
                    ' PadRight only lengthens. With a 1000-character string, the bytes beyond the
                    ' first 778 are allocated but never read. Nothing is passed on unpadded.
                    Dim structPointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' Builds a new HPStruct by reading bytes 0-29 into UserId, 30-37 into
                    ' UsUserUser, and so on through the layout.
                    s = CType(Marshal.PtrToStructure(structPointer, Me.GetType), HPStruct)
                    ' Safe to release here because PtrToStructure has already copied the bytes
                    ' into the structure's managed Char arrays.
                    Marshal.FreeHGlobal(structPointer)
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return s
            End Function

            ''' <summary>
            ''' Turns each byte into one character, so the result has the same length as byteArray.
            ''' An empty array gives an empty string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim str As String
                Try
                    'This "long" line returns the length of my structure from SysCtlBase.  Private structure HpStruct
                    Dim arraySize As Integer = Marshal.SizeOf(sHPInt)

                    ' A missing array yields a string of spaces whose length is
                    ' Marshal.SizeOf(sHPInt), not the empty string.
                    If (byteArray Is Nothing) Then
                        str = New String(CChar(Space(1)), arraySize)
                    Else
                        Dim builder As New StringBuilder
                        For Each singleByte As Byte In byteArray
                            ' Chr maps 0-127 to ASCII and higher values through the current ANSI
                            ' code page.
                            builder.Append(Chr(singleByte))
                        Next

                        str = builder.ToString
                    End If

                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return str
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian with no byte-order mark, two bytes per character, so
            ''' 778 characters give 1556 bytes. A Nothing string fails in GetBytes and is rethrown
            ''' below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure ' HpStruct

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Holds the same fields in the same order as HPStruct with wider fields, 900 bytes in
            ''' all. UserId still takes 0-29.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend UserId() As Char
            ''' <summary>
            ''' UsUserUser is 32 bytes here, at 30-61, against 8 in HPStruct. Password is 60, at
            ''' 62-121, against 30. ServerId takes 122-151.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)> Friend UsUserUser() As Char 'user name
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Password() As Char 'decrypted qdbi password
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend ServerId() As Char
            ''' <summary>
            ''' The three audit fields are 8 bytes each, at 152-175, twice their HPStruct width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char 'AIdNumb field in Security.  For research purposes only.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            ''' <summary>
            ''' The one-byte flags sit at 176-179.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EnabledFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend LockedFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AccessFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EncryptFlag() As Char
            ''' <summary>
            ''' Pic 180-195, CtlParms 196-275, CtlParmsRfu 276-355 and PrintDirectory 356-415 keep
            ''' their HPStruct widths and are only shifted.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Pic() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)> Friend CtlParms() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)> Friend CtlParmsRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend PrintDirectory() As Char
            ''' <summary>
            ''' The eight date and time fields are 8 bytes each here, at 416-479, against 4 in
            ''' HPStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LastPassChgDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NextPassChgDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LastLoginDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LastLoginTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend StartLoginDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend StartLoginTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndLoginDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EndLoginTime() As Char
            ''' <summary>
            ''' AllowedDi keeps its 4-byte width: 480-519.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedDi_10() As Char
            ''' <summary>
            ''' AllowedYr_1 through AllowedYr_10 take 520-559.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedYr_10() As Char
            ''' <summary>
            ''' AllowedSite_1 through AllowedSite_10 take 560-599.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AllowedSite_10() As Char
            ''' <summary>
            ''' LoginCount is at 600-607 and LoginError at 608-615, 8 bytes each against 4 in
            ''' HPStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LoginCount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LoginError() As Char
            ''' <summary>
            ''' PasswordSalt, PasswordKey1 and PasswordKey2 take 16 bytes each, at 616-663.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend PasswordSalt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend PasswordKey1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend PasswordKey2() As Char
            ''' <summary>
            ''' EmpNo 664-669 and Rfu1 670-679 keep their HPStruct widths.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EmpNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Rfu1() As Char
            ''' <summary>
            ''' UserDescription 680-739, Email 740-819, JobDescription 820-879 and Phone 880-899 end
            ''' the 900-byte record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend UserDescription() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)> Friend Email() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend JobDescription() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Phone() As Char

            ''' <summary>
            ''' Same steps as HPStruct.AsString, applied to the 900-byte layout.
            ''' </summary>
            Friend Function AsString() As String 'Convert native to C# string.
                Dim str As String
                Try
                    Dim arraySize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim structPointer As IntPtr = Marshal.AllocHGlobal(arraySize)
                    Try
                        ' Writes all 900 bytes in declaration order.
                        Marshal.StructureToPtr(Me, structPointer, True)
                        Marshal.Copy(structPointer, arr, 0, arraySize)
                    Finally
                        Marshal.FreeHGlobal(structPointer)
                    End Try
                    ' At this point arr holds the complete 900-byte record.
                    str = ByteArrayToString(arr)
                Catch ex As System.Exception
                    ' The text is the same as in HPStruct, so the message alone does not tell
                    ' which of the two structures failed.
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return str
            End Function

            ''' <summary>
            ''' Precondition: each character of str must convert to one ANSI byte. A shorter str
            ''' is first padded with spaces to 900 characters. PtrToStructure reads the full
            ''' 900-byte width from the buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim s As QDBIStruct
                Try
                    Marshal.SizeOf(Me)
                    ' Pads to 900 rather than 778. A string made for HPStruct therefore gets 122
                    ' trailing spaces, and its fields land at the wrong offsets from UsUserUser
                    ' on.
                    Dim structPointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    ' Reads a new QDBIStruct from the buffer; Me is left unchanged.
                    s = CType(Marshal.PtrToStructure(structPointer, Me.GetType), QDBIStruct)
                    ' The buffer can be freed here because the structure already holds its own
                    ' copies of the characters.
                    Marshal.FreeHGlobal(structPointer)
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_USER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return s
            End Function

        End Structure ' QDBIStruct

#End Region 'User-Defined Methods

    End Structure 'D_User

End Class
