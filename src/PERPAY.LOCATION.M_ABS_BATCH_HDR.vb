' Converts fixed-width text records to and from marshalled structures, and reports record sizes
' for a batch header type. Inside LOCATION, HPStruct and QDBIStruct each read a record by copying
' a padded string into unmanaged memory and letting the marshaller fill a structure from it.
' QDBIStruct also writes itself back out as bytes that become one character each. M_ABS_BATCH_HDR
' holds decoded field values as public members and keeps one shared default instance of each
' layout, used only to measure its marshalled width, which GetSize picks by format name.
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure LOCATION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Me only supplies the marshalled size and runtime type here; the parsed record comes
            ''' back as a new value and Me itself is left unchanged.
            ''' </summary>
            Friend Function FromString(str As String) As LOCATION.HPStruct
                Try
                    Dim i%

                    i = Marshal.SizeOf(Me)

                    Dim buf As IntPtr

                    ' The string is copied to unmanaged memory as ANSI text with a terminating
                    ' null. The structure is then read from that block at its marshalled size, so
                    ' a shorter input is first padded with spaces to that many characters.
                    buf = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(i)))

                    ' The marshaller fills the fields from consecutive bytes of the block, so
                    ' characters past the marshalled size in a longer input are never read.
                    Dim lpData = Marshal.PtrToStructure(buf, Me.GetType())

                    ' When the marshaller returns Nothing, the caller gets a default structure
                    ' whose array fields are all Nothing instead of an exception.
                    FromString = If(lpData Is Nothing, New LOCATION.HPStruct(), DirectCast(lpData, LOCATION.HPStruct))

                    Marshal.FreeHGlobal(buf)
                Catch excp As Exception
                    ' Every failure is shown in a message box and then rethrown as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace; the original exception is not attached as the inner exception.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>LOCATION.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>LOCATION.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to the character Chr gives for it, so the result has exactly one
            ''' character per byte. Bytes above 127 map through the current ANSI code page. A
            ''' Nothing array instead returns a blank record: spaces as many as the marshalled size
            ''' of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim i As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        Return New String(Space(1), i)
                    End If

                    Dim strBuilder As New StringBuilder()

                    For Each b As Byte In byteArray
                        strBuilder.Append(Chr(b))
                    Next

                    Return strBuilder.ToString()
                Catch excp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>LOCATION.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>LOCATION.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian, two bytes per character, so "AB" becomes four
            ''' bytes. That differs from ByteArrayToString, which reads one byte per character.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch excp As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>LOCATION.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>LOCATION.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Sequential layout keeps the fields in declaration order, and each ByValArray is an
        ''' inline run of exactly SizeConst characters. Together they form one flat fixed-width
        ''' record with no delimiters; the declared lengths add up to 183.
        ''' </summary>
        <StructLayoutAttribute(LayoutKind.Sequential)> Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend NameAbbr() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend UseFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend Contact() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend AreaCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7)> Friend PhoneNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PhoneExt() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend Street() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=18)> Friend City() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend State() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend ZipCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LastAllowableUseDate() As Char

            ''' <summary>
            ''' Marshals the record into a temporary unmanaged block of its marshalled size and
            ''' copies those bytes into a managed array. It then turns the array into one character
            ''' per byte, giving text in the same fixed-width form that FromString reads.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    Dim i As Integer
                    Dim arr As Byte()

                    i = Marshal.SizeOf(Me)
                    arr = New Byte(Marshal.SizeOf(Me) - 1) {}

                    Dim buffer As IntPtr = Marshal.AllocHGlobal(i)

                    Try
                        Marshal.StructureToPtr(Me, buffer, True)
                        Marshal.Copy(buffer, arr, 0, i)
                    Finally
                        ' The Finally releases the block even when StructureToPtr or Copy throws,
                        ' so a failed conversion does not keep unmanaged memory.
                        Marshal.FreeHGlobal(buffer)
                    End Try

                    Return ByteArrayToString(arr)
                Catch excp As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>LOCATION.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>LOCATION.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                End Try

            End Function

            Friend Function FromString(str As String) As LOCATION.QDBIStruct
                Try
                    Dim i%

                    i = Marshal.SizeOf(Me)

                    Dim buf As IntPtr

                    ' The string is copied to unmanaged memory as ANSI text with a terminating
                    ' null. The structure is then read from that block at Marshal.SizeOf length,
                    ' so a shorter input is first padded with spaces to that many characters.
                    buf = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(i)))

                    ' With one byte per character, an input of "0011234" is padded to 183
                    ' characters. DiNo then gets "001", No gets "1234", and every later field is
                    ' all spaces.
                    Dim lpData = Marshal.PtrToStructure(buf, Me.GetType())

                    FromString = If(lpData Is Nothing, New LOCATION.QDBIStruct(), DirectCast(lpData, LOCATION.QDBIStruct))

                    ' PtrToStructure has already copied the field data into managed arrays, so
                    ' freeing the block here does not affect the returned value.
                    Marshal.FreeHGlobal(buf)
                Catch excp As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>LOCATION.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>LOCATION.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses the same byte-per-character mapping as the HPStruct version, but a Nothing
            ''' array yields spaces as wide as the marshalled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim i As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(Space(1), i)
                    End If

                    Dim strBuilder As New StringBuilder()

                    For Each b As Byte In byteArray
                        strBuilder.Append(Chr(b))
                    Next

                    Return strBuilder.ToString()
                Catch excp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>LOCATION.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>LOCATION.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch excp As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>LOCATION.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>LOCATION.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure M_ABS_BATCH_HDR
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DiNo As String
        Public Batch As String
        Public TotalHours As Double
        Public Status As String
        Public InUse As String
        Public RfuFlag2 As String
        Public AddAuditId As String
        Public ChangeAuditId As String
        Public CloseAuditId As String
        Public PostAuditId As String
        Public AddAuditDate As Date
        Public ChangeAuditDate As Date
        Public CloseAuditDate As Date
        Public PostAuditDate As Date
        Public AddAuditTime As Integer
        Public ChangeAuditTime As Integer
        Public CloseAuditTime As Integer
        Public PostAuditTime As Integer

        ''' <summary>
        ''' These shared defaults exist so Marshal.SizeOf has an instance of each layout to measure;
        ''' none of their field contents are read in this code.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' The dummy argument is never read. Running this constructor is what creates Tag and
        ''' ExtraData, while a default-initialised value leaves both of them Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' Only "QDBI", after trimming and upper-casing, selects the QDBI layout size. Any
            ' other value, including Nothing, falls through to the HP layout size.
            Select Case Trim(UCase(DataFormatString))
                ' For example, " qdbi " is upper-cased and trimmed to "QDBI" and takes this
                ' branch, while "HP" or an empty string go to Case Else.
                Case "QDBI"
                    Try
                        GetSize = Marshal.SizeOf(sQDBIInt)
                    Catch excp As Exception
                        MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                    End Try
                ' Because every other name lands here, a mistyped format name silently gets the HP
                ' width rather than an error.
                Case Else
                    Try
                        GetSize = Marshal.SizeOf(sHPInt)
                    Catch excp As Exception
                        ' The GetSizeQDBI and GetSizeMPE labels in the two messages show which
                        ' branch's size lookup failed.
                        MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                        Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_ABS_BATCH_HDR.  message>" + excp.Message.ToString() + "<stacktrace>" + excp.StackTrace.ToString)
                    End Try
            End Select
        End Function

    End Structure

End Class
