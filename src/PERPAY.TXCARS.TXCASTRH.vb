' Converts TXCARS records between their in-memory fields and fixed-width character records in one
' of two layouts, chosen by a format string: "QDBI" selects QDBIStruct and every other value
' selects HPStruct. On the way out, the public AsString converts each field with a QSSHPNET helper
' into a shared buffer structure, which marshals itself to unmanaged memory and reads the bytes
' back as one character each. On the way in, FromString copies the text to unmanaged memory as
' ANSI, lets PtrToStructure lay it over that buffer structure, and converts each field into a new
' TXCARS. The buffers are Shared, so each conversion overwrites what the previous one left.
' TXCASTRH declares its record fields and a constructor that allocates its rate arrays.
Option Strict Off
Option Explicit On

Imports System
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    Partial Public Structure TXCARS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' HP record layout, with fields in declaration order, each a fixed run of SizeConst
        ''' characters. The widths add up to 58, the record width when each character marshals to
        ''' one byte. For example, the comment takes characters 13 through 42, after three
        ''' 4-character fields.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcarsEffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcarsAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcarsAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxcarsComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcarsPersPayroll() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcarsPersReporting() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcarsStrsPayroll() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcarsStrsReporting() As Char

            ''' <summary>
            ''' Serializes this buffer by copying it into newly allocated unmanaged memory, reading
            ''' those bytes back into a managed array and turning each byte into one character. The
            ''' result is therefore as long as Marshal.SizeOf of the structure.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    ' Size and the array length come from the same Marshal.SizeOf value, so Copy
                    ' fills the array exactly. The Finally frees the block even when
                    ' StructureToPtr or Copy throws.
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim Arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim Ptr As IntPtr = Marshal.AllocHGlobal(Size)
                    Try
                        Marshal.StructureToPtr(Me, Ptr, True)
                        Marshal.Copy(Ptr, Arr, 0, Size)
                    Finally
                        Marshal.FreeHGlobal(Ptr)
                    End Try
                    Return ByteArrayToString(Arr)
                Catch ex As Exception
                    ' Every handler here follows the same pattern. It shows a message box with the
                    ' error text and stack trace, then throws an ApplicationException carrying
                    ' that same text. The caught exception is folded into the message rather than
                    ' kept as InnerException, and the box blocks until the user dismisses it.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try

            End Function

            ''' <summary>
            ''' Builds a new HPStruct from a record string without changing Me, whose size and type
            ''' are all that is used. Longer input is not cut, but only the first Size bytes reach
            ''' the fields. Shorter input such as "ABC" becomes "ABC" followed by spaces up to Size.
            ''' </summary>
            Friend Function FromString(ByVal [str] As String) As HPStruct

                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    ' The string is copied as ANSI, one byte per character, and PtrToStructure
                    ' then reads the whole record length from it, so a shorter input is first
                    ' padded with spaces to the length of the record.
                    Dim Ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    Dim Temp As Object = Marshal.PtrToStructure(Ptr, Me.GetType)
                    Dim retval As HPStruct
                    ' A Nothing input is passed on without padding. When PtrToStructure then
                    ' yields Nothing, a default structure with unset arrays is returned instead.
                    If Temp Is Nothing Then
                        retval = New HPStruct
                    Else
                        retval = DirectCast(Temp, HPStruct)
                    End If
                    Marshal.FreeHGlobal(Ptr)
                    Return retval
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try

            End Function

            ''' <summary>
            ''' Maps each byte through Chr to the character with that code, so the string has as
            ''' many characters as the array has bytes. A Nothing array instead yields a string of
            ''' spaces as long as the HP record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' Size is computed on every call but only used for the Nothing case below.
                    Dim Size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), Size)
                    End If
                    Dim builder As StringBuilder = New StringBuilder()
                    For Each b As Byte In byteArray
                        builder.Append(Chr(b))
                    Next b
                    Return builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Returns the UTF-16 encoding of the string, two bytes per character. This differs
            ''' from the one-byte-per-character mapping that ByteArrayToString applies.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As UnicodeEncoding = New UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI record layout, in the same field order as HPStruct. Every field except the
        ''' 30-character comment is 8 characters wide, so the widths add up to 86. The comment here
        ''' runs from character 25 through 54.
        ''' </summary>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxcarsEffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxcarsAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxcarsAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxcarsComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxcarsPersPayroll() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxcarsPersReporting() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxcarsStrsPayroll() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxcarsStrsReporting() As Char

            ''' <summary>
            ''' Same serialization as HPStruct.AsString, producing a string as long as this wider
            ''' record.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim Arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim Ptr As IntPtr = Marshal.AllocHGlobal(Size)
                    Try
                        Marshal.StructureToPtr(Me, Ptr, True)
                        Marshal.Copy(Ptr, Arr, 0, Size)
                    Finally
                        Marshal.FreeHGlobal(Ptr)
                    End Try
                    Return ByteArrayToString(Arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try

            End Function

            ''' <summary>
            ''' Same parsing as HPStruct.FromString, including space padding of shorter input to
            ''' Marshal.SizeOf of this structure and the default result when PtrToStructure yields
            ''' Nothing.
            ''' </summary>
            Friend Function FromString(ByVal [str] As String) As QDBIStruct

                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim Ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    Dim Temp As Object = Marshal.PtrToStructure(Ptr, Me.GetType)
                    Dim retval As QDBIStruct
                    If Temp Is Nothing Then
                        retval = New QDBIStruct
                    Else
                        retval = DirectCast(Temp, QDBIStruct)
                    End If
                    Marshal.FreeHGlobal(Ptr)
                    Return retval
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try

            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' Size here is the QDBI width, so a Nothing array becomes spaces as long as
                    ' the QDBI record.
                    Dim Size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), Size)
                    End If
                    Dim builder As StringBuilder = New StringBuilder()
                    For Each b As Byte In byteArray
                        builder.Append(Chr(b))
                    Next b
                    Return builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As UnicodeEncoding = New UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Returns the record width in bytes for the chosen layout. This is also the length of the
        ''' string that AsString produces for that layout, since each byte becomes one character.
        ''' Any text other than QDBI, including Nothing, gets the HP width.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' Like AsString and FromString, this test trims and uppercases first, so "qdbi" or
            ' " QDBI" returns the QDBI size here as well.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End If

        End Function

        ''' <summary>
        ''' Writes this record's fields into the shared buffer for the chosen layout, then
        ''' serializes that buffer. Because the buffer is shared, its old contents are replaced
        ''' field by field. Both branches assign all eight fields before serializing, so nothing
        ''' from an earlier call leaks into the result.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' QDBI branch: dates go through the unsigned-number helpers into 8-character
                    ' fields, the four numeric fields take the same route, and the two strings are
                    ' padded to 8 and 30.
                    With sQDBIInt
                        .TxcarsEffDate = QSSHPNET.VBDateToHPUnsignedNum(Me.TxcarsEffDate)
                        .TxcarsAuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.TxcarsAuditDate)
                        ' A Nothing string becomes all spaces. A shorter one is padded on the
                        ' right first, so AuditId "AB" is passed as "AB" plus six spaces. PadRight
                        ' never shortens, so longer text reaches VBStrToHPStr at full length
                        ' together with the width.
                        If Not Me.TxcarsAuditId Is Nothing Then .TxcarsAuditId = QSSHPNET.VBStrToHPStr(Me.TxcarsAuditId.PadRight(8), 8) Else .TxcarsAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If Not Me.TxcarsComment Is Nothing Then .TxcarsComment = QSSHPNET.VBStrToHPStr(Me.TxcarsComment.PadRight(30), 30) Else .TxcarsComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        .TxcarsPersPayroll = QSSHPNET.VarToHPUnsignedNum(Me.TxcarsPersPayroll, 8, 0)
                        .TxcarsPersReporting = QSSHPNET.VarToHPUnsignedNum(Me.TxcarsPersReporting, 8, 0)
                        .TxcarsStrsPayroll = QSSHPNET.VarToHPUnsignedNum(Me.TxcarsStrsPayroll, 8, 0)
                        .TxcarsStrsReporting = QSSHPNET.VarToHPUnsignedNum(Me.TxcarsStrsReporting, 8, 0)
                        Return sQDBIInt.AsString()
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' HP branch: dates and numbers go through the COMP helpers into 4-character
                    ' fields. AuditId is padded to 4 instead of 8, so "AB" becomes "AB" plus two
                    ' spaces, while the comment keeps the same 30-character handling.
                    With sHPInt
                        .TxcarsEffDate = QSSHPNET.VBDateToCOMP(Me.TxcarsEffDate)
                        .TxcarsAuditDate = QSSHPNET.VBDateToCOMP(Me.TxcarsAuditDate)
                        If Not Me.TxcarsAuditId Is Nothing Then .TxcarsAuditId = QSSHPNET.VBStrToHPStr(Me.TxcarsAuditId.PadRight(4), 4) Else .TxcarsAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        If Not Me.TxcarsComment Is Nothing Then .TxcarsComment = QSSHPNET.VBStrToHPStr(Me.TxcarsComment.PadRight(30), 30) Else .TxcarsComment = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        .TxcarsPersPayroll = QSSHPNET.VarToCOMP(Me.TxcarsPersPayroll, 8, 0)
                        .TxcarsPersReporting = QSSHPNET.VarToCOMP(Me.TxcarsPersReporting, 8, 0)
                        .TxcarsStrsPayroll = QSSHPNET.VarToCOMP(Me.TxcarsStrsPayroll, 8, 0)
                        .TxcarsStrsReporting = QSSHPNET.VarToCOMP(Me.TxcarsStrsReporting, 8, 0)
                        Return sHPInt.AsString()
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End If

        End Function

        ''' <summary>
        ''' Parses str in the chosen layout into a new TXCARS and returns it. Me is not modified,
        ''' but the shared buffer is left holding the parsed record. A failure inside the buffer's
        ''' own FromString has already shown one message box; the Catch here shows a second and
        ''' wraps that message again.
        ''' </summary>
        Public Function FromString(ByVal [str] As String, ByVal DataFormatString As String) As TXCARS

            Try
                ' Starts from a record built by the one-argument constructor, and both branches
                ' then overwrite all eight converted fields. Any other member keeps what that
                ' constructor gave it.
                Dim retVal As New TXCARS(Nothing)
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    ' Parses into the shared buffer first, then converts each raw field. Dates go
                    ' back to Date, the fixed-width strings go through HPStrToVBStr, and the
                    ' numbers use 0 as the second argument.
                    sQDBIInt = sQDBIInt.FromString([str])
                    With retVal
                        .TxcarsEffDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.TxcarsEffDate)
                        .TxcarsAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.TxcarsAuditDate)
                        .TxcarsAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.TxcarsAuditId)
                        .TxcarsComment = QSSHPNET.HPStrToVBStr(sQDBIInt.TxcarsComment)
                        .TxcarsPersPayroll = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcarsPersPayroll, 0)
                        .TxcarsPersReporting = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcarsPersReporting, 0)
                        .TxcarsStrsPayroll = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcarsStrsPayroll, 0)
                        .TxcarsStrsReporting = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxcarsStrsReporting, 0)

                    End With
                Else
                    ' The HP branch mirrors the QDBI one, reading the 4-character fields with the
                    ' COMP helpers instead.
                    sHPInt = sHPInt.FromString([str])
                    With retVal
                        .TxcarsEffDate = QSSHPNET.COMPToVBDate(sHPInt.TxcarsEffDate)
                        .TxcarsAuditDate = QSSHPNET.COMPToVBDate(sHPInt.TxcarsAuditDate)
                        .TxcarsAuditId = QSSHPNET.HPStrToVBStr(sHPInt.TxcarsAuditId)
                        .TxcarsComment = QSSHPNET.HPStrToVBStr(sHPInt.TxcarsComment)
                        .TxcarsPersPayroll = QSSHPNET.COMPToVar(sHPInt.TxcarsPersPayroll, 0)
                        .TxcarsPersReporting = QSSHPNET.COMPToVar(sHPInt.TxcarsPersReporting, 0)
                        .TxcarsStrsPayroll = QSSHPNET.COMPToVar(sHPInt.TxcarsStrsPayroll, 0)
                        .TxcarsStrsReporting = QSSHPNET.COMPToVar(sHPInt.TxcarsStrsReporting, 0)

                    End With
                End If
                Return retVal
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXCARS.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
            End Try

        End Function
        ''' <summary>
        ''' Serializes this instance: obj is not read, so the result is this record's text whatever
        ''' obj refers to.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns a new record parsed from str, boxed into the interface type. Since TXCARS is a
        ''' structure, the caller gets a copy that is independent of Me.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
    Partial Public Structure TXCASTRH
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' The constructor sets Tag and ExtraData to fresh objects. A TXCASTRH made without it, for
        ''' example by default initialization, has both as Nothing and its arrays unallocated.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public TxcastrhEffDate As Date
        Public TxcastrhAuditDate As Date
        Public TxcastrhAuditId As String
        Public TxcastrhDesc As String
        Public TxcastrhRfu As String
        ''' <summary>
        ''' The constructor creates each array with upper bound 11, giving twelve elements at
        ''' indexes 0 through 11.
        ''' </summary>
        <ArraySize(11)> Public TxcastrhServBeg() As Integer
        <ArraySize(11)> Public TxcastrhServEnd() As Integer
        ''' <summary>
        ''' The rate arrays hold Object elements, so each slot is Nothing until assigned and can
        ''' take any numeric type.
        ''' </summary>
        <ArraySize(11)> Public TxcastrhEeRate() As Object
        <ArraySize(11)> Public TxcastrhErRate() As Object
        <ArraySize(11)> Public TxcastrhRwErRate() As Object
        <ArraySize(11)> Public TxcastrhEoErRate() As Object
        <ArraySize(11)> Public TxcastrhDbsEeRate() As Object
        <ArraySize(11)> Public TxcastrhDbsErRate() As Object
        <ArraySize(11)> Public TxcastrhNewEeRate() As Object
        <ArraySize(11)> Public TxcastrhNewErRate() As Object
        <ArraySize(11)> Public TxcastrhNewRwErRate() As Object
        <ArraySize(11)> Public TxcastrhNewEoErRate() As Object
        <ArraySize(11)> Public TxcastrhNewDbsEeRate() As Object
        <ArraySize(11)> Public TxcastrhNewDbsErRate() As Object
        <ArraySize(11)> Public TxcastrhRfuRate1() As Object
        <ArraySize(11)> Public TxcastrhRfuRate2() As Object
        <ArraySize(11)> Public TxcastrhRfuRate3() As Object
        <ArraySize(11)> Public TxcastrhRfuRate4() As Object


        ''' <summary>
        ''' One conversion buffer per layout, shared by every TXCASTRH instance, so each conversion
        ''' overwrites the values the previous one left.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The dummy value is never read. The constructor's work is to allocate the reference-type
        ''' members that a default-initialized structure leaves as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            'do non shared initializeations required by this class here

            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with upper bound 11 matches the ArraySize(11) attribute and yields 12 slots.
            ' The Integer arrays start filled with 0 and the Object arrays with Nothing.
            ReDim Me.TxcastrhServBeg(11)
            ReDim Me.TxcastrhServEnd(11)
            ReDim Me.TxcastrhEeRate(11)
            ReDim Me.TxcastrhErRate(11)
            ReDim Me.TxcastrhRwErRate(11)
            ReDim Me.TxcastrhEoErRate(11)
            ReDim Me.TxcastrhDbsEeRate(11)
            ReDim Me.TxcastrhDbsErRate(11)
            ReDim Me.TxcastrhNewEeRate(11)
            ReDim Me.TxcastrhNewErRate(11)
            ReDim Me.TxcastrhNewRwErRate(11)
            ReDim Me.TxcastrhNewEoErRate(11)
            ReDim Me.TxcastrhNewDbsEeRate(11)
            ReDim Me.TxcastrhNewDbsErRate(11)
            ReDim Me.TxcastrhRfuRate1(11)
            ReDim Me.TxcastrhRfuRate2(11)
            ReDim Me.TxcastrhRfuRate3(11)
            ReDim Me.TxcastrhRfuRate4(11)

        End Sub

    End Structure

End Class
