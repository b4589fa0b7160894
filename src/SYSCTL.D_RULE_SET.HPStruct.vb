' Converts one fixed-width text record into a D_RULE_SET and exposes that conversion through
' IMasterfileRetriever. The public FromString uses the format string to pick one of two private
' marshaling layouts: QDBIStruct (244 characters) for "QDBI", and HPStruct (174 characters) for
' every other value. The chosen layout's FromString copies the text into unmanaged ANSI memory and
' reads it back as fixed-size character arrays. Converters then turn each array into the public
' fields. The parsed layout is kept in a shared field of its type, so each call overwrites what
' the previous call for that format left there.
Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.VisualBasic
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.Methods
Imports LorroZo.QSSNETData


Partial Public Class SYSCTL

    ' Array, Enumeration, Interface, and Structure
#Region "D_RULE_SET Structure "

    Partial Public Structure D_RULE_SET
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Decoded values of one record. All fields except McrsAuditDate and McrsAuditTime hold
        ''' text from HPStrToVBStr or DeflateString. A New D_RULE_SET leaves each string Nothing
        ''' until FromString fills it, and a QDBI parse never sets McrsAcct.
        ''' </summary>
        Public McrsSystemId As String
        Public McrsSysId As String
        Public McrsProg As String
        Public McrsSysId1 As String
        Public McrsRuleSet As String
        Public McrsSysId2 As String
        Public McrsRuleSet2 As String
        Public McrsProgName As String
        Public McrsBeginDi As String
        Public McrsEndDi As String
        Public McrsOutputFormat As String
        Public McrsBanner As String
        Public McrsDuplex As String
        Public McrsDiPage As String
        Public McrsSeparateDi As String
        Public McrsFlagsRfu As String
        Public McrsPrnDev As String
        Public McrsPrnCopies As String
        Public McrsPrnPri As String
        Public McrsPrnFile As String
        Public McrsPrnEnv As String
        Public McrsPrnForms As String
        Public McrsBannerName As String
        Public McrsUser As String
        Public McrsAcct As String
        Public McrsGroupName As String
        Public McrsAuditId As String
        ''' <summary>
        ''' The source depends on the format string. For the HP layout these come from 4-character
        ''' arrays through COMPToVBDate and COMPToVar. For QDBI they come from 8-character arrays
        ''' through HPUnsignedNumToVBDate and HPUnsignedNumToVar.
        ''' </summary>
        Public McrsAuditDate As Date
        Public McrsAuditTime As Integer

        ''' <summary>
        ''' Sequential marshaling view of the HP record. Each Char is marshaled as one ANSI byte, so
        ''' a field starts at the sum of the SizeConst values above it. For example, McrsSystemId is
        ''' bytes 0-1, McrsSysId 2-3, McrsProg 4-11 and McrsSysId1 12-13. Changing any width or the
        ''' field order moves every later field.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend McrsSystemId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend McrsSysId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McrsProg As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend McrsSysId1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend McrsRuleSet As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend McrsSysId2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend McrsRuleSet2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McrsProgName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend McrsBeginDi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend McrsEndDi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend McrsOutputFormat As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend McrsBanner As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend McrsDuplex As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend McrsDiPage As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend McrsSeparateDi As Char()
            ''' <summary>
            ''' Bytes 45-49, after the five one-character flags at 40-44.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend McrsFlagsRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McrsPrnDev As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend McrsPrnCopies As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend McrsPrnPri As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McrsPrnFile As Char()
            ''' <summary>
            ''' McrsPrnEnv (bytes 70-99) and McrsPrnForms (bytes 100-129) are the widest HP fields,
            ''' at 30 characters each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend McrsPrnEnv As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend McrsPrnForms As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McrsBannerName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McrsUser As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McrsAcct As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McrsGroupName As Char()
            ''' <summary>
            ''' The three audit arrays fill the last 12 bytes, 162-173. The public FromString
            ''' decodes the date and time arrays numerically rather than as text.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend McrsAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend McrsAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend McrsAuditTime As Char()

            ''' <summary>Serializes the data in the structure to a string.</summary>
            ''' <returns>Returns the serialized version of the structure.</returns>
            ''' <example>Dim strStruct As String = struct.AsString()</example>
            Friend Function AsString() As String
                ' Marshals the structure into a temporary unmanaged block of SizeOf bytes and
                ' copies that block into a managed byte array. It then turns the array into a
                ' string with one character per byte, so the result is as long as the layout is
                ' wide.
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim buffer As IntPtr = Marshal.AllocHGlobal(structSize)

                    Try
                        ' Writes each Char array as its fixed number of ANSI bytes, in field
                        ' order.
                        Marshal.StructureToPtr(Me, buffer, True)
                        Marshal.Copy(buffer, byteArray, 0, structSize)
                    Finally
                        ' Runs whether or not StructureToPtr or Copy throws, so the unmanaged
                        ' block is released on every path out of the inner Try.
                        Marshal.FreeHGlobal(buffer)
                    End Try

                    ' Because the conversion is one character per byte, the returned string is 174
                    ' characters for this layout.
                    Return ByteArrayToString(byteArray)

                Catch ex As Exception
                    ' Each failure is reported twice. First a message box blocks until it is
                    ' dismissed, then an ApplicationException is thrown carrying the original
                    ' message and stack trace as text. The original exception is not attached as
                    ' InnerException.
                    MsgBox("Error in Internal AsString.  " + _
                    "Class>SYSCTL " + _
                    "and structure>D_RULE_SET.  " + _
                    "message>" + ex.Message.ToString + _
                    "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString." + _
                        "  Class>SYSCTL and structure>D_RULE_SET. " + _
                        " message>" + ex.Message.ToString + _
                        "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>Builds the structure from a string.</summary>
            ''' <param name="str">The string to read</param>
            ''' <returns>Returns the structure read from the string.</returns>
            ''' <example>Dim structure As stcStruct = struct.FromString(str)</example>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' A shorter string is first padded with spaces to the full record width (174
                ' characters here). PtrToStructure reads the whole structure size from the ANSI
                ' copy, which is only as long as the string plus its terminator.
                Try
                    ' Only the type of Me matters here. Its marshaled size sets the padding width,
                    ' and GetType below names the structure to build. The instance's own fields
                    ' are not read.
                    Dim size As Integer = Marshal.SizeOf(Me)

                    ' Nothing is passed on unpadded. A string longer than the layout is not
                    ' truncated, but PtrToStructure reads only the first SizeOf bytes, so the
                    ' excess is ignored.
                    Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Builds a new HPStruct from the bytes, filling each Char array with its
                    ' SizeConst characters in field order. Me is left unchanged, so callers must
                    ' use the returned value.
                    Dim s As HPStruct = DirectCast(Marshal.PtrToStructure(buffer, Me.GetType), HPStruct)
                    ' Freed once the new structure holds its own managed copies of the characters.
                    Marshal.FreeHGlobal(buffer)

                    Return s
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  " + _
                    "Class>SYSCTL " + _
                    "and structure>D_RULE_SET.  " + _
                    "message>" + ex.Message.ToString + _
                    "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString." + _
                        "  Class>SYSCTL and structure>D_RULE_SET. " + _
                        " message>" + ex.Message.ToString + _
                        "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function ' fromstring

            ''' <summary>
            ''' Maps each byte to the character Chr gives for it, so a byte array of length n yields
            ''' a string of length n. A Nothing array yields a blank record instead.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim result As String
                Dim structSize As Integer

                Try
                    ' The shared sHPInt field only supplies the type whose marshaled width is
                    ' measured; its contents do not affect the result.
                    structSize = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is a one-space string whose character fills the result, giving
                        ' structSize spaces, which is 174 for this layout.
                        Return New String(Space(1), structSize)
                    End If

                    result = ""
                    Dim dataByte As Byte
                    For Each dataByte In byteArray
                        ' Bytes 0-127 become the matching ASCII characters, and higher bytes go
                        ' through the system ANSI code page. A zero byte becomes a NUL character,
                        ' not a space.
                        result = result & Chr(dataByte).ToString
                    Next
                    Return result
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " + _
                    "Class>SYSCTL and structure>D_RULE_SET.  " + _
                    "message>" + ex.Message.ToString + _
                    "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString." + _
                        "  Class>SYSCTL and structure>D_RULE_SET. " + _
                        " message>" + ex.Message.ToString + _
                        "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding gives two little-endian bytes per character, so a 174-character
            ''' string becomes 348 bytes. This is not the one-byte-per-character form that AsString
            ''' and FromString use. A Nothing string makes GetBytes throw, which is reported below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As UnicodeEncoding
                Try
                    encoding = New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " + _
                    "Class>SYSCTL and structure>D_RULE_SET.  " + _
                    "message>" + ex.Message.ToString + _
                    "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray." + _
                        "  Class>SYSCTL and structure>D_RULE_SET. " + _
                        " message>" + ex.Message.ToString + _
                        "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function
        End Structure

        ''' <summary>
        ''' Marshaling view of the QDBI record, with the same one-byte-per-character sequential
        ''' rule. It has no McrsSysId, McrsSysId1, McrsSysId2, McrsRuleSet2, McrsProgName or
        ''' McrsAcct. Offsets: McrsSystemId 0-1, McrsProg 2-9, McrsRuleSet 10-15.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend McrsSystemId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McrsProg As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend McrsRuleSet As Char()
            ''' <summary>
            ''' McrsBeginDi (bytes 16-18) and McrsEndDi (bytes 19-21) are three characters wide
            ''' here, one more than in HPStruct. The public FromString passes them through
            ''' DeflateString with a width of 2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend McrsBeginDi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend McrsEndDi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend McrsOutputFormat As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend McrsBanner As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend McrsDuplex As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend McrsDiPage As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend McrsSeparateDi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend McrsFlagsRfu As Char()
            ''' <summary>
            ''' Several fields are wider than their HP counterparts. McrsPrnDev is 16 characters
            ''' (bytes 32-47) against 8, McrsUser 32 (bytes 128-159) against 8, and McrsGroupName 60
            ''' (bytes 160-219) against 8.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend McrsPrnDev As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend McrsPrnCopies As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend McrsPrnPri As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McrsPrnFile As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend McrsPrnEnv As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend McrsPrnForms As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McrsBannerName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)>
            Friend McrsUser As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend McrsGroupName As Char()
            ''' <summary>
            ''' The audit arrays are 8 characters each, bytes 220-243, twice the HP width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McrsAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McrsAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend McrsAuditTime As Char()

            ''' <summary>Serializes the data in the structure to a string.</summary>
            ''' <returns>Returns the serialized version of the structure.</returns>
            ''' <example>Dim strStruct As String = struct.AsString()</example>
            Friend Function AsString() As String
                ' Same marshal, copy and convert sequence as HPStruct.AsString, producing one
                ' character per byte of this 244-byte layout.
                Try
                    Dim structSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim buffer As IntPtr = Marshal.AllocHGlobal(structSize)

                    Try
                        ' Writes the arrays in field order into the block of structSize bytes.
                        Marshal.StructureToPtr(Me, buffer, True)
                        Marshal.Copy(buffer, byteArray, 0, structSize)
                    Finally
                        Marshal.FreeHGlobal(buffer)
                    End Try

                    ' The returned string is 244 characters, one per copied byte.
                    Return ByteArrayToString(byteArray)

                Catch ex As Exception
                    ' Failures are shown and rethrown the same way as in HPStruct, with the same
                    ' D_RULE_SET text, so the message alone does not tell which layout failed.
                    MsgBox("Error in Internal AsString.  " + _
                    "Class>SYSCTL " + _
                    "and structure>D_RULE_SET.  " + _
                    "message>" + ex.Message.ToString + _
                    "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString." + _
                        "  Class>SYSCTL and structure>D_RULE_SET. " + _
                        " message>" + ex.Message.ToString + _
                        "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>Builds the structure from a string.</summary>
            ''' <param name="str">The string to read</param>
            ''' <returns>Returns the structure read from the string.</returns>
            ''' <example>Dim structure As stcStruct = struct.FromString(str)</example>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    ' This size also sets the padding below. A longer string passes unchanged, and
                    ' only its first 244 bytes are read.
                    Dim size As Integer = Marshal.SizeOf(Me)

                    ' A shorter string is padded with spaces to 244 characters, the full width of
                    ' this layout, because PtrToStructure reads that many bytes from the copied
                    ' buffer.
                    Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Returns a new QDBIStruct; Me keeps its own values.
                    Dim s As QDBIStruct = DirectCast(Marshal.PtrToStructure(buffer, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(buffer)

                    Return s
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  " + _
                    "Class>SYSCTL " + _
                    "and structure>D_RULE_SET.  " + _
                    "message>" + ex.Message.ToString + _
                    "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString." + _
                        "  Class>SYSCTL and structure>D_RULE_SET. " + _
                        " message>" + ex.Message.ToString + _
                        "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function ' fromstring

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim result As String
                Dim structSize As Integer

                Try
                    ' The width comes from the shared sQDBIInt, so a Nothing array yields 244
                    ' spaces.
                    structSize = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), structSize)
                    End If

                    result = ""
                    Dim dataByte As Byte
                    For Each dataByte In byteArray
                        ' One character per byte, with the same Chr mapping as in HPStruct.
                        result = result & Chr(dataByte).ToString
                    Next
                    Return result
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " + _
                    "Class>SYSCTL and structure>D_RULE_SET.  " + _
                    "message>" + ex.Message.ToString + _
                    "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString." + _
                        "  Class>SYSCTL and structure>D_RULE_SET. " + _
                        " message>" + ex.Message.ToString + _
                        "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Two UTF-16 bytes per character, so a 244-character string becomes 488 bytes, unlike
            ''' the one-byte form this layout marshals.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim encoding As UnicodeEncoding
                Try
                    encoding = New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " + _
                    "Class>SYSCTL and structure>D_RULE_SET.  " + _
                    "message>" + ex.Message.ToString + _
                    "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray." + _
                        "  Class>SYSCTL and structure>D_RULE_SET. " + _
                        " message>" + ex.Message.ToString + _
                        "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' These are shared by every D_RULE_SET value and hold the layout most recently parsed by
        ''' the public FromString. Each call overwrites the one for the chosen format.
        ''' ByteArrayToString uses them only to size a blank record.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>Builds a structure from a string.</summary>
        ''' <param name="str">The string containing the structure information.
        ''' </param>
        ''' <returns>Returns the created structure.
        ''' </returns>
        ''' <example>Dim retStruct As D_RULE_SET = retStruct.FromString(str, DataFormatString)
        ''' </example>
        Public Function FromString(ByVal str As String,
                                    ByVal DataFormatString As String) As D_RULE_SET
            ' Decodes str with the layout chosen by DataFormatString and copies each character
            ' array into a new D_RULE_SET through the matching converter. The value this is called
            ' on is not modified, so the result must be assigned, as in the example.
            Try
                Dim theDataSetToReturn As New D_RULE_SET

                ' Matching ignores case and surrounding spaces, so " qdbi " selects the QDBI
                ' layout, while an empty string or any other text uses the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is stored back into the shared field, and every public
                        ' field below is read from it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With theDataSetToReturn
                            .McrsSystemId = HPStrToVBStr(sQDBIInt.McrsSystemId)
                            ' QDBI has a single system id, program and rule set. So McrsSysId,
                            ' McrsSysId1 and McrsSysId2 all repeat McrsSystemId, McrsRuleSet2
                            ' repeats McrsRuleSet, and McrsProgName repeats McrsProg.
                            .McrsSysId = HPStrToVBStr(sQDBIInt.McrsSystemId)
                            .McrsProg = HPStrToVBStr(sQDBIInt.McrsProg)
                            .McrsSysId1 = HPStrToVBStr(sQDBIInt.McrsSystemId)
                            .McrsRuleSet = HPStrToVBStr(sQDBIInt.McrsRuleSet)
                            .McrsSysId2 = HPStrToVBStr(sQDBIInt.McrsSystemId)
                            .McrsRuleSet2 = HPStrToVBStr(sQDBIInt.McrsRuleSet)
                            .McrsProgName = HPStrToVBStr(sQDBIInt.McrsProg)

                            ' The three-character QDBI value goes through DeflateString with 2 and
                            ' "0", the two-character width McrsBeginDi has in the HP layout.
                            ' McrsEndDi below is handled the same way.
                            .McrsBeginDi = DeflateString(sQDBIInt.McrsBeginDi, 2, "0", True)

                            .McrsEndDi = DeflateString(sQDBIInt.McrsEndDi, 2, "0", True)

                            .McrsOutputFormat = HPStrToVBStr(sQDBIInt.McrsOutputFormat)
                            .McrsBanner = HPStrToVBStr(sQDBIInt.McrsBanner)
                            .McrsDuplex = HPStrToVBStr(sQDBIInt.McrsDuplex)
                            .McrsDiPage = HPStrToVBStr(sQDBIInt.McrsDiPage)
                            .McrsSeparateDi = HPStrToVBStr(sQDBIInt.McrsSeparateDi)
                            .McrsFlagsRfu = HPStrToVBStr(sQDBIInt.McrsFlagsRfu)
                            .McrsPrnDev = HPStrToVBStr(sQDBIInt.McrsPrnDev)
                            .McrsPrnCopies = HPStrToVBStr(sQDBIInt.McrsPrnCopies)
                            .McrsPrnPri = HPStrToVBStr(sQDBIInt.McrsPrnPri)
                            .McrsPrnFile = HPStrToVBStr(sQDBIInt.McrsPrnFile)
                            .McrsPrnEnv = HPStrToVBStr(sQDBIInt.McrsPrnEnv)
                            .McrsPrnForms = HPStrToVBStr(sQDBIInt.McrsPrnForms)
                            .McrsBannerName = HPStrToVBStr(sQDBIInt.McrsBannerName)
                            .McrsUser = HPStrToVBStr(sQDBIInt.McrsUser)
                            ' McrsAcct is not assigned in this branch, so it stays Nothing.
                            .McrsGroupName = HPStrToVBStr(sQDBIInt.McrsGroupName)
                            .McrsAuditId = HPStrToVBStr(sQDBIInt.McrsAuditId)
                            ' The 8-character audit date and time use the HPUnsigned converters,
                            ' with 0 passed to HPUnsignedNumToVar for the time.
                            .McrsAuditDate = HPUnsignedNumToVBDate(sQDBIInt.McrsAuditDate)
                            .McrsAuditTime = HPUnsignedNumToVar(sQDBIInt.McrsAuditTime, 0)
                        End With

                    Case Else
                        ' Any other format reads the HP layout. There each public field has its
                        ' own array and is copied one to one, with no repeated sources.
                        sHPInt = sHPInt.FromString(str)
                        With theDataSetToReturn
                            .McrsSystemId = HPStrToVBStr(sHPInt.McrsSystemId)
                            .McrsSysId = HPStrToVBStr(sHPInt.McrsSysId)
                            .McrsProg = HPStrToVBStr(sHPInt.McrsProg)
                            .McrsSysId1 = HPStrToVBStr(sHPInt.McrsSysId1)
                            .McrsRuleSet = HPStrToVBStr(sHPInt.McrsRuleSet)
                            .McrsSysId2 = HPStrToVBStr(sHPInt.McrsSysId2)
                            .McrsRuleSet2 = HPStrToVBStr(sHPInt.McrsRuleSet2)
                            .McrsProgName = HPStrToVBStr(sHPInt.McrsProgName)
                            .McrsBeginDi = HPStrToVBStr(sHPInt.McrsBeginDi)
                            .McrsEndDi = HPStrToVBStr(sHPInt.McrsEndDi)
                            .McrsOutputFormat = HPStrToVBStr(sHPInt.McrsOutputFormat)
                            .McrsBanner = HPStrToVBStr(sHPInt.McrsBanner)
                            .McrsDuplex = HPStrToVBStr(sHPInt.McrsDuplex)
                            .McrsDiPage = HPStrToVBStr(sHPInt.McrsDiPage)
                            .McrsSeparateDi = HPStrToVBStr(sHPInt.McrsSeparateDi)
                            .McrsFlagsRfu = HPStrToVBStr(sHPInt.McrsFlagsRfu)
                            .McrsPrnDev = HPStrToVBStr(sHPInt.McrsPrnDev)
                            .McrsPrnCopies = HPStrToVBStr(sHPInt.McrsPrnCopies)
                            .McrsPrnPri = HPStrToVBStr(sHPInt.McrsPrnPri)
                            .McrsPrnFile = HPStrToVBStr(sHPInt.McrsPrnFile)
                            .McrsPrnEnv = HPStrToVBStr(sHPInt.McrsPrnEnv)
                            .McrsPrnForms = HPStrToVBStr(sHPInt.McrsPrnForms)
                            .McrsBannerName = HPStrToVBStr(sHPInt.McrsBannerName)
                            .McrsUser = HPStrToVBStr(sHPInt.McrsUser)
                            .McrsAcct = HPStrToVBStr(sHPInt.McrsAcct)
                            .McrsGroupName = HPStrToVBStr(sHPInt.McrsGroupName)
                            .McrsAuditId = HPStrToVBStr(sHPInt.McrsAuditId)
                            ' The 4-character HP audit arrays use the COMP converters instead,
                            ' again with 0 passed for the time.
                            .McrsAuditDate = COMPToVBDate(sHPInt.McrsAuditDate)
                            .McrsAuditTime = COMPToVar(sHPInt.McrsAuditTime, 0)
                        End With

                End Select

                ' The new value carries only what this call decoded; the shared layout field still
                ' holds the parsed arrays afterward.
                Return theDataSetToReturn
            Catch ex As Exception
                ' An exception from a nested FromString arrives here already wrapped. It is shown
                ' in a second message box and wrapped again, so the user sees two dialogs for one
                ' failure.
                MsgBox("Error in Public FromString.  " + _
                "Class>SYSCTL " + _
                "and structure>D_RULE_SET.  " + _
                "message>" + ex.Message.ToString + _
                "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString." + _
                    "  Class>SYSCTL and structure>D_RULE_SET. " + _
                    " message>" + ex.Message.ToString + _
                    "<stacktrace>" + ex.StackTrace.ToString)
            End Try

        End Function ' fromstring

        ''' <summary>
        ''' Forwards the format string to AsString of this D_RULE_SET value and returns its text.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new D_RULE_SET built from str. The value StringToObject is called on keeps its
        ''' fields, since FromString changes only the shared layout fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

#End Region

End Class
