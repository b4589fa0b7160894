' Converts fixed-width record text to and from a marshaled structure, and describes a second
' record both as typed managed fields and by its marshaled size. Inside TXGLI21, QDBIStruct lays a
' record out as fixed-width character fields; AsString copies an instance through unmanaged memory
' into text, and FromString pads text to the record width and reads a new instance back from it.
' TXILIMRF holds its values in typed fields and small arrays, and GetSize reports the width of its
' QDBI or HP layout by measuring a shared instance of that layout. Each conversion that fails
' shows a message box and then throws an ApplicationException carrying the original message and
' stack trace.
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure TXGLI21
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' One record as fixed-width character fields in declaration order, whose widths add up to
        ''' 209 characters. AsString and FromString both depend on this order and on these widths,
        ''' so moving, resizing or adding a field shifts every field after it.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txgli21EffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txgli21AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txgli21AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Txgli21Comment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Txgli21CutOff() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21SalPct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21Over_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21Over_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21Over_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21Over_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21Over_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21Over_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21Over_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21Over_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21Over_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21Over_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21Over_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21NotOver_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21NotOver_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21NotOver_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21NotOver_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21NotOver_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21NotOver_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21NotOver_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21NotOver_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21NotOver_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21NotOver_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txgli21NotOver_11() As Char
            ''' <summary>
            ''' The eleven numbered Over, NotOver and Cost fields sit back to back at 4, 4 and 5
            ''' characters each. For example, Cost_1 starts at character 154, counting from zero, in
            ''' the record text: 62 for the first five fields, plus 4 for SalPct, plus 44 for the
            ''' Over fields and 44 for the NotOver fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txgli21Cost_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txgli21Cost_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txgli21Cost_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txgli21Cost_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txgli21Cost_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txgli21Cost_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txgli21Cost_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txgli21Cost_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txgli21Cost_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txgli21Cost_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend Txgli21Cost_11() As Char

            ''' <summary>
            ''' The structure is copied into a new unmanaged block of its marshaled size, that block
            ''' is copied back into a byte array of the same size, and each byte becomes one
            ''' character. The result is therefore as long as the marshaled record.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim qdbiSize = Marshal.SizeOf(Me)
                    Dim myByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrMyStructure As IntPtr = Marshal.AllocHGlobal(qdbiSize)

                    Try
                        Marshal.StructureToPtr(Me, ptrMyStructure, True)
                        Marshal.Copy(ptrMyStructure, myByteArray, 0, qdbiSize)
                    Finally
                        ' Freeing the block in Finally releases it even when StructureToPtr or
                        ' Copy throws.
                        Marshal.FreeHGlobal(ptrMyStructure)
                    End Try

                    AsString = ByteArrayToString(myByteArray)
                Catch ex As Exception
                    ' The error is shown to the user first and then raised again as a new
                    ' ApplicationException whose text holds the original message and stack trace.
                    ' The original exception is not attached as its inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXGLI21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXGLI21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new record parsed from the text. Me supplies only the size and the type,
            ''' and its own fields stay unchanged. Text longer than the record is not cut, but only
            ''' the first record-width bytes are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    ' The text is converted to ANSI bytes in unmanaged memory. Shorter text is
                    ' first padded with spaces to a full record, because PtrToStructure reads a
                    ' full record's width from this buffer.
                    Dim pBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure builds a fresh structure from the first size bytes and fills
                    ' the character arrays in field order, so the first eight characters become
                    ' Txgli21EffDate and the next eight become Txgli21AuditDate.
                    Dim result = CType(Marshal.PtrToStructure(pBuffer, Me.GetType), QDBIStruct)
                    ' The buffer is released only after the structure has been built, because
                    ' PtrToStructure reads from it.
                    Marshal.FreeHGlobal(pBuffer)
                    FromString = result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXGLI21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXGLI21.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Each byte is mapped to one character with Chr, so the output has exactly as many
            ''' characters as the array has bytes.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The length is used only when no array is given. In that case a string of
                    ' that many spaces stands in as a blank record.
                    Dim length As Integer = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        Return New String(CChar(Space(1)), length)
                    Else
                        Dim stringBuilder As New System.Text.StringBuilder()
                        For Each bytevalue As Byte In byteArray
                            stringBuilder.Append(Chr(bytevalue))
                        Next
                        Return stringBuilder.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString." & "  Class>" & "PERPAY" & " and structure>" & "TXGLI21" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString." & "  Class>" & "PERPAY" & " and structure>" & "TXGLI21" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses UTF-16, which gives two bytes per character, so the output is twice the text
            ''' length. It does not match the one-byte-per-character form that ByteArrayToString
            ''' reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim ue As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
                    Return ue.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "TXGLI21" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray." & "  Class>" & "PERPAY" & " and structure>" & "TXGLI21" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

#Region "TXILIMRF"

    Partial Public Structure TXILIMRF
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public TxilimrfEffDate As Date
        Public TxilimrfAuditDate As Date
        Public TxilimrfAuditId As String
        Public TxilimrfComment As String
        ''' <summary>
        ''' The rate, minimum and survivor-benefit fields are declared As Object, so they may hold
        ''' Nothing or any boxed value, and code reading them has to check the type before doing
        ''' arithmetic.
        ''' </summary>
        Public TxilimrfEeRate As Object
        Public TxilimrfEeDeduct As Double
        Public TxilimrfEeMin As Object
        Public TxilimrfEeMinFactor As Double
        Public TxilimrfSurvBenRate As Object
        Public TxilimrfErRate As Object
        Public TxilimrfComment02 As String

        ''' <summary>
        ''' ArraySize gives a count of five, while the constructor allocates each array with an
        ''' upper bound of 5. In Visual Basic that gives six elements, indices 0 through 5.
        ''' </summary>
        <ArraySize(5)> Public TxilimrfPayCode() As String
        <ArraySize(5)> Public TxilimrfTs() As String
        <ArraySize(5)> Public TxilimrfEmpeRate() As Object
        <ArraySize(5)> Public TxilimrfEmpeFactor() As Object
        <ArraySize(5)> Public TxilimrfEmprRate() As Object
        <ArraySize(5)> Public TxilimrfEmprFactor() As Object

        ''' <summary>
        ''' The argument is never read. A structure created without this constructor leaves Tag,
        ''' ExtraData and all six arrays as Nothing, so code that indexes the arrays needs an
        ''' instance made here.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            TxilimrfPayCode = New String(5) {}
            TxilimrfTs = New String(5) {}
            TxilimrfEmpeRate = New Object(5) {}
            TxilimrfEmpeFactor = New Object(5) {}
            TxilimrfEmprRate = New Object(5) {}
            TxilimrfEmprFactor = New Object(5) {}
        End Sub

        ''' <summary>
        ''' The value is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects the
        ''' QDBI size. Any other value, including Nothing or an empty string, returns the HP
        ''' size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    'can do anything with one of these to get method (nothing is passed by reference)... use my own
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' Any format other than QDBI, including an unrecognized one, is measured with the
                ' HP layout.
                Try
                    'can do anything with one of these to get method (nothing is passed by reference)... use my own
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' These shared instances are only passed to Marshal.SizeOf, which measures the unmanaged
        ''' layout of their type. Their default contents are therefore enough, and they are never
        ''' filled.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

    End Structure
#End Region

End Class
