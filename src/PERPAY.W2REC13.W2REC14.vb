' Converts a W2REC13 record between a 1024-byte fixed-width text form and the private QDBIStruct
' layout, and reports the record width of W2REC14 for a given data format. AsString marshals the
' structure into an unmanaged buffer, copies the bytes out and turns each byte into one character
' through ByteArrayToString. FromString goes the other way: it writes a padded string to unmanaged
' memory as ANSI bytes and lets PtrToStructure split it into the fixed-width fields. W2REC14 holds
' the same record as typed values (Int32, Double, DateTime, String), plus Tag, ExtraData and
' IsDirty, and keeps shared instances whose only use here is GetSize. Each conversion method and
' GetSize shows a message box and then throws ApplicationException when anything inside it fails.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
    Partial Public Structure W2REC13
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Field order is byte order. With no StructLayout attribute the structure is sequential,
        ''' and each Char is marshaled as one ANSI byte, so every field takes exactly its SizeConst
        ''' bytes with no gaps. For example, DiNo holds bytes 0 to 2, Ssn bytes 3 to 11 and EmpType
        ''' byte 12. Inserting, removing or resizing a field moves every later offset and changes
        ''' the 1024-byte total that AsString, FromString and GetSize rely on.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> _
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> _
            Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend EmpType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend ExtrefNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend TaxYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend DateChanged() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)> _
            Friend LastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> _
            Friend FirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend Mi() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Suffix() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> _
            Friend Street() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=18)> _
            Friend City() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend State() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)> _
            Friend ZipCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend ZipDash() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend ZipExt() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend PcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend RetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PayLoc() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend PayLoc2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend BirthYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend ExemSit() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=36)> _
            Friend EmpInfoRfu() As Char
            ''' <summary>
            ''' The fields up to EmpInfoRfu add up to 183 bytes, so ControlDi starts at offset 183
            ''' and the single-character flags run up to FlagRfu, which ends at offset 212.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> _
            Friend ControlDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)> _
            Friend ControlSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend StateCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend HandEnteredFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend RetFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend SsnFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend W23pSlFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend RetplanFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend StatEmployee() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend RecordSource() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend StateGrossIsValid() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend SuffixIsValid() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend SuppressW2Print() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend FlagRfu() As Char
            ''' <summary>
            ''' Every amount from FedGross onward is a 10-character text slot. FedGross begins at
            ''' offset 213, and the 24 amounts through LocalTax2 take bytes 213 to 452.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend FedGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend FicaGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Fica() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend MedicareGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Medicare() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Fit() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Sit() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Sdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Eic() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend CarAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend FringeOther() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend NtxGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Gli() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Sui() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend NqpNon457() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Nqp457() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Eme() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend StateGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend RetAddBack() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend DepCare() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend LocalGross1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend LocalTax1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend LocalGross2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend LocalTax2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LocalCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend LocalCode2() As Char
            ''' <summary>
            ''' The groups DcCode/DcEmpe/DcEmpr and AddDcCode1 to 3 with their Empe and Empr amounts
            ''' are each 1 + 10 + 10 = 21 bytes. Together they take bytes 457 to 540.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend DcCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend DcEmpe() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend DcEmpr() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AddDcCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend AddDcEmpe1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend AddDcEmpr1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AddDcCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend AddDcEmpe2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend AddDcEmpr2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AddDcCode3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend AddDcEmpe3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend AddDcEmpr3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend SickPay() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Ret1Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Ret2Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Ret3Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Section125() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend OtherNtx() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend UncollOasdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend UncollMedi() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend CityCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
            Friend CityCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend CityGross1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend CityTax1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend CityGross2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend CityTax2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend FitAddbackGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend EmployerHsa() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend SitAddbackGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Roth401k() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Roth403b() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend EmployerMsa() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Seber() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend AdoptionBen() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend HireExemWages() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend EmployerHealth() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend Roth457b() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend EmployerHealthAdj() As Char
            ''' <summary>
            ''' The six RfuAmt_n slots (bytes 785 to 844) match the six elements that W2REC14's
            ''' constructor allocates for RfuAmt.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend RfuAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend RfuAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend RfuAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend RfuAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend RfuAmt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
            Friend RfuAmt_6() As Char
            ''' <summary>
            ''' Rfu fills bytes 845 to 1023, which brings the layout to exactly 1024 bytes (845 +
            ''' 179). Resizing this field is the one place a width change would not shift any other
            ''' field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=179)> _
            Friend Rfu() As Char

            ''' <summary>
            ''' Returns the record as a string with one character per marshaled byte, so its length
            ''' equals the layout size. Edits made to the char arrays show up at their fixed offsets
            ''' in the result.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim i As Integer

                    ' The size is measured from this instance. Both the managed byte array and the
                    ' unmanaged buffer are made exactly that many bytes, so the copy fills the
                    ' array completely.
                    i = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr

                    ptr = Marshal.AllocHGlobal(i)
                    Try
                        ' StructureToPtr narrows each Char to one ANSI byte as it writes, so a
                        ' character outside the current code page may not come back unchanged.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, i)
                    Finally
                        ' This runs in Finally so the unmanaged buffer is released even when
                        ' marshaling or copying throws. The outer Catch then reports the error.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The user sees the message box before the exception is raised. The new
                    ' ApplicationException carries only the original message and stack trace as
                    ' text, not the original exception object or its type.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC13.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC13.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds and returns a new QDBIStruct from str and leaves this instance unchanged. For
            ''' Nothing, StringToHGlobalAnsi returns a zero pointer and PtrToStructure returns
            ''' Nothing, which converts to a default QDBIStruct whose arrays are all Nothing.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim SizeOfStruct As Integer = SizeOf(Me)
                    ' StringToHGlobalAnsi writes str in the system ANSI code page with a
                    ' terminating zero byte. PtrToStructure then reads the full layout width (1024
                    ' bytes) from that buffer, so a shorter str is first padded with spaces to a
                    ' whole record as AsString produces it, one character per byte.
                    Dim NewStructurePointer As IntPtr = StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(SizeOfStruct)))
                    ' Only the first SizeOfStruct bytes are read. A longer str, say 1030
                    ' characters, fills every field from its first 1024 characters, and the
                    ' remaining six are ignored.
                    Dim NewStructure As QDBIStruct = CType(PtrToStructure(NewStructurePointer, Me.GetType), QDBIStruct)
                    FreeHGlobal(NewStructurePointer)
                    Return (NewStructure)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC13.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC13.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character, which is the reverse of the one-byte-per-character
            ''' form that FromString passes to StringToHGlobalAnsi.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try

                    ' CurrentSize is used only when byteArray is Nothing. In that case the result
                    ' is a blank record of spaces, as wide as sQDBIInt's marshaled size.
                    Dim CurrentSize As Integer = SizeOf(sQDBIInt)
                    Dim CurrentString As String
                    If byteArray Is Nothing Then
                        CurrentString = New String(CChar(Space(1)), CurrentSize)
                    Else
                        CurrentString = ""
                        ' The string grows by one Chr per byte, so 1024 bytes give a
                        ' 1024-character string. Chr maps byte values above 127 through the
                        ' current ANSI code page.
                        For Each ByteVar As Byte In byteArray
                            CurrentString += Chr(ByteVar).ToString
                        Next
                    End If
                    Return CurrentString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC13.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC13.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding gives UTF-16 little-endian, two bytes per character. A
            ''' 1024-character record therefore becomes 2048 bytes, which is a different byte form
            ''' from the one ByteArrayToString reads. Passing Nothing makes GetBytes throw, and that
            ''' ends up as an ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC13.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC13.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure


    Partial Public Structure W2REC14
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are set only by the New(dummy) constructor. A default W2REC14 leaves
        ''' both as Nothing.
        ''' </summary>
        Public Tag As System.Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' DiNo, Ssn, ExtrefNo and ControlDi are Int32 here, while QDBIStruct stores them as 3-,
        ''' 9-, 6- and 3-character text.
        ''' </summary>
        Public DiNo As System.Int32
        ''' <summary>
        ''' Filler has no field of the same name in QDBIStruct, so it takes up no bytes of that
        ''' 1024-byte layout.
        ''' </summary>
        Public Filler As System.Int32
        Public Ssn As System.Int32
        Public EmpType As System.String
        Public ExtrefNo As System.Int32
        Public TaxYear As System.String
        ''' <summary>
        ''' DateChanged is a DateTime here, but QDBIStruct stores it as 8 characters.
        ''' </summary>
        Public DateChanged As System.DateTime
        Public LastName As System.String
        Public FirstName As System.String
        Public Mi As System.String
        Public Suffix As System.String
        Public Street As System.String
        Public City As System.String
        Public State As System.String
        Public ZipCode As System.String
        Public ZipDash As System.String
        Public ZipExt As System.String
        Public PcNo As System.String
        Public RetSystem As System.String
        Public PayLoc As System.String
        Public PayLoc2 As System.String
        Public BirthYear As System.String
        Public ExemSit As System.String
        Public EmpInfoRfu As System.String
        Public ControlDi As System.Int32
        Public ControlSeq As System.String
        Public StateCode As System.String
        Public HandEnteredFlag As System.String
        Public RetFlag As System.String
        Public SsnFlag As System.String
        Public W23pSlFlag As System.String
        Public RetplanFlag As System.String
        Public StatEmployee As System.String
        Public RecordSource As System.String
        Public StateGrossIsValid As System.String
        Public SuffixIsValid As System.String
        Public SuppressW2Print As System.String
        Public FlagRfu As System.String
        ''' <summary>
        ''' The Double amounts, from FedGross to EmployerHealthAdj, line up by name with
        ''' QDBIStruct's 10-character amount slots.
        ''' </summary>
        Public FedGross As System.Double
        Public FicaGross As System.Double
        Public Fica As System.Double
        Public MedicareGross As System.Double
        Public Medicare As System.Double
        Public Fit As System.Double
        Public Sit As System.Double
        Public Sdi As System.Double
        Public Eic As System.Double
        Public CarAmount As System.Double
        Public FringeOther As System.Double
        Public NtxGross As System.Double
        Public Gli As System.Double
        Public Sui As System.Double
        Public NqpNon457 As System.Double
        Public Nqp457 As System.Double
        Public Eme As System.Double
        Public StateGross As System.Double
        Public RetAddBack As System.Double
        Public DepCare As System.Double
        Public LocalGross1 As System.Double
        Public LocalTax1 As System.Double
        Public LocalGross2 As System.Double
        Public LocalTax2 As System.Double
        Public LocalCode1 As System.String
        Public LocalCode2 As System.String
        Public DcCode As System.String
        Public DcEmpe As System.Double
        Public DcEmpr As System.Double
        Public AddDcCode1 As System.String
        Public AddDcEmpe1 As System.Double
        Public AddDcEmpr1 As System.Double
        Public AddDcCode2 As System.String
        Public AddDcEmpe2 As System.Double
        Public AddDcEmpr2 As System.Double
        Public AddDcCode3 As System.String
        Public AddDcEmpe3 As System.Double
        Public AddDcEmpr3 As System.Double
        Public SickPay As System.Double
        Public Ret1Ts As System.Double
        Public Ret2Ts As System.Double
        Public Ret3Ts As System.Double
        Public Section125 As System.Double
        Public OtherNtx As System.Double
        Public UncollOasdi As System.Double
        Public UncollMedi As System.Double
        Public CityCode1 As System.String
        Public CityCode2 As System.String
        Public CityGross1 As System.Double
        Public CityTax1 As System.Double
        Public CityGross2 As System.Double
        Public CityTax2 As System.Double
        Public FitAddbackGross As System.Double
        Public EmployerHsa As System.Double
        Public SitAddbackGross As System.Double
        Public Roth401k As System.Double
        Public Roth403b As System.Double
        Public EmployerMsa As System.Double
        Public Seber As System.Double
        Public AdoptionBen As System.Double
        Public HireExemWages As System.Double
        Public EmployerHealth As System.Double
        Public Roth457b As System.Double
        Public EmployerHealthAdj As System.Double
        ''' <summary>
        ''' The six RfuAmt elements take the place of QDBIStruct's separate fields RfuAmt_1 through
        ''' RfuAmt_6.
        ''' </summary>
        <ArraySize(5)> _
        Public RfuAmt() As System.Double
        Public Rfu As System.String

        ''' <summary>
        ''' Shared instances give Marshal.SizeOf a value to measure. GetSize never changes them, so
        ''' one copy serves every call.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct


        ''' <summary>
        ''' The argument is never read. The constructor exists so that callers can get a W2REC14
        ''' whose Tag, ExtraData and RfuAmt are not Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
            ' ReDim with upper bound 5 creates six elements, indexes 0 to 5, one for each RfuAmt_n
            ' slot.
            ReDim Me.RfuAmt(5)

        End Sub

        ''' <summary>
        ''' Returns the marshaled byte width of the record for the named format. "QDBI" selects
        ''' QDBIStruct's size, and any other value, including Nothing or an empty string, selects
        ''' HPStruct's size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' The comparison ignores case and surrounding spaces, so " qdbi " is trimmed and
            ' uppercased to "QDBI" and returns the QDBIStruct width of 1024.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try

                    GetSize = Marshal.SizeOf(sQDBIInt)

                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC14.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC14.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try

                    GetSize = Marshal.SizeOf(sHPInt)

                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC14.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC14.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
