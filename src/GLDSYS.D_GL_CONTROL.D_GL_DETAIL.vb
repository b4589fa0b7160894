' Turns a general-ledger detail record held in .NET fields into a fixed-width text record in one
' of two layouts, chosen by a format string: "QDBI" after trimming and uppercasing, or HP for any
' other value. The public AsString copies each field into a Shared layout structure, padding and
' converting it with helper functions, and then calls that structure's own AsString. The QDBI
' structure's AsString, shown here, marshals itself into unmanaged memory and reads the bytes back
' as one character per byte. FromString runs that marshaling the other way. Every method that
' fails shows a message box and then throws an ApplicationException that carries the original
' message and stack trace.
Option Strict Off
Imports System
Imports System.Data
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Collections.Generic
#Disable Warning BC42105, BC42106, BC42353, BC42355
Partial Public Class GLDSYS


    Partial Public Structure D_GL_CONTROL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width QDBI record layout. Fields are marshaled in declaration order, so this order
        ''' is the byte order of the record. Each SizeConst fixes a field's width, and the widths
        ''' add up to 144 characters.
        ''' </summary>
        Private Structure QDBIStruct

            ''' <summary>
            ''' Each array is filled by D_GL_DETAIL.AsString through a helper that is given the
            ''' width declared here. Examples are 3 for RefDist and 50 for Acctclass.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TransSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ArFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MiscFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Builds the record text by marshaling the structure into a block of exactly
            ''' Marshal.SizeOf bytes, copying those bytes into a managed array and converting them
            ''' one byte per character. The resulting string length therefore equals the marshaled
            ''' size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim mySize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pstr As IntPtr
                    pstr = Marshal.AllocHGlobal(mySize)
                    Try
                        ' The copy must run before the block is freed in Finally. Finally releases
                        ' the block even when StructureToPtr or Copy throws.
                        Marshal.StructureToPtr(Me, pstr, True)
                        Marshal.Copy(pstr, byteArray, 0, mySize)
                    Finally
                        Marshal.FreeHGlobal(pstr)
                    End Try
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' A failure inside ByteArrayToString has already shown its own message box. It
                    ' reaches this handler as an ApplicationException and is reported and wrapped
                    ' again.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_GL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_GL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Expects str in the AsString layout, with one ANSI byte per character. A str shorter
            ''' than a full record is first padded with spaces.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim mySize As Integer = Marshal.SizeOf(Me)
                    Dim pstr As IntPtr
                    ' A short string is padded with spaces to the full record width so that
                    ' PtrToStructure reads only characters of the string. For example, a
                    ' 10-character input gets 134 trailing spaces. A longer string is not cut, but
                    ' only the first mySize bytes are read.
                    pstr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mySize)))
                    ' Me.GetType yields the QDBIStruct type. Option Strict Off lets the Object
                    ' returned by PtrToStructure be assigned without a cast.
                    Dim b As QDBIStruct = Marshal.PtrToStructure(pstr, Me.GetType)
                    Marshal.FreeHGlobal(pstr)
                    Return b
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_GL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_GL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr. Chr uses the current ANSI code page for
            ''' values above 127. A Nothing array gives a string of spaces as long as the marshaled
            ''' QDBIStruct.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The size is computed before the Nothing check, but it is used only on the
                    ' Nothing path.
                    Dim i As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New [String](CChar(Space(1)), i)
                    End If

                    Dim sb As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(CInt(b)))
                    Next
                    Return sb.ToString()

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_GL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_GL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function

            ''' <summary>
            ''' Uses UTF-16 little-endian, so each character becomes two bytes. For example, "AB"
            ''' gives the four bytes 41 00 42 00, which differs from the one-byte-per-character
            ''' mapping of ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)

                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_GL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_GL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
        End Structure

    End Structure
    Partial Public Structure D_GL_DETAIL
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' A structure's default initialization leaves Tag and ExtraData as Nothing. Only the
        ''' String constructor creates them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' These fields hold the record values as .NET types. The QDBI layout writes AuditDate,
        ''' AuditId and AuditTime but not YrNo, TransCode or Filler. The HP layout writes those
        ''' three but none of the audit fields.
        ''' </summary>
        Public RefDist As String
        Public RefYear As String
        Public Code As String
        Public No As String
        Public DiNo As String
        Public YrNo As String
        Public TransCode As String
        Public Acctclass As String
        Public Amount As Double
        Public Desc As String
        Public TransSeq As Integer
        Public ArFlag As String
        Public MiscFlag As String
        Public Filler As String
        Public AuditDate As Date
        Public AuditId As String
        Public AuditTime As Integer
        ''' <summary>
        ''' Both layout buffers are Shared, so every AsString call on any instance overwrites the
        ''' same structure. Each buffer holds the fields of the most recent call for its format.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The dummy argument is ignored. It exists because a Visual Basic structure cannot declare
        ''' a parameterless Sub New, and a parameter is needed to run this initialization.
        ''' </summary>
        Public Sub New(ByVal dummy As String)

            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)

        End Sub
        ''' <summary>
        ''' Returns the marshaled byte count of the chosen layout. For QDBI this is the length of
        ''' the string that the layout's AsString produces, since that method writes one character
        ''' per marshaled byte.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The comparison trims and uppercases, as AsString does, so " qdbi " sizes the QDBI
            ' layout here as it builds a QDBI record there. Any other value,
            ' including Nothing, selects HP.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(Of HPStruct)(sHPInt)

                Catch ex As Exception

                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End If


        End Function
        ''' <summary>
        ''' Chooses the layout with the same trimmed, uppercased test as GetSize. It fills the
        ''' Shared buffer field by field and returns that buffer's string form.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim myS As String = Trim(UCase(DataFormatString))
            If myS = "QDBI" Then
                Try

                    With sQDBIInt
                        ' Each string field that is Nothing is replaced by spaces of the field
                        ' width before conversion. PadRight only lengthens a value and never
                        ' shortens a longer one. Whatever width limit applies is left to the
                        ' helper function.
                        If RefDist IsNot Nothing Then
                            .RefDist = (InflateString(RefDist.PadRight(3), 3, "0", False))
                        Else
                            .RefDist = InflateString(Space(3), 3, "0", False)
                        End If
                        If RefYear IsNot Nothing Then
                            .RefYear = VBStrToQDBIYear(RefYear.PadRight(4), "XXXX")
                        Else
                            .RefYear = VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If Code IsNot Nothing Then
                            ' PadRight(1) changes only an empty Code, turning it into one space.
                            ' The two-character QDBI width is applied by VBStrToHPStr.
                            .Code = VBStrToHPStr(Code.PadRight(1), 2)
                        Else
                            .Code = VBStrToHPStr(Space(1), 2)
                        End If
                        If No IsNot Nothing Then
                            .No = VBStrToHPStr(No.PadRight(6), 6)
                        Else
                            .No = VBStrToHPStr(Space(6), 6)
                        End If
                        If DiNo IsNot Nothing Then
                            .DiNo = (InflateString(DiNo.PadRight(3), 3, "0", False))
                        Else
                            .DiNo = InflateString(Space(3), 3, "0", False)
                        End If
                        If Acctclass IsNot Nothing Then
                            .Acctclass = VBStrToHPStr(Acctclass.PadRight(50), 50)
                        Else
                            .Acctclass = VBStrToHPStr(Space(50), 50)
                        End If
                        ' Amount, TransSeq, AuditDate and AuditTime are value types that can never
                        ' be Nothing, so they skip the Nothing check. An unset AuditDate is passed
                        ' as the default Date value.
                        .Amount = VarToQDBISignedNum(Amount, 13, 2)
                        If Desc IsNot Nothing Then
                            .Desc = VBStrToHPStr(Desc.PadRight(30), 30)
                        Else
                            .Desc = VBStrToHPStr(Space(30), 30)
                        End If
                        .TransSeq = VarToHPUnsignedNum(TransSeq, 4, 0)
                        If ArFlag IsNot Nothing Then
                            .ArFlag = VBStrToHPStr(ArFlag.PadRight(1), 1)
                        Else
                            .ArFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlag IsNot Nothing Then
                            .MiscFlag = VBStrToHPStr(MiscFlag.PadRight(1), 1)
                        Else
                            .MiscFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        If AuditId IsNot Nothing Then
                            .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)

                    End With
                    ' The returned text comes from the Shared buffer just filled. A later AsString
                    ' call changes the buffer but not this string.
                    Return sQDBIInt.AsString

                Catch ex As Exception

                    ' Any exception from the helpers is reported here and rethrown as an
                    ' ApplicationException. The original exception is kept only as text in the
                    ' message, not as InnerException.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            Else
                Try

                    ' The HP layout uses narrower or wider widths than QDBI for several fields.
                    ' RefDist and RefYear are 2 instead of 3 and 4, DiNo is 2 instead of 3, and
                    ' Acctclass is 40 instead of 50.
                    With sHPInt
                        If RefDist IsNot Nothing Then
                            .RefDist = VBStrToHPStr(RefDist.PadRight(2), 2)
                        Else
                            .RefDist = VBStrToHPStr(Space(2), 2)
                        End If
                        If RefYear IsNot Nothing Then
                            .RefYear = VBStrToHPStr(RefYear.PadRight(2), 2)
                        Else
                            .RefYear = VBStrToHPStr(Space(2), 2)
                        End If
                        If Code IsNot Nothing Then
                            .Code = VBStrToHPStr(Code.PadRight(2), 2)
                        Else
                            .Code = VBStrToHPStr(Space(2), 2)
                        End If
                        If No IsNot Nothing Then
                            .No = VBStrToHPStr(No.PadRight(6), 6)
                        Else
                            .No = VBStrToHPStr(Space(6), 6)
                        End If
                        If DiNo IsNot Nothing Then
                            .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If YrNo IsNot Nothing Then
                            .YrNo = VBStrToHPStr(YrNo.PadRight(2), 2)
                        Else
                            .YrNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If TransCode IsNot Nothing Then
                            .TransCode = VBStrToHPStr(TransCode.PadRight(2), 2)
                        Else
                            .TransCode = VBStrToHPStr(Space(2), 2)
                        End If
                        If Acctclass IsNot Nothing Then
                            .Acctclass = VBStrToHPStr(Acctclass.PadRight(40), 40)
                        Else
                            .Acctclass = VBStrToHPStr(Space(40), 40)
                        End If
                        ' Amount keeps the same 13 and 2 arguments as the QDBI branch but goes
                        ' through a different converter. The two layouts therefore encode the
                        ' value differently.
                        .Amount = VarToCOMP3(Amount, 13, 2)
                        If Desc IsNot Nothing Then
                            .Desc = VBStrToHPStr(Desc.PadRight(30), 30)
                        Else
                            .Desc = VBStrToHPStr(Space(30), 30)
                        End If
                        .TransSeq = VarToCOMP(TransSeq, 4, 0)
                        If ArFlag IsNot Nothing Then
                            .ArFlag = VBStrToHPStr(ArFlag.PadRight(1), 1)
                        Else
                            .ArFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        If MiscFlag IsNot Nothing Then
                            .MiscFlag = VBStrToHPStr(MiscFlag.PadRight(1), 1)
                        Else
                            .MiscFlag = VBStrToHPStr(Space(1), 1)
                        End If
                        ' Filler is written only in this layout, padded to 30 characters. A Filler
                        ' that is Nothing becomes 30 spaces.
                        If Filler IsNot Nothing Then
                            .Filler = VBStrToHPStr(Filler.PadRight(30), 30)
                        Else
                            .Filler = VBStrToHPStr(Space(30), 30)
                        End If

                    End With
                    ' The HP buffer converts itself to text. Like the QDBI branch, the returned
                    ' string reflects the values copied in by this call.
                    Return sHPInt.AsString

                Catch ex As Exception

                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_GL_DETAIL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End If
        End Function
    End Structure

End Class
