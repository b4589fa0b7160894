' Converts a W2REC14 record between an in-memory structure and one fixed-width text line. HPStruct
' lays the record out as fixed-length character arrays, and their SizeConst values add up to 1024
' characters. AsString copies the structure into unmanaged memory, then into a byte array, and
' turns each byte into one character. FromString pads the line, copies it to unmanaged memory as
' ANSI text and reads the structure back. The interface methods hand off to AsString and
' FromString overloads on W2REC14 that take a format string. Each helper shows a message box and
' rethrows an ApplicationException when it fails.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports TELTANOR.Data
Imports LorroZo.TELTANORNetBase
Imports TELTANOR.Processing
Imports TELTANOR.Processing.ProcessingBase
Imports System.Runtime.InteropServices


Partial Public Class PERPAY

    Partial Public Structure W2REC14 : Implements IMasterfileRetriever

        ''' <summary>
        ''' The obj argument is not read. The text always comes from this W2REC14 instance, with
        ''' DataFormatString passed through unchanged to the AsString overload.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString

            Return Me.AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Parses str through the two-argument FromString overload on W2REC14 and returns the
        ''' result as the interface type, so callers must cast it back to W2REC14 themselves.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject

            Return CType(Me.FromString(str, DataFormatString), LorroZo.TELTANORNetBase.IMasterfileRetriever)

        End Function

        ''' <summary>
        ''' Field order is column order: each array takes exactly SizeConst characters of the line
        ''' in the order declared, with no separators. Adding, removing, reordering or resizing a
        ''' field shifts every later column and changes the 1024-character total that both
        ''' conversions rely on.
        ''' </summary>
        Private Structure HPStruct

            ''' <summary>
            ''' Offsets are zero-based positions in the line. DiNo takes 0 to 1 and Filler takes 2,
            ''' so Ssn spans 3 to 11. Each later field starts where the previous one ends.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EmpType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ExtrefNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TaxYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChanged As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend LastName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend FirstName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Mi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Suffix As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Street As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend City As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend State As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ZipCode As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ZipDash As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ZipExt As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RetSystem As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PayLoc2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BirthYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExemSit As Char()
            ''' <summary>
            ''' By this point the running total is 147 characters, so this 36-character block spans
            ''' 147 to 182. ControlDi follows at 183.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)> Friend EmpInfoRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend ControlDi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend ControlSeq As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend StateCode As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HandEnteredFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SsnFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend W23pSlFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RetplanFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StatEmployee As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RecordSource As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend StateGrossIsValid As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SuffixIsValid As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SuppressW2Print As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FlagRfu As Char()
            ''' <summary>
            ''' The single-character flags and FlagRfu end at offset 212, so the 10-character amount
            ''' fields begin here at offset 213. FedGross spans 213 to 222, and each following
            ''' amount adds 10.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FedGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FicaGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fica As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend MedicareGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Medicare As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Fit As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sit As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sdi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eic As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CarAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FringeOther As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NtxGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Gli As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Sui As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend NqpNon457 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Nqp457 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Eme As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend StateGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RetAddBack As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DepCare As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalGross2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LocalTax2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LocalCode2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DcCode As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpe As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend DcEmpr As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AddDcCode3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpe3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AddDcEmpr3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SickPay As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret1Ts As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret2Ts As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Ret3Ts As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Section125 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend OtherNtx As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollOasdi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UncollMedi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CityCode2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityGross2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend CityTax2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend FitAddbackGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHsa As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend SitAddbackGross As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth401k As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth403b As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerMsa As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Seber As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend AdoptionBen As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend HireExemWages As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealth As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Roth457b As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend EmployerHealthAdj As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend RfuAmt_6 As Char()
            ''' <summary>
            ''' The fields before this one total 845 characters, so Rfu spans 845 to 1023 and brings
            ''' the record to exactly 1024.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=179)> Friend Rfu As Char()

            ''' <summary>
            ''' Produces the whole record as one string whose length is the marshalled size of the
            ''' structure, one character per marshalled byte.
            ''' </summary>
            Friend Function AsString() As String

                Try

                    'Put the record into a byte array.
                    Dim HSize As Integer
                    ' The size comes from the marshalling layout, not from the managed arrays, so
                    ' both the buffer and the allocation match what StructureToPtr writes.
                    HSize = Marshal.SizeOf(Me)
                    Dim barr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim HPtr As IntPtr = Marshal.AllocHGlobal(HSize)
                    Try
                        ' Each character array is written into its fixed slot at SizeConst width,
                        ' which packs the fields end to end in the layout order.
                        Marshal.StructureToPtr(Me, HPtr, True)
                        Marshal.Copy(HPtr, barr, 0, HSize)
                    Finally
                        ' Frees the unmanaged block even if StructureToPtr or Copy throws, so a
                        ' failed conversion does not keep the allocation.
                        Marshal.FreeHGlobal(HPtr)
                    End Try

                    ' The bytes are already in record order, so turning them into characters one
                    ' for one gives the fixed-width line.
                    AsString = ByteArrayToString(barr)

                Catch ex As Exception

                    ' Shows the error interactively and then rethrows it as an
                    ' ApplicationException carrying the message and stack trace, so callers still
                    ' see the failure.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC14.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC14.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' A shorter input line is first padded with spaces to one full record. PtrToStructure
            ''' reads the marshalled size of HPStruct from the copied string, whatever the
            ''' line's length.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try

                    Dim Hsize As Integer

                    ' Worked example: a 300-character line is padded with 724 spaces to 1024
                    ' before copying, so the later fields read as blanks rather than running past
                    ' the copied text.
                    Hsize = Marshal.SizeOf(Me)
                    ' A Nothing line is passed through unpadded. StringToHGlobalAnsi then returns
                    ' IntPtr.Zero, and PtrToStructure returns Nothing for a zero pointer.
                    Dim HPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Hsize)))
                    Dim o As Object
                    ' Me.GetType() is HPStruct here, so the copied bytes are read back using the
                    ' same field layout that AsString writes.
                    o = Marshal.PtrToStructure(HPtr, Me.GetType())
                    ' The Nothing case from a Nothing line becomes a default HPStruct whose
                    ' character arrays are all Nothing, not a blank-filled record.
                    Dim result As HPStruct = If(o Is Nothing, New HPStruct, CType(o, HPStruct))
                    ' The ANSI copy is freed once the structure has been read, because
                    ' PtrToStructure copies the data into managed arrays.
                    Marshal.FreeHGlobal(HPtr)
                    FromString = result

                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC14.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC14.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Builds the text one character per byte with Chr, so the result is exactly as long as
            ''' the array it is given.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String

                Try
                    ' This length is used only for the Nothing case below. It is the marshalled
                    ' size of sHPInt.
                    Dim mysize As Integer = Marshal.SizeOf(sHPInt)

                    ' A missing array gives a line of spaces as long as the record instead of an
                    ' empty string, so callers always get a full-width line.
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Chr(32), mysize)
                        Exit Function
                    End If

                    Dim str As String = ""
                    ' Chr maps each byte through the current ANSI code page, the reverse of the
                    ' ANSI copy in FromString. Bytes 0 to 127 come back as the same characters.
                    For Each b As Byte In byteArray
                        str += Chr(b).ToString
                    Next b
                    ByteArrayToString = str

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC14.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC14.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            ''' <summary>
            ''' Encodes to UTF-16 rather than ANSI, so its bytes do not line up with the
            ''' one-byte-per-character layout the conversions above use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try

                    Dim encoding As New System.Text.UnicodeEncoding()
                    ' UnicodeEncoding writes two little-endian bytes per character and no
                    ' byte-order mark, so a 1024-character line gives 2048 bytes. A Nothing string
                    ' makes GetBytes throw, and the handler below rethrows it as an
                    ' ApplicationException.
                    StringToByteArray = encoding.GetBytes(str)

                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC14.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC14.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

        End Structure

    End Structure

End Class
