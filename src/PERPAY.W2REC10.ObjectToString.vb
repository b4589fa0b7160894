Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Data.OleDb

Partial Public Class PERPAY

    Partial Public Structure W2REC10
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " Implementing IMasterfileRetriever"

        ''' <summary>
        ''' Ignores obj and serializes Me instead. DataFormatString is passed through unchanged, so
        ''' the instance this is called on decides what text comes back.
        ''' </summary>
        Public Shadows Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The result comes from FromString with the same format name, so Me only picks which
        ''' structure's conversion runs. The caller has to use the returned IMasterfileRetriever
        ''' rather than expect Me to change.
        ''' </summary>
        Public Shadows Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#End Region

#Region " W2REC10 Private Struct datastructure"

        ''' <summary>
        ''' HPStruct has no StructLayout attribute, but a VB Structure is laid out sequentially by
        ''' default and marshals Char as one ANSI byte, so each SizeConst is again a byte width. The
        ''' fields total 1024 bytes, the same as QDBIStruct, so GetSize gives the same number for
        ''' "QDBI" and for any other format, even though the two layouts differ.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' DiNo is two bytes here, not three, and Filler takes the third. Ssn therefore still
            ''' covers bytes 3 to 11 and LastName still starts at byte 31, matching QDBIStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char     'N
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EmpType() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ExtrefNo() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TaxYear() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChanged() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend LastName() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend FirstName() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Mi() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Suffix() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Street() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend City() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend State() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ZipCode() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ZipDash() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ZipExt() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetSystem() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc2() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BirthYear() As Char     'N
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExemSit() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend EmpInfoRfu() As Char     'A
            ''' <summary>
            ''' This is where the layouts part: ControlDi is one byte shorter than in QDBIStruct.
            ''' Every later field sits one byte earlier, so FedGross starts at byte 212 here but at
            ''' byte 213 in QDBIStruct. A QDBI string read through HPStruct would be misaligned from
            ''' ControlSeq onward.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ControlDi() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ControlSeq() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StateCode() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HandEnteredFlag() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetFlag() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnFlag() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend W23pSlFlag() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetplanFlag() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StatEmployee() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RecordSource() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StateGrossIsValid() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SuffixIsValid() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=11)> Friend FlagRfu() As Char     'A
            ''' <summary>
            ''' All money values from here on are fixed ten-character text in the record, while
            ''' W2REC10 holds them as Double. Any conversion has to fit the value into exactly ten
            ''' characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FedGross() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FicaGross() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fica() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend MedicareGross() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Medicare() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fit() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sit() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sdi() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eic() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CarAmount() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FringeOther() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NtxGross() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Gli() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sui() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NqpNon457() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Nqp457() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eme() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateGross() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RetAddBack() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DepCare() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross1() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax1() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross2() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax2() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode1() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode2() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DcCode() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpe() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpr() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode1() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe1() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr1() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode2() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe2() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr2() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode3() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe3() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr3() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SickPay() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret1Ts() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret2Ts() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret3Ts() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Section125() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend OtherNtx() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollOasdi() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollMedi() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode1() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode2() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross1() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax1() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross2() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax2() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FitAddbackGross() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHsa() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SitAddbackGross() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth401k() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth403b() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerMsa() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Seber() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AdoptionBen() As Char     'A
            ''' <summary>
            ''' These ten blocks map onto the ten elements of W2REC10.RfuAmt, so RfuAmt_1 pairs with
            ''' index 0 and RfuAmt_10 with index 9.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_1() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_2() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_3() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_4() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_5() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_6() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_7() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_8() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_9() As Char     'A
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_10() As Char     'A
            ''' <summary>
            ''' Rfu is 180 bytes, one more than in QDBIStruct, to make up for the shorter ControlDi
            ''' and bring the total back to 1024. Changing any width above means adjusting this
            ''' count to keep that size.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=180)> Friend Rfu() As Char     'A

#Region "W2REC10 Internal Function AsString() As String"

            ''' <summary>
            ''' Builds the 1024-character record image of this HPStruct. The structure is marshaled
            ''' into unmanaged memory, copied back as bytes, and each byte becomes one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf reads only the layout, so it gives 1024 whatever the fields
                    ' hold.
                    Dim iStructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The upper bound is size - 1, so the array has exactly iStructSize elements
                    ' and Marshal.Copy fills it completely.
                    Dim aryHP(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    Dim pHPInt As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(iStructSize)

                    ' The Finally releases the unmanaged block even if marshaling or copying
                    ' throws. A failure therefore reaches the outer Catch without holding any
                    ' memory.
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, pHPInt, True)
                        ' After this copy aryHP is independent of pHPInt, which is why the block
                        ' can be freed before the conversion below.
                        Runtime.InteropServices.Marshal.Copy(pHPInt, aryHP, 0, iStructSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(pHPInt)
                    End Try

                    Return ByteArrayToString(aryHP)
                Catch ex As Exception
                    ' The modal MsgBox must be dismissed before the exception is thrown. The new
                    ' ApplicationException carries the original message and stack trace only as
                    ' text, with no InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region

#Region "W2REC10 Internal Function FromString(ByVal Str As String) As W2REC10.HPStruct"

            ''' <summary>
            ''' Returns a new HPStruct parsed from Str and leaves Me unchanged. Me supplies only the
            ''' type and size.
            ''' </summary>
            Friend Function FromString(ByVal Str As String) As W2REC10.HPStruct
                Try
                    Dim iStructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A short string is padded with spaces so the unmanaged buffer has at least
                    ' 1024 characters. For example, a 1000-character line gains 24 trailing
                    ' blanks, and those fields read as spaces rather than bytes past the end.
                    If Str IsNot Nothing AndAlso Str.Length < iStructSize Then
                        Str = Str.PadRight(iStructSize)
                    End If
                    ' PadRight returns a string that is already long enough unchanged, so a longer
                    ' Str passes through whole. PtrToStructure then reads only its first 1024
                    ' bytes and ignores the rest. StringToHGlobalAnsi converts with the system
                    ' ANSI code page and appends a terminating null.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(Str Is Nothing, Str, Str.PadRight(iStructSize)))
                    ' PtrToStructure creates new managed Char arrays for each field. tmpHP shares
                    ' nothing with ptr, so the buffer can be freed on the next line.
                    Dim tmpHP As W2REC10.HPStruct = Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType())
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    ' The returned value is a copy of a Structure. Callers have to read its fields
                    ' from the result, because assigning it changes nothing in Me.
                    Return tmpHP
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region

