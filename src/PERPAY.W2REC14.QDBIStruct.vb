' Converts a fixed-width QDBI record between its text form and a marshaled structure of Char
' arrays. AsString copies the structure into unmanaged memory with StructureToPtr and turns each
' byte into one character through ByteArrayToString. FromString goes the other way: it writes the
' text into an ANSI buffer and reads it back with PtrToStructure. Both directions depend on the
' field order and the SizeConst values, which fix every offset in the record. Any failure shows a
' message box and then throws an ApplicationException carrying the original message and stack
' trace.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure W2REC14
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Fields are laid out one after another in declaration order, and each Char array is
        ''' marshaled inline as SizeConst ANSI characters, so a field's offset is the sum of the
        ''' sizes before it: DiNo takes offsets 0–2, Ssn 3–11 and EmpType 12. Inserting, removing or
        ''' resizing a field moves every later field and breaks records already stored in this
        ''' layout.
        ''' </summary>
        Private Structure QDBIStruct    'data record of the QDBI database
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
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
            ''' <summary>
            ''' ZipDash is the single character between ZipCode (offsets 119–123) and ZipExt
            ''' (125–128), so the full ZIP text spans offsets 119 to 128.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ZipDash() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ZipExt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BirthYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExemSit() As Char
            ''' <summary>
            ''' EmpInfoRfu fills offsets 147–182, closing the employee information block before
            ''' ControlDi starts at 183.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend EmpInfoRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend ControlDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ControlSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StateCode() As Char
            ''' <summary>
            ''' The ten one-character flags from here through SuppressW2Print occupy offsets
            ''' 193–202, and the 10-character FlagRfu after them (203–212) keeps FedGross starting
            ''' at 213.
            ''' </summary>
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
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FlagRfu() As Char
            ''' <summary>
            ''' Each amount is held as 10 characters of text, so FedGross is offsets 213–222,
            ''' FicaGross 223–232, and every later amount follows in 10-character steps unless a
            ''' code or flag field sits between them.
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
            'version nbr: '02    ntx_gross
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NtxGross() As Char
            'version nbr: '02    gli
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Gli() As Char
            'version nbr: '02    sui
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sui() As Char
            'version nbr: '03    nqp_non457
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NqpNon457() As Char
            'version nbr: '03    nqp_457
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Nqp457() As Char
            'version nbr: '04    eme
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eme() As Char
            'version nbr: '04    state_gross
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateGross() As Char
            'version nbr: '04    ret_addback
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RetAddBack() As Char
            'version nbr: '04    dep_care
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DepCare() As Char
            'version nbr: '04    local_gross1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross1() As Char
            'version nbr: '04    local_tax1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax1() As Char
            'version nbr: '04    local_gross2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross2() As Char
            'version nbr: '04    local_tax2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax2() As Char
            'version nbr: '04    local_code1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode1() As Char
            'version nbr: '04    local_code2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode2() As Char
            'version nbr: '04    dc_code
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DcCode() As Char
            'version nbr: '04    dc_empe
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpe() As Char
            'version nbr: '04    dc_empr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpr() As Char
            'version nbr: '04    add_dc_code1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode1() As Char
            'version nbr: '04    add_dc_empe1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe1() As Char
            'version nbr: '04    add_dc_empr1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr1() As Char
            'version nbr: '04    add_dc_code2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode2() As Char
            'version nbr: '04    add_dc_empe2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe2() As Char
            'version nbr: '04    add_dc_empr2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr2() As Char
            'version nbr: '04    add_dc_code3
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode3() As Char
            'version nbr: '04    add_dc_empe3
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe3() As Char
            'version nbr: '04    add_dc_empr3
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr3() As Char
            'version nbr: '04    sick_pay
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SickPay() As Char
            'version nbr: '04    ret1_ts
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret1Ts() As Char
            'version nbr: '04    ret2_ts
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret2Ts() As Char
            'version nbr: '04    ret3_ts
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret3Ts() As Char
            'version nbr: '04    section125
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Section125() As Char
            'version nbr: '04    other_ntx
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend OtherNtx() As Char
            'version nbr: '04    uncoll_oasdi
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollOasdi() As Char
            'version nbr: '04    uncoll_medi
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollMedi() As Char
            'version nbr: '05    city_code1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode1() As Char
            'version nbr: '05    city_code2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode2() As Char
            'version nbr: '05    city_gross1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross1() As Char
            'version nbr: '05    city_tax1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax1() As Char
            'version nbr: '05    city_gross2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross2() As Char
            'version nbr: '05    city_tax2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax2() As Char
            'version nbr: '06    fit_addback_gross
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FitAddbackGross() As Char
            'version nbr: '06    employer_hsa
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHsa() As Char
            'version nbr: '06    sit_addback_gross
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SitAddbackGross() As Char
            'version nbr: '06    roth_401k
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth401k() As Char
            'version nbr: '06    roth_403b
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth403b() As Char
            'version nbr: '06    employer_msa
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerMsa() As Char
            'version nbr: '06    seber
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Seber() As Char
            'version nbr: '06    adoption_ben
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AdoptionBen() As Char
            'version nbr: '06    hire_exem_wages
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend HireExemWages() As Char
            'version nbr: '06    employer_health
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealth() As Char
            'version nbr: '06    roth_457b
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth457b() As Char
            'version nbr: '08    employer_health_adj
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealthAdj() As Char
            ''' <summary>
            ''' The six 10-character RfuAmt slots occupy offsets 785–844.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_6() As Char
            ''' <summary>
            ''' Rfu spans offsets 845–1023 and pads the record to its full length, so a field added
            ''' before it has to take its characters from here or every record grows.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=179)> Friend Rfu() As Char
            '</Generated>

            Friend Function AsString() As String
                ' Errors from sizing, allocating, marshaling or freeing all land in the outer
                ' Catch.
                Try
                    ' SizeOf on Me boxes a copy of the structure and returns its marshaled size,
                    ' the sum of all SizeConst values.
                    Dim iSize As Int32 = Marshal.SizeOf(Me)
                    ' The byte array gets its length from the same SizeOf so that the Copy below
                    ' fills it exactly, with indices 0 to iSize-1.
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    ' This unmanaged scratch buffer is released in the Finally below even when
                    ' StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        ' This writes every field at its offset as ANSI bytes in declaration
                        ' order.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the returned string has exactly iSize
                    ' characters.
                    AsString = ByteArrayToString(arr)
                Catch ex As System.Exception
                    ' The message box blocks until the user dismisses it. The exception then
                    ' thrown replaces the original one, whose type is kept only as text in the
                    ' message.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC14.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC14.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure built from str. The instance it is called on supplies only
            ''' its size and type and is left unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As W2REC14.QDBIStruct
                Try
                    Dim strFromBytes As QDBIStruct
                    Dim iSize As Int32 = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts to the system ANSI code page, one byte per
                    ' character on single-byte code pages, which keeps characters lined up with
                    ' the field offsets. A Nothing str goes through unpadded, and the method
                    ' returns IntPtr.Zero for it.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' PtrToStructure reads a full record's worth of bytes from the buffer, so a
                    ' shorter str is first padded with spaces to the record length (1024
                    ' characters). Characters past that length are ignored.
                    strFromBytes = Marshal.PtrToStructure(ptr, Me.GetType())
                    ' PtrToStructure has already copied the bytes into new Char arrays, so the
                    ' buffer can be released before the result is returned.
                    Marshal.FreeHGlobal(ptr)
                    FromString = strFromBytes
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC14.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC14.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Shared, so it reads no instance state; its only outside input is the shared sQDBIInt
            ''' used for sizing.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' This is the size of the shared sQDBIInt instance, the record length, used
                    ' only when no bytes are given.
                    Dim iQDBISize As Integer = Marshal.SizeOf(W2REC14.sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a blank record of iQDBISize spaces rather than an
                        ' empty string, so callers still receive the full fixed width.
                        Return New String(CChar(Space(1)), iQDBISize)
                    Else
                        Dim result As String = ""
                        ' Chr maps each byte 0–255 to one character, taking values above 127
                        ' through the current ANSI code page. Byte 32 gives a space, the output
                        ' has exactly one character per input byte, and an empty array gives an
                        ' empty string.
                        For Each b As Byte In byteArray
                            result = result + Chr(b).ToString
                        Next
                        Return result
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC14.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC14.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function 'ByteArrayToString

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian, two bytes per character with no
            ''' byte-order mark, so a 1024-character string becomes 2048 bytes. This is not the
            ''' inverse of ByteArrayToString, which uses one byte per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC14.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC14.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function 'StringToByteArray

        End Structure

    End Structure
End Class
