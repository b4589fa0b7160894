' Converts payroll deduction-rule records between .NET fields and fixed-width text in two layouts:
' a 67-character layout when the format string is "QDBI", and a 54-character one for any other
' format. It also declares the payroll name record M_PAY_NAME. On writing, the public AsString
' pads each field and converts it through QSSHPNET into the shared working structure for the
' layout. That structure then marshals itself to unmanaged memory and back out as one character
' per byte. Reading reverses this into a fresh M_PAY_DED_RULE. The shared sQDBIInt and sHPInt keep
' whatever the last conversion put in them.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure M_PAY_DED_RULE
        Implements IMasterfileRetriever
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' The format is trimmed and upper-cased first, so "QDBI" or " qdbi" picks the
            ' 67-character size. Any other value, Nothing included, gives the 54-character HP
            ' size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The char fields are marshalled one byte each, so 3+2+30+8+8+8+8 gives 67.
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message box appears before the exception is thrown, so a failure both
                    ' stops the user and reaches the caller as an ApplicationException whose text
                    ' carries the original message and stack trace.
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' 2+2+30+8+4+4+4 gives 54.
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Builds the record in the layout chosen by the format. Each string field is right-padded
        ''' with spaces to its width, and Nothing becomes all spaces, before QSSHPNET converts it
        ''' into the char array. PadRight never shortens, so a value longer than its width reaches
        ''' the converter whole.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim DFS As String
            DFS = Trim(UCase(DataFormatString))
            If DFS = "QDBI" Then
                Try
                    ' The fields are written into the shared sQDBIInt, so after the call it still
                    ' holds this record's converted values until the next conversion overwrites
                    ' them.
                    With sQDBIInt
                        ' PdrDiNo
                        If PdrDiNo IsNot Nothing Then .PdrDiNo = QSSHPNET.InflateString(PdrDiNo.PadRight(3), 3, "0", False) Else .PdrDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        ' PdrCode
                        If PdrCode IsNot Nothing Then .PdrCode = QSSHPNET.VBStrToHPStr(PdrCode.PadRight(2), 2) Else .PdrCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' PdrName
                        If PdrName IsNot Nothing Then .PdrName = QSSHPNET.VBStrToHPStr(PdrName.PadRight(30), 30) Else .PdrName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        ' PdrAbbr
                        If PdrAbbr IsNot Nothing Then .PdrAbbr = QSSHPNET.VBStrToHPStr(PdrAbbr.PadRight(8), 8) Else .PdrAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' PdrAuditId
                        If PdrAuditId IsNot Nothing Then .PdrAuditId = QSSHPNET.VBStrToHPStr(PdrAuditId.PadRight(8), 8) Else .PdrAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' PdrAuditDate
                        .PdrAuditDate = QSSHPNET.VBDateToHPUnsignedNum(PdrAuditDate)
                        ' PdrAuditTime
                        .PdrAuditTime = QSSHPNET.VarToHPUnsignedNum(PdrAuditTime, 8, 0)
                    End With
                    ' Serialises the filled layout to 67 characters, one per byte.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    ' A failure inside sQDBIInt.AsString has already shown its own message box and
                    ' thrown, so it is shown a second time here and wrapped again.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP layout differs from QDBI in four places. PdrDiNo is two characters
                    ' and is converted as plain text instead of being inflated to three.
                    ' PdrAuditId is four characters, not eight. The audit date and time go through
                    ' the COMP conversions into four characters each instead of eight.
                    With sHPInt
                        ' PdrDiNo
                        If PdrDiNo IsNot Nothing Then .PdrDiNo = QSSHPNET.VBStrToHPStr(PdrDiNo.PadRight(2), 2) Else .PdrDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' PdrCode
                        If PdrCode IsNot Nothing Then .PdrCode = QSSHPNET.VBStrToHPStr(PdrCode.PadRight(2), 2) Else .PdrCode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        ' PdrName
                        If PdrName IsNot Nothing Then .PdrName = QSSHPNET.VBStrToHPStr(PdrName.PadRight(30), 30) Else .PdrName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        ' PdrAbbr
                        If PdrAbbr IsNot Nothing Then .PdrAbbr = QSSHPNET.VBStrToHPStr(PdrAbbr.PadRight(8), 8) Else .PdrAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        ' PdrAuditId
                        If PdrAuditId IsNot Nothing Then .PdrAuditId = QSSHPNET.VBStrToHPStr(PdrAuditId.PadRight(4), 4) Else .PdrAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        ' PdrAuditDate
                        .PdrAuditDate = QSSHPNET.VBDateToCOMP(PdrAuditDate)
                        ' PdrAuditTime
                        .PdrAuditTime = QSSHPNET.VarToCOMP(PdrAuditTime, 8, 0)
                    End With
                    ' Serialises the filled layout to 54 characters, one per byte.
                    Return sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Returns a new M_PAY_DED_RULE built from the text and leaves the receiver's own fields as
        ''' they were; only the shared layout structure is overwritten. The format test matches
        ''' AsString, so text must be read with the same format it was written in, or the fields are
        ''' cut at the wrong columns.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As M_PAY_DED_RULE
            Dim DFS As String
            Try
                Dim obj As New M_PAY_DED_RULE
                DFS = Trim(UCase(DataFormatString))
                If DFS = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' PdrDiNo occupies three characters in this layout, but DeflateString is given
                    ' width 2, the width the HP layout stores.
                    obj.PdrDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.PdrDiNo), 2, "0", True)
                    obj.PdrCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdrCode))
                    obj.PdrName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdrName))
                    obj.PdrAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdrAbbr))
                    obj.PdrAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PdrAuditId))
                    ' New String on each char array gives a string of the field's full width, 8
                    ' characters here, before conversion.
                    obj.PdrAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PdrAuditDate))
                    obj.PdrAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PdrAuditTime), 0)
                Else
                    sHPInt = sHPInt.FromString(str)
                    obj.PdrDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdrDiNo))
                    obj.PdrCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdrCode))
                    obj.PdrName = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdrName))
                    obj.PdrAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdrAbbr))
                    obj.PdrAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.PdrAuditId))
                    ' The four-character COMP fields are turned back into a Date and a value, with
                    ' 0 as the last argument as in the VarToCOMP call that wrote them.
                    obj.PdrAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PdrAuditDate))
                    obj.PdrAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.PdrAuditTime), 0)
                End If
                Return obj
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ' implementing the common interface 
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' Serialises the receiver's own fields in the given format through AsString.
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The returned structure is boxed to fit the interface type, so callers hold a copy
            ' and must cast it back to M_PAY_DED_RULE to reach its fields.
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fixed 54-byte layout. Each field is a char array marshalled inline with its SizeConst
        ''' length, in declaration order, so order and sizes fix the columns: PdrDiNo bytes 0-1,
        ''' PdrCode 2-3, PdrName 4-33, PdrAbbr 34-41, PdrAuditId 42-45, PdrAuditDate 46-49,
        ''' PdrAuditTime 50-53.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PdrDiNo() As Char ' * 2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PdrCode() As Char ' * 2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend PdrName() As Char ' * 30
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PdrAbbr() As Char ' * 8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PdrAuditId() As Char ' * 4
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PdrAuditDate() As Char ' * 4
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PdrAuditTime() As Char ' * 4
            ' function to store a structure
            ' into a data file. The strategy
            ' is to convert the structure
            ' into an array of bytes, then
            ' convert the array of bytes
            ' into a string

            Friend Function AsString() As String
                ' Copies the structure into an unmanaged buffer of exactly SizeOf bytes and then
                ' into a managed array of the same length, so a successful call returns 54
                ' characters.
                Try
                    Dim nBytes As Integer ' the number of bytes in the structure
                    Dim ps As IntPtr ' pointer to a structure
                    Dim byteArray() As Byte ' array of bytes to hold the string
                    nBytes = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    ps = System.Runtime.InteropServices.Marshal.AllocHGlobal(nBytes)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ps, True)
                        System.Runtime.InteropServices.Marshal.Copy(ps, byteArray, 0, nBytes)
                    Finally
                        ' Freeing in Finally releases the buffer even when StructureToPtr or Copy
                        ' throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ps)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' function to read a structure
            ' from a data file. The strategy
            ' is to read in a string which
            ' contains the bytes of the structure.
            ' These bytes are then marshalled
            ' into a new structure using
            ' PtrToStructure. See page 540 of
            ' _Applied_Microsoft_.NET_Framework_Programming in VB.NET
            ' by Jeffrey Richter.

            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim nBytes As Integer ' the number of bytes in the structure
                    nBytes = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ps As IntPtr ' pointer to a structure
                    ' StringToHGlobalAnsi converts str to bytes in the system ANSI code page and
                    ' adds a terminating null. PtrToStructure then reads the full layout size from
                    ' that buffer, so a shorter str is first padded with spaces to 54 characters
                    ' here, one byte each.
                    ps = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nBytes)))
                    Dim tmpStruct As HPStruct
                    ' PtrToStructure reads only the first 54 bytes, so any extra characters in a
                    ' longer str are ignored. It returns Object, and Option Strict Off lets that
                    ' be unboxed into tmpStruct without a cast.
                    tmpStruct = System.Runtime.InteropServices.Marshal.PtrToStructure(ps, Me.GetType())
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ps)
                    Return tmpStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' convert a single byte to a string
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                ' convert a single byte to a string
                ' this method is suitable for
                ' single-byte, 1-byte-per-character encodings such
                ' as ASCII, ANSI, EBCDIC...
                Try
                    Dim nBytes As Integer ' the number of bytes in the structure
                    Dim tmpStr As String
                    nBytes = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields nBytes spaces, 54 here, so the result is still a
                    ' full-width blank record. Otherwise each byte becomes one char through Chr,
                    ' which keeps codes 0-127 and maps higher values through the current ANSI code
                    ' page.
                    If byteArray Is Nothing Then
                        ' Space(1) is a String; Option Strict Off converts it to the char that New
                        ' String repeats nBytes times.
                        tmpStr = New String(Space(1), nBytes)
                    Else
                        Dim sb As New System.Text.StringBuilder()
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        tmpStr = sb.ToString()
                    End If
                    Return tmpStr
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' convert a string to an Byte
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' use the methods on the
                    ' UnicodeEncoding method if
                    ' you are using unicode strings
                    Dim enc As New System.Text.UnicodeEncoding()
                    ' UnicodeEncoding writes two bytes per character, so "AB" gives four bytes,
                    ' unlike the one byte per character that ByteArrayToString reads. A Nothing
                    ' str makes GetBytes throw, and that is wrapped like the other errors.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Fixed 67-byte layout with the same field order: PdrDiNo bytes 0-2, PdrCode 3-4, PdrName
        ''' 5-34, PdrAbbr 35-42, PdrAuditId 43-50, PdrAuditDate 51-58, PdrAuditTime 59-66.
        ''' </summary>
        Private Structure QDBIStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend PdrDiNo() As Char ' * 3
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PdrCode() As Char ' * 2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend PdrName() As Char ' * 30
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PdrAbbr() As Char ' * 8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PdrAuditId() As Char ' * 8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PdrAuditDate() As Char ' * 8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend PdrAuditTime() As Char ' * 8
            ' function to store a structure
            ' into a data file. The strategy
            ' is to convert the structure
            ' into an array of bytes, then
            ' convert the array of bytes
            ' into a string

            Friend Function AsString() As String
                ' Works like the HP version but returns 67 characters on success.
                Try
                    Dim nBytes As Integer ' the number of bytes in the structure
                    Dim ps As IntPtr ' pointer to a structure
                    Dim byteArray() As Byte ' array of bytes to hold the string
                    nBytes = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ReDim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)
                    ps = System.Runtime.InteropServices.Marshal.AllocHGlobal(nBytes)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ps, True)
                        System.Runtime.InteropServices.Marshal.Copy(ps, byteArray, 0, nBytes)
                    Finally
                        ' The buffer is released here whether or not marshalling succeeded.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ps)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' function to read a structure
            ' from a data file. The strategy
            ' is to read in a string which
            ' contains the bytes of the structure.
            ' These bytes are then marshalled
            ' into a new structure using
            ' PtrToStructure. See page 540 of
            ' _Applied_Microsoft_.NET_Framework_Programming in VB.NET
            ' by Jeffrey Richter.

            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim nBytes As Integer ' the number of bytes in the structure
                    nBytes = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ps As IntPtr ' pointer to a structure
                    ' As for the HP layout, a shorter str is padded with spaces to the full 67
                    ' characters, one byte each.
                    ps = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nBytes)))
                    Dim tmpStruct As QDBIStruct
                    ' Only the first 67 bytes of the buffer are read, and the Object result is
                    ' unboxed into tmpStruct under Option Strict Off.
                    tmpStruct = System.Runtime.InteropServices.Marshal.PtrToStructure(ps, Me.GetType())
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ps)
                    Return tmpStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' convert a single byte to a string
            Private Shared Function ByteArrayToString(byteArray() As Byte) As String
                ' convert a single byte to a string
                ' this method is suitable for
                ' single-byte, 1-byte-per-character encodings such
                ' as ASCII, ANSI, EBCDIC...

                Try
                    Dim nBytes As Integer ' the number of bytes in the structure
                    Dim tmpStr As String
                    nBytes = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array gives 67 spaces, the marshalled width of sQDBIInt.
                        tmpStr = New String(Space(1), nBytes)
                    Else
                        Dim sb As New System.Text.StringBuilder()
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        tmpStr = sb.ToString()
                    End If
                    Return tmpStr
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' convert a string to an Byte
            Private Shared Function StringToByteArray(str As String) As Byte()

                Try
                    ' use the methods on the
                    ' UnicodeEncoding method if
                    ' you are using unicode strings
                    Dim enc As New System.Text.UnicodeEncoding()
                    ' Gives two bytes per character, not the one byte per character used by
                    ' ByteArrayToString.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PAY_DED_RULE.  " & "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure M_PAY_NAME
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are created only by the String constructor; a default M_PAY_NAME has
        ''' both set to Nothing, so callers must check before use.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' The dummy argument is never read. A Visual Basic structure cannot declare a
        ''' parameterless Sub New, and this constructor is the only place shown that allocates Tag,
        ''' ExtraData, Ps and Pc.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
            ' Array.Resize on a Nothing array creates a new one. Ps gets ten elements, indexes 0
            ' to 9, and Pc gets one hundred, 0 to 99, all starting as Nothing.
            Array.Resize(Me.Ps, 10)
            Array.Resize(Me.Pc, 100)
        End Sub
        Public IsDirty As Boolean
        Public SeqNo As String
        Public Yr As String
        Public Paynam As String
        ''' <summary>
        ''' VBFixedArray(8) sets the upper bound used by Visual Basic file I/O to 8, that is, nine
        ''' elements; the attribute does not allocate the array.
        ''' </summary>
        <VBFixedArray(8)> Public Ps() As String
        ''' <summary>
        ''' VBFixedArray(98) sets an upper bound of 98, that is, ninety-nine elements for file I/O.
        ''' </summary>
        <VBFixedArray(98)> Public Pc() As String
        Public CancelApd As String
        Public IgnoreSpecialTax As String
        Public User1 As String
        Public PrintLeave As String ' * 1
        Public User3 As String ' * 30
        Public User4 As String
        Public PdcRuleSet As String ' * 2
        Public Rfu As String '* 54
        Public AuditId As String ' * 4
        Public AuditDate As Date ' 8 digits YYYYMMDD
        ''' <summary>
        ''' An 8-digit value is at most 99999999, which fits in Integer, whose maximum is
        ''' 2147483647.
        ''' </summary>
        Public AuditTime As Integer ' 8 digits
    End Structure


End Class
