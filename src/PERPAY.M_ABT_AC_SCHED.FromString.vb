' Turns a fixed-width account schedule record into an M_ABT_AC_SCHED value and back, behind the
' IMasterfileRetriever interface. StringToObject passes the text to the public FromString. That
' method picks a layout from the format string, has that layout structure cut the text into
' fixed-size character arrays, and converts each array into the matching field of a new
' M_ABT_AC_SCHED. The nested HPStruct holds the HP layout. Its FromString copies the text into
' native memory and marshals it into the arrays in declaration order, while AsString marshals the
' arrays back out and maps each byte to one character. The parsed layout is stored in sHPInt or
' sQDBIInt before the fields are copied, so those members keep the last record read.
#Region "Imports"

Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

#End Region

Partial Public Class [PERPAY]

#Region "TYPE M_ABT_AC_SCHED"


' TYPE M_ABT_AC_SCHED
    Partial Public Structure M_ABT_AC_SCHED
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ' DIST INTEGER 2 CHAR 
        ' ACCOUNT CODE CHAR 2
        ' ACCOUNT NAME CHAR 30
        ' ABBREVIATED NAME CHAR 8
        ' ROLL CODE CHAR 2
        ' (the fields are declared in PERPAY.M_ABT_AC_RULES.M_ABT_AC_SCHED.vb)

        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_ABT_AC_SCHED
            ' Any failure inside, in parsing or in a conversion helper, is shown in a message box
            ' and then rethrown as an ApplicationException whose text carries the original message
            ' and stack trace; callers receive only that text, not the original exception object.
            Try
                ' The new value is filled field by field below. The writes to AcsLvgrp indices 0
                ' to 19 and AcsMonthInd indices 0 to 11 need those arrays to exist with at least
                ' 20 and 12 elements after this constructor, or the assignment throws and lands in
                ' the Catch.
                Dim T As New M_ABT_AC_SCHED(Nothing)
                ' The format name is uppercased and trimmed before matching, so "qdbi" or " QDBI "
                ' both choose the QDBI layout; any other value, including an empty string, falls
                ' through to the HP layout in Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The layout structure's FromString returns a new parsed copy, and it is
                        ' assigned back so the fields read below come from this record.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With T
                            ' In this branch the district number is the only field passed through
                            ' DeflateString rather than HPStrToVBStr.
                            .AcsDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.AcsDiNo), 2, "0", True)
                            .AcsCode = HPStrToVBStr(New String(sQDBIInt.AcsCode))
                            .AcsName = HPStrToVBStr(New String(sQDBIInt.AcsName))
                            .AcsAbbrName = HPStrToVBStr(New String(sQDBIInt.AcsAbbrName))
                            .AcsRollCode = HPStrToVBStr(New String(sQDBIInt.AcsRollCode))

                            ' The twenty two-character groups are separate arrays numbered 1 to 20
                            ' in the layout and go into zero-based slots, so AcsLvgrp_1 lands in
                            ' index 0 and AcsLvgrp_20 in index 19.
                            .AcsLvgrp(0) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_1))
                            .AcsLvgrp(1) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_2))
                            .AcsLvgrp(2) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_3))
                            .AcsLvgrp(3) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_4))
                            .AcsLvgrp(4) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_5))
                            .AcsLvgrp(5) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_6))
                            .AcsLvgrp(6) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_7))
                            .AcsLvgrp(7) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_8))
                            .AcsLvgrp(8) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_9))
                            .AcsLvgrp(9) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_10))
                            .AcsLvgrp(10) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_11))
                            .AcsLvgrp(11) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_12))
                            .AcsLvgrp(12) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_13))
                            .AcsLvgrp(13) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_14))
                            .AcsLvgrp(14) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_15))
                            .AcsLvgrp(15) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_16))
                            .AcsLvgrp(16) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_17))
                            .AcsLvgrp(17) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_18))
                            .AcsLvgrp(18) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_19))
                            .AcsLvgrp(19) = HPStrToVBStr(New String(sQDBIInt.AcsLvgrp_20))

                            ' The twelve one-character indicators map the same way, from
                            ' AcsMonthInd_1 at index 0 through AcsMonthInd_12 at index 11.
                            .AcsMonthInd(0) = HPStrToVBStr(New String(sQDBIInt.AcsMonthInd_1))
                            .AcsMonthInd(1) = HPStrToVBStr(New String(sQDBIInt.AcsMonthInd_2))
                            .AcsMonthInd(2) = HPStrToVBStr(New String(sQDBIInt.AcsMonthInd_3))
                            .AcsMonthInd(3) = HPStrToVBStr(New String(sQDBIInt.AcsMonthInd_4))
                            .AcsMonthInd(4) = HPStrToVBStr(New String(sQDBIInt.AcsMonthInd_5))
                            .AcsMonthInd(5) = HPStrToVBStr(New String(sQDBIInt.AcsMonthInd_6))
                            .AcsMonthInd(6) = HPStrToVBStr(New String(sQDBIInt.AcsMonthInd_7))
                            .AcsMonthInd(7) = HPStrToVBStr(New String(sQDBIInt.AcsMonthInd_8))
                            .AcsMonthInd(8) = HPStrToVBStr(New String(sQDBIInt.AcsMonthInd_9))
                            .AcsMonthInd(9) = HPStrToVBStr(New String(sQDBIInt.AcsMonthInd_10))
                            .AcsMonthInd(10) = HPStrToVBStr(New String(sQDBIInt.AcsMonthInd_11))
                            .AcsMonthInd(11) = HPStrToVBStr(New String(sQDBIInt.AcsMonthInd_12))

                            .AcsAuditId = HPStrToVBStr(New String(sQDBIInt.AcsAuditId))
                            ' In this layout the audit date and time are decoded by the
                            ' unsigned-number helpers, whereas the HP branch uses the COMP helpers
                            ' for the same two fields; the trailing 0 on the time is passed the
                            ' same way in both.
                            .AcsAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AcsAuditDate))
                            .AcsAuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AcsAuditTime), 0)

                        End With
                    Case Else
                        ' The HP layout is HPStruct. Its FromString pads the text to the layout
                        ' width and marshals it into the character arrays, and the result replaces
                        ' sHPInt.
                        sHPInt = sHPInt.FromString(str)
                        With T
                            ' Unlike the QDBI branch, the district number here goes through the
                            ' same string conversion as the other text fields.
                            .AcsDiNo = HPStrToVBStr(New String(sHPInt.AcsDiNo))
                            .AcsCode = HPStrToVBStr(New String(sHPInt.AcsCode))
                            .AcsName = HPStrToVBStr(New String(sHPInt.AcsName))
                            .AcsAbbrName = HPStrToVBStr(New String(sHPInt.AcsAbbrName))
                            .AcsRollCode = HPStrToVBStr(New String(sHPInt.AcsRollCode))

                            ' Same one-based to zero-based mapping as the QDBI branch: AcsLvgrp_1
                            ' goes to index 0 through AcsLvgrp_20 to index 19.
                            .AcsLvgrp(0) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_1))
                            .AcsLvgrp(1) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_2))
                            .AcsLvgrp(2) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_3))
                            .AcsLvgrp(3) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_4))
                            .AcsLvgrp(4) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_5))
                            .AcsLvgrp(5) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_6))
                            .AcsLvgrp(6) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_7))
                            .AcsLvgrp(7) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_8))
                            .AcsLvgrp(8) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_9))
                            .AcsLvgrp(9) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_10))
                            .AcsLvgrp(10) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_11))
                            .AcsLvgrp(11) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_12))
                            .AcsLvgrp(12) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_13))
                            .AcsLvgrp(13) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_14))
                            .AcsLvgrp(14) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_15))
                            .AcsLvgrp(15) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_16))
                            .AcsLvgrp(16) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_17))
                            .AcsLvgrp(17) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_18))
                            .AcsLvgrp(18) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_19))
                            .AcsLvgrp(19) = HPStrToVBStr(New String(sHPInt.AcsLvgrp_20))

                            .AcsMonthInd(0) = HPStrToVBStr(New String(sHPInt.AcsMonthInd_1))
                            .AcsMonthInd(1) = HPStrToVBStr(New String(sHPInt.AcsMonthInd_2))
                            .AcsMonthInd(2) = HPStrToVBStr(New String(sHPInt.AcsMonthInd_3))
                            .AcsMonthInd(3) = HPStrToVBStr(New String(sHPInt.AcsMonthInd_4))
                            .AcsMonthInd(4) = HPStrToVBStr(New String(sHPInt.AcsMonthInd_5))
                            .AcsMonthInd(5) = HPStrToVBStr(New String(sHPInt.AcsMonthInd_6))
                            .AcsMonthInd(6) = HPStrToVBStr(New String(sHPInt.AcsMonthInd_7))
                            .AcsMonthInd(7) = HPStrToVBStr(New String(sHPInt.AcsMonthInd_8))
                            .AcsMonthInd(8) = HPStrToVBStr(New String(sHPInt.AcsMonthInd_9))
                            .AcsMonthInd(9) = HPStrToVBStr(New String(sHPInt.AcsMonthInd_10))
                            .AcsMonthInd(10) = HPStrToVBStr(New String(sHPInt.AcsMonthInd_11))
                            .AcsMonthInd(11) = HPStrToVBStr(New String(sHPInt.AcsMonthInd_12))

                            .AcsAuditId = HPStrToVBStr(New String(sHPInt.AcsAuditId))
                            ' The audit date and time each occupy four characters in HPStruct and
                            ' are decoded with the COMP helpers, not the unsigned-number helpers
                            ' used for QDBI.
                            .AcsAuditDate = COMPToVBDate(New String(sHPInt.AcsAuditDate))
                            .AcsAuditTime = COMPToVar(New String(sHPInt.AcsAuditTime), 0)

                        End With
                End Select
                ' T is a structure, so the caller receives its own copy of the filled value.
                Return T
            Catch ex As Exception
                ' The dialog is modal and shown before the rethrow, so the caller's handler runs
                ' only after it is dismissed.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                ' Callers see ApplicationException whatever the original exception type was, so
                ' they cannot catch a particular failure, such as a bad conversion, by its type.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used; the text comes from this instance's AsString with the
        ''' given format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses with the public FromString above and returns the new record rather than writing
        ''' it into this instance's fields. Since M_ABT_AC_SCHED is a structure, the result is boxed
        ''' when returned as IMasterfileRetriever.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


#Region "Utility functions in private structure to increase abstraction level from where they are used"

        ''' <summary>
        ''' Fixed-width HP record layout in which each field is a Char array marshaled by value with
        ''' a fixed count. Because fields are laid out in declaration order, each field's character
        ''' offset follows directly from that order, so changing a SizeConst or moving a field
        ''' shifts every field after it.
        ''' </summary>
        Private Structure HPStruct

            ' DIST INTEGER 2 CHAR 
            ' ACCOUNT CODE CHAR 2
            ' ACCOUNT NAME CHAR 30
            ' ABBREVIATED NAME CHAR 8
            ' ROLL CODE CHAR 2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsDiNo() As Char       'TYPE=INTEGER
            ''' <summary>
            ''' Offsets in the 108-character record, counting from 1: district 1 to 2, code 3 to 4,
            ''' name 5 to 34, abbreviated name 35 to 42 and roll code 43 to 44.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsCode() As Char       'TYPE=CHARACTER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend AcsName() As Char       'TYPE=CHARACTER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AcsAbbrName() As Char       'TYPE=CHARACTER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsRollCode() As Char       'TYPE=CHARACTER

            ''' <summary>
            ''' The twenty groups of two take characters 45 to 84, with group n starting at 43 + 2n;
            ''' for example, AcsLvgrp_3 is characters 49 and 50, and AcsLvgrp_20 is 83 and 84.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_15() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_16() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_17() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_18() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_19() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AcsLvgrp_20() As Char

            ''' <summary>
            ''' The twelve single-character indicators take characters 85 to 96, with indicator n at
            ''' position 84 + n, so AcsMonthInd_12 is character 96.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcsMonthInd_1() As Char       'TYPE=CHARACTER
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcsMonthInd_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcsMonthInd_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcsMonthInd_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcsMonthInd_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcsMonthInd_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcsMonthInd_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcsMonthInd_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcsMonthInd_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcsMonthInd_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcsMonthInd_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AcsMonthInd_12() As Char

            ''' <summary>
            ''' The audit id, date and time take characters 97 to 100, 101 to 104 and 105 to 108,
            ''' ending the layout at 108; the date and time stay as raw four-character values until
            ''' the public FromString decodes them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AcsAuditId() As Char             'TYPE=CHARACTER 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AcsAuditDate() As Char          'TYPE=VARIANT
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AcsAuditTime() As Char          'TYPE=VARIANT
        

            ''' <summary>
            ''' Reverses FromString: it marshals the arrays into a native block of the layout size,
            ''' copies the block into bytes, and turns each byte into one character, so the result
            ''' has one character per byte of the layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' SizeOf measures the marshaled layout, not the managed arrays, and gives the
                    ' same width that the internal FromString pads text to.
                    Dim intSize As Int32 = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    ' The block comes from the unmanaged heap and must be released explicitly; the
                    ' Finally below frees it even when marshaling or copying fails.
                    Dim structureHandle As IntPtr = Marshal.AllocHGlobal(intSize)

                    Try
                        ' Marshaling copies each array's characters into its fixed slot in field
                        ' order, which produces the offsets listed at the field declarations.
                        Marshal.StructureToPtr(Me, structureHandle, True)            'copy managed structure to native memory
                        Marshal.Copy(structureHandle, byteArray, 0, intSize)

                    Finally
                        Marshal.FreeHGlobal(structureHandle)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    ' The message box is shown before the exception is thrown; the native
                    ' block was already freed by the Finally above.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new HPStruct from text instead of changing this one; callers must assign
            ''' the returned value, as the public FromString does with sHPInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As PERPAY.M_ABT_AC_SCHED.HPStruct
                Try
                    Dim intSize As Int32 = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character plus a terminating zero,
                    ' and a shorter str is first padded with spaces to the 108 characters of the
                    ' layout, so PtrToStructure reads inside the allocated block.
                    Dim structureHandle As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize)))

                    ' PtrToStructure reads exactly the layout size from the block, and longer text
                    ' is not trimmed first. Only its first 108 bytes are used, so a 120-character
                    ' string loses its last 12.
                    Dim ret As HPStruct = CType(Marshal.PtrToStructure(structureHandle, Me.GetType), HPStruct)  'for loading structure from native one

                    Marshal.FreeHGlobal(structureHandle)
                    Return ret
                Catch ex As Exception
                    ' Same reporting pattern as the public FromString: a dialog, then an
                    ' ApplicationException carrying only the message and stack trace text.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)

                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' sHPInt is reached by name from this Shared function, so it is a shared
                    ' member of M_ABT_AC_SCHED; its marshaled size gives the length of the
                    ' fallback string.
                    Dim HPIntLength As Int32 = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        ' A missing array yields a blank record of that many spaces instead of an
                        ' empty string, so callers get a full-width value in that case.
                        Return New String(Space(1), HPIntLength)
                    End If

                    Dim sb As StringBuilder = New StringBuilder()

                    For Each b As Byte In byteArray
                        ' Chr maps each byte to one character, bytes below 128 as ASCII and higher
                        ' ones through the current ANSI code page, so a 108-byte array becomes a
                        ' 108-character string.
                        sb.Append(Chr(b))
                    Next

                    Return sb.ToString()

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character, so a 108-character record
                    ' becomes 216 bytes, unlike the one byte per character used by the marshaling
                    ' above. A Nothing argument makes GetBytes throw, which ends in the Catch.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region

    End Structure
#End Region

End Class
