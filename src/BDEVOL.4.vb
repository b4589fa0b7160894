' Converts BDEVOL records between structure values and fixed-width character strings in one of two
' byte layouts, chosen by a format string. "QDBI" (trimmed, any case) selects the QDBI layout, and
' any other value selects the HP layout. For D_BA_HEADER, AsString encodes each field with a
' QSSHPNET routine into a shared layout structure, marshals it to unmanaged memory and turns each
' byte into one character. FromString reverses this: it copies the string into unmanaged memory as
' ANSI, reads it back as the layout structure and decodes each field. The layout fields shown are
' fixed-size character arrays, so the length of a record string equals Marshal.SizeOf of its
' layout.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Imports LorroZo.FieldNames
Imports LorroZo.OpenModes
Imports LorroZo.ProgramNames
Imports LorroZo.TELTANORNetShared.DBI.DBIFunctions
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class BDEVOL

    Partial Public Structure D_ACTUALS

        Partial Private Structure HPStruct
#Region "Fuctions"
            ''' <summary>
            ''' Turns marshalled record bytes into a string with one character per byte, so a
            ''' 117-byte buffer gives a 117-character string. A Nothing array gives spaces as long
            ''' as the HP layout held in sHPInt. That size is measured before the Nothing check, so
            ''' a layout that Marshal.SizeOf rejects fails even when a real array is passed.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim returnValue As String
                Dim stringSize As Integer
                Try
                    stringSize = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is a one-character string; with Option Strict Off it converts
                        ' to its first character, so the result is stringSize spaces.
                        returnValue = New String(Space(1), stringSize)
                        Return returnValue
                    End If
                    Dim sb As StringBuilder = New StringBuilder()
                    For Each b As Byte In byteArray
                        ' For byte values below 128, Chr gives the matching ASCII character.
                        sb.Append(Chr(CInt(b)))
                    Next b
                    returnValue = sb.ToString()
                Catch ex As Exception
                    ' MsgBox blocks until the user closes it. The ApplicationException that
                    ' follows carries only the text of the original error, not the exception
                    ' itself as InnerException.
                    MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_ACTUALS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_ACTUALS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
                Return returnValue
            End Function

            ''' <summary>
            ''' Encodes str as UTF-16 little-endian with no byte-order mark, two bytes per
            ''' character, so "AB" gives four bytes. This is not the one-byte-per-character form
            ''' that ByteArrayToString and FromString use. A Nothing str makes GetBytes throw, which
            ''' ends in the message box and ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim returnValue() As Byte
                Try
                    Dim encoding As UnicodeEncoding = New UnicodeEncoding()
                    returnValue = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_ACTUALS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_ACTUALS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
                Return returnValue
            End Function
#End Region
        End Structure

        ''' <summary>
        ''' QDBI layout for D_ACTUALS. Under the structure's default ANSI marshalling, each Char in
        ''' a ByValArray takes one byte. The fields declared here therefore span
        ''' 3+4+2+50+1+1+16+8+8+8+8+8 = 117 bytes, in declaration order.
        ''' </summary>
        Private Structure QDBIStruct
#Region "Fields"
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend YrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Model As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend Acctclass As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Status1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Status2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
            Friend Amount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Fte As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend SourceId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime As Char()
#End Region

#Region "Fuctions"
            ''' <summary>
            ''' Serialises this record in four steps: it allocates SizeOf bytes of unmanaged memory,
            ''' marshals the structure into it, copies the bytes into a managed array and converts
            ''' them to one character per byte. The Finally frees the buffer even if marshalling
            ''' throws. A returned string is as long as Marshal.SizeOf(Me).
            ''' </summary>
            Friend Function AsString() As String
                Dim returnValue As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim tmpArr(0 To Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, tmpArr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    returnValue = ByteArrayToString(tmpArr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_ACTUALS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_ACTUALS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
                Return returnValue
            End Function

            ''' <summary>
            ''' Parses a record string into a new QDBIStruct and leaves Me unchanged. Me supplies
            ''' only the size and the runtime type, so callers assign the result back. A string
            ''' shorter than the record is padded with spaces. A longer one is copied whole, but
            ''' PtrToStructure reads only the first size bytes, so the extra characters are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim returnValue As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The buffer holds the characters of str, padded with spaces to the record
                    ' length, plus a terminator, in the system ANSI code page, and PtrToStructure
                    ' reads a full record.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, Nothing, str.PadRight(size)))

                    ' PtrToStructure fills the fields in the same order AsString wrote them, so
                    ' each field's position depends only on declaration order and the SizeConst
                    ' values.
                    Dim tmp As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    returnValue = tmp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_ACTUALS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_ACTUALS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
                Return returnValue
            End Function

            ''' <summary>
            ''' Performs the same conversion as HPStruct.ByteArrayToString, except that a Nothing
            ''' array yields spaces as long as the QDBI layout held in sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim returnValue As String
                Dim stringSize As Integer = 0
                Try
                    stringSize = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        returnValue = New String(Space(1), stringSize)
                        Return returnValue
                    End If
                    Dim sb As StringBuilder = New StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(CInt(b)))
                    Next b
                    returnValue = sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_ACTUALS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_ACTUALS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
                Return returnValue
            End Function

            ''' <summary>
            ''' Behaves the same as HPStruct.StringToByteArray: it returns UTF-16 bytes, two per
            ''' character, and throws on Nothing.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim returnValue() As Byte
                Try
                    Dim encoding As UnicodeEncoding = New UnicodeEncoding()
                    returnValue = encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_ACTUALS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_ACTUALS.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
                Return returnValue
            End Function
