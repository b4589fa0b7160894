' Turns a single fixed-width text record into an M_DED_RATE value, reading it in one of two
' layouts chosen by a format string: QDBI, or otherwise the HP layout. The public FromString
' marshals the text onto the private HPStruct or QDBIStruct, whose field widths fix every byte
' offset. It keeps that raw record in sHPInt or sQDBIInt and then decodes each field into the
' typed M_DED_RATE members. HPStruct can also turn its record back into text through unmanaged
' memory, one ANSI byte per character. The two IMasterfileRetriever methods at the end hand
' generic callers to these conversions.
Option Strict Off
Option Explicit On

Imports LorroZo.QSSNETBase.QSSHPNET
Imports LorroZo.DebugControl.TELTANORDebug
Imports LorroZo.QSSNETBase

Partial Public Class PERPAY
#Region "Public Structures"
    Partial Public Structure M_DED_RATE
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Chooses the layout from DataFormatString, parses str into that raw structure, and then
        ''' converts field by field. Text fields go through HPStrToVBStr, numbers through a decoder
        ''' with a fixed scale, and dates through a date decoder. Any exception from parsing,
        ''' decoding or conversion is turned into the ApplicationException below, so callers only
        ''' ever see that type.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_DED_RATE
            Try
                ' The indexed writes below use slots 0 through 4 of MdrFteLo, MdrFteHi, MdrFte and
                ' MdrUseActual, so this construction must leave each of those arrays at least five
                ' long. If one is shorter, the write throws and ends up in the catch.
                Dim ExportData As New M_DED_RATE(Nothing)
                ' The format name is trimmed and upper-cased before the compare, so " qdbi "
                ' selects the QDBI layout. Every other value, including an empty one, falls
                ' through to the HP layout.
                Dim LocalDataFormatString As String = Trim(UCase(DataFormatString))
                If LocalDataFormatString = "QDBI" Then
                    ' The parsed record is stored back into sQDBIInt, not a local, so the raw
                    ' fields of the last QDBI record stay in the structure after this call
                    ' returns.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The QDBI division field is three characters wide, one more than the HP
                    ' field. Only here is it passed through DeflateString with 2 and "0"; the HP
                    ' branch takes its value unchanged.
                    ExportData.MdrDiNo = DeflateString(New String(sQDBIInt.MdrDiNo), 2, "0", True)
                    ExportData.MdrVdNo = HPStrToVBStr(New String(sQDBIInt.MdrVdNo))
                    ExportData.MdrCode = HPStrToVBStr(New String(sQDBIInt.MdrCode))
                    ' Money fields are eight characters in QDBI and are decoded with 2 implied
                    ' decimals, the same scale the HP branch uses for its packed four-byte
                    ' amounts.
                    ExportData.MdrTotalAmount = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MdrTotalAmount), 2))
                    ExportData.MdrEmprAmount = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MdrEmprAmount), 2))
                    ExportData.MdrProrateFlag = HPStrToVBStr(New String(sQDBIInt.MdrProrateFlag))
                    ExportData.MdrEmpxFlag = HPStrToVBStr(New String(sQDBIInt.MdrEmpxFlag))
                    ExportData.MdrBillingBasis = HPStrToVBStr(New String(sQDBIInt.MdrBillingBasis))
                    ' The five FTE tiers are stored as separate flat fields _1 to _5 in the record
                    ' and land in array slots 0 to 4. Every FTE value in both layouts uses a scale
                    ' of 4 decimals.
                    ExportData.MdrFteLo(0) = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MdrFteLo_1), 4))
                    ExportData.MdrFteLo(1) = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MdrFteLo_2), 4))
                    ExportData.MdrFteLo(2) = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MdrFteLo_3), 4))
                    ExportData.MdrFteLo(3) = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MdrFteLo_4), 4))
                    ExportData.MdrFteLo(4) = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MdrFteLo_5), 4))
                    ExportData.MdrFteHi(0) = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MdrFteHi_1), 4))
                    ExportData.MdrFteHi(1) = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MdrFteHi_2), 4))
                    ExportData.MdrFteHi(2) = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MdrFteHi_3), 4))
                    ExportData.MdrFteHi(3) = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MdrFteHi_4), 4))
                    ExportData.MdrFteHi(4) = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MdrFteHi_5), 4))
                    ExportData.MdrFte(0) = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MdrFte_1), 4))
                    ExportData.MdrFte(1) = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MdrFte_2), 4))
                    ExportData.MdrFte(2) = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MdrFte_3), 4))
                    ExportData.MdrFte(3) = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MdrFte_4), 4))
                    ExportData.MdrFte(4) = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.MdrFte_5), 4))
                    ' The five use-actual flags are two characters each and stay text. Their
                    ' widths are the same in both layouts.
                    ExportData.MdrUseActual(0) = HPStrToVBStr(New String(sQDBIInt.MdrUseActual_1))
                    ExportData.MdrUseActual(1) = HPStrToVBStr(New String(sQDBIInt.MdrUseActual_2))
                    ExportData.MdrUseActual(2) = HPStrToVBStr(New String(sQDBIInt.MdrUseActual_3))
                    ExportData.MdrUseActual(3) = HPStrToVBStr(New String(sQDBIInt.MdrUseActual_4))
                    ExportData.MdrUseActual(4) = HPStrToVBStr(New String(sQDBIInt.MdrUseActual_5))
                    ExportData.MdrAuditId = HPStrToVBStr(New String(sQDBIInt.MdrAuditId))
                    ' QDBI stores the audit date as an unsigned number, while the HP branch
                    ' decodes its date with COMPToVBDate. A change to either date format has to be
                    ' made in the matching branch only.
                    ExportData.MdrAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.MdrAuditDate))
                    ' The time has no decimals. CInt rounds half to even and throws on
                    ' a value outside the Integer range, which ends up in the catch below.
                    ExportData.MdrAuditTime = CInt(HPUnsignedNumToVar(New String(sQDBIInt.MdrAuditTime), 0))
                Else
                    ' Any format other than QDBI reads the 104-character HP record. Like the QDBI
                    ' path, the parsed raw record stays in sHPInt.
                    sHPInt = sHPInt.FromString(str)
                    ExportData.MdrDiNo = HPStrToVBStr(New String(sHPInt.MdrDiNo))
                    ExportData.MdrVdNo = HPStrToVBStr(New String(sHPInt.MdrVdNo))
                    ExportData.MdrCode = HPStrToVBStr(New String(sHPInt.MdrCode))
                    ' The HP amounts are four-byte fields read by COMP3ToVar with 5 and 2, while
                    ' the FTE fields below use 3 and 4. The second number matches the decimal
                    ' scale used for the same field in the QDBI branch.
                    ExportData.MdrTotalAmount = CDbl(COMP3ToVar(New String(sHPInt.MdrTotalAmount), 5, 2))
                    ExportData.MdrEmprAmount = CDbl(COMP3ToVar(New String(sHPInt.MdrEmprAmount), 5, 2))
                    ExportData.MdrProrateFlag = HPStrToVBStr(New String(sHPInt.MdrProrateFlag))
                    ExportData.MdrEmpxFlag = HPStrToVBStr(New String(sHPInt.MdrEmpxFlag))
                    ExportData.MdrBillingBasis = HPStrToVBStr(New String(sHPInt.MdrBillingBasis))
                    ' All fifteen FTE fields, Lo, Hi and plain for each of five tiers, decode with
                    ' identical arguments, so a change of scale must be applied to all of them.
                    ExportData.MdrFteLo(0) = CDbl(COMP3ToVar(New String(sHPInt.MdrFteLo_1), 3, 4))
                    ExportData.MdrFteLo(1) = CDbl(COMP3ToVar(New String(sHPInt.MdrFteLo_2), 3, 4))
                    ExportData.MdrFteLo(2) = CDbl(COMP3ToVar(New String(sHPInt.MdrFteLo_3), 3, 4))
                    ExportData.MdrFteLo(3) = CDbl(COMP3ToVar(New String(sHPInt.MdrFteLo_4), 3, 4))
                    ExportData.MdrFteLo(4) = CDbl(COMP3ToVar(New String(sHPInt.MdrFteLo_5), 3, 4))
                    ExportData.MdrFteHi(0) = CDbl(COMP3ToVar(New String(sHPInt.MdrFteHi_1), 3, 4))
                    ExportData.MdrFteHi(1) = CDbl(COMP3ToVar(New String(sHPInt.MdrFteHi_2), 3, 4))
                    ExportData.MdrFteHi(2) = CDbl(COMP3ToVar(New String(sHPInt.MdrFteHi_3), 3, 4))
                    ExportData.MdrFteHi(3) = CDbl(COMP3ToVar(New String(sHPInt.MdrFteHi_4), 3, 4))
                    ExportData.MdrFteHi(4) = CDbl(COMP3ToVar(New String(sHPInt.MdrFteHi_5), 3, 4))
                    ExportData.MdrFte(0) = CDbl(COMP3ToVar(New String(sHPInt.MdrFte_1), 3, 4))
                    ExportData.MdrFte(1) = CDbl(COMP3ToVar(New String(sHPInt.MdrFte_2), 3, 4))
                    ExportData.MdrFte(2) = CDbl(COMP3ToVar(New String(sHPInt.MdrFte_3), 3, 4))
                    ExportData.MdrFte(3) = CDbl(COMP3ToVar(New String(sHPInt.MdrFte_4), 3, 4))
                    ExportData.MdrFte(4) = CDbl(COMP3ToVar(New String(sHPInt.MdrFte_5), 3, 4))
                    ExportData.MdrUseActual(0) = HPStrToVBStr(New String(sHPInt.MdrUseActual_1))
                    ExportData.MdrUseActual(1) = HPStrToVBStr(New String(sHPInt.MdrUseActual_2))
                    ExportData.MdrUseActual(2) = HPStrToVBStr(New String(sHPInt.MdrUseActual_3))
                    ExportData.MdrUseActual(3) = HPStrToVBStr(New String(sHPInt.MdrUseActual_4))
                    ExportData.MdrUseActual(4) = HPStrToVBStr(New String(sHPInt.MdrUseActual_5))
                    ExportData.MdrAuditId = HPStrToVBStr(New String(sHPInt.MdrAuditId))
                    ExportData.MdrAuditDate = COMPToVBDate(New String(sHPInt.MdrAuditDate))
                    ' Same Integer conversion as the QDBI audit time, with scale 0, but decoded by
                    ' COMPToVar instead of HPUnsignedNumToVar.
                    ExportData.MdrAuditTime = CInt(COMPToVar(New String(sHPInt.MdrAuditTime), 0))
                End If

                Return ExportData
            Catch ex As Exception
                ' MsgBox opens a modal dialog, so the rethrow below waits until someone closes it.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' A new ApplicationException is thrown with the original message and stack trace
                ' folded into its text. The original exception is not attached as the inner
                ' exception, so its type is only visible in that text.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The field order and SizeConst values define the HP record byte for byte: 2+4+4+4+4+1+1+2
        ''' = 22, then fifteen 4-byte FTE fields (82), five 2-byte flags (92), and three 4-byte
        ''' audit fields, for 104 in total. Each Char is marshalled as one ANSI byte, so reordering
        ''' or resizing any field shifts every later offset.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MdrDiNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrVdNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrCode As Char()
            ''' <summary>
            ''' The two amounts take four bytes each here, against eight characters in QDBIStruct,
            ''' which is why the two branches above use different decoders.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrTotalAmount As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrEmprAmount As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MdrProrateFlag As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MdrEmpxFlag As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MdrBillingBasis As Char()
            ''' <summary>
            ''' The FTE tier fields are kept as fifteen separate members rather than arrays, because
            ''' each one needs its own fixed slot in the marshalled layout.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrFteLo_1 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrFteLo_2 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrFteLo_3 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrFteLo_4 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrFteLo_5 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrFteHi_1 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrFteHi_2 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrFteHi_3 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrFteHi_4 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrFteHi_5 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrFte_1 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrFte_2 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrFte_3 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrFte_4 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrFte_5 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MdrUseActual_1 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MdrUseActual_2 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MdrUseActual_3 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MdrUseActual_4 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MdrUseActual_5 As Char()
            ''' <summary>
            ''' These last three fields occupy bytes 92 to 103 of the record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrAuditId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrAuditDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrAuditTime As Char()

            ''' <summary>
            ''' Writes the structure into unmanaged memory, copies those bytes out and maps each
            ''' byte to one character. The result is a string as long as the record, 104 characters
            ''' for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim length As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim Buff As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    ' The unmanaged buffer is exactly SizeOf(Me) bytes, the same count that Copy
                    ' reads back into Buff.
                    Dim myIntPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(length)
                    Try
                        ' StructureToPtr writes each Char() field at its fixed offset, packing
                        ' every character into the one byte the layout allows.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myIntPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(myIntPtr, Buff, 0, length)
                    Finally
                        ' The unmanaged block is released on every path, including when the
                        ' marshal or copy throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                    End Try
                    ' The conversion back to text uses Chr, so it pairs with the ANSI conversion
                    ' in FromString below when a record is read back in.
                    Return ByteArrayToString(Buff)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct built from str and leaves Me unchanged; Me supplies only its
            ''' type and size. Callers must assign the result, as the public FromString does with
            ''' sHPInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' This starting value is replaced by the PtrToStructure result below.
                    Dim localstr As New HPStruct
                    ' The length is 104 for this layout. It drives the padding, so a short input
                    ' such as "AB" still produces a full record filled with spaces.
                    Dim length As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The input is padded with spaces to 104 characters, the HP record width, because
                    ' PtrToStructure reads a full record from this buffer. Each character becomes
                    ' one ANSI byte, so characters outside the ANSI code page do not round-trip.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(length)))

                    ' Only the first 104 bytes are read. Text beyond that length is ignored,
                    ' because PadRight pads but never shortens.
                    Dim value As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)

                    localstr = CType(value, HPStruct)
                    ' The buffer can be freed here because PtrToStructure has already copied its
                    ' bytes into new managed arrays in value.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return localstr
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a string with one character per byte, in order. An empty array gives an empty
            ''' string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The size of sHPInt is only used when byteArray is Nothing.
                    Dim length As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    Dim result As String
                    If byteArray Is Nothing Then
                        ' A missing array yields a full record of spaces (104 for HPStruct), the
                        ' same blank text FromString pads to.
                        result = New String(CChar(Space(1)), length)
                    Else
                        Dim charArray As String = ""
                        For Each b As Byte In byteArray
                            ' Chr maps bytes 0 to 127 directly and bytes 128 to 255 through the
                            ' current ANSI code page. This mirrors the ANSI conversion in
                            ' FromString.
                            charArray = charArray + Chr(b).ToString
                        Next b

                        result = charArray

                    End If

                    Return result
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes with UTF-16, two bytes per character, so for the same text its output is
            ''' twice the length of a marshalled record buffer. A Nothing input makes GetBytes
            ''' throw, which ends up in the catch.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding with its default settings is little-endian and writes no
                    ' byte-order mark through GetBytes.
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The QDBI record is wider than the HP one: 3+4+4+8+8+1+1+2 = 31, then fifteen
            ''' 8-character FTE fields (151), five 2-character flags (161), and three 8-character
            ''' audit fields, for 185 in total. Field order again fixes every offset.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend MdrDiNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrVdNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MdrCode As Char()
            ''' <summary>
            ''' The numeric fields are eight characters here, twice their four-byte HP width, and
            ''' the public FromString decodes them with QDBISignedNumToVar instead of COMP3ToVar.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrTotalAmount As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrEmprAmount As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MdrProrateFlag As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend MdrEmpxFlag As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MdrBillingBasis As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrFteLo_1 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrFteLo_2 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrFteLo_3 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrFteLo_4 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrFteLo_5 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrFteHi_1 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrFteHi_2 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrFteHi_3 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrFteHi_4 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrFteHi_5 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrFte_1 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrFte_2 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrFte_3 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrFte_4 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrFte_5 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MdrUseActual_1 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MdrUseActual_2 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MdrUseActual_3 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MdrUseActual_4 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend MdrUseActual_5 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrAuditId As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrAuditDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend MdrAuditTime As Char()

            ''' <summary>
            ''' Uses the same unmanaged-buffer path as HPStruct.AsString, producing a string as long
            ''' as the 185-byte QDBI record.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim length As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim Buff As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim myIntPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(length)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myIntPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(myIntPtr, Buff, 0, length)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                    End Try
                    ' The structure still carries its error text as PERPAY and M_DED_RATE, as the
                    ' HP version does, so messages from both layouts read alike.
                    Return ByteArrayToString(Buff)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_DED_RATE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Implements the interface by passing the format string to this structure's AsString, so
        ''' the text is produced from this instance.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Implements the interface through the public FromString above, returning the new
        ''' M_DED_RATE as an IMasterfileRetriever. Any failure arrives as the ApplicationException
        ''' that FromString throws.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
#End Region
End Class
