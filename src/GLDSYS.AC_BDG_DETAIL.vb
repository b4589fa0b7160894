' Converts one budget-detail record between this structure's fields and a fixed-width character
' record in one of two layouts. A DataFormatString of "QDBI", trimmed and case-insensitive, picks
' the 159-byte QDBI layout, and any other value picks the 110-byte HP layout. On the way out, the
' public AsString converts each field into the shared record sQDBIInt or sHPInt, marshals that
' record to bytes and maps each byte to one character. On the way in, FromString marshals the ANSI
' copy of the string back into the same shared record and decodes it into a new AC_BDG_DETAIL.
' Each call overwrites the shared record before reading it, so the result depends only on the
' current call's input. The interface methods ObjectToString and StringToObject pass straight
' through to these two methods.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure AC_BDG_DETAIL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Form Variables"

#End Region

#Region "File Variables"

        ''' <summary>
        ''' HP record layout: with one byte per Char the widths add up to 110 bytes, with Dist at
        ''' offsets 0-1, Year 2-3, Acctclass 4-43, Desc 44-73, the three amounts 74-97 and the three
        ''' audit fields 98-109. Changing any SizeConst moves every later field and changes GetSize.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Year() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char

            ''' <summary>
            ''' Gets the record text by marshalling the fields into a block of unmanaged memory of
            ''' exactly Marshal.SizeOf bytes (110), copying that block into a managed array and
            ''' turning each byte into one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim HPStructLen As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(HPStructLen)
                    Try
                        ' The arrays are written into the unmanaged block at their declared
                        ' SizeConst widths. Each array is expected to have the width of the field
                        ' it fills.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, HPStructLen)
                    Finally
                        ' Freeing the block in Finally releases it even when StructureToPtr or
                        ' Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The conversion yields one character per byte, so the returned string is
                    ' always as long as the record, 110 characters here.
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    ' Every handler in this file uses the same pattern: it shows a message box,
                    ' then throws a new ApplicationException that holds the message and stack
                    ' trace as text but does not hold the original exception.
                    MsgBox("Error in " & "Internal AsString.  " & _
                                "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                                "message>" & ex.Message.ToString & _
                                "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in " & "Internal AsString.  " & _
                                "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                                "message>" & ex.Message.ToString & _
                                "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A shorter str is padded with spaces to the 110-character record, because
            ''' PtrToStructure reads that many bytes from the ANSI copy of str. The result is a new
            ''' structure and Me is left unchanged. The unmanaged copy is freed only after the
            ''' fields have been copied out.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim HPStructLen As Integer = Marshal.SizeOf(Me)
                    ' A Nothing str is passed through without padding. A longer str is not cut,
                    ' but PtrToStructure reads only the first HPStructLen bytes, so any characters
                    ' past 110 are ignored.
                    Dim p As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(HPStructLen)))
                    ' PtrToStructure builds new Char arrays from the bytes. The returned structure
                    ' therefore does not share memory with the unmanaged block, which is freed on
                    ' the next line.
                    Dim HPStructOut As HPStruct = CType( _
                            Marshal.PtrToStructure(p, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(p)
                    FromString = HPStructOut
                Catch ex As Exception
                    MsgBox("Error in " & "Internal FromString.  " & _
                          "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                          "message>" & ex.Message.ToString & _
                          "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in " & "Internal FromString.  " & _
                          "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                          "message>" & ex.Message.ToString & _
                          "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' Builds the record text from marshalled bytes by appending Chr of each byte in order.
            ''' A Nothing array yields a full-width string of spaces instead of an empty one.
            ''' </summary>
            Private Shared Function ByteArrayToString( _
                        ByVal byteArray() As Byte) As String
                Try
                    ' The width for the Nothing case comes from the shared sHPInt record, not from
                    ' an argument, so it is 110.
                    Dim length As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = _
                               New String(CChar(Space(1)), length)
                    Else
                        Dim strb As New StringBuilder
                        Dim i As Byte
                        For Each i In byteArray
                            strb.Append(Chr(i))
                        Next
                        ByteArrayToString = strb.ToString()
                    End If

                Catch ex As Exception
                    MsgBox("Error in " & "ByteArrayToString.  " & _
                           "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in " & "ByteArrayToString.  " & _
                           "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 with two bytes per character, so "AB" gives four
            ''' bytes. This is not the one-byte-per-character form used by AsString and FromString.
            ''' </summary>
            Private Shared Function StringToByteArray( _
                                ByVal str As String) As Byte()
                Try
                    StringToByteArray = (New UnicodeEncoding). _
                                        GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in " & "StringToByteArray.  " & _
                           "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in " & "StringToByteArray.  " & _
                           "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI record layout: the widths add up to 159 bytes, with Dist 0-2, Year 3-6, Acctclass
        ''' 7-56, Desc 57-86, the three 16-byte amounts 87-134 and the three 8-byte audit fields
        ''' 135-158. Every field except Desc is wider than in HPStruct.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Year() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char

            ''' <summary>
            ''' Works the same way as HPStruct.AsString, but over the 159-byte layout, so the string
            ''' it returns is 159 characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim QDBIStructLen As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(QDBIStructLen)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, QDBIStructLen)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in " & "Internal AsString.  " & _
                                "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                                "message>" & ex.Message.ToString & _
                                "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in " & "Internal AsString.  " & _
                                "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                                "message>" & ex.Message.ToString & _
                                "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A shorter str is padded with spaces to the 159-character record, because
            ''' PtrToStructure reads that many bytes from the ANSI copy of str. The result is a new
            ''' structure and Me is left unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim QDBIStructLen As Integer = Marshal.SizeOf(Me)
                    ' A longer str is not cut, but only the first 159 bytes are read into the
                    ' fields.
                    Dim p As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(QDBIStructLen)))
                    Dim QDBIStructOut As QDBIStruct = CType( _
                            Marshal.PtrToStructure(p, Me.GetType), QDBIStruct)
                    ' The unmanaged copy of str is freed only after PtrToStructure has copied the
                    ' fields out.
                    Marshal.FreeHGlobal(p)
                    FromString = QDBIStructOut
                Catch ex As Exception
                    MsgBox("Error in " & "Internal FromString.  " & _
                          "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                          "message>" & ex.Message.ToString & _
                          "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in " & "Internal FromString.  " & _
                          "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                          "message>" & ex.Message.ToString & _
                          "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Same byte-to-character mapping as in HPStruct. The Nothing case here returns 159
            ''' spaces because the width comes from sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString( _
                        ByVal byteArray() As Byte) As String
                Try
                    Dim length As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = _
                               New String(CChar(Space(1)), length)
                    Else
                        Dim strb As New StringBuilder
                        Dim i As Byte
                        For Each i In byteArray
                            strb.Append(Chr(i))
                        Next
                        ByteArrayToString = strb.ToString()
                    End If

                Catch ex As Exception
                    MsgBox("Error in " & "ByteArrayToString.  " & _
                           "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in " & "ByteArrayToString.  " & _
                           "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function StringToByteArray( _
                                ByVal str As String) As Byte()
                Try
                    StringToByteArray = (New UnicodeEncoding). _
                                        GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in " & "StringToByteArray.  " & _
                           "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in " & "StringToByteArray.  " & _
                           "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region

#Region "File/Form Common Functions"

        ''' <summary>
        ''' A caller can use this to check a record's length before FromString: "qdbi " gives 159,
        ''' and "HP", "" or Nothing give 110.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased here, as in AsString and FromString.
            ' Only "QDBI" picks the QDBI size, and anything else, including
            ' Nothing, gives the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in " & "GetSizeQDBI.  " & _
                           "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in " & "GetSizeQDBI.  " & _
                           "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else 'returns MPE
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in " & "GetSizeMPE.  " & _
                           "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in " & "GetSizeMPE.  " & _
                           "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                           "message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' The result depends only on this instance's fields and the format name. The chosen shared
        ''' record is refilled field by field and then serialized, so nothing from an earlier call
        ''' carries over.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' The With block writes into the shared sQDBIInt, so the record is rebuilt
                        ' in full before it is serialized.
                        With sQDBIInt
                            If Not Dist Is Nothing Then
                                ' A Nothing Dist is replaced by three spaces, so the converter
                                ' always gets a string and the field always gets its
                                ' three-character width.
                                .Dist = QSSHPNET.InflateString(Dist.PadRight(3S), 3S, "0", False)
                            Else
                                .Dist = QSSHPNET.InflateString(Space(3S), 3S, "0", False)
                            End If
                            If Not Year Is Nothing Then
                                ' Year is padded to the four characters of the QDBI Year field
                                ' before being converted with the "XXXX" argument.
                                .Year = QSSHPNET.VBStrToQDBIYear(Year.PadRight(4S), "XXXX")
                            Else
                                .Year = QSSHPNET.VBStrToQDBIYear(Space(4S), "XXXX")
                            End If
                            If Not Acctclass Is Nothing Then
                                ' PadRight(1S) does not shorten longer text; it only turns an
                                ' empty value into one space. The converter is given the field's
                                ' full width of 50.
                                .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(1S), 50S)
                            Else
                                .Acctclass = QSSHPNET.VBStrToHPStr(Space(1S), 50S)
                            End If
                            If Not Desc Is Nothing Then
                                .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30S), 30S)
                            Else
                                .Desc = QSSHPNET.VBStrToHPStr(Space(30S), 30S)
                            End If
                            ' Each amount is converted with 13 and 2 as the numeric arguments, the
                            ' same pair used by the HP branch and by FromString. The result fills
                            ' a 16-character field.
                            .Amount1 = QSSHPNET.VarToQDBISignedNum(Amount1, 13, 2)
                            .Amount2 = QSSHPNET.VarToQDBISignedNum(Amount2, 13, 2)
                            .Amount3 = QSSHPNET.VarToQDBISignedNum(Amount3, 13, 2)
                            ' AuditDate and AuditTime are passed to their converters as they are,
                            ' without the Nothing check used for the string fields.
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                            If Not AuditId Is Nothing Then
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8S), 8S)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(8S), 8S)
                            End If
                        End With
                        ' Serializes the record just filled, which yields a 159-character string.
                        AsString = sQDBIInt.AsString
                    Catch ex As Exception
                        ' When the inner AsString fails it has already shown its own message box
                        ' and thrown, so this handler shows a second box and wraps the error
                        ' again.
                        MsgBox("Error in " & "public AsString.  " & _
                            "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in " & "public AsString.  " & _
                            "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Any format name other than "QDBI", including Nothing and the empty string, falls
                ' into the HP layout, matching GetSize.
                Case Else
                    Try
                        With sHPInt
                            If Not Dist Is Nothing Then
                                ' Each string field here is padded to its exact HP SizeConst (2,
                                ' 2, 40, 30 and 4), and a Nothing field becomes that many spaces.
                                .Dist = QSSHPNET.VBStrToHPStr(Dist.PadRight(2S), 2S)
                            Else
                                .Dist = QSSHPNET.VBStrToHPStr(Space(2S), 2S)
                            End If
                            If Not Year Is Nothing Then
                                .Year = QSSHPNET.VBStrToHPStr(Year.PadRight(2S), 2S)
                            Else
                                .Year = QSSHPNET.VBStrToHPStr(Space(2S), 2S)
                            End If
                            If Not Acctclass Is Nothing Then
                                .Acctclass = QSSHPNET.VBStrToHPStr(Acctclass.PadRight(40S), 40S)
                            Else
                                .Acctclass = QSSHPNET.VBStrToHPStr(Space(40S), 40S)
                            End If
                            If Not Desc Is Nothing Then
                                .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30S), 30S)
                            Else
                                .Desc = QSSHPNET.VBStrToHPStr(Space(30S), 30S)
                            End If
                            ' In the HP layout each amount is converted with VarToCOMP3 using 13
                            ' and 2, and the result fills an 8-character field, half the width of
                            ' the QDBI amount.
                            .Amount1 = QSSHPNET.VarToCOMP3(Amount1, 13, 2)
                            .Amount2 = QSSHPNET.VarToCOMP3(Amount2, 13, 2)
                            .Amount3 = QSSHPNET.VarToCOMP3(Amount3, 13, 2)
                            ' The audit date and time use the COMP converters here, where the QDBI
                            ' branch uses the unsigned-number converters, so the two layouts store
                            ' these values differently.
                            .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                            .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                            If Not AuditId Is Nothing Then
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4S), 4S)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(4S), 4S)
                            End If
                        End With
                        ' Serializes the refilled HP record, which yields a 110-character string.
                        AsString = sHPInt.AsString
                    Catch ex As Exception
                        MsgBox("Error in " & "public AsString.  " & _
                            "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in " & "public AsString.  " & _
                            "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                            "message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Builds a new AC_BDG_DETAIL from str and leaves Me's fields unchanged. The shared record
        ''' for the chosen format is overwritten along the way.
        ''' </summary>
        Public Function FromString( _
                ByVal str As String, _
                ByVal DataFormatString As String) As AC_BDG_DETAIL

            Try
                ' A fresh structure is filled, so any field that the chosen branch does not set
                ' keeps its default value.
                Dim retObj As New AC_BDG_DETAIL()
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The shared record is replaced by the parsed copy, and every field below
                        ' is decoded from it rather than from str.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The three-character QDBI Dist is converted back with width 2, "0" and
                        ' True, the reverse of the three-character form written by AsString.
                        retObj.Dist = QSSHPNET.DeflateString(sQDBIInt.Dist, 2S, "0", True)
                        ' The four-character QDBI Year is converted back using the two-character
                        ' "XX" argument, so the result has the HP-style two-character form.
                        retObj.Year = QSSHPNET.QDBIYearToVBStr(sQDBIInt.Year, "XX")
                        retObj.Acctclass = QSSHPNET.HPStrToVBStr(sQDBIInt.Acctclass)
                        retObj.Desc = QSSHPNET.HPStrToVBStr(sQDBIInt.Desc)
                        ' The amounts are decoded with a scale argument of 2, matching the 13 and
                        ' 2 used when AsString encoded them.
                        retObj.Amount1 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Amount1, 2S)
                        retObj.Amount2 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Amount2, 2S)
                        retObj.Amount3 = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Amount3, 2S)
                        retObj.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        ' AuditTime is decoded with 0 as the scale argument, matching the 8 and 0
                        ' used when it was encoded.
                        retObj.AuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0S)
                        retObj.AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                    Case Else
                        ' As in AsString, any format name other than "QDBI" parses the input as a
                        ' 110-byte HP record.
                        sHPInt = sHPInt.FromString(str)
                        ' The HP string fields are decoded without a width argument, so each
                        ' result comes only from the stored characters.
                        retObj.Dist = QSSHPNET.HPStrToVBStr(sHPInt.Dist)
                        retObj.Year = QSSHPNET.HPStrToVBStr(sHPInt.Year)
                        retObj.Acctclass = QSSHPNET.HPStrToVBStr(sHPInt.Acctclass)
                        retObj.Desc = QSSHPNET.HPStrToVBStr(sHPInt.Desc)
                        ' The packed amounts are decoded with 13 and 2, the same arguments
                        ' VarToCOMP3 was given, so the two conversions pair up.
                        retObj.Amount1 = QSSHPNET.COMP3ToVar(sHPInt.Amount1, 13, 2)
                        retObj.Amount2 = QSSHPNET.COMP3ToVar(sHPInt.Amount2, 13, 2)
                        retObj.Amount3 = QSSHPNET.COMP3ToVar(sHPInt.Amount3, 13, 2)
                        retObj.AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                        retObj.AuditTime = QSSHPNET.COMPToVar(sHPInt.AuditTime, 0S)
                        retObj.AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                End Select
                ' The caller receives a copy of the value-type result, so later changes to it do
                ' not affect this instance.
                FromString = retObj
            Catch ex As Exception
                MsgBox("Error in " & "Public FromString.  " & _
                    "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                    "message>" & ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in " & "Public FromString.  " & _
                    "Class>GLDSYS and structure>AC_BDG_DETAIL.  " & _
                    "message>" & ex.Message.ToString & _
                    "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is never read. The string is built from this instance's own fields
        ''' through AsString.
        ''' </summary>
        Public Function ObjectToString( _
                ByVal obj As IMasterfileRetriever, _
                ByVal DataFormatString As String) _
                As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Because AC_BDG_DETAIL is a structure, returning it as IMasterfileRetriever boxes the new
        ''' value that FromString produced.
        ''' </summary>
        Public Function StringToObject( _
                ByVal str As String, _
                ByVal DataFormatString As String) _
                As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#End Region

    End Structure

End Class
