' Converts a record of string, date and integer fields to and from fixed-width text in one of two
' layouts, chosen by a format string: "QDBI" after trimming and uppercasing, or any other value
' for the HP layout. AsString pads or blanks each public field to its layout width and passes it
' through a converter into a marshalled record, then turns that record into text. FromString
' parses text into the record and builds a new instance, trimming trailing blanks from the
' strings. The records sHPInt and sQDBIInt are Shared, so every instance and every call fills the
' same two records and each conversion overwrites the last. ObjectToString and StringToObject map
' the retriever interface onto these methods, and GetSize reports either layout's byte width.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase


Partial Public Class GLDSYS

#Region "Structures"
'_______________________________________________________________________________________  D_ACCT_SUM_CTL
    Partial Public Structure D_ACCT_SUM_CTL
        Implements QSSNETBASE.IMasterfileRetriever

        ''' <summary>
        ''' Each field is marshalled as exactly SizeConst characters, one byte each under a
        ''' structure's default ANSI character set. The fields declared here total 169 bytes
        ''' (3+4+2+50+4+8+8+8+8+50+8+8+8). Declaration order is byte order, so resizing or moving a
        ''' field shifts every later field in the text.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend AccDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AccYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AccType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend AccAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AccAddId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AccDateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AccTimeStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AccDateEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AccTimeEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend AccRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AccAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AccAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AccAuditTime() As Char

            ''' <summary>
            ''' Gets its result by copying the structure into unmanaged memory and reading the bytes
            ''' back, so the string mirrors the marshalled layout byte for byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim QDBISize As Integer = Marshal.SizeOf(Me)
                    Dim byteData(System.Runtime.InteropServices.Marshal.SizeOf(Of GLDSYS.D_ACCT_SUM_CTL.QDBIStruct)(Me) - 1) As Byte
                    Dim nStruct As IntPtr = Marshal.AllocHGlobal(QDBISize)
                    Try
                        ' Writes each Char array as ANSI bytes at its fixed offset.
                        Marshal.StructureToPtr(Me, nStruct, True)
                        Marshal.Copy(nStruct, byteData, 0, QDBISize)
                    Finally
                        ' Freeing in Finally releases the buffer even when the marshal or copy
                        ' throws.
                        Marshal.FreeHGlobal(nStruct)
                    End Try
                    ' With one character per byte, a 169-byte record becomes a 169-character
                    ' string.
                    AsString = ByteArrayToString(byteData)
                Catch exception As Exception
                    ' Every error path in this file has the same shape: a message box, then an
                    ' ApplicationException whose message carries the original message and stack
                    ' trace as text.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new record parsed from str. The record it is called on supplies only its
            ''' type and size, and its fields are not changed.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try

                    'Convert the string into the struct
                    Dim QDBISize As Integer = Marshal.SizeOf(Me)
                    ' The string goes into ANSI memory, one byte per character. PtrToStructure
                    ' then reads the full record width from that memory, so a shorter str is
                    ' first padded with blanks to that width.
                    Dim ptrQDBI As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, Nothing, str.PadRight(QDBISize)))
                    ' PtrToStructure reads exactly QDBISize bytes, so any characters of str beyond
                    ' the record width are ignored.
                    Dim newStruct As QDBIStruct = CType(Marshal.PtrToStructure(ptrQDBI, (Me).GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptrQDBI)
                    FromString = newStruct
                Catch exception As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Chr maps each byte to one character, so the output is as long as the input.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim QDBISize As Integer = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        ' Space(1) is converted to its single blank character, so a null array
                        ' yields a string of blanks as wide as the sQDBIInt record.
                        ByteArrayToString = New String(Space(1), QDBISize)
                    Else
                        Dim sb As New System.Text.StringBuilder()
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next

                        ByteArrayToString = sb.ToString
                    End If
                Catch exception As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_ACCT_SUM_CTL.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding gives UTF-16 little-endian bytes, two per character: "AB" becomes
            ''' four bytes, 41 00 42 00.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch exception As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_ACCT_SUM_CTL.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_ACCT_SUM_CTL.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure
