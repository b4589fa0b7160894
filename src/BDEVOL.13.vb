' Defines two fixed-width text layouts for a budget masterfile record, HP and QDBI, plus a
' structure of typed budget-action values. Each layout structure converts between its field arrays
' and a flat string by marshalling through unmanaged memory, one byte per character.
' Marshal.SizeOf of each layout sets the padding length and the size reported for a record.
' D_BUDGET_ACTION's GetSize picks which layout's byte length to report from a format name. It
' measures shared default instances of the two layouts, so sizes come from the declared widths and
' never from record contents.
Imports System.Runtime.InteropServices

Partial Public Class BDEVOL

    'BDEVOL TABLE for the Budget Masterfile
    Partial Public Structure D_BUDGET
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Local Structures"
        ''' <summary>
        ''' Each field is a character array whose MarshalAs ByValArray size fixes its width in the
        ''' unmanaged record. At one byte per character the widths add up to 198 bytes. Declaration
        ''' order is record order, so resizing or moving a field shifts the offset of every field
        ''' after it.
        ''' </summary>
        Private Structure HPStruct
            'This is used to get the full byte representation
            'of the data as well as a way to set the data via a string
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Model() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Model3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Line() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Status1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Status2() As Char
            ''' <summary>
            ''' Amount and Fte are kept as text, so any numeric value must fit in 8 and 4 characters
            ''' and be converted elsewhere.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Amount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Fte() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SourceId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OdoNumber() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc2() As Char

            ''' <summary>
            ''' Copies the structure into an unmanaged block of Size bytes, copies that block into a
            ''' byte array, then turns each byte into one character. The result is always Size
            ''' characters long, 198 for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim Size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Size)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, Size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_BUDGET.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_BUDGET.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' The text must hold the fields in declaration order, one character per byte. A
            ''' shorter text is first padded with spaces to the full layout length. The structure is
            ''' read straight from the converted buffer.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim Size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PadRight only lengthens the text and never cuts it. A 10-character text
                    ' becomes 198 characters with 188 trailing spaces, so every field past the
                    ' tenth character reads as spaces. A longer text is converted whole, but
                    ' PtrToStructure reads only the first Size bytes, so the extra characters are
                    ' dropped.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    Dim retval As HPStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    ' Freeing here is allowed because PtrToStructure has already copied the bytes
                    ' into new managed arrays in retval.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return retval
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_BUDGET.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_BUDGET.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A Nothing array yields Size spaces, measured on the HP layout, so the result matches
            ''' a blank record of that width. Otherwise each byte becomes one character through Chr,
            ''' so the output is as long as the input array.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim Size As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), Size)
                    Else
                        Dim myBuilder As New System.Text.StringBuilder()
                        For Each b As Byte In byteArray
                            myBuilder.Append(Chr(b))
                        Next
                        Return myBuilder.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BUDGET.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BUDGET.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so the result is twice the text
            ''' length. That differs from the one-byte-per-character form that AsString and
            ''' FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_BUDGET.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_BUDGET.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Same conversions as HPStruct but with different widths: DiNo 3, YrNo 4, Acctclass 50,
        ''' Amount 16, and 8 each for Fte through OdoNumber. There are no second or third DiNo/YrNo
        ''' groups, which gives a total of 189 bytes. The two layouts place fields at different
        ''' offsets: Acctclass starts at byte 6 in HP but at byte 9 here. A string from one layout
        ''' therefore cannot be read back through the other.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Model() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Line() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Status1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Status2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Fte() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SourceId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OdoNumber() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Desc2() As Char

            ''' <summary>
            ''' Produces exactly 189 characters, one per byte of this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim Size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Size)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, Size)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_BUDGET.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_BUDGET.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim Size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Text shorter than 189 characters is padded with spaces. Only the first 189
                    ' bytes are read into the fields.
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    Dim retval As QDBIStruct = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return retval
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_BUDGET.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_BUDGET.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Measures the QDBI layout, so a Nothing array yields 189 spaces rather than
                    ' the HP width.
                    Dim Size As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), Size)
                    Else
                        Dim myBuilder As New System.Text.StringBuilder()
                        For Each b As Byte In byteArray
                            myBuilder.Append(Chr(b))
                        Next
                        Return myBuilder.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BUDGET.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BUDGET.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding()).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_BUDGET.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_BUDGET.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region
    End Structure

    'BDEVOL.D_BUDGET_ACTION TABLE for the Budget Masterfile Actions
    Partial Public Structure D_BUDGET_ACTION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Public Declarations"
        ''' <summary>
        ''' A default-initialized structure leaves Tag and ExtraData as Nothing. Only the String
        ''' constructor creates them, so code that reads them must allow for Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        Public DiNo As String
        Public YrNo As String
        Public Model As String
        Public No As Integer
        Public DiNo2 As String
        Public YrNo2 As String
        Public Model2 As String
        Public DateStamp As Date
        Public DateEnt As Date
        Public Desc As String
        Public Acctclass As String
        Public Amount As Double
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
#End Region

#Region "Private Functions"
        ''' <summary>
        ''' These default instances are used only for Marshal.SizeOf, which depends on the type's
        ''' declared layout. Their array fields being Nothing therefore does not change the sizes
        ''' reported.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' The argument is never read. Calling this constructor only ensures that Tag and ExtraData
        ''' are allocated.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The value is trimmed and upper-cased first, so "qdbi" also reports the QDBI size. Any
        ''' other value, including Nothing or an empty string, reports the legacy layout size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Reports the QDBI record length, 189 bytes at one byte per character.
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_BUDGET_ACTION.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_BUDGET_ACTION.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Reports the HP record length, 198 bytes, for every format name other than
                    ' QDBI.
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>BDEVOL and structure>D_BUDGET_ACTION.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>BDEVOL and structure>D_BUDGET_ACTION.  message>" & ex.Message.ToString &
                            "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

#End Region

    End Structure


End Class