#End Region
        End Structure
    End Structure

    Partial Public Structure D_BA_HEADER
        Implements IMasterfileRetriever

#Region "Fields"
        Public Tag As Object
        ''' <summary>
        ''' Holds values outside the record layout. Neither AsString nor FromString reads or writes
        ''' it. A D_BA_HEADER created without the constructor has it as Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Not set by the conversion code here; headers returned by FromString start with it False.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' Key parts. AsString passes width arguments of 3, 4, 2 and 6 in the QDBI layout, and 2,
        ''' 2, 2 and 6 in the HP layout.
        ''' </summary>
        Public DiNo As Integer
        Public YrNo As Integer
        Public Model As Integer
        Public No As Integer
        ''' <summary>
        ''' Second set of key parts, stored only by the HP layout. QDBI AsString leaves them out,
        ''' and QDBI FromString derives them from the DiNo, YrNo and Model characters.
        ''' </summary>
        Public DiNo2 As Integer
        Public YrNo2 As Integer
        Public Model2 As Integer
        Public DateEnt As Date
        Public Desc As String
        Public AuditId As String
        Public AuditDate As Date
        ''' <summary>
        ''' Held as an Integer. The HP layout encodes it with VarToCOMP and the QDBI layout with
        ''' VarToHPUnsignedNum, both with width 8.
        ''' </summary>
        Public AuditTime As Integer
        ''' <summary>
        ''' Only the HP layout carries this 60-character field, so a QDBI FromString result leaves
        ''' it Nothing.
        ''' </summary>
        Public Rfu As String

        ''' <summary>
        ''' Scratch layout records shared by every D_BA_HEADER value. AsString writes fields into
        ''' one of them before marshalling it, and FromString replaces it with the parsed record, so
        ''' each holds the last record converted in its layout. GetSize measures them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
#End Region

        ''' <summary>
        ''' dummy is never read. The constructor creates Tag and ExtraData, which a default
        ''' D_BA_HEADER leaves as Nothing. FromString calls it with Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

