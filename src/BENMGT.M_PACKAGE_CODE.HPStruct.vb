' Converts one fixed-width raw benefit-package record, given as text, into an M_PACKAGE_CODE
' structure, and back again. HPStruct lays the 234-character record out as fixed-length character
' arrays in declaration order, so the interop marshaller can cut a string into fields by position.
' The public FromString picks the HP or QDBI layout and parses the text into a shared holder,
' sHPInt or sQDBIInt. It then converts each holder field with the QSSHPNET helpers and stores it
' on a fresh M_PACKAGE_CODE. The IMasterfileRetriever members route through FromString and
' AsString. At every level, an error is shown in a message box and then rethrown as an
' ApplicationException.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase

Partial Public Class BENMGT
	Partial Public Structure M_PACKAGE_CODE
		Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        'Display Name: Benefit Package

        'Denormalized Name: M_PACKAGE

        'Code Name: BPK

        Private Structure HPStruct
            '          01  BPK-RECORD.                                                     BPK
            '          05  BPK-PRIMARY-KEY.                                                 BPK
            '              10  BPK-DIST PIC 9(2).                                           BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BpkDist() As Char
            '              10  BPK-PACKAGE PIC X(2).                                        BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BpkPackage() As Char
            '          05  BPK-NAME PIC X(30).                                              BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend BpkName() As Char
            '          05  BPK-NAME-ABBR PIC X(8).                                          BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend BpkNameAbbr() As Char
            '          05  BPK-DFT-LEVEL PIC 9(4).                                          BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkDftLevel() As Char
            '          05  BPK-DFT-FTE-CALC PIC S9(2)V9(2).                                 BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BpkDftFteCalc() As Char
            '          05  BPK-DFT-FTE-LOCK PIC X.                                          BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BpkDftFteLock() As Char
            '          05  BPK-DFT-EMPX-RULE PIC X.                                         BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BpkDftEmpxRule() As Char
            '          05  BPK-DFT-SECTION-125 PIC X.                                       BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BpkDftSection125() As Char
            '          05  BPK-DFT-PRIMARY PIC X.                                           BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BpkDftPrimary() As Char
            '          05  BPK-DFT-COBRA PIC X.                                             BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BpkDftCobra() As Char
            '          05  BPK-DFT-USER-FIELD-M PIC 9(2).                                   BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BpkDftUserFieldM() As Char
            '          05  BPK-DFT-USER-FIELD-D PIC 9(2).                                   BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BpkDftUserFieldD() As Char
            '          05  BPK-DFT-SAL-CALC PIC S9(3)V99.                                   BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BpkDftSalCalc() As Char
            '          05  BPK-DFT-SAL-LOCK PIC X.                                          BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend BpkDftSalLock() As Char
            '          05  BPK-DFT-RFU PIC X(32).                                           BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=32)> Friend BpkDftRfu() As Char
            '          05  BPK-PLAN PIC X(4) OCCURS 20.                                     BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_1() As Char
            ''' <summary>
            ''' Each of the 20 OCCURS entries gets its own 4-character field, so plan n starts at
            ''' byte 92 + 4 × (n − 1): plan 1 at 92, plan 2 at 96, and so on.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_8() As Char
            ''' <summary>
            ''' Plan 9 sits at bytes 124 to 127. Inserting, removing or resizing any field above
            ''' shifts every offset below it, and the raw records would no longer line up.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_13() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_14() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_15() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_16() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_17() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_18() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_19() As Char
            ''' <summary>
            ''' Plan 20 ends at byte 171, so the audit fields begin at byte 172 and BpkRfu covers
            ''' the last 50 bytes, 184 to 233.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkPlan_20() As Char
            '          05  BPK-AUDIT-INFO.                                                  BPK
            '              10  BPK-AUDIT-DATE PIC S9(7) COMP-3.                             BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkAuditDate() As Char
            '              10  BPK-AUDIT-TIME PIC S9(7) COMP-3.                             BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkAuditTime() As Char
            '              10  BPK-AUDIT-ID PIC S9(4) COMP-3.                               BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BpkAuditId() As Char
            '          05  BPK-RFA PIC X(50).                                               BPK
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend BpkRfu() As Char

            ''' <summary>
            ''' Serializes the holder back into record text: it marshals the structure to unmanaged
            ''' memory, copies those bytes into a managed array, then maps each byte to one
            ''' character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' The size comes from the marshalled layout, one byte per character slot,
                    ' which is 234 for the fields above.
                    Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' VB array bounds are inclusive, so an upper bound of SizeOf − 1 gives exactly
                    ' iSize elements.
                    Dim ByteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' This unmanaged block belongs to this method alone and must be released by
                    ' the Finally below.
                    Dim myIntPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iSize)
                    Try
                        ' The marshaller writes each character array at its field offset, one byte
                        ' per character, following the same order that FromString reads.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, myIntPtr, True)
                        ' Copies all iSize bytes back into managed memory before the block is
                        ' freed.
                        System.Runtime.InteropServices.Marshal.Copy(myIntPtr, ByteArray, 0, iSize)
                    Finally
                        ' Freeing the block in Finally releases it even when StructureToPtr or
                        ' Copy throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                    End Try
                    ' ByteArrayToString yields one character per byte, so the returned string has
                    ' the same length as the record.
                    AsString = ByteArrayToString(ByteArray)
                    Exit Function
                Catch excep As Exception
                    ' The user sees this box before the exception is rethrown; the original
                    ' exception travels on only as text inside the new message.
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Parses record text into a new HPStruct and returns it without changing Me. The
            ''' caller must assign the result, as the public FromString does with sHPInt =
            ''' sHPInt.FromString(str).
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' For this layout the size is 234, the sum of all SizeConst values above.
                    Dim length As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The ANSI copy is one byte per character plus a trailing zero. PtrToStructure
                    ' then reads exactly SizeOf(Me) bytes, so a shorter str is first padded with
                    ' spaces to the full 234-character record. Anything past that length is ignored.
                    Dim myIntPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(length)))
                    ' Fields are filled in declaration order from consecutive bytes. For example,
                    ' characters 0–1 become BpkDist, 2–3 BpkPackage, 4–33 BpkName and 34–41
                    ' BpkNameAbbr.
                    Dim tmp As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(myIntPtr, Me.GetType()), HPStruct)
                    ' Once PtrToStructure has copied the bytes into managed arrays, the unmanaged
                    ' copy of the string is no longer needed.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                    ' The value returned is the freshly marshalled copy; Me keeps whatever it held
                    ' before.
                    FromString = CType(tmp, HPStruct)
                    Exit Function
                Catch excep As Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    ' Because the public FromString catches this too, one parse failure shows two
                    ' message boxes, and its message text ends up nested inside a second one.
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Turns a byte array into a string with one character per byte. It is Shared, so it
            ''' reads only shared state, here the size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The length of the holder record, 234, is used only for the Nothing case
                    ' below.
                    Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing input yields a blank record of 234 spaces instead of an empty
                        ' string, so callers always get a full-width record.
                        ByteArrayToString = New String(CChar(Space(1)), iSize)
                        Exit Function
                    End If
                    ' A StringBuilder avoids creating a new string on each of the 234 appends.
                    Dim sb As New System.Text.StringBuilder
                    Dim b As Byte
                    For Each b In byteArray
                        ' Chr maps each byte to one character, so 65 becomes "A". Values above 127
                        ' are mapped through the current ANSI code page, as Chr does.
                        sb.Append(Chr(b))
                    Next b

                    ' The result has exactly byteArray.Length characters.
                    ByteArrayToString = sb.ToString
                    Exit Function
                Catch excep As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    ' The rethrown message names this method, so the message text shows which
                    ' conversion step failed.
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Encodes a string as UTF-16, two bytes per character. Its output is therefore twice
            ''' the string length and does not follow the one-byte-per-character record layout used
            ''' by AsString and FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' The default UnicodeEncoding is little-endian, and GetBytes writes no
                    ' byte-order mark, so "AB" becomes the four bytes 65, 0, 66, 0.
                    Dim encoding As New System.Text.UnicodeEncoding
                    ' A Nothing string makes GetBytes throw, and that exception reaches the
                    ' message box and rethrow below.
                    StringToByteArray = encoding.GetBytes(str)
                    Exit Function
                Catch excep As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    ' As elsewhere, the failure surfaces as an ApplicationException whose message
                    ' carries the original message and stack trace as text.
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            End Function

        End Structure

		''' <summary>
		''' Builds an M_PACKAGE_CODE from one raw record in the layout named by DataFormatString.
		''' </summary>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As BENMGT.M_PACKAGE_CODE

            '          05  BPK-RECORD.                                                     BPK
            '              10  BPK-DIST PIC 9(2).                                           BPK
            '              10  BPK-PACKAGE PIC X(2).                                        BPK
            '          05  BPK-NAME PIC X(30).                                              BPK
            '          05  BPK-NAME-ABBR PIC X(8).                                          BPK
            '          05  BPK-DFT-LEVEL PIC 9(4).                                          BPK
            '          05  BPK-DFT-FTE-CALC PIC S9(2)V9(2).                                 BPK
            '          05  BPK-DFT-FTE-LOCK PIC X.                                          BPK
            '          05  BPK-DFT-EMPX-RULE PIC X.                                         BPK
            '          05  BPK-DFT-SECTION-125 PIC X.                                       BPK
            '          05  BPK-DFT-PRIMARY PIC X.                                           BPK
            '          05  BPK-DFT-COBRA PIC X.                                             BPK
            '          05  BPK-DFT-USER-FIELD-M PIC 9(2).                                   BPK
            '          05  BPK-DFT-USER-FIELD-D PIC 9(2).                                   BPK
            '          05  BPK-DFT-SAL-CALC PIC S9(3)V99.                                   BPK
            '          05  BPK-DFT-SAL-LOCK PIC X.                                          BPK
            '          05  BPK-DFT-RFU PIC X(32).                                           BPK
            '          05  BPK-PLAN PIC X(4) OCCURS 20.                                     BPK
            '          05  BPK-AUDIT-INFO.                                                  BPK
            '              10  BPK-AUDIT-DATE PIC S9(7) COMP-3.                             BPK
            '              10  BPK-AUDIT-TIME PIC S9(7) COMP-3.                             BPK
            '              10  BPK-AUDIT-ID PIC S9(4) COMP-3.                               BPK
            '          05  BPK-RFA PIC X(50).                                               BPK
            Dim typedResult As LorroZo.Databases.BENMGT.M_PACKAGE_CODE
            ' One Try covers both layouts, so any marshalling or conversion failure in either
            ' branch ends in the same message box and rethrow.
            Try
                ' Each branch creates its own new result, so no field values carry over from an
                ' earlier call.
                Dim result As LorroZo.Databases.BENMGT.M_PACKAGE_CODE

                ' " qdbi " selects the QDBI layout; any other value, an empty one included, the HP.
                Select Case Trim(UCase(DataFormatString))
                    ' The HP branch reads through sHPInt, a shared HPStruct, so str must follow
                    ' the 234-character layout declared above. sHPInt keeps this record until the
                    ' next HP parse overwrites it.
                    Case Is <> "QDBI"
                        'Create new structure
                        result = New LorroZo.Databases.BENMGT.M_PACKAGE_CODE(Nothing)
                        'Parse string into complex mixed record defined as binary only
                        'Substitute code to use new structure instead of host structure.
                        sHPInt = sHPInt.FromString(str)
                        'Assign individual elements to salaried structure
                        result.BpkDist = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sHPInt.BpkDist), 2, "0", True)
                        ' Apart from BpkDist, which goes through DeflateString with width 2 and
                        ' fill "0", every text field is passed through HPStrToVBStr.
                        result.BpkPackage = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPackage))
                        result.BpkName = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkName))
                        result.BpkNameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkNameAbbr))
                        result.BpkDftLevel = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkDftLevel))
                        ' BpkDftFteCalc is copied as text from its 2-character slot; no numeric
                        ' scaling is applied here.
                        result.BpkDftFteCalc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkDftFteCalc))
                        result.BpkDftFteLock = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkDftFteLock))
                        result.BpkDftEmpxRule = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkDftEmpxRule))
                        result.BpkDftSection125 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkDftSection125))
                        result.BpkDftPrimary = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkDftPrimary))
                        result.BpkDftCobra = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkDftCobra))
                        result.BpkDftUserFieldM = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkDftUserFieldM))
                        result.BpkDftUserFieldD = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkDftUserFieldD))
                        ' BpkDftSalCalc, like BpkDftFteCalc, stays text after HPStrToVBStr; any
                        ' numeric reading is left to the caller.
                        result.BpkDftSalCalc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkDftSalCalc))
                        result.BpkDftSalLock = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkDftSalLock))
                        result.BpkDftRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkDftRfu))
                        ' Holder fields BpkPlan_1 to BpkPlan_20 map to zero-based slots, index =
                        ' suffix − 1, so BpkPlan_20 lands in BpkPlan(19). This relies on
                        ' result.BpkPlan already holding at least 20 slots, otherwise the
                        ' assignment throws IndexOutOfRangeException.
                        result.BpkPlan(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_1))
                        result.BpkPlan(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_2))
                        result.BpkPlan(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_3))
                        result.BpkPlan(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_4))
                        result.BpkPlan(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_5))
                        result.BpkPlan(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_6))
                        result.BpkPlan(6) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_7))
                        result.BpkPlan(7) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_8))
                        result.BpkPlan(8) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_9))
                        ' BpkPlan_10 goes to index 9, following the same suffix − 1 rule as the
                        ' other plan slots.
                        result.BpkPlan(9) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_10))
                        result.BpkPlan(10) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_11))
                        result.BpkPlan(11) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_12))
                        result.BpkPlan(12) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_13))
                        result.BpkPlan(13) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_14))
                        result.BpkPlan(14) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_15))
                        result.BpkPlan(15) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_16))
                        result.BpkPlan(16) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_17))
                        result.BpkPlan(17) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_18))
                        result.BpkPlan(18) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_19))
                        result.BpkPlan(19) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkPlan_20))
                        ' In the HP layout the 4-byte audit date is decoded as a COMP-3 field by
                        ' COMPToVBDate, not as text.
                        result.BpkAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.BpkAuditDate))
                        ' The COMP-3 time value is converted to Integer. A value outside the
                        ' Integer range raises an OverflowException, which the Catch below wraps.
                        result.BpkAuditTime = CType(LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.BpkAuditTime), 0), Integer)
                        ' Unlike the audit date and time, the audit id bytes go through
                        ' HPStrToVBStr as text.
                        result.BpkAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkAuditId))
                        ' BpkRfu takes the final 50 characters of the record.
                        result.BpkRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpkRfu))
                    ' The QDBI branch parses into the shared holder sQDBIInt and copies the same
                    ' field names. For this layout the plan slots also map suffix − 1, and only
                    ' the audit date and time use different decoders.
                    Case "QDBI"
                        'Create new structure
                        result = New LorroZo.Databases.BENMGT.M_PACKAGE_CODE(Nothing)
                        'Parse string into complex mixed record defined as binary only
                        'Substitute code to use new structure instead of host structure.
                        sQDBIInt = sQDBIInt.FromString(str)
                        'Assign individual elements to salaried structure
                        result.BpkDist = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.BpkDist), 2, "0", True)
                        ' BpkPackage and the text fields after it are handled exactly as in the HP
                        ' branch, through HPStrToVBStr.
                        result.BpkPackage = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPackage))
                        result.BpkName = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkName))
                        result.BpkNameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkNameAbbr))
                        result.BpkDftLevel = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkDftLevel))
                        result.BpkDftFteCalc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkDftFteCalc))
                        result.BpkDftFteLock = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkDftFteLock))
                        result.BpkDftEmpxRule = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkDftEmpxRule))
                        result.BpkDftSection125 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkDftSection125))
                        result.BpkDftPrimary = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkDftPrimary))
                        result.BpkDftCobra = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkDftCobra))
                        result.BpkDftUserFieldM = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkDftUserFieldM))
                        result.BpkDftUserFieldD = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkDftUserFieldD))
                        result.BpkDftSalCalc = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkDftSalCalc))
                        result.BpkDftSalLock = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkDftSalLock))
                        result.BpkDftRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkDftRfu))
                        ' The plan mapping matches the HP branch, with BpkPlan_1 to index 0 and
                        ' BpkPlan_20 to index 19.
                        result.BpkPlan(0) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_1))
                        result.BpkPlan(1) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_2))
                        result.BpkPlan(2) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_3))
                        result.BpkPlan(3) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_4))
                        result.BpkPlan(4) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_5))
                        result.BpkPlan(5) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_6))
                        result.BpkPlan(6) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_7))
                        result.BpkPlan(7) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_8))
                        result.BpkPlan(8) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_9))
                        result.BpkPlan(9) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_10))
                        result.BpkPlan(10) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_11))
                        result.BpkPlan(11) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_12))
                        result.BpkPlan(12) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_13))
                        result.BpkPlan(13) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_14))
                        result.BpkPlan(14) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_15))
                        result.BpkPlan(15) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_16))
                        result.BpkPlan(16) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_17))
                        result.BpkPlan(17) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_18))
                        result.BpkPlan(18) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_19))
                        result.BpkPlan(19) = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkPlan_20))
                        ' In the QDBI layout the audit date is decoded as an unsigned number by
                        ' HPUnsignedNumToVBDate, rather than as COMP-3.
                        result.BpkAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BpkAuditDate))
                        ' The audit time is read the same way as an unsigned number and then
                        ' converted to Integer; an out-of-range value throws and is wrapped below.
                        result.BpkAuditTime = CType(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BpkAuditTime), 0), Integer)
                        ' The audit id stays text, as in the HP branch.
                        result.BpkAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpkAuditId))
                End Select
                ' The two Case clauses cover every possible value, so result is always assigned by
                ' this point.
                typedResult = result
                Return typedResult
            Catch excep As Exception
                ' A failure inside HPStruct.FromString has already shown one message box, so this
                ' catch shows a second one for the same error.
                MsgBox("Error in Public FromString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                ' The new message wraps the earlier message text, so a nested failure yields an
                ' ApplicationException whose message contains the inner one's.
                Throw New System.ApplicationException("Error in Public FromString.  Class>BENMGT and structure>M_PACKAGE_CODE.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Interface entry point for serialization. It returns the text produced by this instance's
        ''' own AsString with the given layout name; the obj argument is not read.
        ''' </summary>
        Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' DataFormatString is passed through unchanged, so the layout choice rests on the
            ' overload that receives it.
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Interface entry point for parsing. It returns a new M_PACKAGE_CODE boxed as
        ''' IMasterfileRetriever and leaves Me unchanged.
        ''' </summary>
        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' Errors reach the caller as the ApplicationException thrown by FromString, after its
            ' message boxes have been shown.
            Return Me.FromString(str, DataFormatString)
        End Function
	End Structure
End Class
