Partial Public Class PERPAY

#Region "Structure PCCREC"
    Partial Public Structure PCCREC
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>The internal structure used to store actual data for serialization to and from QDBI format</summary>
        Partial Private Structure QDBIStruct

#Region "QDBI Serialization"
            ''' <summary>Marshal this record to a QDBI formatted string.</summary>
            ''' <returns>The structure data as a QDBI formatted string</returns>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf gives the unmanaged size of this structure's layout, so the
                    ' buffer, the unmanaged block and the copy all use that same length.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        ' The whole marshalled block is copied out so the string can still be built
                        ' after the unmanaged memory is released.
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size)
                        ' This free must come after the copy, because the byte array is read from this
                        ' block.
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the string's length equals the
                    ' marshalled size of the record.
                    Return ByteArrayToString(arr)
                Catch ex As System.Exception
                    ' The error is shown to the user and then rethrown. Only the original message
                    ' and stack trace text go into the new exception, because the original
                    ' exception is not attached as its inner exception.
                    Microsoft.VisualBasic.MsgBox(("Error in Internal AsString.  Class>PERPAY and structure>PCCREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PCCREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function ' AsString
            ''' <summary>Internal function to get the structure from the QDBI format string.</summary>
            ''' <param>str String providing the source QDBI formatted data</param>
            ''' <returns>The structure data as an QDBI format structure</returns>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim obj As Object
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is copied to unmanaged memory as ANSI, one byte per character.
                    ' PtrToStructure then reads a full record from this block, so a shorter str
                    ' is first padded with spaces to the marshalled size of the structure.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    obj = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType())
                    Dim retobj As QDBIStruct = Nothing
                    ' If no object comes back, a default QDBIStruct is returned in place of
                    ' Nothing.
                    retobj = If(obj Is Nothing, New QDBIStruct(), DirectCast(obj, QDBIStruct))
                    ' PtrToStructure has already copied the data into a managed value, so freeing
                    ' the block here does not affect the returned record.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return retobj
                Catch ex As System.Exception
                    Microsoft.VisualBasic.MsgBox(("Error in Internal FromString.  Class>PERPAY and structure>PCCREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PCCREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function ' FromString
            ''' <summary>Convert a byte array to a string. </summary>
            ''' <param name="byteArray">Array of Bytes to convert back to string</param>
            ''' <returns>Returns Byte array as a string.  </returns>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim str As String
                Try
                    ' This size is used only when the input is null. In that case the result is a
                    ' string of spaces as long as one QDBI record, so a record size of 10 gives
                    ' ten spaces.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New [String](Microsoft.VisualBasic.Space(1), size)
                    str = ""
                    Dim b As Byte
                    ' Chr maps each byte through the system ANSI code page, which is the same
                    ' single-byte conversion that FromString uses when it reads the string back.
                    For Each b In byteArray
                        str = str & Microsoft.VisualBasic.Chr(b).ToString()
                    Next
                    Return str
                Catch ex As System.Exception
                    Microsoft.VisualBasic.MsgBox(("Error in ByteArrayToString.  Class>PERPAY and structure>PCCREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PCCREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function ' ByteArrayToString
            ''' <summary>Convert a string to a byte array. </summary>
            ''' <returns>Returns the string as an array of Bytes.  </returns>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding is UTF-16 little-endian with two bytes per character, so
                    ' "AB" becomes 4 bytes. ByteArrayToString, by contrast, turns one byte into
                    ' one character.
                    Dim utfEncoding As New System.Text.UnicodeEncoding()

                    Return utfEncoding.GetBytes(str)
                Catch ex As System.Exception
                    Microsoft.VisualBasic.MsgBox(("Error in StringToByteArray.  Class>PERPAY and structure>PCCREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PCCREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function ' StringToByteArray
#End Region

        End Structure

    End Structure
#End Region

#Region "Structure PCDREC"
    Partial Public Structure PCDREC
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>Allows for a case specific data that is not stored in the database.</summary>
        Public Tag As Object
        ''' <summary> Supports Extensible Subordinate Data </summary>
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        ''' <summary>True if record has changed since database read </summary>
        Public IsDirty As Boolean
        Public PcdDiNo As Integer
        Public PcdSsn As Integer
        Public PcdRecNumber As Integer
        Public PcdRecType As String
        Public PcdVdCount As Integer
        Public PcdVersion As String
        Public PcdFreq_1 As String
        Public PcdVdNo_1 As String
        Public PcdEmpeAmount_1 As Double
        Public PcdEmprAmount_1 As Double
        Public PcdIdentNo_1 As String
        Public PcdSubjectivity_1 As String
        Public PcdLimitAmount_1 As Double
        Public PcdType_1 As String
        Public PcdFlag_1 As String
        Public PcdBalAmount_1 As Double
        Public PcdEmpePct_1 As Double
        Public PcdEmprPct_1 As Double
        Public PcdRule_1 As String
        Public PcdDecBal_1 As String
        Public PcdFlagRfu_1 As String
        Public PcdMinAmount_1 As Double
        Public PcdMaxAmount_1 As Double
        Public PcdPlan_1 As String
        Public PcdDateStart_1 As Date
        Public PcdDateEnd_1 As Date
        Public PcdEmpeCompBasis_1 As Double
        Public PcdEmprCompBasis_1 As Double
        Public PcdAuditValidFlag_1 As String
        Public PcdAuditId_1 As String
        Public PcdAuditDate_1 As Date
        Public PcdRfu_1 As String
        Public PcdFreq_2 As String
        Public PcdVdNo_2 As String
        Public PcdEmpeAmount_2 As Double
        Public PcdEmprAmount_2 As Double
        Public PcdIdentNo_2 As String
        Public PcdSubjectivity_2 As String
        Public PcdLimitAmount_2 As Double
        Public PcdType_2 As String
        Public PcdFlag_2 As String
        Public PcdBalAmount_2 As Double
        Public PcdEmpePct_2 As Double
        Public PcdEmprPct_2 As Double
        Public PcdRule_2 As String
        Public PcdDecBal_2 As String
        Public PcdFlagRfu_2 As String
        Public PcdMinAmount_2 As Double
        Public PcdMaxAmount_2 As Double
        Public PcdPlan_2 As String
        Public PcdDateStart_2 As Date
        Public PcdDateEnd_2 As Date
        Public PcdEmpeCompBasis_2 As Double
        Public PcdEmprCompBasis_2 As Double
        Public PcdAuditValidFlag_2 As String
        Public PcdAuditId_2 As String
        Public PcdAuditDate_2 As Date
        Public PcdRfu_2 As String
        Public PcdFreq_3 As String
        Public PcdVdNo_3 As String
        Public PcdEmpeAmount_3 As Double
        Public PcdEmprAmount_3 As Double
        Public PcdIdentNo_3 As String
        Public PcdSubjectivity_3 As String
        Public PcdLimitAmount_3 As Double
        Public PcdType_3 As String
        Public PcdFlag_3 As String
        Public PcdBalAmount_3 As Double
        Public PcdEmpePct_3 As Double
        Public PcdEmprPct_3 As Double
        Public PcdRule_3 As String
        Public PcdDecBal_3 As String
        Public PcdFlagRfu_3 As String
        Public PcdMinAmount_3 As Double
        Public PcdMaxAmount_3 As Double
        Public PcdPlan_3 As String
        Public PcdDateStart_3 As Date
        Public PcdDateEnd_3 As Date
        Public PcdEmpeCompBasis_3 As Double
        Public PcdEmprCompBasis_3 As Double
        Public PcdAuditValidFlag_3 As String
        Public PcdAuditId_3 As String
        Public PcdAuditDate_3 As Date
        Public PcdRfu_3 As String

        ''' <summary>
        ''' These shared instances exist so that GetSize can measure the unmanaged size of each
        ''' layout without building a record.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>Creates a new record with its tag and subordinate data initialized.</summary>
        ''' <param name="dummy">Unused; allows a parameterized structure constructor.</param>
        Public Sub New(ByVal dummy As String)
            ' A default-constructed PCDREC leaves Tag and ExtraData as Nothing, so callers must
            ' use this constructor to get them initialized.
            Tag = New Object()
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)()
        End Sub

        ''' <summary>Returns the size of the record in the given data format.</summary>
        ''' <param name="DataFormatString">"QDBI" for the QDBI format, otherwise the HP format</param>
        ''' <returns>The size of the record in bytes</returns>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The string is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects
            ' the QDBI size. Any other value, including Nothing or an empty string, returns
            ' the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As System.Exception
                    ' The GetSizeQDBI and GetSizeMPE labels in these messages tell apart which
                    ' layout failed to measure.
                    Microsoft.VisualBasic.MsgBox(("Error in GetSizeQDBI.  Class>PERPAY and structure>PCDREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PCDREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As System.Exception
                    Microsoft.VisualBasic.MsgBox(("Error in GetSizeMPE.  Class>PERPAY and structure>PCDREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString))
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PCDREC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function ' GetSize

    End Structure
#End Region

End Class