'_______________________________________________________________________________________  D_ACCT_SUM_RULE
    Partial Public Structure D_ACCT_SUM_RULE
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty are not written to or read from either text layout.
        ''' FromString gives Tag and ExtraData only the constructor's fresh values.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public AclDist As String
        Public AclYear As String
        Public AclAcctclass As String
        Public AclDiNo As String
        Public AclYrNo As String
        Public AclSeqNo As String
        Public AclRuleError As String
        Public AclRfu As String
        Public AclAuditId As String
        ''' <summary>
        ''' AclAuditDate and AclAuditTime are value types, so AsString never blanks them. A default
        ''' date or 0 still passes through the date and number converters.
        ''' </summary>
        Public AclAuditDate As Date
        Public AclAuditTime As Integer


        Partial Private Structure HPStruct
            ''' <summary>
            ''' The HP layout fields declared here total 114 bytes (2+2+40+2+2+2+2+50+4+4+4). The
            ''' text for this layout has that width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AclDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AclYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend AclAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AclDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AclYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AclSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AclRuleError() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend AclRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AclAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AclAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AclAuditTime() As Char
        End Structure

        ''' <summary>
        ''' This shared record is filled by AsString and replaced by FromString. Its contents after
        ''' a call are those of the last conversion by any instance.
        ''' </summary>
        Private Shared sHPInt As New HPStruct

        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A structure's default value leaves Tag and ExtraData as Nothing. This constructor
        ''' ignores its argument and allocates both, and FromString uses it for each instance it
        ''' returns.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Like AsString and FromString, this test trims and uppercases first. Any other value
        ''' reports the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' " qdbi" becomes "QDBI" and selects the QDBI size. Nothing, "HP" or any other text
            ' falls to the HP size.
            If (Trim(UCase(DataFormatString)) = "QDBI") Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch exception As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_ACCT_SUM_RULE.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_ACCT_SUM_RULE.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch exception As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_ACCT_SUM_RULE.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_ACCT_SUM_RULE.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
                End Try
            End If

        End Function


        ''' <summary>
        ''' Fills the shared record that matches the format and returns its text. Each string field
        ''' is padded to its width before conversion, and a Nothing field becomes all blanks.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' The same normalisation as GetSize and FromString, so all three pick the same layout
            ' for the same format string.
            Dim qFormat As String = Trim(UCase(DataFormatString))
            If (qFormat = "QDBI") Then
                Try


                    With sQDBIInt
                        If (Me.AclDist Is Nothing) Then
                            ' The width is 3 in this layout. AclDist "7" reaches InflateString as
                            ' "7  " with width 3 and fill "0".
                            .AclDist = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        Else
                            .AclDist = CType(QSSHPNET.InflateString(Me.AclDist.PadRight(3), 3, "0", False), Char())
                        End If
                        If (Me.AclYear Is Nothing) Then
                            ' The year is padded to 4 and passed with the pattern "XXXX".
                            ' FromString reads it back with the pattern "XX".
                            .AclYear = CType(QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                        Else
                            .AclYear = CType(QSSHPNET.VBStrToQDBIYear(Me.AclYear.PadRight(4), "XXXX"), Char())
                        End If
                        If (Me.AclAcctclass Is Nothing) Then
                            ' PadRight never shortens, so a value longer than 50 reaches
                            ' VBStrToHPStr at full length together with the width 50.
                            .AclAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        Else
                            .AclAcctclass = CType(QSSHPNET.VBStrToHPStr(Me.AclAcctclass.PadRight(50), 50), Char())
                        End If
                        If (Me.AclSeqNo Is Nothing) Then
                            .AclSeqNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .AclSeqNo = CType(QSSHPNET.VBStrToHPStr(Me.AclSeqNo.PadRight(2), 2), Char())
                        End If
                        If (Me.AclRuleError Is Nothing) Then
                            .AclRuleError = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .AclRuleError = CType(QSSHPNET.VBStrToHPStr(Me.AclRuleError.PadRight(2), 2), Char())
                        End If
                        If (Me.AclRfu Is Nothing) Then
                            .AclRfu = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        Else
                            .AclRfu = CType(QSSHPNET.VBStrToHPStr(Me.AclRfu.PadRight(50), 50), Char())
                        End If
                        If (Me.AclAuditId Is Nothing) Then
                            ' The audit id is 8 wide here and 4 in the HP branch, so the same
                            ' value is padded to different widths per format.
                            .AclAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        Else
                            .AclAuditId = CType(QSSHPNET.VBStrToHPStr(Me.AclAuditId.PadRight(8), 8), Char())
                        End If
                        ' No Nothing check is needed because both fields are value types. The date
                        ' and time go through the unsigned-number converters in this layout.
                        .AclAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(Me.AclAuditDate), Char())
                        .AclAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(Me.AclAuditTime, 8, 0), Char())
                        ' Converts the record that was just filled. The shared field keeps these
                        ' values after the call returns.
                        Return sQDBIInt.AsString
                    End With

                Catch exception As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_ACCT_SUM_RULE.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_ACCT_SUM_RULE.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
                End Try
            Else
                Try


                    ' HP branch: each string field goes through VBStrToHPStr at its HP width.
                    ' AclDist "7" becomes "7 " with width 2.
                    With sHPInt
                        If (Me.AclDist Is Nothing) Then
                            .AclDist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .AclDist = CType(QSSHPNET.VBStrToHPStr(Me.AclDist.PadRight(2), 2), Char())
                        End If
                        If (Me.AclYear Is Nothing) Then
                            .AclYear = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .AclYear = CType(QSSHPNET.VBStrToHPStr(Me.AclYear.PadRight(2), 2), Char())
                        End If
                        If (Me.AclAcctclass Is Nothing) Then
                            .AclAcctclass = CType(QSSHPNET.VBStrToHPStr(Space(40), 40), Char())
                        Else
                            ' Account class is 40 wide here against 50 in the QDBI branch. A
                            ' longer value is still passed whole, with only the width argument
                            ' changing.
                            .AclAcctclass = CType(QSSHPNET.VBStrToHPStr(Me.AclAcctclass.PadRight(40), 40), Char())
                        End If
                        If (Me.AclDiNo Is Nothing) Then
                            .AclDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .AclDiNo = CType(QSSHPNET.VBStrToHPStr(Me.AclDiNo.PadRight(2), 2), Char())
                        End If
                        If (Me.AclYrNo Is Nothing) Then
                            .AclYrNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .AclYrNo = CType(QSSHPNET.VBStrToHPStr(Me.AclYrNo.PadRight(2), 2), Char())
                        End If
                        If (Me.AclSeqNo Is Nothing) Then
                            .AclSeqNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .AclSeqNo = CType(QSSHPNET.VBStrToHPStr(Me.AclSeqNo.PadRight(2), 2), Char())
                        End If
                        If (Me.AclRuleError Is Nothing) Then
                            .AclRuleError = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        Else
                            .AclRuleError = CType(QSSHPNET.VBStrToHPStr(Me.AclRuleError.PadRight(2), 2), Char())
                        End If
                        If (Me.AclRfu Is Nothing) Then
                            .AclRfu = CType(QSSHPNET.VBStrToHPStr(Space(50), 50), Char())
                        Else
                            .AclRfu = CType(QSSHPNET.VBStrToHPStr(Me.AclRfu.PadRight(50), 50), Char())
                        End If
                        If (Me.AclAuditId Is Nothing) Then
                            ' A null audit id becomes four blanks.
                            .AclAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        Else
                            .AclAuditId = CType(QSSHPNET.VBStrToHPStr(Me.AclAuditId.PadRight(4), 4), Char())
                        End If
                        ' The HP layout uses the COMP converters for the date and time, not the
                        ' unsigned-number ones used for QDBI.
                        .AclAuditDate = CType(QSSHPNET.VBDateToCOMP(Me.AclAuditDate), Char())
                        .AclAuditTime = CType(QSSHPNET.VarToCOMP(Me.AclAuditTime, 8, 0), Char())
                        Return sHPInt.AsString
                    End With

                Catch exception As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_ACCT_SUM_RULE.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_ACCT_SUM_RULE.  message>" + exception.Message.ToString + "<stacktrace>" + exception.StackTrace.ToString)
                End Try
            End If

        End Function


        ''' <summary>
        ''' Parses str in the chosen layout into a new instance. Me supplies nothing but the shared
        ''' records, and none of its fields change.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_ACCT_SUM_RULE
            Try
                ' The constructor allocates Tag and ExtraData, which the default structure value
                ' would leave as Nothing.
                Dim o As New D_ACCT_SUM_RULE(Nothing)

                Dim qFormat As String = Trim(UCase(DataFormatString))
                If (qFormat = "QDBI") Then

                    ' The parsed record is assigned back to the shared field, so it replaces
                    ' whatever the last AsString left there.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' TrimEnd removes the blank padding that AsString added, but it also drops
                    ' trailing blanks that were part of the value itself: "A " comes back as "A".
                    o.AclDist = QSSHPNET.DeflateString(sQDBIInt.AclDist, 2, "0").TrimEnd
                    o.AclYear = QSSHPNET.QDBIYearToVBStr(sQDBIInt.AclYear, "XX").TrimEnd
                    o.AclAcctclass = QSSHPNET.HPStrToVBStr(sQDBIInt.AclAcctclass).TrimEnd
                    o.AclDiNo = QSSHPNET.DeflateString(sQDBIInt.AclDist, 2, "0").TrimEnd
                    o.AclYrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.AclYear, "XX").TrimEnd
                    o.AclSeqNo = QSSHPNET.HPStrToVBStr(sQDBIInt.AclSeqNo).TrimEnd
                    o.AclRuleError = QSSHPNET.HPStrToVBStr(sQDBIInt.AclRuleError).TrimEnd
                    o.AclRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.AclRfu).TrimEnd
                    o.AclAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AclAuditId).TrimEnd
                    ' The date and time are decoded from the unsigned-number form written by the
                    ' QDBI branch of AsString.
                    o.AclAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AclAuditDate)
                    o.AclAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AclAuditTime, 0)
                Else

                    ' HP branch: each string field is decoded by HPStrToVBStr and trimmed, so a
                    ' field written as "7 " from "7" reads back as "7".
                    sHPInt = sHPInt.FromString(str)
                    o.AclDist = QSSHPNET.HPStrToVBStr(sHPInt.AclDist).TrimEnd
                    o.AclYear = QSSHPNET.HPStrToVBStr(sHPInt.AclYear).TrimEnd
                    o.AclAcctclass = QSSHPNET.HPStrToVBStr(sHPInt.AclAcctclass).TrimEnd
                    o.AclDiNo = QSSHPNET.HPStrToVBStr(sHPInt.AclDiNo).TrimEnd
                    o.AclYrNo = QSSHPNET.HPStrToVBStr(sHPInt.AclYrNo).TrimEnd
                    o.AclSeqNo = QSSHPNET.HPStrToVBStr(sHPInt.AclSeqNo).TrimEnd
                    o.AclRuleError = QSSHPNET.HPStrToVBStr(sHPInt.AclRuleError).TrimEnd
                    o.AclRfu = QSSHPNET.HPStrToVBStr(sHPInt.AclRfu).TrimEnd
                    o.AclAuditId = QSSHPNET.HPStrToVBStr(sHPInt.AclAuditId).TrimEnd
                    ' The COMP decoders mirror the COMP encoders in the HP branch of AsString.
                    o.AclAuditDate = QSSHPNET.COMPToVBDate(sHPInt.AclAuditDate)
                    o.AclAuditTime = QSSHPNET.COMPToVar(sHPInt.AclAuditTime, 0)
                End If

                ' The caller gets the new instance. A FromString failure shows a message box and
                ' throws, and never returns a partly filled object.
                Return o
            Catch exception As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_ACCT_SUM_RULE.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_ACCT_SUM_RULE.  message>" & exception.Message.ToString & "<stacktrace>" & exception.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Serialises this instance through AsString with the given format, so the output is
        ''' identical to calling AsString directly.
        ''' </summary>
        Public Function ObjectToString(obj As QSSNETBASE.IMasterfileRetriever, DataFormatString As String) As String Implements QSSNETBASE.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Delegates to FromString and returns the new structure boxed as the retriever interface.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As QSSNETBASE.IMasterfileRetriever Implements QSSNETBASE.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

#End Region

End Class
