' Converts one pay batch transaction record between fixed-width text and a D_PAY_BATCH_TRAN value,
' for two record layouts. HPStruct and QDBIStruct describe the layouts as runs of fixed-length
' character fields that the interop marshaller lays out back to back. Their FromString and
' AsString move whole records into and out of unmanaged memory. The public FromString picks a
' layout from DataFormatString and parses the text into the sHPInt or sQDBIInt field. It then
' converts every raw field through the helper converters into typed members of a new
' D_PAY_BATCH_TRAN, and the IMasterfileRetriever members route generic callers to AsString and
' FromString.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
    Partial Public Structure D_PAY_BATCH_TRAN
        Implements IMasterfileRetriever

        ' ##### HP Sturcture #####
        Private Structure HPStruct
            ''' <summary>
            ''' HP record layout: fields are marshalled in declaration order, each as exactly its
            ''' SizeConst one-byte characters, so the record is 158 bytes wide (2+1+9+2+1+9+...+4).
            ''' Changing a size or the field order shifts every later field and breaks text already
            ''' held in this layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PbtDiSsn() As Char
            ''' <summary>
            ''' PbtSsn0 and PbtSsn, and likewise the ...2 and PbtSubSsn pairs, are read as separate
            ''' numbers by the public FromString; the QDBI layout has no counterpart for the ...0
            ''' parts.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PbtSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> Friend PbtSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PbtDiSsn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PbtSsn02() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> Friend PbtSsn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PbtRefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtSite() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PbtRefDist2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PbtRefYear2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtNo2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtSite2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PbtOveride() As Char
            ''' <summary>
            ''' The 4-character amount fields here, and the 4-character date and audit fields below,
            ''' are decoded in the public FromString by COMP3ToVar, COMPToVBDate and COMPToVar,
            ''' unlike the 8-character fields of QDBIStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtUnits() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtHoursPerDay() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtPayment() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PbtRateType() As Char
            ''' <summary>
            ''' Widest field of the layout: 40 characters here against 50 in QDBIStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend PbtAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtPayType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PbtSubSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> Friend PbtSubSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtSubDateBeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtSubDateEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend PbtStaDedProfile() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend PbtPosted() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PbtRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtAuditId() As Char

            ''' <summary>
            ''' Returns a string representation of this HPstructure
            ''' </summary>
            ''' <returns>HPStructure as String</returns>
            ''' <remarks>This routine is used to convert the structure to its string representation.</remarks>
            Friend Function AsString() As String
                Try
                    ' SizeOf gives the unmanaged width of the layout (158 bytes), which sizes both
                    ' the unmanaged buffer and the managed array B so the copy moves exactly one
                    ' record.
                    Dim BufferLength As Integer = Marshal.SizeOf(Me)
                    Dim B(Marshal.SizeOf(Me) - 1) As Byte
                    Dim IntPtr As IntPtr
                    IntPtr = Marshal.AllocHGlobal(BufferLength)
                    Try
                        ' Writes each char array as single-byte characters at its fixed offset in
                        ' the buffer.
                        Marshal.StructureToPtr(Me, IntPtr, True)
                        Marshal.Copy(IntPtr, B, 0, BufferLength)
                        ' Freed after Marshal.Copy has taken the bytes into B, or when either call
                        ' throws.
                    Finally
                        Marshal.FreeHGlobal(IntPtr)
                    End Try

                    ' One character per byte, so the returned string is exactly as long as the
                    ' record.
                    Return ByteArrayToString(B)

                Catch exc As Exception
                    ' Every catch in this file shows a message box first and then throws a new
                    ' ApplicationException that carries the original message and stack trace as
                    ' text, not as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a hpStructure from the passed in string "str".
            ''' </summary>
            ''' <param name="str">String to be converted to an HPstructure</param>
            ''' <returns>HPStructure</returns>
            ''' <remarks>This routine is used to convert the string to an hpStructure</remarks>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim HPSize As Integer = Marshal.SizeOf(Me)
                    ' A shorter str is first padded with spaces to a full record of this layout, one
                    ' byte per character. Characters past the record width are not read.
                    Dim IntPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(HPSize)))
                    ' Reads exactly SizeOf bytes from the ANSI copy into a new HPStruct; Me is not
                    ' modified, so callers must assign the result, as the public FromString does
                    ' with sHPInt. For example, a 100-character input is padded with 58 spaces to
                    ' 158 before being read.
                    Dim HPstruct As HPStruct = CType(Marshal.PtrToStructure(IntPtr, Me.GetType), HPStruct)
                    ' Memory from StringToHGlobalAnsi is released here, after PtrToStructure has
                    ' copied the bytes into managed fields.
                    Marshal.FreeHGlobal(IntPtr)
                    Return HPstruct

                Catch exc As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Shared, so AsString calls it without an instance; it uses sHPInt only to learn the
            ''' record width.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The width comes from the HP layout, so a Nothing array yields a blank record
                    ' of 158 spaces.
                    Dim hpStructSize As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        Return New String(Chr(32), hpStructSize)
                    End If

                    Dim sb As New System.Text.StringBuilder
                    ' Chr turns each byte value into one character, so the string length equals
                    ' the byte count and the text can be fed back to FromString.
                    For Each singleByte As Byte In byteArray
                        sb.Append(Chr(singleByte))
                    Next

                    Return sb.ToString

                Catch exc As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 with two bytes per character and no byte
                    ' order mark, so "AB" gives 4 bytes, unlike the one-byte-per-character form
                    ' used by AsString and FromString.
                    Dim UnicodeEncoding As New System.Text.UnicodeEncoding
                    Return UnicodeEncoding.GetBytes(str)

                Catch exc As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ' ##### QDBI Structure #####
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI record layout: same field order as HPStruct, but amounts, dates and audit
            ''' values are 8 characters and account class is 50. It has one district and SSN group
            ''' with no ...0, ...2 or RefDist2 fields, for 181 bytes in all, and its fields are
            ''' converted by the QDBI branch of the public FromString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend PbtDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> Friend PbtSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtRefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtSite() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PbtOveride() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PbtRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PbtUnits() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PbtHoursPerDay() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PbtPayment() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PbtRateType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend PbtAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PbtPayType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> Friend PbtSubSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PbtSubDateBeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PbtSubDateEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend PbtStaDedProfile() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend PbtPosted() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PbtRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PbtAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PbtAuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PbtAuditId() As Char

            ''' <summary>
            ''' Returns a string representation of this HPstructure
            ''' </summary>
            ''' <returns>HPStructure as String</returns>
            ''' <remarks>This routine is used to convert the structure to its string representation.</remarks>
            Friend Function AsString() As String
                Try
                    ' Same flow as HPStruct.AsString, sized by this layout, so one 181-byte record
                    ' is copied.
                    Dim BufferLength As Integer = Marshal.SizeOf(Me)
                    Dim B(Marshal.SizeOf(Me) - 1) As Byte
                    Dim IntPtr As IntPtr
                    IntPtr = Marshal.AllocHGlobal(BufferLength)
                    Try
                        Marshal.StructureToPtr(Me, IntPtr, True)
                        Marshal.Copy(IntPtr, B, 0, BufferLength)
                    Finally
                        Marshal.FreeHGlobal(IntPtr)
                    End Try

                    ' Bytes go back into characters one per byte, giving a 181-character string.
                    Return ByteArrayToString(B)

                Catch exc As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Builds a new D_PAY_BATCH_TRAN from one record of text. Each member is set from its raw
        ''' field through a converter chosen by the layout, with CInt, CDbl or CType giving the
        ''' member's type. A conversion failure in any single field aborts the whole record.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PAY_BATCH_TRAN
            Try
                Dim d As New D_PAY_BATCH_TRAN
                ' The format name is trimmed and upper-cased before the compare, so " qdbi"
                ' selects QDBI; any other value, including an empty string, falls to the HP
                ' layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"

                        ' The parsed record is kept in sQDBIInt, replacing the record parsed by
                        ' any earlier call.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' The QDBI layout has one district, SSN, year, number and site group, so
                        ' the same raw fields fill both the primary members and their ...2 copies.
                        ' PbtSsn0 and PbtSubSsn0 are not set in this branch and keep their values
                        ' from New.
                        d.PbtDiSsn = DeflateString(New String(sQDBIInt.PbtDiSsn), 2, "0", True)
                        d.PbtSsn = CInt(HPUnsignedNumToVar(New String(sQDBIInt.PbtSsn), 0))
                        d.PbtDiSsn2 = DeflateString(New String(sQDBIInt.PbtDiSsn), 2, "0", True)
                        d.PbtSsn2 = CInt(HPUnsignedNumToVar(New String(sQDBIInt.PbtSsn), 0))
                        ' The 4-character year goes through QDBIYearToVBStr with "XX", while the
                        ' HP branch reads its 2-character year as plain text.
                        d.PbtRefYear = QDBIYearToVBStr(New String(sQDBIInt.PbtRefYear), "XX")
                        d.PbtNo = HPStrToVBStr(New String(sQDBIInt.PbtNo))
                        d.PbtSite = HPStrToVBStr(New String(sQDBIInt.PbtSite))
                        ' PbtRefDist2 also comes from the 3-character PbtDiSsn, through
                        ' DeflateString with the same arguments as PbtDiSsn.
                        d.PbtRefDist2 = DeflateString(New String(sQDBIInt.PbtDiSsn), 2, "0", True)
                        d.PbtRefYear2 = QDBIYearToVBStr(New String(sQDBIInt.PbtRefYear), "XX")
                        d.PbtNo2 = HPStrToVBStr(New String(sQDBIInt.PbtNo))
                        d.PbtSite2 = HPStrToVBStr(New String(sQDBIInt.PbtSite))
                        d.PbtType = HPStrToVBStr(New String(sQDBIInt.PbtType))
                        d.PbtOveride = HPStrToVBStr(New String(sQDBIInt.PbtOveride))
                        ' Amounts here are 8-character fields decoded by QDBISignedNumToVar,
                        ' whereas the HP branch decodes 4-character fields with COMP3ToVar; both
                        ' pass 2 as their last argument.
                        d.PbtRate = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PbtRate), 2))
                        d.PbtUnits = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PbtUnits), 2))
                        d.PbtHoursPerDay = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PbtHoursPerDay), 2))
                        d.PbtPayment = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PbtPayment), 2))
                        d.PbtRateType = HPStrToVBStr(New String(sQDBIInt.PbtRateType))
                        d.PbtAcctclass = HPStrToVBStr(New String(sQDBIInt.PbtAcctclass))
                        d.PbtPayType = HPStrToVBStr(New String(sQDBIInt.PbtPayType))
                        d.PbtSubSsn = CInt(HPUnsignedNumToVar(New String(sQDBIInt.PbtSubSsn), 0))
                        ' QDBI dates are 8-character fields converted by HPUnsignedNumToVBDate;
                        ' the HP branch reads 4-character fields with COMPToVBDate.
                        d.PbtSubDateBeg = HPUnsignedNumToVBDate(New String(sQDBIInt.PbtSubDateBeg))
                        d.PbtSubDateEnd = HPUnsignedNumToVBDate(New String(sQDBIInt.PbtSubDateEnd))
                        d.PbtStaDedProfile = HPStrToVBStr(New String(sQDBIInt.PbtStaDedProfile))
                        d.PbtPosted = HPStrToVBStr(New String(sQDBIInt.PbtPosted))
                        d.PbtRfu = HPStrToVBStr(New String(sQDBIInt.PbtRfu))
                        d.PbtAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.PbtAuditDate))
                        ' Audit time is read with HPUnsignedNumToVar here and with COMPToVar in
                        ' the HP branch; both results go through CInt.
                        d.PbtAuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.PbtAuditTime), 0))
                        d.PbtAuditId = HPStrToVBStr(New String(sQDBIInt.PbtAuditId))

                    Case Else
                        ' Every other format parses the text as an HP record into sHPInt,
                        ' replacing the earlier one. Each HP field, including the ...0 and ...2
                        ' ones, maps to its own member.
                        sHPInt = sHPInt.FromString(str)

                        d.PbtDiSsn = HPStrToVBStr(New String(sHPInt.PbtDiSsn))
                        ' The 1-character PbtSsn0 is converted on its own, separate from the
                        ' 9-character PbtSsn that follows it.
                        d.PbtSsn0 = CInt(HPUnsignedNumToVar(New String(sHPInt.PbtSsn0), 0))
                        d.PbtSsn = CInt(HPUnsignedNumToVar(New String(sHPInt.PbtSsn), 0))
                        d.PbtDiSsn2 = HPStrToVBStr(New String(sHPInt.PbtDiSsn2))
                        d.PbtSsn02 = CInt(HPUnsignedNumToVar(New String(sHPInt.PbtSsn02), 0))
                        d.PbtSsn2 = CInt(HPUnsignedNumToVar(New String(sHPInt.PbtSsn2), 0))
                        d.PbtRefYear = HPStrToVBStr(New String(sHPInt.PbtRefYear))
                        d.PbtNo = HPStrToVBStr(New String(sHPInt.PbtNo))
                        d.PbtSite = HPStrToVBStr(New String(sHPInt.PbtSite))
                        d.PbtRefDist2 = HPStrToVBStr(New String(sHPInt.PbtRefDist2))
                        d.PbtRefYear2 = HPStrToVBStr(New String(sHPInt.PbtRefYear2))
                        d.PbtNo2 = HPStrToVBStr(New String(sHPInt.PbtNo2))
                        d.PbtSite2 = HPStrToVBStr(New String(sHPInt.PbtSite2))
                        d.PbtType = HPStrToVBStr(New String(sHPInt.PbtType))
                        d.PbtOveride = HPStrToVBStr(New String(sHPInt.PbtOveride))
                        ' COMP3ToVar gets the 4-character raw field with arguments 5 and 2, and
                        ' the result is forced to Double.
                        d.PbtRate = CType(COMP3ToVar(New String(sHPInt.PbtRate), 5, 2), Double)
                        d.PbtUnits = CType(COMP3ToVar(New String(sHPInt.PbtUnits), 5, 2), Double)
                        d.PbtHoursPerDay = CType(COMP3ToVar(New String(sHPInt.PbtHoursPerDay), 5, 2), Double)
                        d.PbtPayment = CType(COMP3ToVar(New String(sHPInt.PbtPayment), 5, 2), Double)
                        d.PbtRateType = HPStrToVBStr(New String(sHPInt.PbtRateType))
                        d.PbtAcctclass = HPStrToVBStr(New String(sHPInt.PbtAcctclass))
                        d.PbtPayType = HPStrToVBStr(New String(sHPInt.PbtPayType))
                        d.PbtSubSsn0 = CInt(HPUnsignedNumToVar(New String(sHPInt.PbtSubSsn0), 0))
                        d.PbtSubSsn = CInt(HPUnsignedNumToVar(New String(sHPInt.PbtSubSsn), 0))
                        d.PbtSubDateBeg = COMPToVBDate(New String(sHPInt.PbtSubDateBeg))
                        d.PbtSubDateEnd = COMPToVBDate(New String(sHPInt.PbtSubDateEnd))
                        d.PbtStaDedProfile = HPStrToVBStr(New String(sHPInt.PbtStaDedProfile))
                        d.PbtPosted = HPStrToVBStr(New String(sHPInt.PbtPosted))
                        d.PbtRfu = HPStrToVBStr(New String(sHPInt.PbtRfu))
                        d.PbtAuditDate = COMPToVBDate(New String(sHPInt.PbtAuditDate))
                        d.PbtAuditTime = CInt(COMPToVar(New String(sHPInt.PbtAuditTime), 0))
                        d.PbtAuditId = HPStrToVBStr(New String(sHPInt.PbtAuditId))

                End Select

                ' d is a new value; the members of the instance the call was made on are not
                ' changed, only sHPInt or sQDBIInt.
                Return d

            Catch exc As Exception
                ' A converter failure in any field lands here, so the dialog and the rethrow name
                ' this method rather than the field that failed.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PAY_BATCH_TRAN.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
            End Try
        End Function


#Region " IMasterfileRetriever implementation "
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The text comes from this value in the requested format; obj is not read.
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' Returns the new D_PAY_BATCH_TRAN boxed as an IMasterfileRetriever; the instance the
            ' call was made on keeps its members.
            Return FromString(str, DataFormatString)
        End Function
#End Region

    End Structure


End Class
