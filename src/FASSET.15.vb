' Converts a location record between its in-memory fields and fixed-width text in two layouts: a
' 76-character HP layout, and a 101-character QDBI layout that widens DiNo to 3 and appends three
' audit fields. Public AsString fills the matching working structure, sHPInt or sQDBIInt, field by
' field through QSSHPNET conversions. It then marshals that structure to unmanaged memory and
' turns each byte into one character. FromString runs the reverse path: the text is padded, copied
' out as ANSI, read back with PtrToStructure, and converted field by field into a new
' D_BC_LOCATION. A record must be read with the same format string it was written with, because
' the two layouts place every field after BcLocn at different offsets.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports LorroZo.Databases.BASE
Partial Public Class FASSET
    Partial Public Structure D_BC_LOCATION
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width HP record layout. Each ByValArray of Char marshals as one byte per character
        ''' under the default Ansi character set, so the record width is 8+2+4+8+8+8+8+30 = 76.
        ''' Field order and SizeConst values set every byte offset, so changing either moves all
        ''' later fields.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BcLocn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Department() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Building() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Floor() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Room() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Descriptor() As Char

            Friend Function AsString() As String
                Try
                    ' The width comes from the marshalled layout rather than a literal, so it
                    ' follows any change to the SizeConst values.
                    Dim arraySize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim newBuffer As IntPtr = Marshal.AllocHGlobal(arraySize)
                    Try
                        Marshal.StructureToPtr(Me, newBuffer, True)
                        ' Copies exactly the record width, 76 bytes, out of the unmanaged block
                        ' into the managed array before the block is freed in the Finally.
                        Marshal.Copy(newBuffer, byteArray, 0, arraySize)
                    Finally
                        Marshal.FreeHGlobal(newBuffer)
                    End Try
                    ' One byte becomes one character, so the returned string is exactly as long as
                    ' the record.
                    Return ByteArrayToString(byteArray)
                Catch e As Exception
                    ' Each failure shows a message box and then throws a new ApplicationException.
                    ' The original message and stack trace travel only as text inside the new
                    ' message.
                    Dim stemp As String = "Error in Internal AsString.  Class>FASSET and structure>D_BC_LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString
                    MsgBox(stemp)
                    Throw New ApplicationException(stemp)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new structure from a record string and leaves Me untouched. PtrToStructure
            ''' reads the full record width from the buffer, so a shorter string is first padded with
            ''' spaces to that width.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim arraySize As Integer = Marshal.SizeOf(Me)
                    Dim rHPStruct As HPStruct = Nothing
                    ' After PadRight, a 10-character input becomes 76 characters with 66 trailing
                    ' spaces. A longer input is not cut here, but PtrToStructure reads only the
                    ' first 76 bytes, so the excess is ignored.
                    Dim newBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(arraySize)))
                    rHPStruct = CType(Marshal.PtrToStructure(newBuffer, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(newBuffer)
                    Return rHPStruct
                Catch e As Exception
                    Dim stemp As String = "Error in Internal FromString.  Class>FASSET and structure>D_BC_LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString
                    MsgBox(stemp)
                    Throw New ApplicationException(stemp)
                End Try
            End Function

            ''' <summary>
            ''' Turns raw record bytes into text with Chr, one character per byte; values above 127
            ''' map through the current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim arraySize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A null array yields a blank record of full width, for example 76 spaces
                        ' for the HP layout. The width is taken from sHPInt's marshalled size.
                        ByteArrayToString = New String(CChar(Space(1)), arraySize)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        ByteArrayToString = sb.ToString
                    End If
                Catch e As Exception
                    Dim stemp As String = "Error in ByteArrayToString.  Class>FASSET and structure>D_BC_LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString
                    MsgBox(stemp)
                    Throw New ApplicationException(stemp)
                End Try
            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding, which is two bytes per character. This differs from
            ''' the one-byte-per-character mapping that ByteArrayToString applies.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim byteConverter As New System.Text.UnicodeEncoding
                    Return byteConverter.GetBytes(str)
                Catch e As Exception
                    Dim stemp As String = "Error in StringToByteArray.  Class>FASSET and structure>D_BC_LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString
                    MsgBox(stemp)
                    Throw New ApplicationException(stemp)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI record layout: the HP fields with DiNo widened to 3, followed by AuditDate,
        ''' AuditTime and AuditId of 8 characters each. That gives 8+3+4+8+8+8+8+30+8+8+8 = 101
        ''' characters per record.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BcLocn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Department() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Building() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Floor() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Room() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Descriptor() As Char
            ''' <summary>
            ''' The three audit fields exist only in this layout. Text written in the HP layout
            ''' therefore carries no audit values.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char

            ''' <summary>
            ''' Same marshalling path as the HP version. The result here is 101 characters, one per
            ''' byte of the structure.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim arraySize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim newBuffer As IntPtr = Marshal.AllocHGlobal(arraySize)
                    Try
                        Marshal.StructureToPtr(Me, newBuffer, True)
                        Marshal.Copy(newBuffer, byteArray, 0, arraySize)
                    Finally
                        Marshal.FreeHGlobal(newBuffer)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch e As Exception
                    Dim stemp As String = "Error in Internal AsString.  Class>FASSET and structure>D_BC_LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString
                    MsgBox(stemp)
                    Throw New ApplicationException(stemp)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new QDBIStruct built from the text and leaves Me as it was. The caller
            ''' assigns the result back to sQDBIInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim arraySize As Integer = Marshal.SizeOf(Me)
                    Dim rQDBIStruct As QDBIStruct = Nothing
                    ' Input is padded to 101 characters so the unmanaged buffer holds at least one
                    ' full record for PtrToStructure to read.
                    Dim newBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(arraySize)))
                    rQDBIStruct = CType(Marshal.PtrToStructure(newBuffer, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(newBuffer)
                    Return rQDBIStruct
                Catch e As Exception
                    Dim stemp As String = "Error in Internal FromString.  Class>FASSET and structure>D_BC_LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString
                    MsgBox(stemp)
                    Throw New ApplicationException(stemp)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' A null array yields 101 spaces, the marshalled width of sQDBIInt.
                    Dim arraySize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), arraySize)
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        ByteArrayToString = sb.ToString
                    End If
                Catch e As Exception
                    Dim stemp As String = "Error in ByteArrayToString.  Class>FASSET and structure>D_BC_LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString
                    MsgBox(stemp)
                    Throw New ApplicationException(stemp)
                End Try
            End Function

            ''' <summary>
            ''' Produces UTF-16 bytes, two per character. It is not the inverse of this structure's
            ''' ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim byteConverter As New System.Text.UnicodeEncoding
                    Return byteConverter.GetBytes(str)
                Catch e As Exception
                    Dim stemp As String = "Error in StringToByteArray.  Class>FASSET and structure>D_BC_LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString
                    MsgBox(stemp)
                    Throw New ApplicationException(stemp)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' The format string is trimmed and upper-cased before comparison, so " qdbi" selects the
        ''' QDBI layout. Every other value, including an empty string, selects the HP layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            Dim dformat As String = Trim(UCase(DataFormatString))
            If dformat = "QDBI" Then
                Try
                    With sQDBIInt
                        If Not BcLocn Is Nothing Then
                            ' A null field is written as spaces of the field's width. Non-null
                            ' text is padded to at least that width before conversion, so short
                            ' values such as "A1" become "A1" plus 6 spaces.
                            .BcLocn = QSSHPNET.VBStrToHPStr(BcLocn.PadRight(8), 8)
                        Else
                            .BcLocn = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not DiNo Is Nothing Then
                            ' In this layout DiNo is 3 wide and goes through InflateString with
                            ' "0" rather than VBStrToHPStr. On read it comes back through
                            ' DeflateString to a width of 2.
                            .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False)
                        Else
                            .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If Not SiNo Is Nothing Then
                            .SiNo = QSSHPNET.VBStrToHPStr(SiNo.PadRight(4), 4)
                        Else
                            .SiNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Department Is Nothing Then
                            .Department = QSSHPNET.VBStrToHPStr(Department.PadRight(8), 8)
                        Else
                            .Department = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Building Is Nothing Then
                            .Building = QSSHPNET.VBStrToHPStr(Building.PadRight(8), 8)
                        Else
                            .Building = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Floor Is Nothing Then
                            .Floor = QSSHPNET.VBStrToHPStr(Floor.PadRight(8), 8)
                        Else
                            .Floor = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Room Is Nothing Then
                            .Room = QSSHPNET.VBStrToHPStr(Room.PadRight(8), 8)
                        Else
                            .Room = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Descriptor Is Nothing Then
                            .Descriptor = QSSHPNET.VBStrToHPStr(Descriptor.PadRight(30), 30)
                        Else
                            .Descriptor = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        ' The audit values are converted without a null check and are not padded
                        ' here. Their 8-character width is given by the conversion arguments.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                        .AuditId = QSSHPNET.VarToHPUnsignedNum(AuditId, 8, 0)
                    End With
                    ' The filled sQDBIInt is serialised. Because every field was just assigned,
                    ' nothing from an earlier call leaks into the output.
                    Return sQDBIInt.AsString
                Catch e As Exception
                    Dim stemp As String = "Error in public AsString.  Class>FASSET and structure>D_BC_LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString
                    MsgBox(stemp)
                    Throw New ApplicationException(stemp)
                End Try
            Else
                Try
                    ' The HP branch repeats the same field handling without the audit fields. DiNo
                    ' here is 2 wide and goes through VBStrToHPStr, not InflateString.
                    With sHPInt
                        If Not BcLocn Is Nothing Then
                            .BcLocn = QSSHPNET.VBStrToHPStr(BcLocn.PadRight(8), 8)
                        Else
                            .BcLocn = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not DiNo Is Nothing Then
                            ' A null DiNo becomes two spaces. Longer values are passed on after
                            ' PadRight(2), which does not shorten them.
                            .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not SiNo Is Nothing Then
                            .SiNo = QSSHPNET.VBStrToHPStr(SiNo.PadRight(4), 4)
                        Else
                            .SiNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If Not Department Is Nothing Then
                            .Department = QSSHPNET.VBStrToHPStr(Department.PadRight(8), 8)
                        Else
                            .Department = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Building Is Nothing Then
                            .Building = QSSHPNET.VBStrToHPStr(Building.PadRight(8), 8)
                        Else
                            .Building = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Floor Is Nothing Then
                            .Floor = QSSHPNET.VBStrToHPStr(Floor.PadRight(8), 8)
                        Else
                            .Floor = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Room Is Nothing Then
                            .Room = QSSHPNET.VBStrToHPStr(Room.PadRight(8), 8)
                        Else
                            .Room = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not Descriptor Is Nothing Then
                            .Descriptor = QSSHPNET.VBStrToHPStr(Descriptor.PadRight(30), 30)
                        Else
                            .Descriptor = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                    End With
                    ' Returns a 76-character record built from the freshly filled sHPInt.
                    Return sHPInt.AsString
                Catch e As Exception
                    Dim stemp As String = "Error in public AsString.  Class>FASSET and structure>D_BC_LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString
                    MsgBox(stemp)
                    Throw New ApplicationException(stemp)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Builds and returns a new D_BC_LOCATION from a fixed-width record. The only state of this
        ''' instance it changes is the working copy, sQDBIInt or sHPInt, which holds the last record
        ''' parsed.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_BC_LOCATION
            Try
                Dim rFASSET_D_BC_LOCATION As New D_BC_LOCATION
                Dim dformat As String = Trim(UCase(DataFormatString))
                If dformat = "QDBI" Then
                    ' The parsed layout replaces the working structure. Each field is then
                    ' converted from that copy, not from the raw string.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With rFASSET_D_BC_LOCATION
                        .BcLocn = QSSHPNET.HPStrToVBStr(sQDBIInt.BcLocn)
                        ' Reverses the widening done in AsString, turning the 3-character stored
                        ' DiNo back into a 2-character value with "0" as the fill character.
                        .DiNo = QSSHPNET.DeflateString(sQDBIInt.DiNo, 2, "0", True)
                        .SiNo = QSSHPNET.HPStrToVBStr(sQDBIInt.SiNo)
                        .Department = QSSHPNET.HPStrToVBStr(sQDBIInt.Department)
                        .Building = QSSHPNET.HPStrToVBStr(sQDBIInt.Building)
                        .Floor = QSSHPNET.HPStrToVBStr(sQDBIInt.Floor)
                        .Room = QSSHPNET.HPStrToVBStr(sQDBIInt.Room)
                        .Descriptor = QSSHPNET.HPStrToVBStr(sQDBIInt.Descriptor)
                        .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        ' CInt throws OverflowException if the converted value falls outside the
                        ' Integer range. The exception is caught below and reported like any other
                        ' failure.
                        .AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0))
                        .AuditId = CInt(QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditId, 0))
                    End With
                Else
                    ' The HP layout has no audit fields, so AuditDate, AuditTime and AuditId in
                    ' the returned value keep the defaults of a new D_BC_LOCATION.
                    sHPInt = sHPInt.FromString(str)
                    With rFASSET_D_BC_LOCATION
                        .BcLocn = QSSHPNET.HPStrToVBStr(sHPInt.BcLocn)
                        .DiNo = QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
                        .SiNo = QSSHPNET.HPStrToVBStr(sHPInt.SiNo)
                        .Department = QSSHPNET.HPStrToVBStr(sHPInt.Department)
                        .Building = QSSHPNET.HPStrToVBStr(sHPInt.Building)
                        .Floor = QSSHPNET.HPStrToVBStr(sHPInt.Floor)
                        .Room = QSSHPNET.HPStrToVBStr(sHPInt.Room)
                        .Descriptor = QSSHPNET.HPStrToVBStr(sHPInt.Descriptor)
                    End With
                End If
                ' Because the result is a new structure, the caller must use the return value; the
                ' instance FromString was called on keeps its own fields.
                Return rFASSET_D_BC_LOCATION
            Catch e As Exception
                Dim stemp As String = "Error in Public FromString.  Class>FASSET and structure>D_BC_LOCATION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString
                MsgBox(stemp)
                Throw New ApplicationException(stemp)
            End Try
        End Function

        ''' <summary>
        ''' Serialises this instance's own fields in the requested format; the value passed as obj
        ''' is not consulted.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the newly parsed record boxed as IMasterfileRetriever. This instance's own
        ''' fields stay as they were.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

End Class