#Region "Fuctions"
        ''' <summary>
        ''' Returns the record length for a format. AsString produces one character per marshalled
        ''' byte, so this equals the length of the string AsString returns for the same format; the
        ''' HP fields declared below account for 124 characters.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim returnValue As Integer
            ' The format is trimmed and upper-cased first, as AsString and FromString do, so
            ' a value such as "qdbi" gets the QDBI size here as well as the QDBI layout
            ' there. Any value other than "QDBI" selects the HP layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    returnValue = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_BA_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_BA_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    returnValue = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>BDEVOL and structure>D_BA_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>BDEVOL and structure>D_BA_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
            Return returnValue
        End Function

        ''' <summary>
        ''' Encodes this header into the chosen layout: each field is converted by a QSSHPNET
        ''' routine into the shared scratch record, which is then marshalled to a string. QDBI uses
        ''' wider DiNo and YrNo widths (3 and 4 against 2 and 2), HP-unsigned-number dates, and no
        ''' DiNo2, YrNo2, Model2 or Rfu. HP uses COMP conversions for the dates and for AuditTime.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim returnValue As String
            Dim formatString As String = Trim(UCase(DataFormatString))
            If formatString = "QDBI" Then
                Try
                    With sQDBIInt
                        .DiNo = QSSHPNET.VarToHPUnsignedNum(DiNo, 3, 0)
                        .YrNo = QSSHPNET.VarToHPUnsignedNum(YrNo, 4, 0)
                        .Model = QSSHPNET.VarToHPUnsignedNum(Model, 2, 0)
                        .No = QSSHPNET.VarToHPUnsignedNum(No, 6, 0)
                        .DateEnt = QSSHPNET.VBDateToHPUnsignedNum(DateEnt)
                        ' A Nothing Desc becomes 30 spaces. PadRight only lengthens, so a Desc
                        ' longer than 30 characters reaches VBStrToHPStr at full length, together
                        ' with the width 30.
                        If Desc IsNot Nothing Then
                            .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30)
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If AuditId IsNot Nothing Then
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                    End With
                    returnValue = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    With sHPInt
                        ' The width arguments for these seven key fields (2, 2, 2, 6, 2, 2, 2)
                        ' equal the SizeConst of the matching HPStruct fields below.
                        .DiNo = QSSHPNET.VarToHPUnsignedNum(DiNo, 2, 0)
                        .YrNo = QSSHPNET.VarToHPUnsignedNum(YrNo, 2, 0)
                        .Model = QSSHPNET.VarToHPUnsignedNum(Model, 2, 0)
                        .No = QSSHPNET.VarToHPUnsignedNum(No, 6, 0)
                        .DiNo2 = QSSHPNET.VarToHPUnsignedNum(DiNo2, 2, 0)
                        .YrNo2 = QSSHPNET.VarToHPUnsignedNum(YrNo2, 2, 0)
                        .Model2 = QSSHPNET.VarToHPUnsignedNum(Model2, 2, 0)
                        ' HP dates go through VBDateToCOMP into 4-character slots, where QDBI used
                        ' VBDateToHPUnsignedNum; FromString reads them back with COMPToVBDate.
                        .DateEnt = QSSHPNET.VBDateToCOMP(DateEnt)
                        If Desc IsNot Nothing Then
                            .Desc = QSSHPNET.VBStrToHPStr(Desc.PadRight(30), 30)
                        Else
                            .Desc = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If AuditId IsNot Nothing Then
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                        ' Rfu appears only in this branch; it is padded to 60 characters, or
                        ' replaced by 60 spaces when Nothing.
                        If Rfu IsNot Nothing Then
                            .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(60), 60)
                        Else
                            .Rfu = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                    End With
                    returnValue = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
            Return returnValue
        End Function

        ''' <summary>
        ''' Builds a new header from a record string and leaves Me unchanged. The string is parsed
        ''' into the shared scratch layout, then each field is decoded by the QSSHPNET routine that
        ''' mirrors the one AsString used. The result comes from the constructor, so it has fresh
        ''' Tag and ExtraData and IsDirty False. CInt on a decoded value that is not numeric throws,
        ''' which ends in the message box and ApplicationException.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_BA_HEADER
            Dim returnValue As D_BA_HEADER
            Try
                Dim tmp As D_BA_HEADER = New D_BA_HEADER(Nothing)
                Dim formatString As String = Trim(UCase(DataFormatString))
                If formatString = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    tmp.DiNo = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DiNo), 0))
                    tmp.YrNo = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.YrNo), 0))
                    tmp.Model = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Model), 0))
                    tmp.No = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.No), 0))
                    ' The QDBI layout has no second key fields. DiNo2, YrNo2 and Model2 are
                    ' derived from the same DiNo, YrNo and Model characters, through
                    ' DeflateString, QDBIYearToVBStr and HPStrToVBStr.
                    tmp.DiNo2 = CInt(QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True))
                    tmp.YrNo2 = CInt(QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX"))
                    tmp.Model2 = CInt(QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Model)))
                    tmp.DateEnt = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateEnt))
                    tmp.Desc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Desc))
                    tmp.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    tmp.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    tmp.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                Else
                    ' Reads the thirteen fields declared in HPStruct below, including DiNo2,
                    ' YrNo2, Model2 and Rfu, using COMP decoders for the two dates and AuditTime
                    ' to mirror AsString.
                    sHPInt = sHPInt.FromString(str)
                    tmp.DiNo = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DiNo), 0))
                    tmp.YrNo = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.YrNo), 0))
                    tmp.Model = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Model), 0))
                    tmp.No = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.No), 0))
                    tmp.DiNo2 = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DiNo2), 0))
                    tmp.YrNo2 = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.YrNo2), 0))
                    tmp.Model2 = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.Model2), 0))
                    tmp.DateEnt = QSSHPNET.COMPToVBDate(New String(sHPInt.DateEnt))
                    tmp.Desc = QSSHPNET.HPStrToVBStr(New String(sHPInt.Desc))
                    tmp.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                    tmp.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                    tmp.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                    tmp.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                End If
                returnValue = tmp
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>BDEVOL and structure>D_BA_HEADER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' The obj argument is ignored; the header serialised is this value.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed header boxed as IMasterfileRetriever; Me is not changed.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
#End Region

        Partial Private Structure HPStruct
#Region "Fields"
            ''' <summary>
            ''' HP layout for D_BA_HEADER. Under ANSI marshalling each Char is one byte, so these
            ''' fields occupy 124 bytes in this order. AsString, FromString and GetSize all depend
            ''' on this order and these SizeConst values.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend YrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Model As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend No As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend YrNo2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Model2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateEnt As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend [Desc] As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)>
            Friend Rfu As Char()
#End Region
        End Structure
    End Structure

End Class
