Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure D_PAY_RETIREMENT
        Implements IMasterfileRetriever


        ''' <summary>For internal use only.</summary>
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure QDBIStruct
            ''' <summary>
            ''' Each char field takes one byte under the default ANSI char set, so the packed
            ''' record is the sum of the SizeConst values, 199 bytes. Fields map to text columns
            ''' in declaration order: PptDiNo is columns 1-3, PptSsn 4-12, PptYrNo 13-16.
            ''' Reordering or resizing a field shifts every later column.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> _
                Friend PptDiNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> _
                Friend PptSsn() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
                Friend PptYrNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
                Friend PptSeqNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
                Friend PptRetSeqNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
                Friend PptDateStart() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
                Friend PptDateEnd() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
                Friend PptBaseHours() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)> _
                Friend PptHoursDay() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
                Friend PptEarnings() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
                Friend PptAnnualRetBase() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
                Friend PptApptId() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
                Friend PptExpectedPayPeriod() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
                Friend PptServiceType() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
                Friend PptEarningsType() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
                Friend PptTimeBase() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
                Friend PptTypeRfu_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
                Friend PptTypeRfu_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
                Friend PptTypeRfu_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
                Friend PptTypeRfu_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
                Friend PptTypeRfu_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
                Friend PptAmountRfu_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
                Friend PptAmountRfu_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
                Friend PptAmountRfu_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
                Friend PptAmountRfu_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
                Friend PptAmountRfu_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
                Friend PptFlag01() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
                Friend PptFlag02() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
                Friend PptFlag03() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
                Friend PptFlag04() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
                Friend PptFlag05() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
                Friend PptFlag06() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
                Friend PptFlag07() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
                Friend PptFlag08() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
                Friend PptFlag09() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
                Friend PptFlag10() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
                Friend PptAuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
                Friend PptAuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
                Friend PptAuditTime() As Char


            ''' <summary> Fills structure from a string. </summary>
            ''' <param name="str"> String to parse out and assign to each value respectively. </param>
            ''' <returns> QDBIStruct </returns>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' Returns a new structure and leaves Me unchanged; Me only supplies the layout
                ' and type.
                Dim returnStruct As New QDBIStruct

                Try
                    Dim len As Integer = Marshal.SizeOf(Me)
                    ' The text is converted to ANSI with the system code page, one byte per
                    ' character. PtrToStructure then reads Marshal.SizeOf bytes from the
                    ' start, so a shorter text is first padded with spaces to 199 characters.
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))

                    ' The char arrays are copied into managed memory here, which is why the
                    ' unmanaged buffer can be released on the next line.
                    returnStruct = CType(Marshal.PtrToStructure(i, Me.GetType), QDBIStruct)

                    Marshal.FreeHGlobal(i)

                    Return returnStruct

                Catch ex As Exception
                    ' Errors are shown in a dialog and then rethrown as ApplicationException.
                    ' The original message and stack trace survive only as text in the new
                    ' message, not as InnerException.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_RETIREMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_RETIREMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary> Returns the structure as a string. </summary>
            ''' <returns> String </returns>
            Friend Function AsString() As String
                Try
                    ' Fixed-length arrays are written at exactly SizeConst bytes, so the
                    ' output length is always the structure size. An array of the wrong length
                    ' makes the marshaller throw, which ends up in the handler below.
                    Dim structsize As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim i As IntPtr = Marshal.AllocHGlobal(structsize)

                    Try
                        Marshal.StructureToPtr(Me, i, True)
                        ' The bytes are copied out before the unmanaged block is freed. The
                        ' returned string never refers to that block.
                        Marshal.Copy(i, bytes, 0, structsize)
                    Finally
                        Marshal.FreeHGlobal(i)
                    End Try

                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_RETIREMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_RETIREMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary> Converts bytes to string. </summary>
            ''' <param name="byteArray"> Array of bytes. </param>
            ''' <returns> String </returns>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The width is taken from sQDBIInt so that a missing array still yields a
                    ' full-width record.
                    Dim structSize As Integer = Marshal.SizeOf(sQDBIInt)

                    ' A Nothing array gives a blank record of spaces with the structure's
                    ' width. An empty array gives an empty string.
                    If byteArray Is Nothing Then
                        Return New String(" ", structSize)
                    End If

                    Dim sReturn As String = ""

                    For Each byteElement As Byte In byteArray
                        ' Chr maps each byte through the current ANSI code page, one character
                        ' per byte. Bytes at 128 and above therefore depend on the machine's
                        ' code page, and the result's length always equals the array's length.
                        sReturn = CStr(sReturn & Chr(byteElement).ToString)
                    Next byteElement

                    Return sReturn

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_RETIREMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_RETIREMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary> Converts string to byte array. </summary>
            ''' <param name="str"> String. </param>
            ''' <returns> Byte() </returns>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UTF-16 produces two bytes per character, for example "AB" gives 4 bytes.
                    ' The result is not the inverse of ByteArrayToString and does not match
                    ' the one-byte-per-char packed layout.
                    Dim encoding As New UnicodeEncoding
                    Return encoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_RETIREMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_RETIREMENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


        End Structure

    End Structure

    ''' <summary> Represents a single record in file called EMP_ACH_DISTRIBUTION. </summary>
    Partial Public Structure EMP_ACH_DISTRIBUTION
        Implements IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>For internal use only.</summary>
        Private Shared sHPInt As HPStruct = Nothing
        ''' <summary>For internal use only.</summary>
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' VB structures cannot declare a parameterless constructor, so the unused argument
        ''' exists only to allow this one. A record created with New EMP_ACH_DISTRIBUTION() or
        ''' by default has Tag and ExtraData set to Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary> Dirty indicates that the data was changed and the record requires updating. </summary>
        Public IsDirty As Boolean
        ''' <summary> Property EadDiSsn type A size 12 </summary>
        Public EadDiSsn As String
        ''' <summary> Property EadSsn type A size 9 </summary>
        Public EadSsn As String
        ''' <summary> Property EadEmpAchSeq type A size 2 </summary>
        Public EadEmpAchSeq As String
        ''' <summary> Property EadName type A size 25 </summary>
        Public EadName As String
        ''' <summary> Property EadRSeqNo type N size 2 </summary>
        Public EadRSeqNo As Integer
        ''' <summary> Property EadSSeqNo type N size 2 </summary>
        Public EadSSeqNo As Integer
        ''' <summary> Property EadClass type A size 2 </summary>
        Public EadClass As String
        ''' <summary> Property EadValueFlag type A size 1 </summary>
        Public EadValueFlag As String
        ''' <summary> Property EadPctValue type N size 4.2 </summary>
        Public EadPctValue As Double
        ''' <summary> Property EadAmtValue type N size 10.2 </summary>
        Public EadAmtValue As Double
        ''' <summary> Property EadCode type A size 2 </summary>
        Public EadCode As String
        ''' <summary> Property EadAbaRouting type A size 9 </summary>
        Public EadAbaRouting As String
        ''' <summary> Property EadBankAcct type A size 17 </summary>
        Public EadBankAcct As String
        ''' <summary> Property EadUseFlag type A size 1 </summary>
        Public EadUseFlag As String
        ''' <summary> Property EadPrenoteSetupDate type D size 8 </summary>
        Public EadPrenoteSetupDate As Date
        ''' <summary> Property EadMadeLiveDatePaid type D size 8 </summary>
        Public EadMadeLiveDatePaid As Date
        ''' <summary> Property EadMadeLiveWrNo type A size 4 </summary>
        Public EadMadeLiveWrNo As String
        ''' <summary> Property EadMadeLivePayName type A size 25 </summary>
        Public EadMadeLivePayName As String
        ''' <summary> Property EadMadeLiveDate type D size 8 </summary>
        Public EadMadeLiveDate As Date
        ''' <summary> Property EadLastUsedWrNo type A size 4 </summary>
        Public EadLastUsedWrNo As String
        ''' <summary> Property EadLastUsedAmount type N size 10.2 </summary>
        Public EadLastUsedAmount As Double
        ''' <summary> Property EadLastUsedDatePaid type D size 8 </summary>
        Public EadLastUsedDatePaid As Date
        ''' <summary> Property EadLastUsedPayName type A size 25 </summary>
        Public EadLastUsedPayName As String
        ''' <summary> Property EadLastUsedDate type D size 8 </summary>
        Public EadLastUsedDate As Date
        ''' <summary> Property EadAuditId type A size 8 </summary>
        Public EadAuditId As String
        ''' <summary> Property EadAuditDate type D size 8 </summary>
        Public EadAuditDate As Date
        ''' <summary> Property EadAuditTime type N size 4 </summary>
        Public EadAuditTime As Integer

        ''' <summary> Allows you to get size of this structure. </summary>
        ''' <param name="DataFormatString">Identified for which property to get the size. Either "MPE" or "QDBI" can be used.</param>
        ''' <returns>Returns size in bytes of structure that matches the format data structure.</returns>
        Public shared Shadows Function GetSize(byval DataFormatString As string) As Integer
            ' The name is trimmed and upper-cased first, as in AsString. "", Nothing and any
            ' other text all fall through to the MPE size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' This measures the layout of the shared instance; its field values do not
                    ' affect the size.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The MPE size comes from HPStruct, and the QDBI size comes from
                    ' QDBIStruct. Changing either layout changes only its own format's size.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>EMP_ACH_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
