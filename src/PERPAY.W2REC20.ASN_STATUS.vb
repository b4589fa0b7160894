' Converts a fixed-width W2REC20 record between a .NET string and a sequential 1024-byte unmanaged
' layout, and reports the byte width of the ASN_STATUS layouts. QDBIStruct describes the record
' field by field. AsString marshals an instance into unmanaged memory and turns each byte into one
' character. FromString pads a string to full width, copies it out as ANSI and marshals it back
' into a new QDBIStruct. ASN_STATUS carries a status row as public fields plus tagging members,
' and GetSize returns the marshalled size of its shared QDBIStruct or HPStruct instance. Each
' marshalling, conversion and sizing method shows a failure in a message box, then rethrows it as
' an ApplicationException.
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

#Region "Structure W2REC20"
    Partial Public Structure W2REC20
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Define QDBI View"
        ''' <summary>
        ''' Pack 1 and CharSet.Ansi make each Char of a ByValArray marshal to exactly one byte with
        ''' no padding between fields. The record width is therefore the sum of the SizeConst
        ''' values, which comes to 1024 bytes. Each field's offset is the sum of the sizes above it:
        ''' Ssn spans bytes 3 to 11 and FedGross spans bytes 213 to 222. Reordering fields or
        ''' changing any SizeConst shifts every later offset.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)> _
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
                            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
                            Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend EmpType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
                            Friend ExtrefNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                            Friend TaxYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
                            Friend DateChanged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
                            Friend LastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
                            Friend FirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                            Friend Mi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                            Friend Suffix() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
                            Friend Street() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> _
                            Friend City() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                            Friend State() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
                            Friend ZipCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend ZipDash() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                            Friend ZipExt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                            Friend PcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                            Friend RetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                            Friend PayLoc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                            Friend PayLoc2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
                            Friend BirthYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                            Friend ExemSit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> _
                            Friend EmpInfoRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
                            Friend ControlDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
                            Friend ControlSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                            Friend StateCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend HandEnteredFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend RetFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend SsnFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend W23pSlFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend RetplanFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend StatEmployee() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend RecordSource() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend StateGrossIsValid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend SuffixIsValid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend SuppressW2Print() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend SsnChgFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
                            Friend FlagRfu() As Char
            ''' <summary>
            ''' The money fields from here on are ten-character text slots. Nothing in this
            ''' structure parses them as numbers, so their format is whatever the record string
            ''' supplies.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend FedGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend FicaGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Fica() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend MedicareGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Medicare() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Fit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Sit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Sdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Eic() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend CarAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend FringeOther() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend NtxGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Gli() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Sui() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend NqpNon457() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Nqp457() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Eme() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend StateGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend RetAddBack() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend DepCare() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend LocalGross1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend LocalTax1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend LocalGross2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend LocalTax2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                            Friend LocalCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                            Friend LocalCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend DcCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend DcEmpe() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend DcEmpr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend AddDcCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend AddDcEmpe1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend AddDcEmpr1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend AddDcCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend AddDcEmpe2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend AddDcEmpr2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend AddDcCode3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend AddDcEmpe3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend AddDcEmpr3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend SickPay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Ret1Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Ret2Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Ret3Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Section125() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend OtherNtx() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend UncollOasdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend UncollMedi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                            Friend CityCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                            Friend CityCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend CityGross1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend CityTax1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend CityGross2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend CityTax2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend FitAddbackGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend EmployerHsa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend SitAddbackGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Roth401k() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Roth403b() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend EmployerMsa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Seber() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend AdoptionBen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend HireExemWages() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend EmployerHealth() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend Roth457b() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend EmployerHealthAdj() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend StateNtxGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend StateOtherNtx() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend RfuAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend RfuAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend RfuAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
                            Friend RfuAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
                            Friend SsnChgDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
                            Friend ActualSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
                            Friend FaUseFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=23)> _
                            Friend FaStateProvince() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
                            Friend FaPostalCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
                            Friend FaCountryCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=34)> _
                            Friend FaCountryName() As Char
            ''' <summary>
            ''' These 83 characters bring the layout to exactly 1024 bytes, since the fields above
            ''' it end at byte 941. Adding a field without shrinking this one changes what
            ''' Marshal.SizeOf reports for the whole record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=83)> _
                            Friend Rfu() As Char

            ''' <summary>
            ''' Copies the structure into an unmanaged block of Marshal.SizeOf bytes and reads that
            ''' block back into a managed byte array. It then builds a string with one character per
            ''' byte, so a full record yields a 1024-character string laid out at the offsets
            ''' declared above.
            ''' </summary>
            Friend Function AsString() As String
                Dim a As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim data As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    ' The block is released in the Finally, so a failing StructureToPtr or Copy
                    ' does not leave it allocated.
                    Dim dynamicStringHandle As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, dynamicStringHandle, True)
                        Marshal.Copy(dynamicStringHandle, data, 0, size)
                    Finally
                        Marshal.FreeHGlobal(dynamicStringHandle)
                    End Try
                    ' The string is built only after the unmanaged block is freed, working from
                    ' the managed copy in data.
                    a = ByteArrayToString(data)
                Catch ex As Exception
                    ' MsgBox is modal, so the caller receives the exception only after the box is
                    ' dismissed. The message and stack text are folded into the new exception's
                    ' message, and the original exception is not attached as its inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return a
            End Function
            ''' <summary>
            ''' Parses a record string into a new structure and leaves this instance unchanged.
            ''' PtrToStructure reads Marshal.SizeOf bytes from the buffer, so a shorter str is
            ''' first padded with spaces to one full record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim [structure] As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' PadRight only lengthens the string. A 100-character input becomes 1024
                    ' characters, while a longer input is passed whole and PtrToStructure still
                    ' reads just its first size bytes. StringToHGlobalAnsi converts through the
                    ' system ANSI code page and adds a terminating null after the padded text.
                    Dim buffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Me.GetType is QDBIStruct, so the result is a fresh instance whose arrays are
                    ' filled from consecutive slices of the buffer. For example, characters 4 to
                    ' 12 of the padded string land in Ssn.
                    [structure] = CType(Marshal.PtrToStructure(buffer, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(buffer)
                    Return [structure]
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to one character through Chr, so the string length always equals the
            ''' array length. Chr resolves bytes above 127 through the current ANSI code page rather
            ''' than treating them as Unicode code points.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim asciiD As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a string of spaces as long as the marshalled
                        ' sQDBIInt, rather than an empty string. Space(1) is a single blank,
                        ' converted here to the Char to repeat.
                        Return New String(CType(Space(1), Char), asciiD)
                    End If
                    Dim str As String = ""
                    For Each b As Byte In byteArray
                        str &= Chr(b).ToString
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC20." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC20." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian, two bytes per character, so a
            ''' 1024-character record becomes 2048 bytes. That differs from the
            ''' one-byte-per-character form that AsString produces and FromString reads. A Nothing
            ''' str makes GetBytes throw, which is rethrown as an ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC20.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
#End Region
    End Structure
#End Region

#Region "Structure ASN_STATUS"
    ''' <summary>Structure with properties and methods for handling Status Code to Name Conversions.</summary>
    Partial Public Structure ASN_STATUS
        Implements TELTANORNetBase.IMasterfileRetriever

        ' generic properties that allow tagging of the data object
        Public Tag As Object
        ''' <summary>
        ''' Tag and ExtraData are reference types, so copying an ASN_STATUS copies only the
        ''' references. Every copy then shares the same dictionary and tag object.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' The parameter is ignored and serves only to give the structure a constructor. A Visual
        ''' Basic structure cannot declare a parameterless Sub New, so a value made with New
        ''' ASN_STATUS() or left at its default keeps Tag and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' GetSize measures these shared instances instead of creating a structure on each call.
        ''' Marshal.SizeOf depends only on their type's layout, so their field contents never affect
        ''' the result.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The string is trimmed and upper-cased first, so any casing of "QDBI" selects the
            ' QDBI layout. Any other value, including Nothing, falls through to the HPStruct
            ' size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' The Try wraps only the sizing call, so a layout that cannot be marshalled is
                ' reported with the QDBI label. The HP branch below does the same with its own
                ' label.
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>ASN_STATUS." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>ASN_STATUS." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>ASN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>ASN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' The status row is held as plain public fields with no validation. The audit stamp is
        ''' split into a DateTime in AstAuditDate and an Integer in AstAuditTime, so code comparing
        ''' stamps has to read both fields.
        ''' </summary>
        Public AstDist As String
        Public AstStatus As String
        Public AstName As String
        Public AstNameAbbr As String
        Public AstAuditId As String
        Public AstAuditDate As DateTime
        Public AstAuditTime As Integer
        ''' <summary>
        ''' Because ASN_STATUS is a value type, each copy has its own IsDirty. Setting it on a copy
        ''' taken from a collection or a return value does not mark the original.
        ''' </summary>
        Public IsDirty As Boolean

    End Structure
#End Region

End Class
