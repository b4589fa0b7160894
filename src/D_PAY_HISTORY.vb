' Nested in PERPAY, D_PAY_HISTORY serves its records through the IMasterfileRetriever interface,
' and the private HPStruct inside it fixes a single record's layout as a run of fixed-width
' character fields. HPStruct.AsString marshals the fields, in declaration order, into unmanaged
' memory, copies those bytes out and turns each byte into one character, giving a flat record
' string. FromString goes the other way: it pads a string to the record size, writes it out as
' ANSI bytes and marshals those bytes back into a new HPStruct. The two interface methods pass the
' caller's format string on to the structure's own AsString and FromString overloads. Every
' conversion that fails shows a message box and then throws an ApplicationException whose text
' holds the original message and stack trace.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Partial Public Class PERPAY
    Partial Public Structure D_PAY_HISTORY
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ' *******************************************************
        ' D_PAY_HISTORY File Structures Procedures
        ' *******************************************************

        Private Structure HPStruct
            ''' <summary>
            ''' Fields are laid out one after another in declaration order, each taking exactly its
            ''' SizeConst count of characters, so a field's offset is the sum of the widths above
            ''' it: PphDiSsn holds 0–1, PphSsn0 holds 2 and PphSsn starts at 3 (2 + 1). The widths
            ''' add up to 354, and changing, adding or reordering any field shifts every later
            ''' offset and the record length, so strings built with the old layout would no longer
            ''' line up.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PphDiSsn() As Char '2 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend PphSsn0() As Char '1 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=9)> Friend PphSsn() As Char '9 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PphDiNo() As Char '2 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PphYrNo() As Char '2 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PphDiNo2() As Char '2 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PphYrNo2() As Char '2 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PphQtNo() As Char '2 chars
            ''' <summary>
            ''' PphWrNo is the widest field in the header group and runs from offset 22 to 29, so
            ''' the three 4-character fields below it start at 30, 34 and 38.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend PphWrNo() As Char '8 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphDatePaid() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphDatePerStart() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphDatePerEnd() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PphPcNo() As Char '2 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PphRsNo() As Char '2 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PphBankTrType() As Char '2 chars
            ''' <summary>
            ''' The five numbered PphTaiTaxCc slots are separate fields rather than an array, each 2
            ''' characters, at offsets 48, 50, 52, 54 and 56; every numbered group below works the
            ''' same way.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PphTaiTaxCc_1() As Char '2 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PphTaiTaxCc_2() As Char '2 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PphTaiTaxCc_3() As Char '2 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PphTaiTaxCc_4() As Char '2 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PphTaiTaxCc_5() As Char '2 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend PphWrType() As Char '1 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend PphWrFlag() As Char '1 chars
            ''' <summary>
            ''' The four audit fields take widths 4, 4, 4 and 2 at offsets 60 to 73, and the four
            ''' change-audit fields below repeat those widths at offsets 74 to 87.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphAuditDate() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphAuditTime() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphAuditId() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PphAuditSource() As Char '2 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphAuditDateChg() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphAuditTimeChg() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphAuditIdChg() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PphAuditSourceChg() As Char '2 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphPayLoc() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Friend PphTaxCalcType() As Char '1 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Friend PphAnnTaxFactor() As Char '2 chars
            ''' <summary>
            ''' PphFiller only holds space in the layout, so that the block of amount fields below
            ''' starts at offset 98.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> Friend PphFiller() As Char '3 chars
            ''' <summary>
            ''' From here to the end there are 64 fields, every one four characters wide, so
            ''' PphRegGross sits at 98–101 and the last field, PphMiscRfu_2, ends the 354-character
            ''' record.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphRegGross() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphFedGross() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphCetaGross() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphExemGross() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphCarGross() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphImputedGross_1() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphImputedGross_2() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphImputedGross_3() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphImputedGross_4() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphImputedGross_5() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphTaiGross_1() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphTaiGross_2() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphTaiGross_3() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphTaiGross_4() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphTaiGross_5() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphTsa_1() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphTsa_2() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphTsa_3() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphTsa_4() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphTsa_5() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphDefComp() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphNtxGross_1() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphNtxGross_2() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphNtxGross_3() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphNtxGross_4() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphNtxGross_5() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphTaiTax_1() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphTaiTax_2() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphTaiTax_3() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphTaiTax_4() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphTaiTax_5() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphFicaGross() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphFica() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphMedicareGross() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphMedicare() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphSurvBen() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphSdiGross() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphSdi() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphSuiGross() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphSui() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphRetSPaid_1() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphRetSPaid_2() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphRetSPaid_3() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphDed() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphEic() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphNetPay() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphRetSTs_1() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphRetSTs_2() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphRetSTs_3() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphRetSEmpr_1() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphRetSEmpr_2() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphRetSEmpr_3() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphFicaEmpr() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphMediEmpr() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphRfu_1() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphRfu_2() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphRfu_3() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphCatAmt_1() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphCatAmt_2() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphCatAmt_3() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphCatAmt_4() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphCatAmt_5() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphMiscRfu_1() As Char '4 chars
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend PphMiscRfu_2() As Char '4 chars
            ''' <summary>
            ''' Returns the whole record as a string with one character per marshalled byte, so its
            ''' length equals Marshal.SizeOf of this structure.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The unmanaged size comes from the marshalling attributes, not from the
                    ' managed arrays, so it is the same for every instance.
                    Dim InfoSize As Integer = Marshal.SizeOf(Me)
                    ' VB declares arrays by their upper bound, so SizeOf − 1 gives a buffer of
                    ' exactly InfoSize bytes.
                    Dim Buffer(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pInfo As IntPtr = Marshal.AllocHGlobal(InfoSize)
                    Try
                        ' StructureToPtr writes each character array into its fixed slot in pInfo,
                        ' in the same order as the field declarations.
                        Marshal.StructureToPtr(Me, pInfo, True)
                        Marshal.Copy(pInfo, Buffer, 0, InfoSize)
                    Finally
                        ' The unmanaged block is freed after Marshal.Copy has copied its bytes
                        ' into Buffer, or when marshalling fails.
                        Marshal.FreeHGlobal(pInfo)
                    End Try
                    ' ByteArrayToString maps each byte to Chr of that byte, so a byte of 65
                    ' becomes "A" and the string keeps the buffer's length.
                    Return ByteArrayToString(Buffer)
                Catch ex As Exception
                    ' The message box is shown before the exception is raised, so a failing
                    ' conversion stops for the user before the caller sees the
                    ' ApplicationException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'AsString
            ''' <summary>
            ''' Builds and returns a new HPStruct from str and leaves Me as it was, so callers must
            ''' use the return value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As D_PAY_HISTORY.HPStruct
                Try
                    ' The instance is used only for its marshalled size and type, not for its
                    ' field values.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' PadRight adds trailing spaces to reach the record size: a 10-character
                    ' string becomes 354 characters with 344 spaces, which fill the later fields.
                    ' A longer string is left as it is, and only its first size bytes are read
                    ' below.
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(str.PadRight(size))
                    ' PtrToStructure reads SizeOf bytes from the ANSI buffer and fills each
                    ' character array in declaration order, so character 3 of str becomes the
                    ' first character of PphSsn.
                    Dim result As HPStruct = CType(Marshal.PtrToStructure(i, Me.GetType), HPStruct)
                    ' The buffer is released only after PtrToStructure has copied the bytes into
                    ' result.
                    Marshal.FreeHGlobal(i)
                    ' If str is Nothing, the call to PadRight throws first, and that error is
                    ' reported and rethrown by the handler below.
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'FromString
            ''' <summary>
            ''' Turns marshalled bytes into a string one character per byte, using the code page
            ''' that Chr applies to byte values above 127.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The size is worked out on every call but is only used for the Nothing case
                    ' below.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    Dim strReturn As String
                    ' When byteArray is Nothing, the result is a string of spaces whose length is
                    ' the marshalled size of sHPInt, in place of an error.
                    If (byteArray Is Nothing) Then
                        'This should only occur when an empty buffer string is created using the "SPACE" function with a certain length.
                        strReturn = New String(CChar(Space(1)), size)
                        Return strReturn
                    End If
                    Dim strbTemp As New System.Text.StringBuilder
                    ' Each byte adds exactly one character, including bytes of zero, so the output
                    ' length always equals the array length.
                    For Each b As Byte In byteArray
                        strbTemp.Append(Chr(b))
                    Next
                    strReturn = strbTemp.ToString
                    Return strReturn
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'ByteArrayToString
            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, little-endian: "AB" becomes 65, 0,
            ''' 66, 0. So this is not the reverse of ByteArrayToString, which reads one byte per
            ''' character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_HISTORY.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function 'StringToByteArray
        End Structure 'HPStruct

        ''' <summary>
        ''' The obj argument is not read; the string comes from this instance through the
        ''' structure's AsString overload that takes the format string, not HPStruct's parameterless
        ''' one.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The conversion goes through this structure's FromString overload with the format string,
        ''' and its result is returned as the interface type.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure 'D_PAY_HISTORY
End Class 'PERPAY
