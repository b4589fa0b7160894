' Converts a USERS record between its public fields and either of two fixed-width text layouts:
' the 142-character HPStruct or the 191-character QDBIStruct. The format name is trimmed and
' upper-cased, and "QDBI" selects the second layout. Public AsString fills the matching Shared
' buffer, sHPInt or sQDBIInt, field by field; the buffer's own AsString marshals it and maps each
' byte to a character. Public FromString marshals text into that same buffer and unpacks it into a
' new USERS. The two layouts differ in widths, field sets and conversion helpers, so a record must
' be read with the format it was written in. Both buffers are shared by every instance and call.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class MENU
    ''' <summary>
    ''' USERS is a Structure, so assignment copies all 26 fields, and StringToObject returns the
    ''' value boxed as IMasterfileRetriever.
    ''' </summary>
    Public Structure USERS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        ''' <summary>
        ''' Tag, ExtraData and IsDirty are never written to either layout. FromString's result gets
        ''' a new Object, an empty dictionary and IsDirty False.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' UserName gets 8 characters in the HPStruct layout and 32 in the QDBIStruct layout. A
        ''' name longer than 8 written as HP therefore cannot come back at full length through
        ''' FromString.
        ''' </summary>
        Public UserName As String
        ''' <summary>
        ''' AcctName exists only in the HPStruct layout. QDBI AsString leaves it out, and a QDBI
        ''' FromString result keeps it as Nothing.
        ''' </summary>
        Public AcctName As String
        Public UserPass As String
        Public Screen As String
        Public Access As String
        Public Level As String
        ''' <summary>
        ''' Printx is stored in two characters in both layouts, through VarToHPUnsignedNum with
        ''' arguments 2 and 0 and back through HPUnsignedNumToVar with 0.
        ''' </summary>
        Public Printx As Integer
        ''' <summary>
        ''' DistNo is plain 2-character text in the HPStruct layout. In the QDBIStruct layout it is
        ''' 3 characters, produced by InflateString and read back by DeflateString.
        ''' </summary>
        Public DistNo As String
        ''' <summary>
        ''' SiteNo uses different helpers per layout. The HPStruct layout writes VarToCOMP into two
        ''' characters and reads with COMPToVar; the QDBIStruct layout writes VarToHPUnsignedNum
        ''' into four characters and reads with HPUnsignedNumToVar.
        ''' </summary>
        Public SiteNo As Integer
        ''' <summary>
        ''' Year is 2 characters of plain text in the HPStruct layout. In the QDBIStruct layout it
        ''' is 4 characters, converted by VBStrToQDBIYear and QDBIYearToVBStr.
        ''' </summary>
        Public Year As String
        ''' <summary>
        ''' Because this field is named System and VB is case-insensitive, an unqualified System
        ''' inside USERS or its nested structures refers to the field. Framework types are therefore
        ''' reached through Global.System in the attributes and StringBuilder references.
        ''' </summary>
        Public System As String
        Public UserId As String
        ''' <summary>
        ''' AuditId takes 4 characters as HP and 8 as QDBI.
        ''' </summary>
        Public AuditId As String
        ''' <summary>
        ''' Jcw1 to Jcwa are strings in both layouts, four characters each, copied through
        ''' VBStrToHPStr and HPStrToVBStr without numeric conversion.
        ''' </summary>
        Public Jcw1 As String
        Public Jcw2 As String
        Public Jcw3 As String
        Public Jcw4 As String
        Public Jcw5 As String
        Public Jcw6 As String
        Public Jcw7 As String
        Public Jcw8 As String
        Public Jcw9 As String
        Public Jcwa As String
        ''' <summary>
        ''' AuditAuditId, AuditDate and AuditTime exist only in the QDBIStruct layout. HP AsString
        ''' never writes them, and a USERS read as HP leaves them as Nothing, the Date default of
        ''' 1/1/0001 midnight, and 0.
        ''' </summary>
        Public AuditAuditId As String
        ''' <summary>
        ''' Stored as 8 characters in the QDBIStruct layout, through VBDateToHPUnsignedNum on the
        ''' way out and HPUnsignedNumToVBDate on the way back.
        ''' </summary>
        Public AuditDate As Date
        ''' <summary>
        ''' Written as QDBI through VarToHPUnsignedNum with arguments 8 and 0 into eight characters,
        ''' and read back with HPUnsignedNumToVar.
        ''' </summary>
        Public AuditTime As Integer




        ''' <summary>
        ''' The HP layout marshals sequentially with one ANSI byte per character and no padding.
        ''' Offsets are UserName 0, AcctName 8, UserPass 16, Screen 24, Access 40, Level 42, Printx
        ''' 44, DistNo 46, SiteNo 48, Year 50, System 52, UserId 68, AuditId 98, then the ten Jcw
        ''' fields from 102 to 141.
        ''' </summary>
        Private Structure HPStruct
            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend UserName() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AcctName() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend UserPass() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)>
            Friend Screen() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Access() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Level() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Printx() As Char

            ''' <summary>
            ''' Attribute argument names are case-insensitive in VB, so sizeconst here is the same
            ''' SizeConst used elsewhere.
            ''' </summary>
            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend DistNo() As Char

            ''' <summary>
            ''' SiteNo gets two characters in this layout. They hold whatever VarToCOMP produced in
            ''' public AsString and are read back with COMPToVar.
            ''' </summary>
            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend SiteNo() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Year() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)>
            Friend System() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend UserId() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw1() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw2() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw3() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw4() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw5() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw6() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw7() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw8() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw9() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcwa() As Char

            ''' <summary>
            ''' Produces exactly 142 characters. It marshals this HPStruct into a temporary
            ''' unmanaged block, copies the bytes out, frees the block in the Finally and converts
            ''' each byte with Chr.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim i As IntPtr = Marshal.AllocHGlobal(iLen)
                    Try
                        ' The 23 arrays are written in declaration order, so Jcwa ends the record
                        ' at bytes 138 to 141.
                        Marshal.StructureToPtr(Me, i, True)
                        Marshal.Copy(i, arr, 0, iLen)
                    Finally
                        Marshal.FreeHGlobal(i)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' Failures produce a blocking message box and then a new ApplicationException
                    ' with the same text. The original exception is kept only as that text.
                    MsgBox("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' A shorter str is first padded with spaces to one whole HP record of GetSize
            ''' characters. StringToHGlobalAnsi converts it to the ANSI code page at one byte
            ''' per char, and PtrToStructure reads SizeOf(Me) bytes into the fields in
            ''' declaration order. Characters with no ANSI equivalent do not come back
            ''' unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As USERS.HPStruct
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim retVal As USERS.HPStruct = CType(Marshal.PtrToStructure(i, Me.GetType), USERS.HPStruct)
                    ' PtrToStructure has already copied the bytes into managed arrays owned by
                    ' retVal, so it is unaffected when the block is released here.
                    Marshal.FreeHGlobal(i)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' Each byte becomes one character through Chr, so 142 bytes give 142 characters;
            ''' values of 128 and above follow the current code page. A Nothing array yields 142
            ''' spaces, taken from the shared HPStruct's size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim retVal As String
                    Dim iLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        retVal = New String(CChar(Space(1)), iLen)
                    Else
                        Dim d As New Global.System.Text.StringBuilder

                        For Each b As Byte In byteArray
                            d.Append(Chr(b))
                        Next
                        retVal = d.ToString

                    End If
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New Global.System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure
        ''' <summary>
        ''' The QDBI layout marshals the same way, one ANSI byte per character with no padding.
        ''' Offsets are UserName 0, UserPass 32, Screen 40, Access 56, Level 58, Printx 60, DistNo
        ''' 62, SiteNo 65, Year 69, System 73, UserId 89, AuditId 119, Jcw1 to Jcwa from 127 to 166,
        ''' AuditAuditId 167, AuditDate 175 and AuditTime 183 to 190.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' UserName is four times its HPStruct width here. Changing any SizeConst in this
            ''' struct shifts every later offset and the GetSize value for "QDBI".
            ''' </summary>
            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=32)>
            Friend UserName() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend UserPass() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)>
            Friend Screen() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Access() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Level() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Printx() As Char

            ''' <summary>
            ''' DistNo is three characters wide here, one more than the public value's HP width.
            ''' InflateString in AsString is called with 3 to fill it.
            ''' </summary>
            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)>
            Friend DistNo() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, Sizeconst:=4)>
            Friend SiteNo() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend Year() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)>
            Friend System() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend UserId() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw1() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw2() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw3() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw4() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw5() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw6() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw7() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw8() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcw9() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Jcwa() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditAuditId() As Char

            ''' <summary>
            ''' The date occupies eight characters, filled by VBDateToHPUnsignedNum in public
            ''' AsString.
            ''' </summary>
            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate() As Char

            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime() As Char

            ''' <summary>
            ''' Same steps as the HPStruct version, yielding exactly 191 characters for a filled
            ''' QDBIStruct.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim i As IntPtr = Marshal.AllocHGlobal(iLen)
                    Try
                        Marshal.StructureToPtr(Me, i, True)
                        Marshal.Copy(i, arr, 0, iLen)
                    Finally
                        Marshal.FreeHGlobal(i)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' Pads with spaces to 191 before marshaling, so a short QDBI record still fills every
            ''' field. For example, a 40-character string fills UserName and UserPass and leaves
            ''' every later field as spaces. Bytes beyond the 191st are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As USERS.QDBIStruct
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim retVal As USERS.QDBIStruct = CType(Marshal.PtrToStructure(i, Me.GetType), USERS.QDBIStruct)
                    Marshal.FreeHGlobal(i)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' The Nothing fallback here is sized from sQDBIInt, 191 spaces, rather than from the
            ''' HP layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim retVal As String
                    Dim iLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        retVal = New String(CChar(Space(1)), iLen)
                    Else
                        Dim d As New Global.System.Text.StringBuilder

                        For Each b As Byte In byteArray
                            d.Append(Chr(b))
                        Next
                        retVal = d.ToString

                    End If
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New Global.System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure
        ''' <summary>
        ''' Shared HPStruct buffer for every USERS instance and call. HP AsString assigns all 23
        ''' arrays before marshaling, and HP FromString replaces the whole value, so no earlier
        ''' record leaks through.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        ''' <summary>
        ''' Unlike the other MENU structures, USERS has a real QDBIStruct buffer. QDBI AsString
        ''' fills all 25 of its arrays and QDBI FromString replaces it, again shared across every
        ''' instance and call.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' A Structure cannot declare a parameterless Sub New, so this initializer takes an
        ''' argument it ignores. FromString calls it with Nothing; a USERS created otherwise keeps
        ''' Tag and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)

        End Sub
        ''' <summary>
        ''' Returns 191 for "QDBI" and 142 for anything else. As in AsString and FromString, it
        ''' trims and upper-cases its argument first, so "qdbi" or " QDBI" gets the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Each branch returns the exact length of the string AsString produces for the same
            ' format name, since every character marshals to one byte.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function
        ''' <summary>
        ''' Serializes this instance in either layout. Unlike the other MENU structures, both
        ''' branches do real work inside their own Try, so a failure in either is shown in a message
        ''' box and rethrown as an ApplicationException. Any format name other than "QDBI",
        ''' including an empty one, takes the HPStruct branch.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try

                        ' With on the Shared field writes into sQDBIInt itself, so every
                        ' assignment below is still there when sQDBIInt.AsString runs.
                        With sQDBIInt
                            'PIC X(32).
                            If Me.UserName IsNot Nothing Then
                                ' Example: UserName "JSMITH" pads to 32 characters and fills
                                ' offsets 0 to 31. PadRight never shortens, so a longer name
                                ' reaches VBStrToHPStr uncut with the count 32.
                                .UserName = VBStrToHPStr(Me.UserName.PadRight(32), 32)
                            Else
                                .UserName = VBStrToHPStr(Space(32), 32)
                            End If
                            'PIC X(8).
                            If Me.UserPass IsNot Nothing Then
                                .UserPass = VBStrToHPStr(Me.UserPass.PadRight(8), 8)
                            Else
                                .UserPass = VBStrToHPStr(Space(8), 8)
                            End If
                            'PIC X(16).
                            If Me.Screen IsNot Nothing Then
                                .Screen = VBStrToHPStr(Me.Screen.PadRight(16), 16)
                            Else
                                .Screen = VBStrToHPStr(Space(16), 16)
                            End If
                            'PIC X(2).
                            If Me.Access IsNot Nothing Then
                                .Access = VBStrToHPStr(Me.Access.PadRight(2), 2)
                            Else
                                .Access = VBStrToHPStr(Space(2), 2)
                            End If
                            'PIC X(2).
                            If Me.Level IsNot Nothing Then
                                .Level = VBStrToHPStr(Me.Level.PadRight(2), 2)
                            Else
                                .Level = VBStrToHPStr(Space(2), 2)
                            End If
                            'PIC S9(2)    COMP.
                            .Printx = VarToHPUnsignedNum(Me.Printx, 2, 0)
                            ' PIC X(3).
                            If Me.DistNo IsNot Nothing Then
                                ' DistNo is padded to 3 and passed to InflateString with "0" and
                                ' False. Its stored form is what that helper returns, not simply
                                ' the padded text.
                                .DistNo = InflateString(Me.DistNo.PadRight(3), 3, "0", False)
                            Else
                                .DistNo = InflateString(Space(3), 3, "0", False)
                            End If
                            'PIC S9(4)    COMP.
                            .SiteNo = VarToHPUnsignedNum(Me.SiteNo, 4, 0)
                            'PIC X(4).
                            If Me.Year IsNot Nothing Then
                                ' Year is padded to 4 and given to VBStrToQDBIYear with the
                                ' pattern "XXXX". FromString reverses this with QDBIYearToVBStr
                                ' and the pattern "XX".
                                .Year = VBStrToQDBIYear(Me.Year.PadRight(4), "XXXX")
                            Else
                                .Year = VBStrToQDBIYear(Space(4), "XXXX")
                            End If
                            'PIC X(16).
                            If Me.System IsNot Nothing Then
                                .System = VBStrToHPStr(Me.System.PadRight(16), 16)
                            Else
                                .System = VBStrToHPStr(Space(16), 16)
                            End If
                            'PIC X(30).
                            If Me.UserId IsNot Nothing Then
                                ' UserId has the same 30-character width in both layouts, here at
                                ' offsets 89 to 118.
                                .UserId = VBStrToHPStr(Me.UserId.PadRight(30), 30)
                            Else
                                .UserId = VBStrToHPStr(Space(30), 30)
                            End If
                            'PIC X(8).
                            If Me.AuditId IsNot Nothing Then
                                ' AuditId is written with width 8 here and width 4 in the HPStruct
                                ' branch.
                                .AuditId = VBStrToHPStr(Me.AuditId.PadRight(8), 8)
                            Else
                                .AuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            'PIC 9(4).
                            If Me.Jcw1 IsNot Nothing Then
                                ' The ten Jcw fields go through VBStrToHPStr as text, four
                                ' characters each, at offsets 127 to 166.
                                .Jcw1 = VBStrToHPStr(Me.Jcw1.PadRight(4), 4)
                            Else
                                .Jcw1 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcw2 IsNot Nothing Then
                                .Jcw2 = VBStrToHPStr(Me.Jcw2.PadRight(4), 4)
                            Else
                                .Jcw2 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcw3 IsNot Nothing Then
                                .Jcw3 = VBStrToHPStr(Me.Jcw3.PadRight(4), 4)
                            Else
                                .Jcw3 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcw4 IsNot Nothing Then
                                .Jcw4 = VBStrToHPStr(Me.Jcw4.PadRight(4), 4)
                            Else
                                .Jcw4 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcw5 IsNot Nothing Then
                                .Jcw5 = VBStrToHPStr(Me.Jcw5.PadRight(4), 4)
                            Else
                                .Jcw5 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcw6 IsNot Nothing Then
                                .Jcw6 = VBStrToHPStr(Me.Jcw6.PadRight(4), 4)
                            Else
                                .Jcw6 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcw7 IsNot Nothing Then
                                .Jcw7 = VBStrToHPStr(Me.Jcw7.PadRight(4), 4)
                            Else
                                .Jcw7 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcw8 IsNot Nothing Then
                                .Jcw8 = VBStrToHPStr(Me.Jcw8.PadRight(4), 4)
                            Else
                                .Jcw8 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcw9 IsNot Nothing Then
                                .Jcw9 = VBStrToHPStr(Me.Jcw9.PadRight(4), 4)
                            Else
                                .Jcw9 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcwa IsNot Nothing Then
                                .Jcwa = VBStrToHPStr(Me.Jcwa.PadRight(4), 4)
                            Else
                                .Jcwa = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC X(8).
                            If Me.AuditAuditId IsNot Nothing Then
                                ' AuditAuditId is written only in this branch, at offsets 167 to
                                ' 174. AuditDate and AuditTime follow it through their numeric
                                ' helpers.
                                .AuditAuditId = VBStrToHPStr(Me.AuditAuditId.PadRight(8), 8)
                            Else
                                .AuditAuditId = VBStrToHPStr(Space(8), 8)
                            End If
                            'PIC 9(8).
                            .AuditDate = VBDateToHPUnsignedNum(Me.AuditDate)
                            'PIC S9(8)    COMP.
                            .AuditTime = VarToHPUnsignedNum(Me.AuditTime, 8, 0)
                            ' All 25 QDBIStruct arrays have been assigned by this point. If
                            ' sQDBIInt.AsString fails, it shows its own message box before the
                            ' Catch below shows a second one.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New ApplicationException("Error in public AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Every format name other than "QDBI" lands here. The HPStruct branch writes
                ' AcctName but not AuditAuditId, AuditDate or AuditTime, so those three values are
                ' lost in an HP record.
                Case Else
                    Try

                        ' With on sHPInt updates the Shared field directly, and each of its 23
                        ' arrays is assigned below.
                        With sHPInt
                            'PIC X(8).
                            If Me.UserName IsNot Nothing Then
                                ' Only 8 characters are reserved, so a UserName that fits the QDBI
                                ' layout's 32 can exceed this width. PadRight leaves it long, and
                                ' the count 8 goes to VBStrToHPStr.
                                .UserName = VBStrToHPStr(Me.UserName.PadRight(8), 8)
                            Else
                                .UserName = VBStrToHPStr(Space(8), 8)
                            End If
                            'PIC X(8).
                            If Me.AcctName IsNot Nothing Then
                                ' AcctName is written only in this branch, at offsets 8 to 15.
                                .AcctName = VBStrToHPStr(Me.AcctName.PadRight(8), 8)
                            Else
                                .AcctName = VBStrToHPStr(Space(8), 8)
                            End If
                            'PIC X(8).
                            If Me.UserPass IsNot Nothing Then
                                .UserPass = VBStrToHPStr(Me.UserPass.PadRight(8), 8)
                            Else
                                .UserPass = VBStrToHPStr(Space(8), 8)
                            End If
                            'PIC X(16).
                            If Me.Screen IsNot Nothing Then
                                .Screen = VBStrToHPStr(Me.Screen.PadRight(16), 16)
                            Else
                                .Screen = VBStrToHPStr(Space(16), 16)
                            End If
                            'PIC X(2).
                            If Me.Access IsNot Nothing Then
                                .Access = VBStrToHPStr(Me.Access.PadRight(2), 2)
                            Else
                                .Access = VBStrToHPStr(Space(2), 2)
                            End If
                            'PIC X(2).
                            If Me.Level IsNot Nothing Then
                                .Level = VBStrToHPStr(Me.Level.PadRight(2), 2)
                            Else
                                .Level = VBStrToHPStr(Space(2), 2)
                            End If
                            'PIC S9(2)    COMP.
                            .Printx = VarToHPUnsignedNum(Me.Printx, 2, 0)
                            'PIC X(2).
                            If Me.DistNo IsNot Nothing Then
                                ' In this layout DistNo is plain 2-character text at offsets 46
                                ' and 47, with no InflateString step.
                                .DistNo = VBStrToHPStr(Me.DistNo.PadRight(2), 2)
                            Else
                                .DistNo = VBStrToHPStr(Space(2), 2)
                            End If
                            'PIC S9(4)    COMP.
                            .SiteNo = VarToCOMP(Me.SiteNo, 4, 0)
                            'PIC X(2).
                            If Me.Year IsNot Nothing Then
                                ' Year is plain 2-character text here, at offsets 50 and 51,
                                ' without the QDBI year helpers.
                                .Year = VBStrToHPStr(Me.Year.PadRight(2), 2)
                            Else
                                .Year = VBStrToHPStr(Space(2), 2)
                            End If
                            'PIC X(16).
                            If Me.System IsNot Nothing Then
                                .System = VBStrToHPStr(Me.System.PadRight(16), 16)
                            Else
                                .System = VBStrToHPStr(Space(16), 16)
                            End If
                            'PIC X(30).
                            If Me.UserId IsNot Nothing Then
                                .UserId = VBStrToHPStr(Me.UserId.PadRight(30), 30)
                            Else
                                .UserId = VBStrToHPStr(Space(30), 30)
                            End If
                            'PIC X(4).
                            If Me.AuditId IsNot Nothing Then
                                ' AuditId has only 4 characters here, offsets 98 to 101.
                                .AuditId = VBStrToHPStr(Me.AuditId.PadRight(4), 4)
                            Else
                                .AuditId = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcw1 IsNot Nothing Then
                                .Jcw1 = VBStrToHPStr(Me.Jcw1.PadRight(4), 4)
                            Else
                                .Jcw1 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcw2 IsNot Nothing Then
                                .Jcw2 = VBStrToHPStr(Me.Jcw2.PadRight(4), 4)
                            Else
                                .Jcw2 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcw3 IsNot Nothing Then
                                .Jcw3 = VBStrToHPStr(Me.Jcw3.PadRight(4), 4)
                            Else
                                .Jcw3 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcw4 IsNot Nothing Then
                                .Jcw4 = VBStrToHPStr(Me.Jcw4.PadRight(4), 4)
                            Else
                                .Jcw4 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcw5 IsNot Nothing Then
                                .Jcw5 = VBStrToHPStr(Me.Jcw5.PadRight(4), 4)
                            Else
                                .Jcw5 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcw6 IsNot Nothing Then
                                .Jcw6 = VBStrToHPStr(Me.Jcw6.PadRight(4), 4)
                            Else
                                .Jcw6 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcw7 IsNot Nothing Then
                                .Jcw7 = VBStrToHPStr(Me.Jcw7.PadRight(4), 4)
                            Else
                                .Jcw7 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcw8 IsNot Nothing Then
                                .Jcw8 = VBStrToHPStr(Me.Jcw8.PadRight(4), 4)
                            Else
                                .Jcw8 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcw9 IsNot Nothing Then
                                .Jcw9 = VBStrToHPStr(Me.Jcw9.PadRight(4), 4)
                            Else
                                .Jcw9 = VBStrToHPStr(Space(4), 4)
                            End If
                            'PIC 9(4).
                            If Me.Jcwa IsNot Nothing Then
                                .Jcwa = VBStrToHPStr(Me.Jcwa.PadRight(4), 4)
                            Else
                                .Jcwa = VBStrToHPStr(Space(4), 4)
                            End If
                            ' A failure inside sHPInt.AsString raises its own message box first,
                            ' and the Catch below adds a second one.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New ApplicationException("Error in public AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Decodes record text into a new USERS without reading this instance's fields. The
        ''' trimmed, upper-cased format name chooses the layout: "QDBI" reads 191 characters into
        ''' sQDBIInt, and anything else reads 142 into sHPInt. Any failure is shown in a message box
        ''' and rethrown wrapped.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As MENU.USERS
            Try
                ' The one-argument constructor gives the result a fresh Tag and an empty
                ' ExtraData. Any field the chosen layout lacks stays at its default.
                Dim retVal As New MENU.USERS(Nothing)

                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' sQDBIInt now holds the decoded record and keeps it until the next QDBI
                        ' conversion call.
                        sQDBIInt = sQDBIInt.FromString(str)
                        retVal.UserName = HPStrToVBStr(New String(sQDBIInt.UserName))
                        retVal.UserPass = HPStrToVBStr(New String(sQDBIInt.UserPass))
                        retVal.Screen = HPStrToVBStr(New String(sQDBIInt.Screen))
                        retVal.Access = HPStrToVBStr(New String(sQDBIInt.Access))
                        retVal.Level = HPStrToVBStr(New String(sQDBIInt.Level))
                        retVal.Printx = HPUnsignedNumToVar(New String(sQDBIInt.Printx), 0)
                        ' DeflateString receives the three stored characters with 2, "0" and True,
                        ' the counterpart of the InflateString call in AsString.
                        retVal.DistNo = DeflateString(New String(sQDBIInt.DistNo), 2, "0", True)
                        ' The four SiteNo characters become an Integer through HPUnsignedNumToVar
                        ' with 0.
                        retVal.SiteNo = HPUnsignedNumToVar(New String(sQDBIInt.SiteNo), 0)
                        ' The four stored year characters are turned back into Year by
                        ' QDBIYearToVBStr with the pattern "XX".
                        retVal.Year = QDBIYearToVBStr(New String(sQDBIInt.Year), "XX")
                        retVal.System = HPStrToVBStr(New String(sQDBIInt.System))
                        retVal.UserId = HPStrToVBStr(New String(sQDBIInt.UserId))
                        retVal.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                        retVal.Jcw1 = HPStrToVBStr(New String(sQDBIInt.Jcw1))
                        retVal.Jcw2 = HPStrToVBStr(New String(sQDBIInt.Jcw2))
                        retVal.Jcw3 = HPStrToVBStr(New String(sQDBIInt.Jcw3))
                        retVal.Jcw4 = HPStrToVBStr(New String(sQDBIInt.Jcw4))
                        retVal.Jcw5 = HPStrToVBStr(New String(sQDBIInt.Jcw5))
                        retVal.Jcw6 = HPStrToVBStr(New String(sQDBIInt.Jcw6))
                        retVal.Jcw7 = HPStrToVBStr(New String(sQDBIInt.Jcw7))
                        retVal.Jcw8 = HPStrToVBStr(New String(sQDBIInt.Jcw8))
                        retVal.Jcw9 = HPStrToVBStr(New String(sQDBIInt.Jcw9))
                        retVal.Jcwa = HPStrToVBStr(New String(sQDBIInt.Jcwa))
                        retVal.AuditAuditId = HPStrToVBStr(New String(sQDBIInt.AuditAuditId))
                        ' HPUnsignedNumToVBDate turns the eight stored characters back into a
                        ' Date, the counterpart of VBDateToHPUnsignedNum in AsString.
                        retVal.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        ' The eight AuditTime characters become an Integer through
                        ' HPUnsignedNumToVar with 0.
                        retVal.AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                    ' In the HPStruct branch, AuditAuditId stays Nothing, AuditDate stays 1/1/0001
                    ' midnight and AuditTime stays 0, because this layout does not carry them.
                    Case Else
                        ' sHPInt keeps this decoded record until the next HP conversion call
                        ' replaces it.
                        sHPInt = sHPInt.FromString(str)
                        retVal.UserName = HPStrToVBStr(New String(sHPInt.UserName))
                        ' AcctName is filled only in this branch; a QDBI read leaves it Nothing.
                        retVal.AcctName = HPStrToVBStr(New String(sHPInt.AcctName))
                        retVal.UserPass = HPStrToVBStr(New String(sHPInt.UserPass))
                        retVal.Screen = HPStrToVBStr(New String(sHPInt.Screen))
                        retVal.Access = HPStrToVBStr(New String(sHPInt.Access))
                        retVal.Level = HPStrToVBStr(New String(sHPInt.Level))
                        retVal.Printx = HPUnsignedNumToVar(New String(sHPInt.Printx), 0)
                        retVal.DistNo = HPStrToVBStr(New String(sHPInt.DistNo))
                        ' SiteNo's two characters are decoded by COMPToVar with 0. They are not
                        ' read through the HPUnsignedNumToVar path used in the QDBI branch.
                        retVal.SiteNo = COMPToVar(New String(sHPInt.SiteNo), 0)
                        retVal.Year = HPStrToVBStr(New String(sHPInt.Year))
                        retVal.System = HPStrToVBStr(New String(sHPInt.System))
                        retVal.UserId = HPStrToVBStr(New String(sHPInt.UserId))
                        retVal.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                        retVal.Jcw1 = HPStrToVBStr(New String(sHPInt.Jcw1))
                        retVal.Jcw2 = HPStrToVBStr(New String(sHPInt.Jcw2))
                        retVal.Jcw3 = HPStrToVBStr(New String(sHPInt.Jcw3))
                        retVal.Jcw4 = HPStrToVBStr(New String(sHPInt.Jcw4))
                        retVal.Jcw5 = HPStrToVBStr(New String(sHPInt.Jcw5))
                        retVal.Jcw6 = HPStrToVBStr(New String(sHPInt.Jcw6))
                        retVal.Jcw7 = HPStrToVBStr(New String(sHPInt.Jcw7))
                        retVal.Jcw8 = HPStrToVBStr(New String(sHPInt.Jcw8))
                        retVal.Jcw9 = HPStrToVBStr(New String(sHPInt.Jcw9))
                        retVal.Jcwa = HPStrToVBStr(New String(sHPInt.Jcwa))
                End Select
                ' retVal is returned even when some fields were not part of the chosen layout;
                ' those simply keep their defaults.
                Return retVal
            Catch ex As Exception
                ' The message box and the new ApplicationException share one text. The original
                ' exception is not attached as InnerException.
                MsgBox("Error in Public FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(USERS).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The record comes from this instance in the requested layout; obj is not consulted.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' FromString's USERS is boxed into the interface type, so the caller's copy is independent
        ''' of this instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

End Class
