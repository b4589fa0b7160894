Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class SYSCTL

    Partial Public Structure D_SETTINGS
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' This builds a new record from one fixed-width string in the layout named by
        ''' DataFormatString. Conversion errors show a message box and then throw
        ''' ApplicationException.
        ''' </summary>
        Function FromString(str As String, DataFormatString As String) As D_SETTINGS
            ' Every step of the parse and copy sits inside one Try. A failure in either layout, in
            ' a conversion helper or while writing MiscFlags20 therefore ends in the single Catch
            ' below, and no partial record is returned.
            Try

                ' The result is built fresh on each call, so no field value carries over from this
                ' instance.
                Dim NewStruct As New D_SETTINGS(Nothing)
                ' Only "QDBI", after trimming and upper-casing, picks the QDBI layout. Any other
                ' text, including an empty string, falls to the HP layout.
                Select Case Trim(UCase((DataFormatString)))
                    ' The match runs on the trimmed, upper-cased text, so " qdbi " also picks this
                    ' branch. The QDBI record is 530 characters wide, against 656 for the HP
                    ' layout.
                    Case "QDBI"
                        ' The parsed layout is stored into sQDBIInt and every copy below reads
                        ' from that field, so it still holds this record after the call returns.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' The QDBI layout has no user or Se identifiers of its own. UserId and
                        ' SeUserId both take KeyUserId, and each other Se field copies its Key
                        ' counterpart.
                        NewStruct.UserId = HPStrToVBStr(New String(sQDBIInt.KeyUserId))
                        NewStruct.SeUserId = HPStrToVBStr(New String(sQDBIInt.KeyUserId))
                        NewStruct.SeAppId = HPStrToVBStr(New String(sQDBIInt.KeyAppId))
                        NewStruct.SeModId = HPStrToVBStr(New String(sQDBIInt.KeyModId))
                        NewStruct.SeSection = HPStrToVBStr(New String(sQDBIInt.KeySection))
                        ' KeyUserId is read here a third time from the same 30-character slot. In
                        ' this branch UserId, SeUserId and KeyUserId therefore all end up with the
                        ' same text.
                        NewStruct.KeyUserId = HPStrToVBStr(New String(sQDBIInt.KeyUserId))
                        NewStruct.KeyAppId = HPStrToVBStr(New String(sQDBIInt.KeyAppId))
                        NewStruct.KeyModId = HPStrToVBStr(New String(sQDBIInt.KeyModId))
                        NewStruct.KeySection = HPStrToVBStr(New String(sQDBIInt.KeySection))
                        NewStruct.KeyKey = HPStrToVBStr(New String(sQDBIInt.KeyKey))
                        ' Desc and Value have the same widths in both layouts, 60 and 128
                        ' characters. Here they start at offsets 138 and 198; in the HP layout
                        ' they start at 276 and 336.
                        NewStruct.Desc = HPStrToVBStr(New String(sQDBIInt.Desc))
                        NewStruct.Value = HPStrToVBStr(New String(sQDBIInt.Value))

                        NewStruct.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' QDBI keeps audit id, date and time in 8 characters each and reads date
                        ' and time as unsigned numeric text. The HP branch uses 4 characters each
                        ' and COMP conversion, so the two branches are not interchangeable.
                        NewStruct.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        NewStruct.AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)

                        ' The flag fields fill MiscFlags20 in order, MiscFlags20_1 into index 0
                        ' through MiscFlags20_20 into index 19. The array on NewStruct must
                        ' already have at least twenty slots; a shorter or Nothing array raises an
                        ' error that the Catch below reports.
                        NewStruct.MiscFlags20(0) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_1))
                        NewStruct.MiscFlags20(1) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_2))
                        NewStruct.MiscFlags20(2) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_3))
                        NewStruct.MiscFlags20(3) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_4))
                        NewStruct.MiscFlags20(4) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_5))
                        NewStruct.MiscFlags20(5) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_6))
                        NewStruct.MiscFlags20(6) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_7))
                        NewStruct.MiscFlags20(7) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_8))
                        NewStruct.MiscFlags20(8) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_9))
                        NewStruct.MiscFlags20(9) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_10))
                        NewStruct.MiscFlags20(10) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_11))
                        NewStruct.MiscFlags20(11) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_12))
                        NewStruct.MiscFlags20(12) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_13))
                        NewStruct.MiscFlags20(13) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_14))
                        NewStruct.MiscFlags20(14) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_15))
                        NewStruct.MiscFlags20(15) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_16))
                        NewStruct.MiscFlags20(16) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_17))
                        NewStruct.MiscFlags20(17) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_18))
                        NewStruct.MiscFlags20(18) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_19))
                        NewStruct.MiscFlags20(19) = HPStrToVBStr(New String(sQDBIInt.MiscFlags20_20))
                        ' In the QDBI layout CtlParms starts at offset 370 and CtlParmsRfu at 450,
                        ' each 80 characters wide, and together they end the 530-character record.
                        NewStruct.CtlParms = HPStrToVBStr(New String(sQDBIInt.CtlParms))
                        NewStruct.CtlParmsRfu = HPStrToVBStr(New String(sQDBIInt.CtlParmsRfu))

                    Case Else
                        ' sHPInt is read by the shared ByteArrayToString below, so it is a shared
                        ' field. Each HP parse replaces the value that every D_SETTINGS instance
                        ' sees.
                        sHPInt = sHPInt.FromString(str)

                        ' The HP layout, unlike QDBI, carries its own UserId and Se fields, so
                        ' each field here copies only its own slot. UserId comes from offsets 0 to
                        ' 29.
                        NewStruct.UserId = HPStrToVBStr(New String(sHPInt.UserId))
                        NewStruct.SeUserId = HPStrToVBStr(New String(sHPInt.SeUserId))
                        NewStruct.SeAppId = HPStrToVBStr(New String(sHPInt.SeAppId))
                        NewStruct.SeModId = HPStrToVBStr(New String(sHPInt.SeModId))
                        NewStruct.SeSection = HPStrToVBStr(New String(sHPInt.SeSection))
                        ' The Key fields begin at offset 138, right after the user and Se fields,
                        ' which together take 138 characters.
                        NewStruct.KeyUserId = HPStrToVBStr(New String(sHPInt.KeyUserId))
                        NewStruct.KeyAppId = HPStrToVBStr(New String(sHPInt.KeyAppId))
                        NewStruct.KeyModId = HPStrToVBStr(New String(sHPInt.KeyModId))
                        NewStruct.KeySection = HPStrToVBStr(New String(sHPInt.KeySection))
                        NewStruct.KeyKey = HPStrToVBStr(New String(sHPInt.KeyKey))
                        NewStruct.Desc = HPStrToVBStr(New String(sHPInt.Desc))
                        NewStruct.Value = HPStrToVBStr(New String(sHPInt.Value))

                        NewStruct.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                        ' The 4-character date and time go through the COMP helpers, not the
                        ' unsigned-numeric helpers used for the 8-character QDBI fields.
                        NewStruct.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                        ' The second argument, 0, is the same value the QDBI branch passes to
                        ' HPUnsignedNumToVar.
                        NewStruct.AuditTime = COMPToVar(New String(sHPInt.AuditTime), 0)

                        ' The flags occupy offsets 476 to 495, one character each, and map to the
                        ' same indexes 0 to 19 as in the QDBI branch.
                        NewStruct.MiscFlags20(0) = HPStrToVBStr(New String(sHPInt.MiscFlags20_1))
                        NewStruct.MiscFlags20(1) = HPStrToVBStr(New String(sHPInt.MiscFlags20_2))
                        NewStruct.MiscFlags20(2) = HPStrToVBStr(New String(sHPInt.MiscFlags20_3))
                        NewStruct.MiscFlags20(3) = HPStrToVBStr(New String(sHPInt.MiscFlags20_4))
                        NewStruct.MiscFlags20(4) = HPStrToVBStr(New String(sHPInt.MiscFlags20_5))
                        NewStruct.MiscFlags20(5) = HPStrToVBStr(New String(sHPInt.MiscFlags20_6))
                        NewStruct.MiscFlags20(6) = HPStrToVBStr(New String(sHPInt.MiscFlags20_7))
                        NewStruct.MiscFlags20(7) = HPStrToVBStr(New String(sHPInt.MiscFlags20_8))
                        NewStruct.MiscFlags20(8) = HPStrToVBStr(New String(sHPInt.MiscFlags20_9))
                        NewStruct.MiscFlags20(9) = HPStrToVBStr(New String(sHPInt.MiscFlags20_10))
                        NewStruct.MiscFlags20(10) = HPStrToVBStr(New String(sHPInt.MiscFlags20_11))
                        NewStruct.MiscFlags20(11) = HPStrToVBStr(New String(sHPInt.MiscFlags20_12))
                        NewStruct.MiscFlags20(12) = HPStrToVBStr(New String(sHPInt.MiscFlags20_13))
                        NewStruct.MiscFlags20(13) = HPStrToVBStr(New String(sHPInt.MiscFlags20_14))
                        NewStruct.MiscFlags20(14) = HPStrToVBStr(New String(sHPInt.MiscFlags20_15))
                        NewStruct.MiscFlags20(15) = HPStrToVBStr(New String(sHPInt.MiscFlags20_16))
                        NewStruct.MiscFlags20(16) = HPStrToVBStr(New String(sHPInt.MiscFlags20_17))
                        NewStruct.MiscFlags20(17) = HPStrToVBStr(New String(sHPInt.MiscFlags20_18))
                        NewStruct.MiscFlags20(18) = HPStrToVBStr(New String(sHPInt.MiscFlags20_19))
                        NewStruct.MiscFlags20(19) = HPStrToVBStr(New String(sHPInt.MiscFlags20_20))
                        ' CtlParms starts at offset 496 and CtlParmsRfu at 576. CtlParmsRfu ends
                        ' at offset 655, the last character of the 656-character record.
                        NewStruct.CtlParms = HPStrToVBStr(New String(sHPInt.CtlParms))
                        NewStruct.CtlParmsRfu = HPStrToVBStr(New String(sHPInt.CtlParmsRfu))

                End Select

                ' The result is assigned only after the parse and all the copies succeed. On any
                ' failure the Catch throws instead, so callers never receive a half-filled record.
                FromString = NewStruct

            Catch ex As Exception
                ' A failure inside the layout parse has already shown its own box and thrown. It
                ' is shown again here and wrapped a second time. The new exception carries the
                ' message and stack trace as text only, not as an inner exception.
                MsgBox("Error in Public FromString." & "  " & _
                          "Class>SYSCTL and structure>D_SETTINGS." & "  " & _
                          "message>" & ex.Message.ToString & "<" & _
                          "stacktrace>" & ex.StackTrace.ToString)
                ' The message box above is modal and blocks the calling thread until it is
                ' dismissed; only then is this exception thrown.
                Throw New ApplicationException("Error in Public FromString." & "  " & _
                           "Class>SYSCTL and structure>D_SETTINGS." & "  " & _
                           "message>" & ex.Message.ToString & "<" & _
                           "stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' This serializes this instance, not obj; obj is never read.
        ''' </summary>
        Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String _
                                                                         Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' Because obj is ignored, a caller that wants a different record written must call
            ' this method on that record itself.
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' This returns a new record and leaves the fields of this instance unchanged.
        ''' </summary>
        Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever _
                                                               Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Me only supplies the method. The record returned is the fresh NewStruct built inside
            ' FromString, boxed as IMasterfileRetriever.
            Return Me.FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fields are laid out in declaration order, and each SizeConst width sets the offset of
        ''' the next field. Reordering or resizing one field shifts every later field. Widths sum to
        ''' 656: ids and sections 276, Desc 60, Value 128, audit 12, flags 20 and control parameters
        ''' 160.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' UserId occupies offsets 0 to 29. Every Char array here is marshaled inline as a
            ''' ByValArray, one byte per character.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend UserId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend SeUserId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend SeAppId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)> Friend SeModId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend SeSection() As Char
            ''' <summary>
            ''' KeyUserId starts at offset 138; it is the field the QDBI layout places first, at
            ''' offset 0.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend KeyUserId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend KeyAppId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)> Friend KeyModId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend KeySection() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend KeyKey() As Char
            ''' <summary>
            ''' Desc covers offsets 276 to 335, and Value, which follows, covers 336 to 463.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)> Friend Value() As Char
            ''' <summary>
            ''' The three audit fields take offsets 464 to 475, four characters each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            ''' <summary>
            ''' The twenty one-character flags follow at offsets 476 to 495, with MiscFlags20_1
            ''' first.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_20() As Char
            ''' <summary>
            ''' CtlParms covers offsets 496 to 575 and CtlParmsRfu covers 576 to 655.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)> Friend CtlParms() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)> Friend CtlParmsRfu() As Char

            ''' <summary>
            ''' Each Char array must hold exactly its SizeConst elements, or StructureToPtr throws
            ''' an ArgumentException that the Catch below reports and wraps. On success the output
            ''' is what FromString reads: 656 characters, one per marshaled byte.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    ' StructureToPtr writes exactly SizeOf bytes and Copy takes all of them, so
                    ' the string has one character per marshaled byte.
                    Dim size = Marshal.SizeOf(Me)
                    ' An upper bound of SizeOf - 1 gives exactly SizeOf elements. For this layout
                    ' that is bytes(655), which holds 656 bytes.
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim structPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, structPtr, True)
                        Marshal.Copy(structPtr, bytes, 0, size)
                    Finally
                        ' FreeHGlobal sits in Finally, so the unmanaged block is released even
                        ' when StructureToPtr or Copy throws, before the outer Catch runs.
                        Marshal.FreeHGlobal(structPtr)
                    End Try

                    ' ByteArrayToString turns each of the 656 bytes into one character, giving a
                    ' string that FromString can read back.
                    AsString = ByteArrayToString(bytes)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString." & "  " & _
                            "Class>SYSCTL and structure>D_SETTINGS." & "  " & _
                            "message>" & ex.Message.ToString & "<" & _
                            "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString." & "  " & _
                             "Class>SYSCTL and structure>D_SETTINGS." & "  " & _
                             "message>" & ex.Message.ToString & "<" & _
                             "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Me only supplies the size and the type. The parsed values go into a new HPStruct
            ''' that is returned, and the fields of Me are left as they were.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim structPtr As IntPtr
                    Dim size As Integer
                    ' For this layout size is 656, so a 600-character input gains 56 trailing
                    ' spaces. A longer input is left as it is by PadRight, and only its first 656
                    ' bytes are read.
                    size = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts to the system ANSI code page and appends a
                    ' terminating zero. The buffer is freed right after the copy into tmp, which
                    ' holds its own managed arrays.
                    structPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads the full structure width from the buffer, so a
                    ' shorter str is first padded with spaces to that width, 656 characters for
                    ' this layout.
                    Dim tmp As HPStruct = CType(Marshal.PtrToStructure(structPtr, Me.GetType()), HPStruct)
                    Marshal.FreeHGlobal(structPtr)

                    FromString = tmp

                Catch ex As Exception
                    ' This message names the internal parse. When the failure happens inside the
                    ' public FromString, the user sees this box first and then the outer one.
                    MsgBox("Error in Internal FromString." & "  " & _
                            "Class>SYSCTL and structure>D_SETTINGS." & "  " & _
                            "message>" & ex.Message.ToString & "<" & _
                            "stacktrace>" & ex.StackTrace.ToString)
                    ' This exception is what the public FromString catches, so its text, including
                    ' this message and stack trace, ends up inside the outer exception's message.
                    Throw New ApplicationException("Error in Internal FromString." & "  " & _
                             "Class>SYSCTL and structure>D_SETTINGS." & "  " & _
                             "message>" & ex.Message.ToString & "<" & _
                             "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' As a shared helper it has no access to instance fields, so the length of its blank
            ''' record comes from the shared sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' sHPInt is an HPStruct, the same type as Me in AsString, so this size matches
                    ' the record width of 656 even though only the Nothing case uses it.
                    Dim size = Marshal.SizeOf(sHPInt)
                    ' Nothing yields 656 spaces, the HP record width, rather than an empty string.
                    If byteArray Is Nothing Then
                        'local variables to old funcs must be double byte...this ensures its size on the other end
                        ByteArrayToString = New String(CChar(Space(1)), size)
                        ' Exit Function returns the value already assigned to ByteArrayToString,
                        ' so the loop below never runs for Nothing.
                        Exit Function
                    End If

                    ' An empty array that is not Nothing skips the loop and returns an empty
                    ' string, not a blank record.
                    Dim sb As New StringBuilder
                    For Each b In byteArray
                        ' Chr maps each byte to one character, so the result has one character per
                        ' byte. Values above 127 go through the current ANSI code page.
                        sb.Append(Chr(b))
                    Next
                    ByteArrayToString = sb.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString." & "  " & _
                            "Class>SYSCTL and structure>D_SETTINGS." & "  " & _
                            "message>" & ex.Message.ToString & "<" & _
                            "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString." & "  " & _
                             "Class>SYSCTL and structure>D_SETTINGS." & "  " & _
                             "message>" & ex.Message.ToString & "<" & _
                             "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two little-endian bytes per character with no
                    ' byte-order mark, so "AB" gives 4 bytes. This is not the inverse of
                    ' ByteArrayToString, which takes one byte per character.
                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' A Nothing str makes GetBytes throw ArgumentNullException, which the Catch
                    ' reports and rethrows as ApplicationException. An empty string returns an
                    ' empty array.
                    StringToByteArray = encoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray." & "  " & _
                            "Class>SYSCTL and structure>D_SETTINGS." & "  " & _
                            "message>" & ex.Message.ToString & "<" & _
                            "stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray." & "  " & _
                             "Class>SYSCTL and structure>D_SETTINGS." & "  " & _
                             "message>" & ex.Message.ToString & "<" & _
                             "stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The same declaration-order rule applies here. This layout has no UserId or Se
            ''' fields, and its widths sum to 530: key fields 138, Desc 60, Value 128, audit 24,
            ''' flags 20 and control parameters 160.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend KeyUserId() As Char
            ''' <summary>
            ''' KeyAppId starts at offset 30, right after the 30-character KeyUserId that opens this
            ''' layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend KeyAppId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)> Friend KeyModId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend KeySection() As Char
            ''' <summary>
            ''' KeyKey ends at offset 137, so the key block is 138 characters wide, the same width
            ''' as the Se and user block that opens the HP layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend KeyKey() As Char
            ''' <summary>
            ''' Desc covers offsets 138 to 197, and Value covers 198 to 325.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)> Friend Value() As Char
            ''' <summary>
            ''' The audit fields take offsets 326 to 349, eight characters each, twice the HP width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            ''' <summary>
            ''' The twenty one-character flags follow at offsets 350 to 369.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlags20_20() As Char
            ''' <summary>
            ''' CtlParms covers offsets 370 to 449 and CtlParmsRfu covers 450 to 529, the end of the
            ''' 530-character record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)> Friend CtlParms() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=80)> Friend CtlParmsRfu() As Char
        End Structure
    End Structure
End Class
