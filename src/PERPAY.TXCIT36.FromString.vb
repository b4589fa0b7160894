Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY
    Partial Public Structure TXCIT36
        Implements IMasterfileRetriever

        ''' <summary>
        ''' These public fields hold one decoded record. FromString fills each of them from either
        ''' the QDBI layout or the HP layout. The two layouts store the same items at different
        ''' widths, so changing a field here needs matching changes in both branches.
        ''' </summary>
        Public Txcit36EffDate As Date
        Public Txcit36AuditDate As Date
        Public Txcit36AuditId As String
        Public Txcit36Comment As String
        Public Txcit36SupRate As Double
        Public Txcit36Whallow As Double
        ''' <summary>
        ''' FromString writes indexes 0 to 9 of each of these four arrays from source fields
        ''' numbered 1 to 10, so each array needs upper bound 9 by the time a value is built.
        ''' </summary>
        <ArraySize(9)> Public Txcit36W4Cc() As String
        <ArraySize(9)> Public Txcit36W4Name() As String
        ''' <summary>
        ''' This field is declared As Object, so each slot keeps whatever type the conversion helper
        ''' returns. No conversion to Double happens here, unlike Txcit36SupRate and Txcit36Whallow.
        ''' </summary>
        <ArraySize(9)> Public Txcit36TaxPct() As Object
        <ArraySize(9)> Public Txcit36TaxRule() As String

        ''' <summary>
        ''' Builds a new TXCIT36 from a fixed-width record string. The instance it is called on is
        ''' never read or changed. The shared sQDBIInt or sHPInt holds the parsed layout, and each
        ''' field is then converted into res, so callers must use the returned value.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As TXCIT36
            Try
                ' The indexed writes below need the four arrays to exist. A default TXCIT36 would
                ' have them as Nothing, so res comes from the one-argument constructor.
                Dim res As New TXCIT36(Nothing)

                ' The test ignores case and surrounding spaces, so " qdbi " takes this branch. Any
                ' other value, including Nothing, takes the HP branch. GetSize uses the same test,
                ' so the size it reports matches the layout parsed here.
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    ' QDBIStruct.FromString returns a new structure and leaves the one it is
                    ' called on unchanged. Its result must be stored back into sQDBIInt before the
                    ' fields are read. A short str is padded with spaces to the full record first.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The QDBI dates are 8 characters wide, against 4 in the HP layout, so each
                    ' branch uses its own date helper.
                    res.Txcit36EffDate = HPUnsignedNumToVBDate(sQDBIInt.Txcit36EffDate)
                    res.Txcit36AuditDate = HPUnsignedNumToVBDate(sQDBIInt.Txcit36AuditDate)
                    res.Txcit36AuditId = HPStrToVBStr(sQDBIInt.Txcit36AuditId)
                    res.Txcit36Comment = HPStrToVBStr(sQDBIInt.Txcit36Comment)
                    ' Txcit36SupRate is 4 characters here and 2 in the HP layout. Both branches
                    ' pass 4 as the second argument, so keep them equal when changing one.
                    res.Txcit36SupRate = HPUnsignedNumToVar(sQDBIInt.Txcit36SupRate, 4)
                    res.Txcit36Whallow = Convert.ToDouble(QDBISignedNumToVar(sQDBIInt.Txcit36Whallow, 2))
                    ' Source fields are numbered from 1 and the array from 0, so Txcit36W4Cc_3
                    ' lands in index 2 and Txcit36W4Cc_10 in index 9. The same offset of one holds
                    ' for the names, percentages and rules below.
                    res.Txcit36W4Cc(0) = HPStrToVBStr(sQDBIInt.Txcit36W4Cc_1)
                    res.Txcit36W4Cc(1) = HPStrToVBStr(sQDBIInt.Txcit36W4Cc_2)
                    res.Txcit36W4Cc(2) = HPStrToVBStr(sQDBIInt.Txcit36W4Cc_3)
                    res.Txcit36W4Cc(3) = HPStrToVBStr(sQDBIInt.Txcit36W4Cc_4)
                    res.Txcit36W4Cc(4) = HPStrToVBStr(sQDBIInt.Txcit36W4Cc_5)
                    res.Txcit36W4Cc(5) = HPStrToVBStr(sQDBIInt.Txcit36W4Cc_6)
                    res.Txcit36W4Cc(6) = HPStrToVBStr(sQDBIInt.Txcit36W4Cc_7)
                    res.Txcit36W4Cc(7) = HPStrToVBStr(sQDBIInt.Txcit36W4Cc_8)
                    res.Txcit36W4Cc(8) = HPStrToVBStr(sQDBIInt.Txcit36W4Cc_9)
                    res.Txcit36W4Cc(9) = HPStrToVBStr(sQDBIInt.Txcit36W4Cc_10)
                    ' Names are 20 characters wide in both layouts, so both branches read them the
                    ' same way.
                    res.Txcit36W4Name(0) = HPStrToVBStr(sQDBIInt.Txcit36W4Name_1)
                    res.Txcit36W4Name(1) = HPStrToVBStr(sQDBIInt.Txcit36W4Name_2)
                    res.Txcit36W4Name(2) = HPStrToVBStr(sQDBIInt.Txcit36W4Name_3)
                    res.Txcit36W4Name(3) = HPStrToVBStr(sQDBIInt.Txcit36W4Name_4)
                    res.Txcit36W4Name(4) = HPStrToVBStr(sQDBIInt.Txcit36W4Name_5)
                    res.Txcit36W4Name(5) = HPStrToVBStr(sQDBIInt.Txcit36W4Name_6)
                    res.Txcit36W4Name(6) = HPStrToVBStr(sQDBIInt.Txcit36W4Name_7)
                    res.Txcit36W4Name(7) = HPStrToVBStr(sQDBIInt.Txcit36W4Name_8)
                    res.Txcit36W4Name(8) = HPStrToVBStr(sQDBIInt.Txcit36W4Name_9)
                    res.Txcit36W4Name(9) = HPStrToVBStr(sQDBIInt.Txcit36W4Name_10)
                    ' Each percentage is 6 characters here and 4 in the HP layout. Both branches
                    ' pass 6 as the second argument.
                    res.Txcit36TaxPct(0) = HPUnsignedNumToVar(sQDBIInt.Txcit36TaxPct_1, 6)
                    res.Txcit36TaxPct(1) = HPUnsignedNumToVar(sQDBIInt.Txcit36TaxPct_2, 6)
                    res.Txcit36TaxPct(2) = HPUnsignedNumToVar(sQDBIInt.Txcit36TaxPct_3, 6)
                    res.Txcit36TaxPct(3) = HPUnsignedNumToVar(sQDBIInt.Txcit36TaxPct_4, 6)
                    res.Txcit36TaxPct(4) = HPUnsignedNumToVar(sQDBIInt.Txcit36TaxPct_5, 6)
                    res.Txcit36TaxPct(5) = HPUnsignedNumToVar(sQDBIInt.Txcit36TaxPct_6, 6)
                    res.Txcit36TaxPct(6) = HPUnsignedNumToVar(sQDBIInt.Txcit36TaxPct_7, 6)
                    res.Txcit36TaxPct(7) = HPUnsignedNumToVar(sQDBIInt.Txcit36TaxPct_8, 6)
                    res.Txcit36TaxPct(8) = HPUnsignedNumToVar(sQDBIInt.Txcit36TaxPct_9, 6)
                    res.Txcit36TaxPct(9) = HPUnsignedNumToVar(sQDBIInt.Txcit36TaxPct_10, 6)
                    ' Rules are 2 characters wide in both layouts and pass through the same string
                    ' helper in each branch.
                    res.Txcit36TaxRule(0) = HPStrToVBStr(sQDBIInt.Txcit36TaxRule_1)
                    res.Txcit36TaxRule(1) = HPStrToVBStr(sQDBIInt.Txcit36TaxRule_2)
                    res.Txcit36TaxRule(2) = HPStrToVBStr(sQDBIInt.Txcit36TaxRule_3)
                    res.Txcit36TaxRule(3) = HPStrToVBStr(sQDBIInt.Txcit36TaxRule_4)
                    res.Txcit36TaxRule(4) = HPStrToVBStr(sQDBIInt.Txcit36TaxRule_5)
                    res.Txcit36TaxRule(5) = HPStrToVBStr(sQDBIInt.Txcit36TaxRule_6)
                    res.Txcit36TaxRule(6) = HPStrToVBStr(sQDBIInt.Txcit36TaxRule_7)
                    res.Txcit36TaxRule(7) = HPStrToVBStr(sQDBIInt.Txcit36TaxRule_8)
                    res.Txcit36TaxRule(8) = HPStrToVBStr(sQDBIInt.Txcit36TaxRule_9)
                    res.Txcit36TaxRule(9) = HPStrToVBStr(sQDBIInt.Txcit36TaxRule_10)
                Else
                    ' This follows the QDBI branch. HPStruct.FromString pads str to the HP record
                    ' size and returns a new structure, which replaces sHPInt.
                    sHPInt = sHPInt.FromString(str)
                    ' The HP dates are 4 characters each and go through COMPToVBDate rather than
                    ' the QDBI date helper.
                    res.Txcit36EffDate = COMPToVBDate(sHPInt.Txcit36EffDate)
                    res.Txcit36AuditDate = COMPToVBDate(sHPInt.Txcit36AuditDate)
                    res.Txcit36AuditId = HPStrToVBStr(sHPInt.Txcit36AuditId)
                    res.Txcit36Comment = HPStrToVBStr(sHPInt.Txcit36Comment)
                    res.Txcit36SupRate = COMPToVar(sHPInt.Txcit36SupRate, 4)
                    res.Txcit36Whallow = COMP3ToVar(sHPInt.Txcit36Whallow, 5, 2)
                    res.Txcit36W4Cc(0) = HPStrToVBStr(sHPInt.Txcit36W4Cc_1)
                    res.Txcit36W4Cc(1) = HPStrToVBStr(sHPInt.Txcit36W4Cc_2)
                    res.Txcit36W4Cc(2) = HPStrToVBStr(sHPInt.Txcit36W4Cc_3)
                    res.Txcit36W4Cc(3) = HPStrToVBStr(sHPInt.Txcit36W4Cc_4)
                    res.Txcit36W4Cc(4) = HPStrToVBStr(sHPInt.Txcit36W4Cc_5)
                    res.Txcit36W4Cc(5) = HPStrToVBStr(sHPInt.Txcit36W4Cc_6)
                    res.Txcit36W4Cc(6) = HPStrToVBStr(sHPInt.Txcit36W4Cc_7)
                    res.Txcit36W4Cc(7) = HPStrToVBStr(sHPInt.Txcit36W4Cc_8)
                    res.Txcit36W4Cc(8) = HPStrToVBStr(sHPInt.Txcit36W4Cc_9)
                    res.Txcit36W4Cc(9) = HPStrToVBStr(sHPInt.Txcit36W4Cc_10)
                    res.Txcit36W4Name(0) = HPStrToVBStr(sHPInt.Txcit36W4Name_1)
                    res.Txcit36W4Name(1) = HPStrToVBStr(sHPInt.Txcit36W4Name_2)
                    res.Txcit36W4Name(2) = HPStrToVBStr(sHPInt.Txcit36W4Name_3)
                    res.Txcit36W4Name(3) = HPStrToVBStr(sHPInt.Txcit36W4Name_4)
                    res.Txcit36W4Name(4) = HPStrToVBStr(sHPInt.Txcit36W4Name_5)
                    res.Txcit36W4Name(5) = HPStrToVBStr(sHPInt.Txcit36W4Name_6)
                    res.Txcit36W4Name(6) = HPStrToVBStr(sHPInt.Txcit36W4Name_7)
                    res.Txcit36W4Name(7) = HPStrToVBStr(sHPInt.Txcit36W4Name_8)
                    res.Txcit36W4Name(8) = HPStrToVBStr(sHPInt.Txcit36W4Name_9)
                    res.Txcit36W4Name(9) = HPStrToVBStr(sHPInt.Txcit36W4Name_10)
                    ' The HP percentages are 4 characters each. The second argument 6 matches the
                    ' QDBI branch.
                    res.Txcit36TaxPct(0) = COMPToVar(sHPInt.Txcit36TaxPct_1, 6)
                    res.Txcit36TaxPct(1) = COMPToVar(sHPInt.Txcit36TaxPct_2, 6)
                    res.Txcit36TaxPct(2) = COMPToVar(sHPInt.Txcit36TaxPct_3, 6)
                    res.Txcit36TaxPct(3) = COMPToVar(sHPInt.Txcit36TaxPct_4, 6)
                    res.Txcit36TaxPct(4) = COMPToVar(sHPInt.Txcit36TaxPct_5, 6)
                    res.Txcit36TaxPct(5) = COMPToVar(sHPInt.Txcit36TaxPct_6, 6)
                    res.Txcit36TaxPct(6) = COMPToVar(sHPInt.Txcit36TaxPct_7, 6)
                    res.Txcit36TaxPct(7) = COMPToVar(sHPInt.Txcit36TaxPct_8, 6)
                    res.Txcit36TaxPct(8) = COMPToVar(sHPInt.Txcit36TaxPct_9, 6)
                    res.Txcit36TaxPct(9) = COMPToVar(sHPInt.Txcit36TaxPct_10, 6)
                    res.Txcit36TaxRule(0) = HPStrToVBStr(sHPInt.Txcit36TaxRule_1)
                    res.Txcit36TaxRule(1) = HPStrToVBStr(sHPInt.Txcit36TaxRule_2)
                    res.Txcit36TaxRule(2) = HPStrToVBStr(sHPInt.Txcit36TaxRule_3)
                    res.Txcit36TaxRule(3) = HPStrToVBStr(sHPInt.Txcit36TaxRule_4)
                    res.Txcit36TaxRule(4) = HPStrToVBStr(sHPInt.Txcit36TaxRule_5)
                    res.Txcit36TaxRule(5) = HPStrToVBStr(sHPInt.Txcit36TaxRule_6)
                    res.Txcit36TaxRule(6) = HPStrToVBStr(sHPInt.Txcit36TaxRule_7)
                    res.Txcit36TaxRule(7) = HPStrToVBStr(sHPInt.Txcit36TaxRule_8)
                    res.Txcit36TaxRule(8) = HPStrToVBStr(sHPInt.Txcit36TaxRule_9)
                    res.Txcit36TaxRule(9) = HPStrToVBStr(sHPInt.Txcit36TaxRule_10)
                End If

                Return res
            Catch ex As Exception
                ' Any failure in either branch, including a conversion helper throwing, shows a
                ' blocking dialog. It is then rethrown as ApplicationException, carrying the
                ' message and stack trace only as text, so callers lose the original exception
                ' type.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXCIT36.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXCIT36.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read. The string is built from this instance by AsString with
        ''' the given DataFormatString.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new TXCIT36 boxed as the interface. The instance this is called on stays
        ''' unchanged, because FromString never writes to it.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#Region "Private interface components"
        Partial Private Structure HPStruct

            ''' <summary>
            ''' The HP SizeConst values add up to 48 characters for the six header fields, then 20
            ''' for the credit codes, 200 for the names, 40 for the percentages and 20 for the
            ''' rules, which is 328 in all. FromString and AsString cut the record by this declared
            ''' order, so resizing or moving any field shifts every later one.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txcit36EffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txcit36AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txcit36AuditId() As Char
            ''' <summary>
            ''' Comment is 30 characters in both layouts, but AuditId on the line above is 4 here
            ''' and 8 in the QDBI layout.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Txcit36Comment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36SupRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txcit36Whallow() As Char
            ''' <summary>
            ''' By the declared widths, the ten credit codes occupy characters 48 to 67 of the HP
            ''' record, two each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36W4Cc_10() As Char
            ''' <summary>
            ''' By the declared widths, the ten names occupy characters 68 to 267, twenty each.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Txcit36W4Name_10() As Char
            ''' <summary>
            ''' By the declared widths, the ten percentages occupy characters 268 to 307, four each,
            ''' and the rules after them occupy 308 to 327.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txcit36TaxPct_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txcit36TaxPct_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txcit36TaxPct_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txcit36TaxPct_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txcit36TaxPct_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txcit36TaxPct_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txcit36TaxPct_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txcit36TaxPct_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txcit36TaxPct_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Txcit36TaxPct_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Txcit36TaxRule_10() As Char

            ''' <summary>
            ''' Turns this HP structure into a string. The fields are marshalled into a temporary
            ''' unmanaged buffer and copied into a byte array of the same size. Each byte then
            ''' becomes one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf measures the unmanaged layout, so iSize counts the SizeConst
                    ' widths rather than the managed arrays.
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' The upper bound is the size minus one, so the array holds exactly iSize
                    ' bytes, as many as Copy reads.
                    Dim res(Marshal.SizeOf(Me) - 1) As Byte

                    ' Allocate the memory to the pointer
                    Dim pres As IntPtr = Marshal.AllocHGlobal(iSize)

                    ' Copy the struct to unmanaged memory.
                    Try
                        ' Writes each char array into the buffer at its declared position and
                        ' width.
                        Marshal.StructureToPtr(Me, pres, True)

                        ' then copy to the byte array.
                        Marshal.Copy(pres, res, 0, iSize)

                        ' Free the unmanaged memory.
                    Finally
                        ' This runs whether StructureToPtr or Copy succeeds or throws, and only
                        ' after Copy has taken the bytes, so the buffer is released exactly once.
                        Marshal.FreeHGlobal(pres)
                    End Try

                    ' Each byte gives one character, so the string length equals iSize. Bytes
                    ' above 127 go through Chr, whose result depends on the system ANSI code page.
                    Return ByteArrayToString(res)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXCIT36.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXCIT36.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

        End Structure
#End Region
    End Structure
End Class
