' Converts PERPAY masterfile records between public fields and fixed-width character images in two
' layouts, HP (the default) and QDBI, chosen by a format string. Each layout is a private
' structure of Char arrays with ByValArray sizes, so Marshal turns a padded ANSI string into the
' structure, and the structure back into a string of one character per byte. For M_ODOMETER,
' AsString fills a shared scratch structure from the public fields through QSSHPNET converters and
' then serialises it. FromString parses into that same shared structure and builds a new
' M_ODOMETER from it, and the IMasterfileRetriever methods simply delegate to these two. Every
' failure shows a message box and is rethrown as ApplicationException without the original as
' inner exception.
Option Strict Off
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Text
Imports Microsoft.VisualBasic
Imports System.Data
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY
    Partial Public Structure M_MEDICAL
        Implements IMasterfileRetriever


        Partial Private Structure HPStruct
            ''' <summary>
            ''' Builds a structure from a fixed-width image. Me supplies only the marshalled size
            ''' and type, not field values, and PtrToStructure fills each ByValArray field from
            ''' consecutive bytes in declaration order. Characters past that size are never read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As M_MEDICAL.HPStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)

                    ' Right-padding with spaces guarantees at least iSize ANSI bytes behind the
                    ' pointer, so a short input yields trailing fields full of spaces. Characters
                    ' outside the system ANSI code page are changed by this conversion.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))

                    Dim ans As M_MEDICAL.HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return ans
                Catch x As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_MEDICAL.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_MEDICAL.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns a marshalled byte image back into a string for AsString.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The length is only used for the Nothing case below, where it sets how many
                    ' spaces are returned.
                    Dim iSize As Integer = Marshal.SizeOf(sHPInt)
                    'If the incoming array is null then just return a string of spaces
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), iSize)

                    Dim b As New System.Text.StringBuilder

                    Dim senseByte As Byte
                    ' Chr maps each byte to exactly one character, so the string length equals the
                    ' byte count and a field's byte offset is also its character position.
                    For Each senseByte In byteArray
                        b.Append(Chr(senseByte))
                    Next senseByte

                    ByteArrayToString = b.ToString() 'Return the string value
                Catch x As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_MEDICAL.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_MEDICAL.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding

                    ' UnicodeEncoding yields little-endian UTF-16, two bytes per character, so a
                    ' 5-character string gives 10 bytes. A Nothing str makes GetBytes throw, which
                    ' lands in the catch below.
                    StringToByteArray = encoding.GetBytes(str)
                Catch x As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_MEDICAL.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_MEDICAL.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' QDBI image of the medical record. With default sequential ANSI marshalling each Char is
        ''' one byte, giving 69 bytes: Dist 0-2, Code 3-6, Name 7-36, NameAbbr 37-44, AuditId 45-52,
        ''' AuditDate 53-60, AuditTime 61-68.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Dist() As Char         'PIC X(3)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Code() As Char         'PIC X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char         'PIC X(30)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char         'PIC X(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char         'PIC X(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char         'PIC X(8)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char         'PIC X(8)

            ''' <summary>
            ''' Serialises this structure to its byte image and returns it as a string of the same
            ''' length, the reverse of FromString below.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' The bound is iSize - 1 because a VB array declaration gives the upper index,
                    ' so the array holds exactly iSize bytes.
                    Dim aryData(Marshal.SizeOf(Me) - 1) As Byte

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    ' The structure is copied into unmanaged memory so that its fixed-width byte
                    ' image can be read back with Marshal.Copy. The buffer is freed after that copy,
                    ' or when StructureToPtr or Copy throws.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, aryData, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the returned string is 69 characters
                    ' long and can be fed straight back to FromString.
                    Return ByteArrayToString(aryData)
                Catch x As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_MEDICAL.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_MEDICAL.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same parsing path as the HP version. For example, a 10-character input is padded
            ''' with 59 spaces to fill the 69-byte image, so every field after the tenth character
            ''' reads back as spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As M_MEDICAL.QDBIStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)

                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))

                    Dim ans As M_MEDICAL.QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return ans
                Catch x As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_MEDICAL.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_MEDICAL.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' Unlike the HP version, the blank length here comes from the shared QDBI
                    ' scratch instance.
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    'If the incoming array is null then just return a string of spaces
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), iSize)

                    Dim b As New System.Text.StringBuilder

                    Dim senseByte As Byte
                    For Each senseByte In byteArray
                        b.Append(Chr(senseByte))
                    Next senseByte

                    ByteArrayToString = b.ToString() 'Return the string value
                Catch x As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_MEDICAL.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_MEDICAL.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding

                    ' Same UTF-16 rule as the HP helper: two bytes per character, and a Nothing
                    ' input throws.
                    StringToByteArray = encoding.GetBytes(str)
                Catch x As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_MEDICAL.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_MEDICAL.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure


    Partial Public Structure M_ODOMETER
        Implements IMasterfileRetriever
        'Extra fields for non_hpimage use
        Public Tag As System.Object
        Public ExtraData As System.Collections.Generic.Dictionary(Of System.String, Object)
        ''' <summary>
        ''' Neither AsString nor FromString reads this flag. A record returned by FromString always
        ''' has it False.
        ''' </summary>
        Public IsDirty As System.Boolean

        'Database field names
        Public DiNo As String                'DI-NO (PIC X(2))
        ''' <summary>
        ''' Two characters in the HP image. The QDBI path widens it to a four-character year with
        ''' the XXXX mask and narrows it back with XX.
        ''' </summary>
        Public YrNo As String                'YR-NO (PIC X(2))
        Public Kind As String                'KIND (PIC X(2))
        ''' <summary>
        ''' Written as six unsigned digits in both layouts and read back with zero decimal places.
        ''' </summary>
        Public NextNo As Integer             'NEXT-NO
        ''' <summary>
        ''' Padded to four characters for HP and to eight for QDBI before conversion.
        ''' </summary>
        Public AuditId As String             'AUDIT-ID (PIC X(4))
        ''' <summary>
        ''' In the HP image this is four bytes, which matches PIC S9(7) COMP-3: seven packed digits
        ''' plus a sign nibble. QDBI uses an unsigned-number form instead.
        ''' </summary>
        Public AuditDate As Date             'AUDIT-DATE (PIC S9(7) COMP-3)
        Public AuditTime As Integer          'AUDIT-TIME (PIC S9(7) COMP-3)

        ''' <summary>
        ''' Scratch structures shared by every M_ODOMETER. Each AsString or FromString call
        ''' overwrites their fields, and the last image written or parsed stays in them until the
        ''' next call.
        ''' </summary>
        Private Shared sHPInt As New M_ODOMETER.HPStruct
        Private Shared sQDBIInt As New M_ODOMETER.QDBIStruct


        ''' <summary>
        ''' VB structures cannot declare a parameterless Sub New, so this ignored argument is the
        ''' way to get a record whose Tag and ExtraData are not Nothing. A default-initialised
        ''' M_ODOMETER has both set to Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Partial Private Structure HPStruct
            ''' <summary>
            ''' HP image of 24 one-byte characters: DiNo 0-1, YrNo 2-3, Kind 4-5, NextNo 6-11,
            ''' AuditId 12-15, AuditDate 16-19, AuditTime 20-23. The public AsString assigns every
            ''' field before serialising.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char         'PIC X(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char         'PIC X(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Kind() As Char         'PIC X(2)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend NextNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char         'PIC X(4)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char         'PIC S9(7) COMP-3
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char         'PIC S9(7) COMP-3

            ''' <summary>
            ''' Serialises the HP structure to its 24-byte image and returns it as a 24-character
            ''' string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim aryData(Marshal.SizeOf(Me) - 1) As Byte

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    ' The Finally frees the unmanaged buffer whether StructureToPtr and Copy
                    ' succeed or throw, before the bytes are turned into text.
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, aryData, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(aryData)
                Catch x As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ODOMETER.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ODOMETER.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses a 24-character HP image. A shorter input is space-padded first, so a
            ''' 12-character string leaves AuditId, AuditDate and AuditTime as spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As M_ODOMETER.HPStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)

                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))

                    Dim ans As M_ODOMETER.HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return ans
                Catch x As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ODOMETER.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ODOMETER.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' sHPInt is an M_ODOMETER.HPStruct, so the Nothing case returns 24 spaces, a
                    ' blank HP record.
                    Dim iSize As Integer = Marshal.SizeOf(sHPInt)
                    'If the incoming array is null then just return a string of spaces
                    If byteArray Is Nothing Then Return New String(CType(Space(1), Char), iSize)

                    Dim b As New System.Text.StringBuilder

                    Dim senseByte As Byte
                    For Each senseByte In byteArray
                        b.Append(Chr(senseByte))
                    Next senseByte

                    ByteArrayToString = b.ToString() 'Return the string value
                Catch x As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ODOMETER.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ODOMETER.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Returns the image length AsString produces for the given format. For HP this is 24; for
        ''' QDBI it is the marshalled size of QDBIStruct.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' As in AsString and FromString, "QDBI" in any case and with surrounding spaces
            ' selects the QDBI size here. Anything else, including Nothing,
            ' returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch x As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ODOMETER.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ODOMETER.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch x As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_ODOMETER.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_ODOMETER.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Both branches write into the shared scratch structure and serialise it. A Nothing string
        ''' field is replaced by spaces of the field width, so a default-initialised record still
        ''' serialises; numeric and date fields are converted as they stand. If the inner AsString
        ''' fails, its catch shows one message box and this catch shows a second.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' QDBI widens DiNo from two characters to three with InflateString and
                            ' "0". FromString narrows it back to two with DeflateString, so both
                            ' calls must keep matching widths.
                            If DiNo IsNot Nothing Then
                                .DiNo = CType(QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False), Char())
                            Else
                                .DiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                            End If
                            If YrNo IsNot Nothing Then
                                ' The two-character year goes out as four characters through the
                                ' XXXX mask. FromString reads it back through the XX mask.
                                .YrNo = CType(QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX"), Char())
                            Else
                                .YrNo = CType(QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                            End If
                            If Kind IsNot Nothing Then
                                .Kind = CType(QSSHPNET.VBStrToHPStr(Kind.PadRight(2), 2), Char())
                            Else
                                .Kind = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            .NextNo = CType(QSSHPNET.VarToHPUnsignedNum(NextNo, 6, 0), Char())
                            If AuditId IsNot Nothing Then
                                ' AuditId is padded to eight characters here, against four in the
                                ' HP branch.
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                            Else
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            ' The QDBI date and time use the unsigned-number converters, where HP
                            ' uses the COMP converters.
                            .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                            .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                        End With
                        ' The string is built from sQDBIInt, so this record's values stay in the
                        ' shared instance after returning.
                        Return sQDBIInt.AsString()
                    Catch x As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ODOMETER.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ODOMETER.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                    End Try
                Case Else
                    Try
                        With sHPInt
                            If DiNo IsNot Nothing Then
                                ' HP keeps DiNo at its stored width of two characters, with no
                                ' zero inflation.
                                .DiNo = CType(QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
                            Else
                                .DiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If YrNo IsNot Nothing Then
                                .YrNo = CType(QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2), Char())
                            Else
                                .YrNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            If Kind IsNot Nothing Then
                                .Kind = CType(QSSHPNET.VBStrToHPStr(Kind.PadRight(2), 2), Char())
                            Else
                                .Kind = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                            End If
                            ' Six digits fill the six-character NextNo field exactly.
                            .NextNo = CType(QSSHPNET.VarToHPUnsignedNum(NextNo, 6, 0), Char())
                            If AuditId IsNot Nothing Then
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                            Else
                                .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            ' The COMP converters produce the four packed bytes each audit field
                            ' holds in the HP image.
                            .AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())
                            .AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
                        End With
                        Return sHPInt.AsString()
                    Catch x As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>M_ODOMETER.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_ODOMETER.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Reads nothing from Me. It parses str into the shared scratch structure for the chosen
        ''' format and copies each converted field into a fresh M_ODOMETER. The result therefore has
        ''' its own new Tag and ExtraData and IsDirty False, and Me is unchanged.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_ODOMETER
            Try
                ' The constructor argument is ignored; passing Nothing only selects the
                ' constructor that creates Tag and ExtraData.
                Dim temp As M_ODOMETER = New M_ODOMETER(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed result is stored back into the shared field, so the last QDBI
                        ' image read stays in sQDBIInt for any later caller.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With temp
                            ' Narrows the three-character QDBI DiNo to two characters, undoing the
                            ' InflateString step in AsString.
                            .DiNo = QSSHPNET.DeflateString(New String(CType(sQDBIInt.DiNo, Char())), 2, "0", True)
                            .YrNo = QSSHPNET.QDBIYearToVBStr(New String(CType(sQDBIInt.YrNo, Char())), "XX")
                            .Kind = QSSHPNET.HPStrToVBStr(New String(CType(sQDBIInt.Kind, Char())))
                            .NextNo = QSSHPNET.HPUnsignedNumToVar(New String(CType(sQDBIInt.NextNo, Char())), 0)
                            .AuditId = QSSHPNET.HPStrToVBStr(New String(CType(sQDBIInt.AuditId, Char())))
                            .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(CType(sQDBIInt.AuditDate, Char())))
                            .AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(CType(sQDBIInt.AuditTime, Char())), 0)
                        End With
                    Case Else
                        ' Nothing or an unrecognised format parses as HP, the same default
                        ' AsString uses.
                        sHPInt = sHPInt.FromString(str)
                        With temp
                            .DiNo = QSSHPNET.HPStrToVBStr(New String(CType(sHPInt.DiNo, Char())))
                            .YrNo = QSSHPNET.HPStrToVBStr(New String(CType(sHPInt.YrNo, Char())))
                            .Kind = QSSHPNET.HPStrToVBStr(New String(CType(sHPInt.Kind, Char())))
                            .NextNo = QSSHPNET.HPUnsignedNumToVar(New String(CType(sHPInt.NextNo, Char())), 0)
                            .AuditId = QSSHPNET.HPStrToVBStr(New String(CType(sHPInt.AuditId, Char())))
                            ' The four packed bytes of each audit field are decoded by the COMP
                            ' converters, mirroring VBDateToCOMP and VarToCOMP in AsString.
                            .AuditDate = QSSHPNET.COMPToVBDate(New String(CType(sHPInt.AuditDate, Char())))
                            .AuditTime = QSSHPNET.COMPToVar(New String(CType(sHPInt.AuditTime, Char())), 0)
                        End With
                End Select
                Return temp
            Catch x As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_ODOMETER.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_ODOMETER.  " & "message>" & x.Message.ToString & "<stacktrace>" & x.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' obj is not read. The string always comes from this instance's own fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' FromString returns a structure, so converting it to the interface boxes a copy.
            ' Changes made through the returned interface do not reach any other M_ODOMETER
            ' variable.
            Return CType(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

    End Structure
End Class 'PERPAY
