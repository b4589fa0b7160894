' Converts a request-node record between its field-by-field form and a fixed-width string in one
' of two layouts, chosen by a format code: "QDBI", or a default layout for every other code.
' AsString fills the sQDBIInt or sHPInt member field by field, padding each text value to its
' width, and asks that member for its string. FromString runs the same path backwards and builds a
' new M_REQ_NODE from the decoded fields. The two IMasterfileRetriever methods at the end only
' forward to these two. Every failure shows a message box and is then rethrown as an
' ApplicationException.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure M_REQ_NODE
        Implements TELTANORNetBase.IMasterfileRetriever


#Region "M_REQ_NODE attributes"



#End Region

        ''' <summary>
        ''' The format code is compared after Trim and UCase, so " qdbi " picks the QDBI branch, and
        ''' any other code, including an unknown one, falls to the default layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            ' MStr is set only at the end of a branch that finished without error, because every
            ' Catch rethrows, so the Return never sees it unset.
            Dim MStr As String


            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' In QDBI the DiNode field is 3 wide and goes through InflateString
                            ' with fill "0", while the default layout stores it as a plain 2-wide
                            ' string.
                            If Me.RqndDiNode IsNot Nothing Then .RqndDiNode = QSSHPNET.InflateString(Me.RqndDiNode.PadRight(3), 3, "0", False).ToCharArray Else .RqndDiNode = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                            ' PadRight only makes a value longer: with "NODE7" it gives the 5
                            ' characters plus 7 spaces, for 12. A value longer than 12 is passed
                            ' whole, and the width argument is left to the helper; Nothing is
                            ' replaced by 12 spaces.
                            If Me.RqndNode IsNot Nothing Then .RqndNode = QSSHPNET.VBStrToHPStr(Me.RqndNode.PadRight(12), 12).ToCharArray Else .RqndNode = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Me.RqndName IsNot Nothing Then .RqndName = QSSHPNET.VBStrToHPStr(Me.RqndName.PadRight(30), 30).ToCharArray Else .RqndName = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Me.RqndNameAbbr IsNot Nothing Then .RqndNameAbbr = QSSHPNET.VBStrToHPStr(Me.RqndNameAbbr.PadRight(8), 8).ToCharArray Else .RqndNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Me.RqndQueue IsNot Nothing Then .RqndQueue = QSSHPNET.VBStrToHPStr(Me.RqndQueue.PadRight(12), 12).ToCharArray Else .RqndQueue = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Me.RqndRule IsNot Nothing Then .RqndRule = QSSHPNET.VBStrToHPStr(Me.RqndRule.PadRight(12), 12).ToCharArray Else .RqndRule = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            ' The four flag fields on these lines are each one character wide, so
                            ' an empty string becomes a single space and Nothing becomes Space(1).
                            If Me.RqndUseInRoute IsNot Nothing Then .RqndUseInRoute = QSSHPNET.VBStrToHPStr(Me.RqndUseInRoute.PadRight(1), 1).ToCharArray Else .RqndUseInRoute = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If Me.RqndEvaluateRoute IsNot Nothing Then .RqndEvaluateRoute = QSSHPNET.VBStrToHPStr(Me.RqndEvaluateRoute.PadRight(1), 1).ToCharArray Else .RqndEvaluateRoute = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If Me.RqndPoAssign IsNot Nothing Then .RqndPoAssign = QSSHPNET.VBStrToHPStr(Me.RqndPoAssign.PadRight(1), 1).ToCharArray Else .RqndPoAssign = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If Me.RqndDefReferral IsNot Nothing Then .RqndDefReferral = QSSHPNET.VBStrToHPStr(Me.RqndDefReferral.PadRight(1), 1).ToCharArray Else .RqndDefReferral = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If Me.RqndFlagsRfu IsNot Nothing Then .RqndFlagsRfu = QSSHPNET.VBStrToHPStr(Me.RqndFlagsRfu.PadRight(6), 6).ToCharArray Else .RqndFlagsRfu = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                            If Me.RqndRfu IsNot Nothing Then .RqndRfu = QSSHPNET.VBStrToHPStr(Me.RqndRfu.PadRight(50), 50).ToCharArray Else .RqndRfu = QSSHPNET.VBStrToHPStr(Space(50), 50).ToCharArray
                            ' Audit date and time have no Nothing check. In QDBI they are written
                            ' as unsigned numbers, the time with 8 digits and 0 decimals; the
                            ' default layout uses COMP instead.
                            .RqndAuditDate = QSSHPNET.VBDateToHPUnsignedNum(RqndAuditDate).ToCharArray
                            .RqndAuditTime = QSSHPNET.VarToHPUnsignedNum(RqndAuditTime, 8, 0).ToCharArray
                            ' The audit id is 8 wide in QDBI and 4 wide in the default layout, so
                            ' the same value can be cut off in one layout and not in the other.
                            If Me.RqndAuditId IsNot Nothing Then .RqndAuditId = QSSHPNET.VBStrToHPStr(Me.RqndAuditId.PadRight(8), 8).ToCharArray Else .RqndAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray


                            ' The string comes from the member just filled, so the fields set
                            ' above stay in sQDBIInt after the call.
                            MStr = sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        ' The same text goes to a modal message box and then into a new
                        ' ApplicationException. The original exception is copied in only as its
                        ' message and stack trace, not as an inner exception.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                ' This branch also serves an empty or misspelled format code, not just an explicit
                ' HP one.
                Case Else 'This is the default

                    Try
                        With sHPInt
                            ' This branch writes DiQueue and DiRule, which the QDBI branch never
                            ' sets, and gives all three Di fields a width of 2.
                            If Me.RqndDiNode IsNot Nothing Then .RqndDiNode = QSSHPNET.VBStrToHPStr(Me.RqndDiNode.PadRight(2), 2).ToCharArray Else .RqndDiNode = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Me.RqndNode IsNot Nothing Then .RqndNode = QSSHPNET.VBStrToHPStr(Me.RqndNode.PadRight(12), 12).ToCharArray Else .RqndNode = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Me.RqndName IsNot Nothing Then .RqndName = QSSHPNET.VBStrToHPStr(Me.RqndName.PadRight(30), 30).ToCharArray Else .RqndName = QSSHPNET.VBStrToHPStr(Space(30), 30).ToCharArray
                            If Me.RqndNameAbbr IsNot Nothing Then .RqndNameAbbr = QSSHPNET.VBStrToHPStr(Me.RqndNameAbbr.PadRight(8), 8).ToCharArray Else .RqndNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8).ToCharArray
                            If Me.RqndDiQueue IsNot Nothing Then .RqndDiQueue = QSSHPNET.VBStrToHPStr(Me.RqndDiQueue.PadRight(2), 2).ToCharArray Else .RqndDiQueue = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Me.RqndQueue IsNot Nothing Then .RqndQueue = QSSHPNET.VBStrToHPStr(Me.RqndQueue.PadRight(12), 12).ToCharArray Else .RqndQueue = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Me.RqndDiRule IsNot Nothing Then .RqndDiRule = QSSHPNET.VBStrToHPStr(Me.RqndDiRule.PadRight(2), 2).ToCharArray Else .RqndDiRule = QSSHPNET.VBStrToHPStr(Space(2), 2).ToCharArray
                            If Me.RqndRule IsNot Nothing Then .RqndRule = QSSHPNET.VBStrToHPStr(Me.RqndRule.PadRight(12), 12).ToCharArray Else .RqndRule = QSSHPNET.VBStrToHPStr(Space(12), 12).ToCharArray
                            If Me.RqndUseInRoute IsNot Nothing Then .RqndUseInRoute = QSSHPNET.VBStrToHPStr(Me.RqndUseInRoute.PadRight(1), 1).ToCharArray Else .RqndUseInRoute = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If Me.RqndEvaluateRoute IsNot Nothing Then .RqndEvaluateRoute = QSSHPNET.VBStrToHPStr(Me.RqndEvaluateRoute.PadRight(1), 1).ToCharArray Else .RqndEvaluateRoute = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If Me.RqndPoAssign IsNot Nothing Then .RqndPoAssign = QSSHPNET.VBStrToHPStr(Me.RqndPoAssign.PadRight(1), 1).ToCharArray Else .RqndPoAssign = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If Me.RqndDefReferral IsNot Nothing Then .RqndDefReferral = QSSHPNET.VBStrToHPStr(Me.RqndDefReferral.PadRight(1), 1).ToCharArray Else .RqndDefReferral = QSSHPNET.VBStrToHPStr(Space(1), 1).ToCharArray
                            If Me.RqndFlagsRfu IsNot Nothing Then .RqndFlagsRfu = QSSHPNET.VBStrToHPStr(Me.RqndFlagsRfu.PadRight(6), 6).ToCharArray Else .RqndFlagsRfu = QSSHPNET.VBStrToHPStr(Space(6), 6).ToCharArray
                            If Me.RqndRfu IsNot Nothing Then .RqndRfu = QSSHPNET.VBStrToHPStr(Me.RqndRfu.PadRight(50), 50).ToCharArray Else .RqndRfu = QSSHPNET.VBStrToHPStr(Space(50), 50).ToCharArray
                            ' VBDateToCOMP and VarToCOMP give the values that fill the 4-character
                            ' RqndAuditDate and RqndAuditTime arrays of HPStruct.
                            .RqndAuditDate = QSSHPNET.VBDateToCOMP(RqndAuditDate).ToCharArray
                            .RqndAuditTime = QSSHPNET.VarToCOMP(RqndAuditTime, 8, 0).ToCharArray
                            ' PadRight(4) here matches the SizeConst of 4 on RqndAuditId in
                            ' HPStruct.
                            If Me.RqndAuditId IsNot Nothing Then .RqndAuditId = QSSHPNET.VBStrToHPStr(Me.RqndAuditId.PadRight(4), 4).ToCharArray Else .RqndAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4).ToCharArray


                            ' HPStruct.AsString marshals these arrays into one byte block, so
                            ' their order in HPStruct decides the order in the output string.
                            MStr = sHPInt.AsString
                        End With

                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select


            Return MStr

        End Function


        ''' <summary>
        ''' This instance method does not return itself. It decodes str into a new M_REQ_NODE, and
        ''' along the way it overwrites this instance's sQDBIInt or sHPInt member with the parsed
        ''' layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_REQ_NODE
            Dim retStruct As M_REQ_NODE

            Try

                ' The result starts from the one-argument constructor called with Nothing; each
                ' branch then assigns all 17 fields listed.
                retStruct = New M_REQ_NODE(Nothing)

                ' The format code is matched the same way as in AsString, so a string written with
                ' one code should be read back with the same code.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The member's own FromString parses the raw string; the lines after it
                        ' convert each character field back into a VB value.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DeflateString takes the 3-wide QDBI field down to width 2 with fill "0",
                        ' the counterpart of InflateString in AsString.
                        retStruct.RqndDiNode = QSSHPNET.DeflateString(sQDBIInt.RqndDiNode, 2, "0", True)
                        retStruct.RqndNode = QSSHPNET.HPStrToVBStr(sQDBIInt.RqndNode)
                        retStruct.RqndName = QSSHPNET.HPStrToVBStr(sQDBIInt.RqndName)
                        retStruct.RqndNameAbbr = QSSHPNET.HPStrToVBStr(sQDBIInt.RqndNameAbbr)
                        ' DiQueue and DiRule are both read from sQDBIInt.RqndDiNode, so after a
                        ' QDBI read they hold the same value as RqndDiNode.
                        retStruct.RqndDiQueue = QSSHPNET.DeflateString(sQDBIInt.RqndDiNode, 2, "0", True)
                        retStruct.RqndQueue = QSSHPNET.HPStrToVBStr(sQDBIInt.RqndQueue)
                        retStruct.RqndDiRule = QSSHPNET.DeflateString(sQDBIInt.RqndDiNode, 2, "0", True)
                        retStruct.RqndRule = QSSHPNET.HPStrToVBStr(sQDBIInt.RqndRule)
                        retStruct.RqndUseInRoute = QSSHPNET.HPStrToVBStr(sQDBIInt.RqndUseInRoute)
                        retStruct.RqndEvaluateRoute = QSSHPNET.HPStrToVBStr(sQDBIInt.RqndEvaluateRoute)
                        retStruct.RqndPoAssign = QSSHPNET.HPStrToVBStr(sQDBIInt.RqndPoAssign)
                        retStruct.RqndDefReferral = QSSHPNET.HPStrToVBStr(sQDBIInt.RqndDefReferral)
                        retStruct.RqndFlagsRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.RqndFlagsRfu)
                        retStruct.RqndRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.RqndRfu)
                        ' Unsigned-number fields are turned back into a date and a plain value
                        ' with 0 decimals, the counterpart of the QDBI encoding in AsString.
                        retStruct.RqndAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.RqndAuditDate)
                        retStruct.RqndAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.RqndAuditTime, 0)
                        retStruct.RqndAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.RqndAuditId)
                    Case Else
                        ' In the default layout each field, including the three Di fields, is read
                        ' back as a plain string by HPStrToVBStr.
                        sHPInt = sHPInt.FromString(str)

                        retStruct.RqndDiNode = QSSHPNET.HPStrToVBStr(sHPInt.RqndDiNode)
                        retStruct.RqndNode = QSSHPNET.HPStrToVBStr(sHPInt.RqndNode)
                        retStruct.RqndName = QSSHPNET.HPStrToVBStr(sHPInt.RqndName)
                        retStruct.RqndNameAbbr = QSSHPNET.HPStrToVBStr(sHPInt.RqndNameAbbr)
                        retStruct.RqndDiQueue = QSSHPNET.HPStrToVBStr(sHPInt.RqndDiQueue)
                        retStruct.RqndQueue = QSSHPNET.HPStrToVBStr(sHPInt.RqndQueue)
                        retStruct.RqndDiRule = QSSHPNET.HPStrToVBStr(sHPInt.RqndDiRule)
                        retStruct.RqndRule = QSSHPNET.HPStrToVBStr(sHPInt.RqndRule)
                        retStruct.RqndUseInRoute = QSSHPNET.HPStrToVBStr(sHPInt.RqndUseInRoute)
                        retStruct.RqndEvaluateRoute = QSSHPNET.HPStrToVBStr(sHPInt.RqndEvaluateRoute)
                        retStruct.RqndPoAssign = QSSHPNET.HPStrToVBStr(sHPInt.RqndPoAssign)
                        retStruct.RqndDefReferral = QSSHPNET.HPStrToVBStr(sHPInt.RqndDefReferral)
                        retStruct.RqndFlagsRfu = QSSHPNET.HPStrToVBStr(sHPInt.RqndFlagsRfu)
                        retStruct.RqndRfu = QSSHPNET.HPStrToVBStr(sHPInt.RqndRfu)
                        ' COMPToVBDate and COMPToVar undo the COMP encoding that AsString used for
                        ' the two audit fields.
                        retStruct.RqndAuditDate = QSSHPNET.COMPToVBDate(sHPInt.RqndAuditDate)
                        retStruct.RqndAuditTime = QSSHPNET.COMPToVar(sHPInt.RqndAuditTime, 0)
                        retStruct.RqndAuditId = QSSHPNET.HPStrToVBStr(sHPInt.RqndAuditId)
                End Select
                ' The struct is returned by value, so later changes to the result do not touch
                ' this instance.
                Return retStruct

            Catch ex As Exception
                ' Parse failures get the same report as in AsString: a message box first, then an
                ' ApplicationException carrying the message text.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try


        End Function

        ''' <summary>
        ''' It serializes this instance; the obj argument is not read.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The returned M_REQ_NODE is boxed as the interface type, so callers must cast it back to
        ''' reach its fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


        Partial Private Structure HPStruct

            ''' <summary>
            ''' Each SizeConst fixes how many characters a field takes when marshalled. Across the
            ''' 17 fields they add up to 152: 2+12+30+8+2+12+2+12+1+1+1+1+6+50+4+4+4.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RqndDiNode() As Char          'System.Char Q2;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend RqndNode() As Char            'System.Char Q12;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend RqndName() As Char            'System.Char Q30;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend RqndNameAbbr() As Char          'System.Char Q8;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RqndDiQueue() As Char         'System.Char Q2;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend RqndQueue() As Char           'System.Char Q12;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RqndDiRule() As Char          'System.Char Q2;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend RqndRule() As Char          'System.Char Q12;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend RqndUseInRoute() As Char      'System.Char Q1;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend RqndEvaluateRoute() As Char      'System.Char Q1;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend RqndPoAssign() As Char      'System.Char Q1;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend RqndDefReferral() As Char      'System.Char Q1;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend RqndFlagsRfu() As Char      'System.Char Q6;   
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend RqndRfu() As Char      'System.Char Q50;   
            ''' <summary>
            ''' The trailing comment says Int32, but the field is declared as 4 characters; it holds
            ''' the COMP text from VBDateToCOMP, not a .NET integer.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RqndAuditDate() As Char      'System.Int32 Q1;   
            ''' <summary>
            ''' Also 4 characters, filled from VarToCOMP with 8 digits and 0 decimals in
            ''' M_REQ_NODE.AsString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RqndAuditTime() As Char          'System.Int32 Q1;   
            ''' <summary>
            ''' The 4-character width matches PadRight(4) in the default branch of
            ''' M_REQ_NODE.AsString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RqndAuditId() As Char      'System.Char Q4;   


            Friend Function AsString() As String
                Try

                    ' Marshal.SizeOf measures the unmanaged layout from the SizeConst attributes,
                    ' not from the current array lengths.
                    Dim lenCallStack As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The array is sized from the same SizeOf value, so the Copy below fills it
                    ' exactly with no bytes to spare.
                    Dim arrbCallStack(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrCallStack As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lenCallStack)
                    ' The fields are marshalled into unmanaged memory and then copied back into a
                    ' byte array. The buffer is freed in the Finally after Copy has read it, or
                    ' when either call throws.
                    Try
                        ' StructureToPtr lays the arrays out in declaration order in the unmanaged
                        ' block.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptrCallStack, True)
                        ' Copy brings the whole block, lenCallStack bytes, back into managed
                        ' memory before the Finally frees it.
                        System.Runtime.InteropServices.Marshal.Copy(ptrCallStack, arrbCallStack, 0, lenCallStack)
                    Finally
                        ' FreeHGlobal runs whether or not either call above throws, so the
                        ' AllocHGlobal block is released on every path.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrCallStack)
                    End Try

                    ' ByteArrayToString turns the copied bytes into the string that
                    ' M_REQ_NODE.AsString returns as MStr.
                    Return ByteArrayToString(arrbCallStack)

                Catch ex As Exception
                    ' A marshalling failure is reported here first, and the ApplicationException
                    ' is then caught again by the Catch in M_REQ_NODE.AsString, which shows a
                    ' second message box and wraps it once more.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function



        End Structure


    End Structure

End Class
