' Converts odometer and system-id master-file records between public .NET fields and fixed-width
' text records in one of two layouts, chosen by a format name. "QDBI" selects the wider layout and
' any other name selects the narrower HP one. Each record structure keeps one shared, private
' instance of each layout. M_ODOMETER's AsString fills the chosen instance field by field,
' marshals it to unmanaged memory and reads it back as a string of one character per byte, while
' its FromString marshals a padded string into that instance and converts the fields back. GetSize
' reports a layout's marshaled width, and each caught failure is shown in a message box and then
' rethrown as an ApplicationException carrying the original message and stack trace.
Option Strict On
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class SYSCTL

    Partial Public Structure M_MASTERFILES
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Encodes the string as UTF-16 through UnicodeEncoding, so each character yields two
            ''' bytes. A failure is shown in a message box and rethrown as an ApplicationException
            ''' whose text holds the original message and stack trace.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()

                ' Convert the string into a byte array.
                Try
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Turns each byte into one character with Chr, so an n-byte array gives an n-character
            ''' string. If the array is Nothing, the result is instead a run of spaces as long as
            ''' the marshaled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    ' Set before the null check so that a Nothing array returns this blank string
                    ' rather than Nothing.
                    ByteArrayToString = "".PadLeft(size)
                    If byteArray Is Nothing Then Exit Function
                    Dim sb As New System.Text.StringBuilder()

                    For Each b As Byte In byteArray
                        ' Chr maps bytes above 127 through the current ANSI code page, matching
                        ' the one-byte-per-character ANSI copy that the layout FromString methods
                        ' read from.
                        sb.Append(Chr(b))
                    Next

                    ByteArrayToString = sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>M_MASTERFILES.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    ''' <summary>
    ''' Holds one odometer record. Kind, Other, AuditId, AuditDate, AuditTime and Odometer are
    ''' written to and read from the fixed-width text, while Tag, ExtraData and IsDirty are not
    ''' carried through the text at all.
    ''' </summary>
    Public Structure M_ODOMETER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public Kind As String
        Public Other As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
        Public Odometer As Integer
        ''' <summary>
        ''' Shared scratch layouts. Every AsString or FromString call on any M_ODOMETER overwrites
        ''' the one it uses, so their contents hold only the most recent record converted in that
        ''' format.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' Structures cannot declare a parameterless Sub New, so this one takes an ignored
        ''' argument. Callers such as FromString pass Nothing just to get Tag and ExtraData created,
        ''' since a default structure value leaves both as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshaled width of the QDBI layout when the name is QDBI, and of the HP
        ''' layout for any other name, including an empty one. The declared field widths add to 41
        ''' and 24 characters respectively.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This trims and upper-cases the name before comparing against "QDBI", as AsString
            ' and FromString do. So " qdbi" returns the QDBI size here and selects the QDBI
            ' layout there.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Copies the public fields into the shared layout for the chosen format and serializes it.
        ''' Each text field is right-padded to its width first, and a Nothing field is written as
        ''' that many spaces; for example, a Kind of "A" becomes "A " and a Nothing Kind becomes two
        ''' spaces.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim fmt As String = Trim(UCase(DataFormatString))
            If fmt = "QDBI" Then
                Try
                    With sQDBIInt
                        If Kind IsNot Nothing Then
                            .Kind = CType(VBStrToHPStr(Kind.PadRight(2), 2), Char())
                        Else
                            .Kind = CType(VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Other IsNot Nothing Then
                            .Other = CType(VBStrToHPStr(Other.PadRight(6), 6), Char())
                        Else
                            .Other = CType(VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If AuditId IsNot Nothing Then
                            .AuditId = CType(VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                        Else
                            .AuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' The widths passed here, 8 for AuditTime and 9 for Odometer, equal the
                        ' QDBI field sizes; the trailing 0 argument is the same one FromString
                        ' passes when reading these fields back.
                        .AuditDate = CType(VBDateToHPUnsignedNum(AuditDate), Char())
                        .AuditTime = CType(VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                        .Odometer = CType(VarToHPUnsignedNum(Odometer, 9, 0), Char())
                    End With
                    ' Marshals the filled layout into a string of one character per byte, as long
                    ' as the layout's marshaled size.
                    AsString = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If Kind IsNot Nothing Then
                            .Kind = CType(VBStrToHPStr(Kind.PadRight(2), 2), Char())
                        Else
                            .Kind = CType(VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If Other IsNot Nothing Then
                            .Other = CType(VBStrToHPStr(Other.PadRight(6), 6), Char())
                        Else
                            .Other = CType(VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If AuditId IsNot Nothing Then
                            ' AuditId is padded to 4 here, against 8 in the QDBI branch, to match
                            ' the 4-character HP field.
                            .AuditId = CType(VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                        Else
                            .AuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                        End If
                        ' The date, time and odometer go through the COMP conversions instead and
                        ' land in 4-character fields, whereas the QDBI branch writes them as
                        ' unsigned numbers in fields of 8, 8 and 9 characters.
                        .AuditDate = CType(VBDateToCOMP(AuditDate), Char())
                        .AuditTime = CType(VarToCOMP(AuditTime, 8, 0), Char())
                        .Odometer = CType(VarToCOMP(Odometer, 9, 0), Char())
                    End With
                    AsString = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Ignores the instance it is called on and returns a new record built from str. The chosen
        ''' layout is parsed into the shared instance, and each field is converted back with the
        ''' inverse of the helper AsString used, so text must be read with the same format name it
        ''' was written with because the two layouts differ in width and field order of sizes.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_ODOMETER
            Try
                ' Passing Nothing to the constructor gives the new record its own Tag and
                ' ExtraData; IsDirty stays False.
                Dim rec As New M_ODOMETER(Nothing)
                Dim fmt As String = Trim(UCase(DataFormatString))
                If fmt = "QDBI" Then
                    ' The parsed layout replaces the shared one, which then holds this record
                    ' until the next call in this format.
                    sQDBIInt = sQDBIInt.FromString(str)
                    rec.Kind = HPStrToVBStr(New String(sQDBIInt.Kind))
                    rec.Other = HPStrToVBStr(New String(sQDBIInt.Other))
                    rec.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                    rec.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    ' CInt throws if the converted value is outside the Integer range, and the
                    ' Catch below reports it like any other failure.
                    rec.AuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                    rec.Odometer = CInt(HPUnsignedNumToVar(New String(sQDBIInt.Odometer), 0))
                Else
                    sHPInt = sHPInt.FromString(str)
                    rec.Kind = HPStrToVBStr(New String(sHPInt.Kind))
                    rec.Other = HPStrToVBStr(New String(sHPInt.Other))
                    rec.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                    rec.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                    rec.AuditTime = CInt(COMPToVar(New String(sHPInt.AuditTime), 0))
                    rec.Odometer = CInt(COMPToVar(New String(sHPInt.Odometer), 0))
                End If
                FromString = rec
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not used; the record serialized is the one this method is called on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed record boxed as the interface; the instance this is called on is left
        ''' unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fixed-width HP layout of 24 declared characters, in order: Kind 2, Other 6, AuditId 4,
        ''' and 4 each for AuditDate, AuditTime and Odometer. Each ByValArray attribute fixes the
        ''' marshaled length of its Char array, whatever the array's actual length.
        ''' </summary>
        Private Structure HPStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Kind() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Other() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Odometer() As Char
            ''' <summary>
            ''' Copies str into unmanaged memory as ANSI bytes and lets the marshaler fill a new
            ''' HPStruct from the first size bytes, so characters past the record width are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is copied to unmanaged memory as ANSI, one byte per char plus a
                    ' terminating zero. A shorter str is first padded with spaces to the full
                    ' record width.
                    Dim ip As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim nstruct As HPStruct

                    ' PtrToStructure builds the result from the unmanaged memory, not from Me; Me
                    ' supplies only the type and the size.
                    nstruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ip, Me.GetType), HPStruct)
                    ' Freed as soon as the structure is built, because the returned value holds
                    ' its own managed arrays.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ip)
                    Return nstruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Marshals this layout into a newly allocated block of its marshaled size, copies the
            ''' block into a byte array of the same length, and turns that array into one character
            ''' per byte. The Finally frees the block even if marshaling or copying fails.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' VB array bounds are inclusive, so the upper bound is size minus one; a size
                    ' of 24 gives indices 0 to 23.
                    Dim b(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim dstBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)

                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, dstBuffer, True)
                        Runtime.InteropServices.Marshal.Copy(dstBuffer, b, 0, size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(dstBuffer)
                    End Try

                    AsString = ByteArrayToString(b)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Produces two bytes per character through UTF-16, unlike the one-byte-per-character
            ''' ANSI conversion that FromString and AsString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()

                ' Convert the string into a byte array.
                Try
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Works like the other ByteArrayToString helpers, except that the blank string
            ''' returned for a Nothing array is as long as the HP layout's marshaled size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ByteArrayToString = "".PadLeft(size)
                    If byteArray Is Nothing Then Exit Function
                    Dim sb As New System.Text.StringBuilder()

                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next

                    ByteArrayToString = sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Wider layout of 41 declared characters, in order: Kind 2, Other 6, AuditId 8, AuditDate
        ''' 8, AuditTime 8, Odometer 9. Its FromString and AsString work as HPStruct's do, only with
        ''' this width.
        ''' </summary>
        Private Structure QDBIStruct
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Kind() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Other() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend Odometer() As Char
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Short input is padded with spaces to this layout's width before being copied
                    ' out as ANSI, one byte per character.
                    Dim ip As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim nstruct As QDBIStruct

                    nstruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ip, Me.GetType), QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ip)
                    Return nstruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' With one byte per Char, the 41-character layout gives a 41-byte buffer with
                    ' indices 0 to 40.
                    Dim b(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim dstBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)

                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, dstBuffer, True)
                        Runtime.InteropServices.Marshal.Copy(dstBuffer, b, 0, size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(dstBuffer)
                    End Try

                    AsString = ByteArrayToString(b)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()

                ' Convert the string into a byte array.
                Try
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' For a Nothing array, the blank default here is as long as the QDBI layout's
            ''' marshaled size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    ByteArrayToString = "".PadLeft(size)
                    If byteArray Is Nothing Then Exit Function
                    Dim sb As New System.Text.StringBuilder()

                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next

                    ByteArrayToString = sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>M_ODOMETER.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure M_SYSTEM_ID
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty mirror the M_ODOMETER fields of the same names; the Mcsy
        ''' fields hold the system-id record values.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public McsySystemId As String
        Public McsySystemName As String
        Public McsyGroup As String
        Public McsyAuditId As String
        Public McsyAuditDate As Date
        Public McsyAuditTime As Integer
        ''' <summary>
        ''' Shared layout instances whose marshaled sizes GetSize reports for this record.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' Takes an ignored argument for the same reason as M_ODOMETER's constructor, and creates
        ''' Tag and ExtraData so they start out non-Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' As with M_ODOMETER, the name is trimmed and upper-cased first, so "qdbi" also
        ''' selects the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Any other name, including Nothing or an empty string, falls through to the
                    ' HP size below.
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Failures here are reported under the GetSizeMPE label, which names the HP
                    ' branch, before being rethrown.
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>M_SYSTEM_ID.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
