' Converts one fixed-width plan-code record between text and M_PLAN_CODE values in two layouts: a
' 304-character HP layout and a 282-character QDBI layout. On input, the text is padded and copied
' into unmanaged memory, then marshalled into a private layout structure whose fields are Char
' arrays of fixed width. Each field is then turned into the matching M_PLAN_CODE member by a
' QSSHPNET helper chosen for that field's encoding. StringToObject routes to FromString and
' ObjectToString routes to AsString, so callers holding only the IMasterfileRetriever interface go
' through the same code paths. The layout parsed last is kept in the shared fields sHPInt and
' sQDBIInt. Every failure is shown in a message box and then rethrown as an ApplicationException.
Partial Public Class BENMGT


	Partial Public Structure M_PLAN_CODE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds a new M_PLAN_CODE from one record's text. It parses the text into the layout
        ''' picked by DataFormatString, then converts each layout field into a member of obj. Text
        ''' fields go through HPStrToVBStr. Dates and numbers go through a converter that depends on
        ''' the layout.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As BENMGT.M_PLAN_CODE
            Try
                Dim obj As New BENMGT.M_PLAN_CODE(Nothing)
                ' The format is upper-cased and trimmed before the test, so " qdbi " selects the
                ' QDBI branch. Every other value, including "HP", "COMP" and an empty string,
                ' falls through to the HP branch.
                Dim fmt As String = Trim(UCase(DataFormatString))
                If fmt = "QDBI" Then
                    ' The parsed layout is stored in the shared field, so each call overwrites the
                    ' previous call's contents. Calls running at the same time also use that one
                    ' field.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' The QDBI district is three characters wide. It goes through DeflateString
                    ' with the arguments 2, "0" and True, whereas the two-character HP district
                    ' goes straight through HPStrToVBStr.
                    obj.BpcDist = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.BpcDist), 2, "0", True)
                    obj.BpcPlan = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcPlan))
                    obj.BpcName = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcName))
                    obj.BpcNameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcNameAbbr))
                    obj.BpcPayeeName = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcPayeeName))
                    obj.BpcAddr1 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcAddr1))
                    obj.BpcAddr2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcAddr2))
                    obj.BpcAddr3 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcAddr3))
                    obj.BpcCity = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcCity))
                    obj.BpcState = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcState))
                    obj.BpcZipCode = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcZipCode))
                    ' QDBI dates are eight characters wide (offsets 195 and 203) and are read as
                    ' unsigned numbers. The HP dates are four characters wide and are read through
                    ' COMPToVBDate.
                    obj.BpcDateStart = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BpcDateStart))
                    obj.BpcDateEnd = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BpcDateEnd))
                    obj.BpcSection125 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcSection125))
                    obj.BpcPlanType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcPlanType))
                    obj.BpcRfuFlag3 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcRfuFlag3))
                    obj.BpcRfuFlag4 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcRfuFlag4))
                    obj.BpcAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BpcAuditDate))
                    ' CInt narrows the converter's result to Integer. A value outside the Int32
                    ' range raises an OverflowException, which the Catch below rewraps.
                    obj.BpcAuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BpcAuditTime), 0))
                    obj.BpcAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcAuditId))
                    obj.BpcDftLevel = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcDftLevel))
                    obj.BpcVeDist = LorroZo.TELTANORNetBase.QSSHPNET.DeflateString(New String(sQDBIInt.BpcDist), 2, "0", True)
                    obj.BpcVeNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcVeNo))
                    obj.BpcVdNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcVdNo))
                    obj.BpcBillingBasis = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcBillingBasis))
                    ' The QDBI benefit amounts are seven characters each, at offsets 259 and 266,
                    ' and are read as unsigned numbers with the same second argument 0 as the
                    ' audit time.
                    obj.BpcMinBenefit = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BpcMinBenefit), 0))
                    obj.BpcMaxBenefit = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BpcMaxBenefit), 0))
                    obj.BpcMaxBenMulti = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BpcMaxBenMulti))
                    ' The QDBI layout ends at BpcIncrement and has no BpcRfu field, so in this
                    ' branch obj.BpcRfu keeps the value it got at construction.
                    obj.BpcIncrement = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.BpcIncrement), 0))
                Else
                    ' HP branch: any format other than QDBI parses the text against the
                    ' 304-character HPStruct layout.
                    sHPInt = sHPInt.FromString(str)
                    obj.BpcDist = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcDist))
                    obj.BpcPlan = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcPlan))
                    obj.BpcName = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcName))
                    obj.BpcNameAbbr = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcNameAbbr))
                    obj.BpcPayeeName = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcPayeeName))
                    obj.BpcAddr1 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcAddr1))
                    obj.BpcAddr2 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcAddr2))
                    obj.BpcAddr3 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcAddr3))
                    obj.BpcCity = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcCity))
                    obj.BpcState = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcState))
                    obj.BpcZipCode = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcZipCode))
                    ' HP dates occupy four characters each, at offsets 194 and 198, and are
                    ' decoded by COMPToVBDate rather than by the unsigned-number reader used for
                    ' QDBI.
                    obj.BpcDateStart = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.BpcDateStart))
                    obj.BpcDateEnd = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.BpcDateEnd))
                    obj.BpcSection125 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcSection125))
                    obj.BpcPlanType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcPlanType))
                    obj.BpcRfuFlag3 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcRfuFlag3))
                    obj.BpcRfuFlag4 = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcRfuFlag4))
                    obj.BpcAuditDate = LorroZo.TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.BpcAuditDate))
                    ' The HP audit time is four characters at offset 214. It is read through
                    ' COMPToVar and then narrowed by CInt.
                    obj.BpcAuditTime = CInt(LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.BpcAuditTime), 0))
                    obj.BpcAuditId = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcAuditId))
                    obj.BpcDftLevel = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcDftLevel))
                    obj.BpcVeDist = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcVeDist))
                    obj.BpcVeNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcVeNo))
                    obj.BpcVdNo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcVdNo))
                    obj.BpcBillingBasis = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcBillingBasis))
                    ' The HP benefit fields are four characters each, at offsets 240, 244 and 250.
                    ' They are read by COMP3ToVar with the arguments 7 and 0 before being narrowed
                    ' by CInt.
                    obj.BpcMinBenefit = CInt(LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.BpcMinBenefit), 7, 0))
                    obj.BpcMaxBenefit = CInt(LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.BpcMaxBenefit), 7, 0))
                    obj.BpcMaxBenMulti = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcMaxBenMulti))
                    obj.BpcIncrement = CInt(LorroZo.TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.BpcIncrement), 7, 0))
                    ' The 50-character BpcRfu block at offset 254 exists only in the HP layout and
                    ' is filled only in this branch.
                    obj.BpcRfu = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.BpcRfu))
                End If
                ' M_PLAN_CODE is a Structure, so the caller receives a value copy of obj.
                Return obj
            Catch ex As Exception
                ' A failure inside the layout parser has already shown its own message box and
                ' thrown an ApplicationException. It is reported a second time here, with that
                ' message nested inside this one.
                MsgBox("Error in Public FromString.  Class>" & "BENMGT" & " and structure>" & "M_PLAN_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>" & "BENMGT" & " and structure>" & "M_PLAN_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Retrieves a String Representation of the Calling Object
        ''' </summary>
        ''' <param name="DataFormatString">Format String passed to the Object Database Reader.  Currently Supports either HP, COMP, or QDBI Format Strings Only.
        ''' <para>Example (HP) Syntax:  ObjMgr.LoadObject("BENMGT-M-PLAN-CODE","<b>HP</b>")</para>
        ''' <para>Example (QDBI) Syntax:  ObjMgr.LoadObject("BENMGT-M-PLAN-CODE","<b>QDBI</b>")</para>
        ''' </param>
        ''' <returns>Returns a String Representation of the Calling Object</returns>
        ''' <remarks>Format Options are HP and QDBI.</remarks>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            ' The obj argument is not read. The text always comes from the instance this method is
            ' called on, through its AsString for the given format.
            Return AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Retrieves an Instance of the Class Properly Filled From the Passed String
        ''' </summary>
        ''' <param name="str">A String Representation of the Calling Class</param>
        ''' <param name="DataFormatString">Format String passed to the Database Object.  Currently Supports either HP, COMP, or QDBI Format Strings Only
        ''' <para>Example (HP) Syntax:  ObjMgr.LoadObject("BENMGT-M-PLAN-CODE","<b>HP</b>")</para>
        ''' <para>Example (QDBI) Syntax:  ObjMgr.LoadObject("BENMGT-M-PLAN-CODE","<b>QDBI</b>")</para>
        ''' </param>
        ''' <returns>An Instance of the Appropriate Class</returns>
        ''' <remarks>Format Options are HP and QDBI.</remarks>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' The M_PLAN_CODE value returned by FromString is boxed into the interface type, so
            ' the caller gets a boxed copy.
            Return FromString(str, DataFormatString)

        End Function

        ''' <summary>
        ''' Fixed-width HP record layout. With the default sequential layout and ANSI character
        ''' marshalling, each Char takes one byte, and the SizeConst values add up to 304 bytes.
        ''' Fields sit in declaration order: BpcDist at 0, BpcPlan at 2, BpcName at 6 and so on.
        ''' Changing any width or order shifts every later offset and the total that FromString pads
        ''' to.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BpcDist() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BpcPlan() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend BpcName() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BpcNameAbbr() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend BpcPayeeName() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend BpcAddr1() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend BpcAddr2() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend BpcAddr3() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=18)>
            Friend BpcCity() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BpcState() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend BpcZipCode() As Char
            ''' <summary>
            ''' The start and end dates each occupy four bytes, at offsets 194 and 198.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BpcDateStart() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BpcDateEnd() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BpcSection125() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BpcPlanType() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BpcRfuFlag3() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BpcRfuFlag4() As Char
            ''' <summary>
            ''' The audit date, time and id each take four bytes, at offsets 210, 214 and 218.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BpcAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BpcAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BpcAuditId() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BpcDftLevel() As Char
            ''' <summary>
            ''' BpcVeDist is two bytes at offset 226. The QDBI layout has no counterpart for it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BpcVeDist() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend BpcVeNo() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BpcVdNo() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BpcBillingBasis() As Char
            ''' <summary>
            ''' The benefit figures start at offset 240. BpcMaxBenefit is at 244 and BpcIncrement at
            ''' 250.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BpcMinBenefit() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BpcMaxBenefit() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BpcMaxBenMulti() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BpcIncrement() As Char
            ''' <summary>
            ''' This last field runs from offset 254 to 303, bringing the layout to 304 bytes.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
            Friend BpcRfu() As Char
            ''' <summary>
            ''' Serializes this layout back to text. It marshals the structure into a temporary
            ''' unmanaged buffer, copies the bytes out, and maps each byte to one character. The
            ''' result is therefore as wide as the layout: 304 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf measures the unmanaged layout, one byte per Char, not the
                    ' managed size of the array references.
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim a(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, a, 0, size)
                    Finally
                        ' The Finally block frees the unmanaged buffer even when marshalling or
                        ' copying throws.
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString turns byte n into character n, so offsets in the returned
                    ' string match the field offsets listed on the structure.
                    Return BENMGT.M_PLAN_CODE.HPStruct.ByteArrayToString(a)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & "BENMGT" & " and structure>" & "M_PLAN_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "BENMGT" & " and structure>" & "M_PLAN_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses record text into a new HPStruct. The text is padded and copied into unmanaged
            ''' ANSI memory, and PtrToStructure then reads the layout's 304 bytes from it. The
            ''' instance it is called on only supplies its type and size. Its own field values are
            ''' not used.
            ''' </summary>
            Friend Function FromString(str As String) As BENMGT.M_PLAN_CODE.HPStruct
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As IntPtr
                    ' A Nothing argument is passed through unpadded. A string longer than 304
                    ' characters is not cut by PadRight, but only its first 304 bytes are read
                    ' into the fields.
                    ptr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim result As New M_PLAN_CODE.HPStruct
                    ' PtrToStructure reads the full layout width from the copied buffer, so a shorter
                    ' str is first padded with spaces to 304 characters. StringToHGlobalAnsi
                    ' writes one byte per character plus a terminating zero.
                    result = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' The buffer is freed only after PtrToStructure has copied its bytes into
                    ' result's own arrays.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "BENMGT" & " and structure>" & "M_PLAN_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "BENMGT" & " and structure>" & "M_PLAN_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to the character Chr gives for it, producing one character per byte.
            ''' When the array is Nothing, it returns a blank record instead: as many spaces as the
            ''' HP layout is wide, which is 304.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim StructSize As Integer = Runtime.InteropServices.Marshal.SizeOf(BENMGT.M_PLAN_CODE.sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = StrDup(StructSize, Space(1))
                    Else
                        Dim sb As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            ' Chr returns the character for a byte value in the current ANSI code
                            ' page. Byte 65, for example, becomes "A".
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "BENMGT" & " and structure>" & "M_PLAN_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "BENMGT" & " and structure>" & "M_PLAN_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes with UTF-16 (Encoding.Unicode), two bytes per character, so "AB" becomes 65,
            ''' 0, 66, 0. The one-byte-per-character form read by ByteArrayToString and FromString
            ''' differs from this.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return System.Text.Encoding.Unicode.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "BENMGT" & " and structure>" & "M_PLAN_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & "BENMGT" & " and structure>" & "M_PLAN_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' These are the last layouts parsed by FromString. They are shared by every M_PLAN_CODE
        ''' value and overwritten on each call.
        ''' </summary>
        Private Shared sHPInt As M_PLAN_CODE.HPStruct
        Private Shared sQDBIInt As M_PLAN_CODE.QDBIStruct
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The three-byte district at offset 0 pushes BpcPlan to offset 3, one byte later than
            ''' in the HP layout.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
            Friend BpcDist() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BpcPlan() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend BpcName() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BpcNameAbbr() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend BpcPayeeName() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend BpcAddr1() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend BpcAddr2() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend BpcAddr3() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=18)>
            Friend BpcCity() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BpcState() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)>
            Friend BpcZipCode() As Char
            ''' <summary>
            ''' The eight-byte start and end dates sit at offsets 195 and 203.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BpcDateStart() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BpcDateEnd() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BpcSection125() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BpcPlanType() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BpcRfuFlag3() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BpcRfuFlag4() As Char
            ''' <summary>
            ''' The audit date, time and id are eight bytes each, at offsets 219, 227 and 235.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BpcAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BpcAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend BpcAuditId() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BpcDftLevel() As Char
            ''' <summary>
            ''' BpcVeNo follows BpcDftLevel directly at offset 247, because this layout has no
            ''' BpcVeDist field.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend BpcVeNo() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend BpcVdNo() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BpcBillingBasis() As Char
            ''' <summary>
            ''' The amounts are seven bytes each: BpcMinBenefit at 259, BpcMaxBenefit at 266 and
            ''' BpcIncrement at 275.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend BpcMinBenefit() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend BpcMaxBenefit() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend BpcMaxBenMulti() As Char
            ''' <summary>
            ''' BpcIncrement ends the layout at byte 282. No filler follows it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)>
            Friend BpcIncrement() As Char
            ''' <summary>
            ''' Works the same way as the HP AsString but over this layout, so the text it returns
            ''' is 282 characters wide.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim a(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        Runtime.InteropServices.Marshal.Copy(ptr, a, 0, size)
                    Finally
                        ' The buffer is released even when StructureToPtr or Copy throws.
                        Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return BENMGT.M_PLAN_CODE.QDBIStruct.ByteArrayToString(a)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & "BENMGT" & " and structure>" & "M_PLAN_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "BENMGT" & " and structure>" & "M_PLAN_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Parses record text into a new QDBIStruct, reading the 282-byte layout from a padded
            ''' ANSI copy of str. Only the caller's type and size are used, not its field values.
            ''' </summary>
            Friend Function FromString(str As String) As BENMGT.M_PLAN_CODE.QDBIStruct
                Try
                    Dim size As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As IntPtr
                    ' A Nothing argument is passed through unpadded. Text longer than 282
                    ' characters keeps its extra characters, but only the first 282 bytes are
                    ' marshalled into the fields.
                    ptr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim result As New M_PLAN_CODE.QDBIStruct
                    ' As in the HP layout, a shorter str is first padded with spaces to 282
                    ' characters. PtrToStructure reads that many bytes from the padded buffer.
                    result = DirectCast(Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    ' PtrToStructure has already copied the bytes into result, so freeing the
                    ' buffer here leaves result intact.
                    Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "BENMGT" & " and structure>" & "M_PLAN_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "BENMGT" & " and structure>" & "M_PLAN_CODE" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

End Class
