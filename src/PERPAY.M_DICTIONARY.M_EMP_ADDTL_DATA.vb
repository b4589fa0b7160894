' Converts PERPAY dictionary records between fixed-width text and a marshalled structure, and
' sizes and initializes the employee additional data record. QDBIStruct.AsString writes the
' structure into unmanaged memory and turns each byte into one character. FromString does the
' reverse by reading an ANSI copy of the string back in field order, so text from AsString can be
' passed to FromString to rebuild the record. M_EMP_ADDTL_DATA keeps shared layout instances so
' GetSize can measure the QDBI or HP record length. A method that fails shows a message box, then
' throws an ApplicationException carrying the original message and stack text as plain text.
Imports LorroZo.QSSNETBase
Imports LorroZo.QSSNETBase.Constants
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class PERPAY

#Region " Structure definitions for PERPAY. "

    Partial Public Structure M_DICTIONARY
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Fixed-width record layout: each field marshals as an inline char array of the stated
        ''' width. The widths add up to 178 characters, and the declaration order is the order of
        ''' the fields in the text form.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend MdcFieldName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend MdcName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)> Friend MdcDataSet() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=56)> Friend MdcItemName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdcItemType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdcEditType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MdcItemLen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MdcSubItemStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MdcSubItemNumChars() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MdcNumDecPlaces() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend MdcRetrievalTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdcAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdcAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MdcAuditTime() As Char

            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte

                    ' The copy goes through unmanaged memory because only the marshalled form has
                    ' the fixed-width layout. The Finally block frees the buffer even when
                    ' StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' Each byte becomes one character, so the result has exactly iSize characters.
                    AsString = ByteArrayToString(arr)
                Catch e As Exception
                    MsgBox($"Error in Internal AsString.  Class>PERPAY and structure>M_DICTIONARY.  message>{e.Message.ToString}<stacktrace>{e.StackTrace.ToString}")
                    Throw New ApplicationException($"Error in Internal AsString.  Class>PERPAY and structure>M_DICTIONARY.  message>{e.Message.ToString}<stacktrace>{e.StackTrace.ToString}")
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' The string is converted to ANSI bytes and read back in field declaration
                    ' order, so it should be in the same layout AsString produces; a shorter one
                    ' is first padded with spaces to a full record.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' PtrToStructure reads only iSize bytes, so characters past the record length
                    ' are ignored; padding matters only for shorter input, e.g. a 10-character
                    ' string gets 168 trailing spaces when iSize is 178.
                    Dim internalStruct As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    ' The buffer is freed here, after the structure has been copied out of it.
                    Marshal.FreeHGlobal(ptr)

                    FromString = internalStruct
                Catch e As Exception
                    MsgBox($"Error in Internal FromString.  Class>PERPAY and structure>M_DICTIONARY.  message>{e.Message.ToString}<stacktrace>{e.StackTrace.ToString}")
                    Throw New ApplicationException($"Error in Internal FromString.  Class>PERPAY and structure>M_DICTIONARY.  message>{e.Message.ToString}<stacktrace>{e.StackTrace.ToString}")
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim i As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' With no bytes, a blank record of i spaces is returned instead of an
                        ' empty string.
                        Return New String(Space(1), i)
                    Else
                        Dim Str As New Text.StringBuilder
                        For Each a As Byte In byteArray
                            ' Chr maps each byte value to a single character, so the string length
                            ' always equals the byte count.
                            Str.Append(Chr(a))
                        Next
                        Return Str.ToString()
                    End If
                Catch e As Exception
                    MsgBox($"Error in ByteArrayToString.  Class>PERPAY and structure>M_DICTIONARY.  message>{e.Message.ToString}<stacktrace>{e.StackTrace.ToString}")
                    Throw New ApplicationException($"Error in ByteArrayToString.  Class>PERPAY and structure>M_DICTIONARY.  message>{e.Message.ToString}<stacktrace>{e.StackTrace.ToString}")
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New Text.UnicodeEncoding
                    ' UnicodeEncoding produces UTF-16 with two bytes per character, so a
                    ' 178-character record becomes 356 bytes, not 178.
                    Return enc.GetBytes(str)
                Catch e As Exception
                    MsgBox($"Error in StringToByteArray.  Class>PERPAY and structure>M_DICTIONARY.  message>{e.Message.ToString}<stacktrace>{e.StackTrace.ToString}")
                    Throw New ApplicationException($"Error in StringToByteArray.  Class>PERPAY and structure>M_DICTIONARY.  message>{e.Message.ToString}<stacktrace>{e.StackTrace.ToString}")
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure M_EMP_ADDTL_DATA
        Implements IMasterfileRetriever
        ' ** Structure additions.
        Public Tag As Object
        ''' <summary>
        ''' Holds values outside the fixed record fields; it stays Nothing unless the String
        ''' constructor runs.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DiSsn As String
        Public Ssn0 As Integer
        Public Ssn As Integer
        <ArraySize(5)> Public Ea6x2() As String
        <ArraySize(5)> Public Ea6x4() As String
        <ArraySize(5)> Public Ea6x6() As String
        <ArraySize(5)> Public Ea6x8() As String
        <ArraySize(5)> Public Ea6x10() As String
        Public ParmAvailable As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer

        ''' <summary>
        ''' GetSize passes these to Marshal.SizeOf, which depends only on their layout, not on their
        ''' field values.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so the argument is ignored. A value
        ''' created without this constructor leaves Tag, ExtraData and the five arrays set to
        ''' Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' New String(5) {} gives upper bound 5, so each array has six slots, indexes 0 through
            ' 5.
            Ea6x2 = New String(5) {}
            Ea6x4 = New String(5) {}
            Ea6x6 = New String(5) {}
            Ea6x8 = New String(5) {}
            Ea6x10 = New String(5) {}
        End Sub

        ''' <summary>
        ''' The string is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects
        ''' the QDBI layout. Any other value, including Nothing, returns the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' ** Data format type and length follows, structure-dependent.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' Returning here means the HP size below is reached only when the format is not
                ' QDBI.
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox($"Error in GetSizeQDBI.  Class>PERPAY and structure>M_EMP_ADDTL_DATA.  message>{e.Message.ToString}<stacktrace>{e.StackTrace.ToString}")
                    Throw New ApplicationException($"Error in GetSizeQDBI.  Class>PERPAY and structure>M_EMP_ADDTL_DATA.  message>{e.Message.ToString}<stacktrace>{e.StackTrace.ToString}")
                End Try
            End If

            ' This is the default for any other format string, including Nothing or an empty
            ' string.
            Try
                Return Marshal.SizeOf(sHPInt)
            Catch e As Exception
                MsgBox($"Error in GetSizeMPE.  Class>PERPAY and structure>M_EMP_ADDTL_DATA.  message>{e.Message.ToString}<stacktrace>{e.StackTrace.ToString}")
                Throw New ApplicationException($"Error in GetSizeMPE.  Class>PERPAY and structure>M_EMP_ADDTL_DATA.  message>{e.Message.ToString}<stacktrace>{e.StackTrace.ToString}")
            End Try

        End Function
    End Structure

#End Region

End Class