#Region "W2REC10 Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String"

            ''' <summary>
            ''' Turns each byte into one character, so offset n in the string is byte n of the
            ''' record. For example, a 1024-byte array gives a 1024-character string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The blank-result length comes from the shared sHPInt, which has no data and
                    ' is used only for its layout, because this method is Shared and has no Me.
                    Dim iArraySize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(W2REC10.sHPInt)
                    'make SURE we're pulling in all the bytes...
                    If byteArray Is Nothing Then
                        ' With no bytes, the result is 1024 spaces rather than an empty string. A
                        ' caller testing for an empty string would never see one.
                        Return New String(Space(1), iArraySize)
                    End If
                    Dim strBuffer As String = ""
                    ' aryStr refers to the same array as byteArray, and no copy is made.
                    Dim aryStr() As Byte = byteArray
                    For Each Li As Byte In aryStr
                        ' Chr maps values 0 to 127 as ASCII and 128 to 255 through the current
                        ' ANSI code page. Each byte still yields exactly one character, so no
                        ' offset shifts.
                        strBuffer = strBuffer & Chr(Li).ToString
                    Next
                    ' The result has one character per input byte, so its length equals the array
                    ' length and is not checked against the marshaled size.
                    Return strBuffer
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region

#Region "W2REC10 Private Shared Function StringToByteArray(ByVal str As String) As Byte()"

            ''' <summary>
            ''' Gives two bytes per character, so its output is twice the width that
            ''' ByteArrayToString expects for the same record. The two methods are not inverses.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim aEncoding As New System.Text.UnicodeEncoding()
                    ' A Nothing str makes GetBytes throw ArgumentNullException. That exception is
                    ' caught below, shown in a MsgBox and rethrown as an ApplicationException.
                    Return aEncoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC10.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region

        End Structure

#End Region

    End Structure

End Class
