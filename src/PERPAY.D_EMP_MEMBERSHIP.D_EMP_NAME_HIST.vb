' Decodes fixed-length text records into the D_EMP_MEMBERSHIP structure, using one of two
' character layouts chosen by a format string: a 134-character layout when the format is "QDBI"
' and a 118-character layout for any other value. The public FromString parses the text into a
' private layout structure through unmanaged ANSI memory, then converts each Char() field with
' QSSHPNET helpers into strings, integers and dates. The IMasterfileRetriever members hand off to
' FromString and AsString. Each layout's parsed copy lives in a Shared field, so every instance
' and every thread uses the same scratch copy. D_EMP_NAME_HIST holds name-history fields plus Tag,
' ExtraData and IsDirty, which its one-argument constructor initializes.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure D_EMP_MEMBERSHIP : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Decoded values, set by FromString. Text fields come from HPStrToVBStr or DeflateString,
        ''' and numeric and date fields come from the QSSHPNET converters chosen by the layout
        ''' branch.
        ''' </summary>
        Public PpemDiSsn As String
        ''' <summary>
        ''' Only the HP branch of FromString sets this field. The QDBI layout has no such field, so
        ''' after a QDBI parse it keeps whatever value the new instance started with.
        ''' </summary>
        Public PpemSsn0 As Integer
        Public PpemSsn As Integer
        Public PpemDiNo As String
        Public PpemDiList As String
        Public PpemList As String
        Public PpemDateStart As Date
        Public PpemDateEnd As Date
        Public PpemName As String
        Public PpemMiscFlag1 As String
        Public PpemMiscFlag2 As String
        Public PpemMiscFlag3 As String
        Public PpemMiscFlag4 As String
        Public PpemMiscFlag5 As String
        Public PpemMiscFlag6 As String
        Public PpemMiscFlag7 As String
        Public PpemMiscFlag8 As String
        Public PpemMiscFlag9 As String
        Public PpemMiscFlag10 As String
        Public PpemRfu As String
        Public PpemAuditId As String
        Public PpemAuditDate As Date
        Public PpemAuditTime As Integer

        ''' <summary>
        ''' Scratch copies of the most recently parsed raw record, one per layout. Being Shared,
        ''' they are written by every call on every instance and thread. FromString overwrites one
        ''' and then reads it back within the same call.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' Builds and returns a new structure and leaves Me unchanged. The format is trimmed and
        ''' uppercased before the comparison, so only text equal to "QDBI" after that selects the
        ''' 134-character layout. Any other value, including an empty string, falls to the
        ''' 118-character branch.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_MEMBERSHIP
            Try
                'Convert an HP string to a VB .NET structure (fixed length fields)
                Dim lobjMyStructInstance As New D_EMP_MEMBERSHIP(Nothing)
                ' For example, " qdbi " becomes "QDBI" here and takes the QDBI branch.
                Dim lstrDataFormatString As String = Trim(UCase(DataFormatString))
                If lstrDataFormatString = "QDBI" Then
                    'Deflate Statement
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The QDBI field is three characters and goes through DeflateString. The other
                    ' branch reads a two-character field with HPStrToVBStr.
                    lobjMyStructInstance.PpemDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.PpemDiSsn), 2, "0", True)
                    ' CInt narrows the helper's result. A value above Integer.MaxValue
                    ' (2,147,483,647) raises OverflowException, which the Catch below turns into
                    ' an ApplicationException.
                    lobjMyStructInstance.PpemSsn = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpemSsn), 0))
                    lobjMyStructInstance.PpemDiNo = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.PpemDiSsn), 2, "0", True)
                    lobjMyStructInstance.PpemDiList = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.PpemDiSsn), 2, "0", True)
                    lobjMyStructInstance.PpemList = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpemList))
                    ' QDBI dates are eight-character fields decoded by HPUnsignedNumToVBDate. The
                    ' other layout stores dates in four characters and uses COMPToVBDate instead.
                    lobjMyStructInstance.PpemDateStart = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PpemDateStart))
                    lobjMyStructInstance.PpemDateEnd = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PpemDateEnd))
                    lobjMyStructInstance.PpemName = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpemName))
                    lobjMyStructInstance.PpemMiscFlag1 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpemMiscFlag1))
                    lobjMyStructInstance.PpemMiscFlag2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpemMiscFlag2))
                    lobjMyStructInstance.PpemMiscFlag3 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpemMiscFlag3))
                    lobjMyStructInstance.PpemMiscFlag4 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpemMiscFlag4))
                    lobjMyStructInstance.PpemMiscFlag5 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpemMiscFlag5))
                    lobjMyStructInstance.PpemMiscFlag6 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpemMiscFlag6))
                    lobjMyStructInstance.PpemMiscFlag7 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpemMiscFlag7))
                    lobjMyStructInstance.PpemMiscFlag8 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpemMiscFlag8))
                    lobjMyStructInstance.PpemMiscFlag9 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpemMiscFlag9))
                    lobjMyStructInstance.PpemMiscFlag10 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpemMiscFlag10))
                    lobjMyStructInstance.PpemRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpemRfu))
                    lobjMyStructInstance.PpemAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PpemAuditId))
                    lobjMyStructInstance.PpemAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PpemAuditDate))
                    ' The eight-character QDBI time field is read as an unsigned number, whereas
                    ' the other layout reads a four-character field with COMPToVar.
                    lobjMyStructInstance.PpemAuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PpemAuditTime), 0))
                Else
                    ' This is the default branch for every format string other than "QDBI". It
                    ' parses the 118-character layout, whose Ssn0, DiNo and DiList fields each
                    ' have their own characters.
                    sHPInt = sHPInt.FromString(str)
                    lobjMyStructInstance.PpemDiSsn = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpemDiSsn))
                    lobjMyStructInstance.PpemSsn0 = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpemSsn0), 0))
                    lobjMyStructInstance.PpemSsn = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PpemSsn), 0))
                    lobjMyStructInstance.PpemDiNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpemDiNo))
                    lobjMyStructInstance.PpemDiList = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpemDiList))
                    lobjMyStructInstance.PpemList = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpemList))
                    ' These four-character date fields use COMPToVBDate, matching the audit date
                    ' below.
                    lobjMyStructInstance.PpemDateStart = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PpemDateStart))
                    lobjMyStructInstance.PpemDateEnd = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PpemDateEnd))
                    lobjMyStructInstance.PpemName = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpemName))
                    lobjMyStructInstance.PpemMiscFlag1 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpemMiscFlag1))
                    lobjMyStructInstance.PpemMiscFlag2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpemMiscFlag2))
                    lobjMyStructInstance.PpemMiscFlag3 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpemMiscFlag3))
                    lobjMyStructInstance.PpemMiscFlag4 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpemMiscFlag4))
                    lobjMyStructInstance.PpemMiscFlag5 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpemMiscFlag5))
                    lobjMyStructInstance.PpemMiscFlag6 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpemMiscFlag6))
                    lobjMyStructInstance.PpemMiscFlag7 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpemMiscFlag7))
                    lobjMyStructInstance.PpemMiscFlag8 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpemMiscFlag8))
                    lobjMyStructInstance.PpemMiscFlag9 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpemMiscFlag9))
                    lobjMyStructInstance.PpemMiscFlag10 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpemMiscFlag10))
                    lobjMyStructInstance.PpemRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpemRfu))
                    lobjMyStructInstance.PpemAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PpemAuditId))
                    lobjMyStructInstance.PpemAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.PpemAuditDate))
                    ' The four-character time field is decoded with COMPToVar, then narrowed by
                    ' CInt.
                    lobjMyStructInstance.PpemAuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.PpemAuditTime), 0))
                End If
                Return lobjMyStructInstance
            Catch ex As Exception
                ' Shows a modal message box before rethrowing, so a failed parse waits for the box
                ' to be dismissed. The ApplicationException carries the original message and stack
                ' trace only as text, with no InnerException attached.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Produces the text from this instance through AsString, using the same format string.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements _
            LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements _
            LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' FromString returns a new value, so Me is not updated. The returned structure is
            ' boxed when it is cast to the interface.
            Return CType(Me.FromString(str, DataFormatString), LorroZo.TELTANORNetBase.IMasterfileRetriever)
        End Function

        ''' <summary>
        ''' With Sequential layout and the Ansi charset, each Char in a ByValArray marshals as one
        ''' byte with no padding. Marshal.SizeOf is therefore the sum of the SizeConst values, 118.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Structure HPStruct
            ''' <summary>
            ''' Characters 0-1 of the record. Each following field starts where the previous one
            ''' ends.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PpemDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemSsn0() As Char
            ''' <summary>
            ''' Characters 3-11, after the one-character field at position 2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend PpemSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PpemDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PpemDiList() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PpemList() As Char
            ''' <summary>
            ''' Characters 22-25, with the end date following at 26-29.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PpemDateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PpemDateEnd() As Char
            ''' <summary>
            ''' Characters 30-59.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend PpemName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag10() As Char
            ''' <summary>
            ''' Characters 70-105, after the ten one-character flags at 60-69.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)>
            Friend PpemRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PpemAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PpemAuditDate() As Char
            ''' <summary>
            ''' Characters 114-117, the last field, making the total 118.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PpemAuditTime() As Char

            ''' <summary>
            ''' Reverses FromString by marshaling the fields into an unmanaged buffer, copying the
            ''' 118 bytes out and turning each byte into one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf depends only on the declared layout, not on the current
                    ' contents of the arrays.
                    Dim lintSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(0 To Marshal.SizeOf(Me) - 1) As Byte
                    Dim pstr As IntPtr = Marshal.AllocHGlobal(lintSize)
                    Try
                        Marshal.StructureToPtr(Me, pstr, True)
                        Marshal.Copy(pstr, byteArray, 0, lintSize)
                    Finally
                        ' Runs in Finally so the unmanaged buffer is released even if the
                        ' marshaling or the copy throws.
                        Marshal.FreeHGlobal(pstr)
                    End Try
                    ' The result has one character per byte, so it is 118 characters long here.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct filled from str and leaves the value it is called on
            ''' unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim lintSize As Integer = Marshal.SizeOf(Me)
                    ' A shorter string is first padded with spaces to the layout size, 118
                    ' characters here, because PtrToStructure reads Marshal.SizeOf bytes from
                    ' the ANSI copy whatever the string's length. Characters outside the ANSI
                    ' code page do not survive the copy unchanged.
                    Dim pstr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lintSize)))
                    ' PtrToStructure fills the fields in declaration order from the ANSI bytes.
                    ' For example, bytes 0-1 become PpemDiSsn, byte 2 becomes PpemSsn0 and bytes
                    ' 3-11 become PpemSsn.
                    Dim lHPOut As HPStruct = CType(Marshal.PtrToStructure(pstr, Me.GetType), HPStruct)
                    ' PtrToStructure has already copied the bytes into new managed arrays, so the
                    ' buffer can be released before returning.
                    Marshal.FreeHGlobal(pstr)
                    Return lHPOut
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to a character with Chr. Bytes 0-127 map directly to ASCII, while
            ''' higher values go through the current code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim lintSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A null array yields a string of spaces as long as the layout, 118
                        ' characters for this structure.
                        Return New String(CChar(Space(1)), lintSize)
                    End If
                    Dim sb As New System.Text.StringBuilder()
                    For Each value As Byte In byteArray
                        sb.Append(Chr(value))
                    Next value
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character. A 118-character string
            ''' therefore gives 236 bytes, unlike the one-byte-per-character ANSI layout used by
            ''' FromString and AsString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    ' GetBytes throws ArgumentNullException for a null string, and the Catch wraps
                    ' it in an ApplicationException.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' This is the QDBI layout, at one byte per character and 134 characters in all. Compared
        ''' with the other layout, it has no Ssn0, DiNo or DiList fields, a three-character first
        ''' field, and eight-character dates and audit fields.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Structure QDBIStruct
            ''' <summary>
            ''' Characters 0-2, followed by PpemSsn at 3-11 and PpemList at 12-17.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend PpemDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend PpemSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PpemList() As Char
            ''' <summary>
            ''' Characters 18-25, with the end date at 26-33.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PpemDateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PpemDateEnd() As Char
            ''' <summary>
            ''' Characters 34-63, with the ten flags at 64-73.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend PpemName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PpemMiscFlag10() As Char
            ''' <summary>
            ''' Characters 74-109.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)>
            Friend PpemRfu() As Char
            ''' <summary>
            ''' Characters 110-117, followed by the audit date at 118-125 and the audit time at
            ''' 126-133.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PpemAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PpemAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend PpemAuditTime() As Char

            ''' <summary>
            ''' Uses the same steps as HPStruct.AsString but yields 134 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim lintSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(0 To Marshal.SizeOf(Me) - 1) As Byte
                    Dim pstr As IntPtr = Marshal.AllocHGlobal(lintSize)
                    Try
                        Marshal.StructureToPtr(Me, pstr, True)
                        Marshal.Copy(pstr, byteArray, 0, lintSize)
                    Finally
                        Marshal.FreeHGlobal(pstr)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new QDBIStruct and leaves the value it is called on unchanged. The padded
            ''' string is read field by field at the offsets noted above.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim lintSize As Integer = Marshal.SizeOf(Me)
                    ' A shorter string is first padded with spaces to 134 characters, for the
                    ' same reason as in HPStruct.FromString.
                    Dim pstr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lintSize)))
                    Dim lHPOut As QDBIStruct = CType(Marshal.PtrToStructure(pstr, Me.GetType), QDBIStruct)
                    ' The bytes have already been copied into managed arrays, so the buffer can be
                    ' released here.
                    Marshal.FreeHGlobal(pstr)
                    Return lHPOut
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses the same per-byte Chr mapping as the HP version. A null array gives 134 spaces,
            ''' because the size is taken from this layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim lintSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), lintSize)
                    End If
                    Dim sb As New System.Text.StringBuilder()
                    For Each value As Byte In byteArray
                        sb.Append(Chr(value))
                    Next value
                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UTF-16 encoding gives two bytes per character, so 134 characters become 268 bytes
            ''' rather than the layout's 134.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_MEMBERSHIP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure D_EMP_NAME_HIST : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        '--------------------------------------------------------
        '	Class: D_EMP_NAME_HIST
        '	Desc:	Name History File
        '---------------------------------------------------------

        Public Tag As Object
        ''' <summary>
        ''' Only the Sub New(String) constructor creates this dictionary. A default-initialized
        ''' value leaves it Nothing, so entries can be added only after construction through New.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Holds the decoded name-history values.
        ''' </summary>
        Public DiSsn As String
        Public Ssn0 As Integer
        Public Ssn As Integer
        Public DiNo As String
        Public LastName As String
        Public FirstName As String
        Public MidInit As String
        Public Soundex As String
        Public DateLastUsed As Date
        Public NameType As String
        Public Source As String
        Public Comment As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer

        ''' <summary>
        ''' Shared per-format scratch layouts for this structure, created once and shared by every
        ''' instance and thread.
        ''' </summary>
        Private Shared sHPInt As New HPStruct

        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless Sub New, so initialization
        ''' happens in this one-argument constructor. The argument is never read. A value declared
        ''' without New keeps Tag and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub
    End Structure
End Class
