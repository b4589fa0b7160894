' Lays out one fixed-width record as a marshalable structure of Char arrays and converts between
' that structure and a single string in which each field sits at a fixed position. W2REC18 exposes
' the conversion through its IMasterfileRetriever implementation, passing the format string on to
' its own AsString and FromString overloads. Inside the nested HPStruct, AsString marshals the
' fields to unmanaged memory, copies the bytes out and turns each byte into one character.
' FromString goes the other way: it copies a padded string into unmanaged memory as ANSI and
' marshals it back into a new structure. Every helper shows a message box and then rethrows as an
' ApplicationException.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.TELTANORBaseUtilities
Imports LorroZo.TELTANORNetShared.TELTANORSharedUtilities

Partial Public Class PERPAY

    Partial Public Structure W2REC18
        Implements TELTANORNetBase.IMasterfileRetriever

        '------------------------------------------------------------------------------------------------------------------
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' The obj argument is not read, so the string always comes from this instance's own
            ' AsString overload together with DataFormatString.
            Return AsString(DataFormatString)
        End Function  'ObjectToString
        '------------------------------------------------------------------------------------------------------------------
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Returns whatever FromString yields for str and the format. The current instance is
            ' not changed by this call.
            Return FromString(str, DataFormatString)
        End Function  'StringToObject
        '------------------------------------------------------------------------------------------------------------------

        Private Structure HPStruct
            ''' <summary>
            ''' Field order and SizeConst together set the record layout. Each field is a ByValArray
            ''' of Char, and with the default ANSI character marshaling each Char takes one byte.
            ''' The widths add up to 1024 bytes, so DiNo occupies offsets 0-1, Filler offset 2 and
            ''' Ssn offsets 3-11. Inserting, removing or resizing a field shifts every later offset
            ''' and changes SizeOf, which both conversions depend on.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EmpType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ExtrefNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TaxYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChanged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend LastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend FirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Mi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Suffix() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Street() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend City() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend State() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ZipCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ZipDash() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ZipExt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BirthYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExemSit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend EmpInfoRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend ControlDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ControlSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StateCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HandEnteredFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend W23pSlFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetplanFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StatEmployee() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RecordSource() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StateGrossIsValid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SuffixIsValid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SuppressW2Print() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnChgFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend FlagRfu() As Char
            ''' <summary>
            ''' This field and the later ten-character fields are stored as plain text of exactly
            ''' that width. No numeric conversion happens in this structure.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FedGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FicaGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fica() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend MedicareGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Medicare() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eic() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CarAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FringeOther() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NtxGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Gli() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sui() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NqpNon457() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Nqp457() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eme() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RetAddBack() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DepCare() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DcCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpe() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SickPay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret1Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret2Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret3Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Section125() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend OtherNtx() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollOasdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollMedi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FitAddbackGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHsa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SitAddbackGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth401k() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth403b() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerMsa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Seber() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AdoptionBen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend HireExemWages() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealth() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth457b() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealthAdj() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateNtxGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateOtherNtx() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend SsnChgDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend ActualSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FaUseFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=23)> Friend FaStateProvince() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Friend FaPostalCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FaCountryCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=34)> Friend FaCountryName() As Char
            ''' <summary>
            ''' The 83 characters here bring the running total to exactly 1024. That running total
            ''' comes to 941 after FaCountryName.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=83)> Friend Rfu() As Char

            '------------------------------------------------------------------------------------------------------------------
            Friend Function AsString() As String
                Try
                    ' SizeOf is taken from the marshaled layout, not from the managed field
                    ' arrays, so it is 1024 however long the arrays currently are.
                    Dim intSizeOfStruct As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    ' Unmanaged scratch buffer of exactly one record. StructureToPtr writes the
                    ' fields into it in declaration order.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(intSizeOfStruct)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        ' Copies all intSizeOfStruct bytes into the managed array, so byteArray
                        ' holds one byte per marshaled Char, in field order.
                        System.Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, intSizeOfStruct)
                    Finally
                        ' Runs in the Finally block, so the unmanaged buffer is released even if
                        ' StructureToPtr or Copy throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so a 1024-byte record yields a
                    ' 1024-character string whose positions match the field offsets.
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' The caller gets an ApplicationException whose text holds the original
                    ' message and stack trace. The original exception is not attached, so its type
                    ' is lost to the caller.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function  'AsString
            '------------------------------------------------------------------------------------------------------------------
            Friend Function FromString(ByVal str As String) As HPStruct

                ' Built fresh from the string. Me is used only for its size and type, so this
                ' instance's fields are never changed.
                Dim returnStruct As HPStruct
                Dim intSizeOfStruct As Integer
                Try
                    intSizeOfStruct = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A Nothing str is passed through unpadded. Any other str shorter than one
                    ' record is padded on the right with spaces, so 100 characters become 1024. A
                    ' longer str is left as is: for 1030 characters, PtrToStructure reads only the
                    ' first 1024 bytes and ignores the last six.
                    Dim ptrToStruct As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSizeOfStruct)))
                    ' PtrToStructure reads SizeOf(Me) bytes from the start of the buffer, so a
                    ' shorter str was padded with spaces to one full record; field boundaries
                    ' come only from position, never from separators.
                    returnStruct = Runtime.InteropServices.Marshal.PtrToStructure(ptrToStruct, Me.GetType)
                    ' The ANSI copy made by StringToHGlobalAnsi has to be freed explicitly once
                    ' PtrToStructure has built the managed copy.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrToStruct)
                    Return returnStruct
                Catch ex As Exception
                    ' Same reporting as AsString: a message box first, then an
                    ' ApplicationException carrying the message and stack trace as text.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function  'FromString
            '------------------------------------------------------------------------------------------------------------------
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The length of the blank record is taken from sHPInt, not from the array
                    ' passed in. It matters only in the Nothing branch.
                    Dim intSizeOfStruct As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then  ' The byteArray contains no data.
                        ' A missing array yields a full-width string of spaces rather than an
                        ' empty string, so fixed-position reads of the result still find every
                        ' field.
                        Return New String(CChar(Space(1)), intSizeOfStruct)
                    Else
                        Dim strTemp As String = ""
                        ' Chr maps each byte value to exactly one character, so the output length
                        ' always equals the array length. The string grows by concatenation, one
                        ' character per byte.
                        For Each b As Byte In byteArray
                            strTemp &= Chr(b).ToString
                        Next b
                        Return strTemp
                    End If

                Catch ex As Exception
                    ' Errors from Chr or SizeOf reach the caller only as an ApplicationException
                    ' after the message box has been shown.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function  'ByteArrayToString
            '------------------------------------------------------------------------------------------------------------------
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian, which takes two bytes per
                    ' character, so a 1024-character record becomes 2048 bytes. That byte count
                    ' and those offsets do not line up with the one-byte-per-Char layout that
                    ' AsString and FromString use.
                    Dim encoding As System.Text.Encoding = New System.Text.UnicodeEncoding
                    ' GetBytes throws ArgumentNullException for a Nothing str. The Catch below
                    ' turns that into the usual message box and ApplicationException.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    ' Uses the same reporting pattern as the other helpers, so every failure in
                    ' this structure surfaces to callers as an ApplicationException.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC18.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function  'StringToByteArray
            '------------------------------------------------------------------------------------------------------------------
        End Structure  'HPStruct

    End Structure  'W2REC18

End Class
