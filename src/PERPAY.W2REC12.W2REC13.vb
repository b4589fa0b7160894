' Defines a fixed-width 1024-character record layout (QDBIStruct, nested in W2REC12) and converts
' it to and from a string through unmanaged memory. It also defines W2REC13, a typed record whose
' fields share the layout's names but hold strings, integers, a date and doubles. AsString
' marshals the structure into an unmanaged buffer, copies the bytes out and turns each byte into
' one character. FromString does the reverse, padding the input to full width and marshaling it
' back into a new structure. GetSize picks the marshaled size of either this layout or HPStruct,
' using shared instances kept only for sizing. Every method shows a message box and then throws
' ApplicationException on failure, so callers get both.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal



Partial Public Class PERPAY

    Partial Public Structure W2REC12

        ''' <summary>
        ''' No StructLayout attribute is given, so the structure uses the language default of
        ''' sequential layout with ANSI character marshaling, which stores each Char as one byte.
        ''' Declaration order is therefore the byte order of the record. The fields before RfuAmt_1
        ''' total 785 characters. The six 10-character RfuAmt fields bring that to 845, and Rfu's
        ''' 179 characters bring it to exactly 1024.
        ''' </summary>
        Private Structure QDBIStruct

            ''' <summary>
            ''' DiNo sits at offset 0. Inserting, removing or resizing any field shifts the offset
            ''' of every field after it, which breaks any existing 1024-byte data read through
            ''' FromString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend DiNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend Ssn() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend EmpType() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend ExtrefNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TaxYear() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateChanged() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
            Friend LastName() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend FirstName() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Mi() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Suffix() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Street() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)>
            Friend City() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend State() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend ZipCode() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend ZipDash() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend ZipExt() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PcNo() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RetSystem() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PayLoc() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PayLoc2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BirthYear() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend ExemSit() As Char

            ''' <summary>
            ''' EmpInfoRfu runs from offset 147 to 182, so ControlDi starts at offset 183.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=36)>
            Friend EmpInfoRfu() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend ControlDi() As Char


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend ControlSeq() As Char


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend StateCode() As Char


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend HandEnteredFlag() As Char


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RetFlag() As Char


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SsnFlag() As Char


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend W23pSlFlag() As Char


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RetplanFlag() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend StatEmployee() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RecordSource() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend StateGrossIsValid() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SuffixIsValid() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend SuppressW2Print() As Char

            ''' <summary>
            ''' FlagRfu ends the identity and flag section at offset 213. The 10-character amount
            ''' fields begin right after it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FlagRfu() As Char

            ''' <summary>
            ''' FedGross occupies offsets 213 to 222. Each following 10-character field starts 10
            ''' bytes later, so FicaGross starts at 223.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FedGross As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FicaGross As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Fica As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend MedicareGross As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Medicare As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Fit As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Sit As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Sdi As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Eic As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CarAmount As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FringeOther As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend NtxGross As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Gli As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Sui As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend NqpNon457 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Nqp457 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Eme As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend StateGross As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RetAddBack As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DepCare As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LocalGross1 As Char()


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LocalTax1 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LocalGross2 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend LocalTax2 As Char()

            ''' <summary>
            ''' LocalCode1 starts at offset 453, after the twenty amounts from FedGross to DepCare
            ''' (200 bytes) and the four local gross and tax amounts (40 bytes).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LocalCode1 As Char()


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LocalCode2 As Char()


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend DcCode As Char()


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DcEmpe As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend DcEmpr As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AddDcCode1 As Char()


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpe1 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpr1 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AddDcCode2 As Char()


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpe2 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpr2 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AddDcCode3 As Char()


            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpe3 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AddDcEmpr3 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend SickPay As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ret1Ts As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ret2Ts As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Ret3Ts As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Section125 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend OtherNtx As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend UncollOasdi As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend UncollMedi As Char()

            ''' <summary>
            ''' CityCode1 starts at offset 621, after the three additional deferred-compensation
            ''' groups and the eight amounts from SickPay to UncollMedi.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CityCode1 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CityCode2 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CityGross1 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CityTax1 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CityGross2 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend CityTax2 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend FitAddbackGross As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend EmployerHsa As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend SitAddbackGross As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Roth401k As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Roth403b As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend EmployerMsa As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Seber As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend AdoptionBen As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend HireExemWages As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend EmployerHealth As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend Roth457b As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend EmployerHealthAdj As Char()

            '
            ' Following Rfu lengths determined by making this structure
            ' fit properly into a 1024-byte block.  Rfu is used for this.
            '
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_1 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_2 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_3 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_4 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_5 As Char()

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend RfuAmt_6 As Char()

            ''' <summary>
            ''' Rfu absorbs whatever is left of the 1024 bytes. A new field of width n needs Rfu
            ''' reduced by n, for example a new 10-character amount would make Rfu 169, or the total
            ''' and every offset check above stop holding.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=179)>
            Friend Rfu() As Char

            ''' <summary>
            ''' The result is one character per marshaled byte, so for this layout it is 1024
            ''' characters long. It can be fed straight back into FromString.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' SizeOf(Me) measures the unmanaged, marshaled size of the structure, not its
                    ' managed size. Each ByValArray counts as its SizeConst in bytes.
                    Dim size As Integer = SizeOf(Me)
                    Dim byteArray As Byte() = New Byte((SizeOf(Me)) - 1) {}
                    Dim memPtr As IntPtr = AllocHGlobal(size)

                    Try
                        ' StructureToPtr writes each Char array into its fixed slot as ANSI bytes.
                        ' Only after that does the block of bytes reflect the record layout that
                        ' Copy then reads.
                        StructureToPtr(Me, memPtr, True)
                        Copy(memPtr, byteArray, 0, size)
                    Finally
                        ' The buffer is freed in Finally, so the unmanaged allocation is released
                        ' even when marshaling or copying throws.
                        FreeHGlobal(memPtr)
                    End Try

                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' The original message and stack trace are folded into the text of the new
                    ' ApplicationException. The user sees the same text in a message box before it
                    ' is thrown.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC12.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC12.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure built from str and leaves Me unchanged. Me supplies only the
            ''' size and the type to marshal into.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    ' StringToHGlobalAnsi writes one ANSI byte per character and adds a null
                    ' terminator. Character positions in str therefore map straight onto field
                    ' offsets: characters 0-2 fill DiNo and 3-11 fill Ssn. A shorter str is first
                    ' padded with spaces to the full fixed-width block.
                    Dim size As Integer = SizeOf(Me),
                        memPtr As IntPtr = StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(SizeOf(Me)))),
                        retVal As Object = PtrToStructure(memPtr, [GetType]()),
                        ret As QDBIStruct = If(retVal IsNot Nothing, CType(retVal, QDBIStruct), New QDBIStruct)

                    ' When str is Nothing, StringToHGlobalAnsi returns IntPtr.Zero and
                    ' PtrToStructure yields Nothing, so a New QDBIStruct with all arrays Nothing
                    ' is returned. A str longer than 1024 characters is not cut, but only its
                    ' first 1024 bytes are read into the structure.
                    FreeHGlobal(memPtr)
                    Return ret
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC12.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC12.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds the string byte by byte, so the output length always equals the array length,
            ''' null bytes included.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A Nothing array gives a string of spaces as long as the marshaled size of
                    ' the shared sQDBIInt instance, which is 1024 for this layout.
                    If IsNothing(byteArray) Then
                        Return New String(CType(Space(1), Char), size)
                    End If
                    Dim text As String = ""
                    For Each b As Byte In byteArray
                        ' Chr maps bytes 0 to 127 to the same character code. Bytes 128 to 255 go
                        ' through the current ANSI code page.
                        text += Chr(b).ToString
                    Next
                    Return text
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC12.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC12.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes with UTF-16, not the one-byte-per-character form used by AsString and
            ''' FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding
                    ' GetBytes emits two bytes per character and no byte order mark, so a
                    ' 1024-character string gives 2048 bytes. A Nothing str throws, which surfaces
                    ' here as the ApplicationException below.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC12.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC12.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure W2REC13
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Tag and ExtraData are created only by the Sub New below. A W2REC13 declared without
        ''' calling it leaves both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' The dummy argument is never read. It lets the structure declare an initializing
        ''' constructor, since a structure cannot declare a parameterless Sub New.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' The upper bound of 5 gives six elements, indices 0 to 5, one for each of RfuAmt_1
            ' through RfuAmt_6 in the fixed-width layout.
            ReDim RfuAmt(5)
        End Sub

        Public IsDirty As Boolean
        ''' <summary>
        ''' The format string, trimmed and upper-cased, must equal "QDBI" to get the 1024-byte
        ''' QDBI size. Every other value, including Nothing, gets the size of HPStruct.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer

            ' Each branch has its own handler, so the error text names which size lookup failed
            ' (QDBI or the other layout).
            If (Trim(UCase(DataFormatString)) = "QDBI") Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC13.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>W2REC13.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC13.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>W2REC13.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' These instances are never read for their contents. They exist so Marshal.SizeOf has an
        ''' object of each layout to measure, and being Shared they are created once for all W2REC13
        ''' values.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The public fields carry the same names as the QDBIStruct fields, in the same order.
        ''' Filler has no counterpart there, and RfuAmt stands in for RfuAmt_1 through RfuAmt_6.
        ''' </summary>
        Public DiNo As String

        ''' <summary>
        ''' Filler has no matching field in the fixed-width layout, so it takes up no characters
        ''' there.
        ''' </summary>
        Public Filler As Integer

        ''' <summary>
        ''' Ssn is an Integer while its fixed-width counterpart holds 9 characters. The largest
        ''' 9-digit value, 999,999,999, fits below the Integer limit of 2,147,483,647.
        ''' </summary>
        Public Ssn As Integer

        Public EmpType As String

        ''' <summary>
        ''' ExtrefNo is an Integer against a 6-character field, so its largest value there is
        ''' 999,999.
        ''' </summary>
        Public ExtrefNo As Integer

        Public TaxYear As String

        ''' <summary>
        ''' DateChanged is held as a Date here but as 8 characters in the fixed-width layout.
        ''' </summary>
        Public DateChanged As Date

        Public LastName As String

        Public FirstName As String

        Public Mi As String

        Public Suffix As String

        Public Street As String

        Public City As String

        Public State As String

        Public ZipCode As String

        Public ZipDash As String

        Public ZipExt As String

        Public PcNo As String

        Public RetSystem As String

        Public PayLoc As String

        Public PayLoc2 As String

        Public BirthYear As String

        Public ExemSit As String

        Public EmpInfoRfu As String

        Public ControlDi As String


        Public ControlSeq As String


        Public StateCode As String


        Public HandEnteredFlag As String


        Public RetFlag As String


        Public SsnFlag As String


        Public W23pSlFlag As String


        Public RetplanFlag As String


        Public StatEmployee As String


        Public RecordSource As String


        Public StateGrossIsValid As String


        Public SuffixIsValid As String


        Public SuppressW2Print As String


        Public FlagRfu As String


        ''' <summary>
        ''' FedGross and the other amounts are Doubles here. Each one matches a 10-character field
        ''' in the fixed-width layout.
        ''' </summary>
        Public FedGross As Double


        Public FicaGross As Double


        Public Fica As Double


        Public MedicareGross As Double


        Public Medicare As Double


        Public Fit As Double


        Public Sit As Double


        Public Sdi As Double


        Public Eic As Double


        Public CarAmount As Double


        Public FringeOther As Double


        Public NtxGross As Double


        Public Gli As Double


        Public Sui As Double


        Public NqpNon457 As Double


        Public Nqp457 As Double


        Public Eme As Double


        Public StateGross As Double


        Public RetAddBack As Double


        Public DepCare As Double


        Public LocalGross1 As Double


        Public LocalTax1 As Double


        Public LocalGross2 As Double


        Public LocalTax2 As Double


        ''' <summary>
        ''' LocalCode1 and the other code fields stay strings, matching their 1- or 2-character
        ''' fields in the fixed-width layout.
        ''' </summary>
        Public LocalCode1 As String


        Public LocalCode2 As String


        Public DcCode As String


        Public DcEmpe As Double


        Public DcEmpr As Double


        Public AddDcCode1 As String


        Public AddDcEmpe1 As Double


        Public AddDcEmpr1 As Double


        Public AddDcCode2 As String


        Public AddDcEmpe2 As Double


        Public AddDcEmpr2 As Double


        Public AddDcCode3 As String


        Public AddDcEmpe3 As Double


        Public AddDcEmpr3 As Double


        Public SickPay As Double


        Public Ret1Ts As Double


        Public Ret2Ts As Double


        Public Ret3Ts As Double


        Public Section125 As Double


        Public OtherNtx As Double


        Public UncollOasdi As Double


        Public UncollMedi As Double


        Public CityCode1 As String


        Public CityCode2 As String


        Public CityGross1 As Double


        Public CityTax1 As Double


        Public CityGross2 As Double


        Public CityTax2 As Double


        Public FitAddbackGross As Double


        Public EmployerHsa As Double


        Public SitAddbackGross As Double


        Public Roth401k As Double


        Public Roth403b As Double


        Public EmployerMsa As Double


        Public Seber As Double


        Public AdoptionBen As Double


        Public HireExemWages As Double


        Public EmployerHealth As Double


        Public Roth457b As Double


        Public EmployerHealthAdj As Double


        ''' <summary>
        ''' RfuAmt is Nothing until Sub New runs ReDim. After that it holds six Doubles, indices 0
        ''' to 5.
        ''' </summary>
        <ArraySize(5)>
        Public RfuAmt As Double()


        ''' <summary>
        ''' Rfu is a plain string here. Its fixed-width counterpart is the 179-character tail that
        ''' pads the record to 1024 bytes.
        ''' </summary>
        Public Rfu As String


    End Structure

End Class
