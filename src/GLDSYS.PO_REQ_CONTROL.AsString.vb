' Converts a PO_REQ_CONTROL record between its public VB fields and a fixed-width string, using
' one of two layouts chosen by a format name: "QDBI", or the HP layout for any other name.
' AsString fills the sQDBIInt or sHPInt member field by field with padded text and converted
' dates, then has that member render itself as a string. FromString runs the other way: it parses
' the string into the same member and converts each char array back into a VB string or Date on a
' new record. The HP member builds its string by marshalling itself to unmanaged memory and
' copying the bytes out. ObjectToString and StringToObject expose this pair through
' IMasterfileRetriever.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS

    Partial Public Structure PO_REQ_CONTROL
        Implements IMasterfileRetriever
        ''' <summary>
        ''' String fields may be Nothing. AsString writes Nothing exactly as it writes an empty
        ''' string, as blanks of the field's width, so the two cannot be told apart after a round
        ''' trip.
        ''' </summary>
        Public RefDist As String ' char[2]		Reference Distribution
        Public PrRefYear As String ' char[2]		PR Reference Year
        Public PrNo As String ' char[6]		PR Number
        Public Zero As String ' char[2]		Zero
        Public PoRefDist As String ' char[2]		PO Reference Distribution
        Public PoRefYear As String ' char[2]		PO Reference Year
        Public PoNo As String ' char[6]		PO Number
        ''' <summary>
        ''' Date is a value type, so the date fields are never Nothing and AsString converts them
        ''' without a null check. A date that was never set holds Date's default value and is
        ''' converted as that value.
        ''' </summary>
        Public BoardDate As Date ' FDP-4 Bytes	Latest Budget Execution Board Approval Date
        Public BoardAgenda As String ' char[8]		Latest Budget Execution Board Approval Agenda Number
        Public BoardWho As String ' char[8]		Latest Budget Execution Board Approval Who
        Public FinAppDate As Date ' FDP-4 Bytes	Latest Finance Approved Date
        Public FinAppReason As String ' char[30]		Latest Finance Approved Reason
        Public FinAppWho As String ' char[8]		Latest Finance Approved Who
        Public HeldUnapprovedDate As Date ' FDP-4 Bytes	Latest Held Unapproved Date
        Public HeldUnapprovedReason As String ' char[30]		Latest Held Unapproved Reason
        Public HeldUnapprovedWho As String ' char[8]		Latest Held Unapproved Who
        Public ReAppDate As Date ' FDP-4 Bytes	Latest Re-Application Date
        Public ReAppReason As String ' char[30]		Latest Re-Application Reason
        Public ReAppWho As String ' char[8]		Latest Re-Application Who
        Public Rfu As String ' char[50]	Reserved for future use

        ''' <summary>
        ''' Returns the record as one string in the layout named by DataFormatString. Each branch
        ''' writes its member's char arrays before calling that member's own AsString, so every
        ''' array that member renders must be assigned first.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' The match ignores case and surrounding spaces, so " qdbi " selects QDBI. Any other
            ' value, including an empty string or Nothing, falls through to the HP layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    With sQDBIInt
                        ' The QDBI layout gives the distribution three characters, not two. The
                        ' value is padded to 3 and then widened by InflateString with "0" as the
                        ' fill. FromString narrows it back with DeflateString to width 2.
                        If RefDist IsNot Nothing Then .RefDist = CType(InflateString(RefDist.PadRight(3), 3, "0", False), Char()) Else .RefDist = CType(InflateString(Space(3), 3, "0", False), Char())
                        ' The year is padded to four characters before VBStrToQDBIYear applies the
                        ' "XXXX" pattern. For example, "07" becomes "07" followed by two spaces.
                        ' FromString reverses this with the two-character "XX" pattern.
                        If PrRefYear IsNot Nothing Then .PrRefYear = CType(VBStrToQDBIYear(PrRefYear.PadRight(4), "XXXX"), Char()) Else .PrRefYear = CType(VBStrToQDBIYear(Space(4), "XXXX"), Char())
                        ' PadRight only lengthens a string; it never cuts one. "123" becomes "123"
                        ' plus three spaces, and Nothing takes the Space(6) path, giving the same
                        ' six blanks as "".
                        If PrNo IsNot Nothing Then .PrNo = CType(VBStrToHPStr(PrNo.PadRight(6), 6), Char()) Else .PrNo = CType(VBStrToHPStr(Space(6), 6), Char())
                        ' In the QDBI layout a date is stored through VBDateToHPUnsignedNum. In
                        ' the HP layout the same date goes through VBDateToCOMP, so the two
                        ' layouts encode dates differently.
                        .BoardDate = CType(VBDateToHPUnsignedNum(BoardDate), Char())
                        If BoardAgenda IsNot Nothing Then .BoardAgenda = CType(VBStrToHPStr(BoardAgenda.PadRight(8), 8), Char()) Else .BoardAgenda = CType(VBStrToHPStr(Space(8), 8), Char())
                        If BoardWho IsNot Nothing Then .BoardWho = CType(VBStrToHPStr(BoardWho.PadRight(8), 8), Char()) Else .BoardWho = CType(VBStrToHPStr(Space(8), 8), Char())
                        .FinAppDate = CType(VBDateToHPUnsignedNum(FinAppDate), Char())
                        If FinAppReason IsNot Nothing Then .FinAppReason = CType(VBStrToHPStr(FinAppReason.PadRight(30), 30), Char()) Else .FinAppReason = CType(VBStrToHPStr(Space(30), 30), Char())
                        If FinAppWho IsNot Nothing Then .FinAppWho = CType(VBStrToHPStr(FinAppWho.PadRight(8), 8), Char()) Else .FinAppWho = CType(VBStrToHPStr(Space(8), 8), Char())
                        .HeldUnapprovedDate = CType(VBDateToHPUnsignedNum(HeldUnapprovedDate), Char())
                        If HeldUnapprovedReason IsNot Nothing Then .HeldUnapprovedReason = CType(VBStrToHPStr(HeldUnapprovedReason.PadRight(30), 30), Char()) Else .HeldUnapprovedReason = CType(VBStrToHPStr(Space(30), 30), Char())
                        If HeldUnapprovedWho IsNot Nothing Then .HeldUnapprovedWho = CType(VBStrToHPStr(HeldUnapprovedWho.PadRight(8), 8), Char()) Else .HeldUnapprovedWho = CType(VBStrToHPStr(Space(8), 8), Char())
                        .ReAppDate = CType(VBDateToHPUnsignedNum(ReAppDate), Char())
                        If ReAppReason IsNot Nothing Then .ReAppReason = CType(VBStrToHPStr(ReAppReason.PadRight(30), 30), Char()) Else .ReAppReason = CType(VBStrToHPStr(Space(30), 30), Char())
                        If ReAppWho IsNot Nothing Then .ReAppWho = CType(VBStrToHPStr(ReAppWho.PadRight(8), 8), Char()) Else .ReAppWho = CType(VBStrToHPStr(Space(8), 8), Char())
                    End With
                    ' The string comes from the QDBI member's own AsString, which sees only the
                    ' fields assigned above.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    ' A message box is shown first, and it blocks until someone dismisses it. The
                    ' code then throws.
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new ApplicationException carries only the original message and stack
                    ' trace as text. The original exception is not attached as InnerException, so
                    ' callers can catch ApplicationException but cannot get the original exception
                    ' type.
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP branch assigns all twenty HPStruct arrays, in declaration order. Each
                    ' array is built at the width that its SizeConst declares below.
                    With sHPInt
                        If RefDist IsNot Nothing Then .RefDist = CType(VBStrToHPStr(RefDist.PadRight(2), 2), Char()) Else .RefDist = CType(VBStrToHPStr(Space(2), 2), Char())
                        If PrRefYear IsNot Nothing Then .PrRefYear = CType(VBStrToHPStr(PrRefYear.PadRight(2), 2), Char()) Else .PrRefYear = CType(VBStrToHPStr(Space(2), 2), Char())
                        If PrNo IsNot Nothing Then .PrNo = CType(VBStrToHPStr(PrNo.PadRight(6), 6), Char()) Else .PrNo = CType(VBStrToHPStr(Space(6), 6), Char())
                        ' Zero is handled like any other text field: it is padded to 2 and
                        ' converted. No value is forced into it here.
                        If Zero IsNot Nothing Then .Zero = CType(VBStrToHPStr(Zero.PadRight(2), 2), Char()) Else .Zero = CType(VBStrToHPStr(Space(2), 2), Char())
                        If PoRefDist IsNot Nothing Then .PoRefDist = CType(VBStrToHPStr(PoRefDist.PadRight(2), 2), Char()) Else .PoRefDist = CType(VBStrToHPStr(Space(2), 2), Char())
                        If PoRefYear IsNot Nothing Then .PoRefYear = CType(VBStrToHPStr(PoRefYear.PadRight(2), 2), Char()) Else .PoRefYear = CType(VBStrToHPStr(Space(2), 2), Char())
                        If PoNo IsNot Nothing Then .PoNo = CType(VBStrToHPStr(PoNo.PadRight(6), 6), Char()) Else .PoNo = CType(VBStrToHPStr(Space(6), 6), Char())
                        ' VBDateToCOMP turns the date into the four-character form that the
                        ' HPStruct date slots hold (SizeConst 4).
                        .BoardDate = CType(VBDateToCOMP(BoardDate), Char())
                        If BoardAgenda IsNot Nothing Then .BoardAgenda = CType(VBStrToHPStr(BoardAgenda.PadRight(8), 8), Char()) Else .BoardAgenda = CType(VBStrToHPStr(Space(8), 8), Char())
                        If BoardWho IsNot Nothing Then .BoardWho = CType(VBStrToHPStr(BoardWho.PadRight(8), 8), Char()) Else .BoardWho = CType(VBStrToHPStr(Space(8), 8), Char())
                        .FinAppDate = CType(VBDateToCOMP(FinAppDate), Char())
                        If FinAppReason IsNot Nothing Then .FinAppReason = CType(VBStrToHPStr(FinAppReason.PadRight(30), 30), Char()) Else .FinAppReason = CType(VBStrToHPStr(Space(30), 30), Char())
                        If FinAppWho IsNot Nothing Then .FinAppWho = CType(VBStrToHPStr(FinAppWho.PadRight(8), 8), Char()) Else .FinAppWho = CType(VBStrToHPStr(Space(8), 8), Char())
                        .HeldUnapprovedDate = CType(VBDateToCOMP(HeldUnapprovedDate), Char())
                        If HeldUnapprovedReason IsNot Nothing Then .HeldUnapprovedReason = CType(VBStrToHPStr(HeldUnapprovedReason.PadRight(30), 30), Char()) Else .HeldUnapprovedReason = CType(VBStrToHPStr(Space(30), 30), Char())
                        If HeldUnapprovedWho IsNot Nothing Then .HeldUnapprovedWho = CType(VBStrToHPStr(HeldUnapprovedWho.PadRight(8), 8), Char()) Else .HeldUnapprovedWho = CType(VBStrToHPStr(Space(8), 8), Char())
                        .ReAppDate = CType(VBDateToCOMP(ReAppDate), Char())
                        If ReAppReason IsNot Nothing Then .ReAppReason = CType(VBStrToHPStr(ReAppReason.PadRight(30), 30), Char()) Else .ReAppReason = CType(VBStrToHPStr(Space(30), 30), Char())
                        If ReAppWho IsNot Nothing Then .ReAppWho = CType(VBStrToHPStr(ReAppWho.PadRight(8), 8), Char()) Else .ReAppWho = CType(VBStrToHPStr(Space(8), 8), Char())
                        ' Rfu gets the widest slot, 50 characters. Like the other text fields,
                        ' Nothing becomes blanks here.
                        If Rfu IsNot Nothing Then .Rfu = CType(VBStrToHPStr(Rfu.PadRight(50), 50), Char()) Else .Rfu = CType(VBStrToHPStr(Space(50), 50), Char())
                    End With
                    ' HPStruct.AsString marshals the filled structure and returns its bytes as a
                    ' string.
                    Return sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Parses str in the layout named by DataFormatString, using the same case- and
        ''' space-insensitive match as AsString. It returns a new record rather than changing this
        ''' one's public fields. It does overwrite this instance's sQDBIInt or sHPInt member as a
        ''' side effect.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PO_REQ_CONTROL
            Try
                ' The new record starts with every string Nothing and every Date at its default.
                ' Any field a branch does not assign keeps that value.
                Dim tInt As New PO_REQ_CONTROL
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    ' The parsed QDBI structure replaces the stored member. Each field below is
                    ' read back from it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' This undoes the three-character widening from AsString: DeflateString brings
                    ' the distribution back to two characters, using "0" as the fill.
                    tInt.RefDist = DeflateString(New String(sQDBIInt.RefDist), 2, "0")
                    ' The "XX" pattern converts the four-character QDBI year back into the
                    ' two-character VB form.
                    tInt.PrRefYear = QDBIYearToVBStr(New String(sQDBIInt.PrRefYear), "XX")
                    tInt.PrNo = HPStrToVBStr(New String(sQDBIInt.PrNo))
                    tInt.PoRefDist = DeflateString(New String(sQDBIInt.RefDist), 2, "0")
                    tInt.PoRefYear = QDBIYearToVBStr(New String(sQDBIInt.PrRefYear), "XX")
                    tInt.PoNo = HPStrToVBStr(New String(sQDBIInt.PrNo))
                    ' HPUnsignedNumToVBDate reverses VBDateToHPUnsignedNum from the QDBI branch of
                    ' AsString.
                    tInt.BoardDate = HPUnsignedNumToVBDate(New String(sQDBIInt.BoardDate))
                    tInt.BoardAgenda = HPStrToVBStr(New String(sQDBIInt.BoardAgenda))
                    tInt.BoardWho = HPStrToVBStr(New String(sQDBIInt.BoardWho))
                    tInt.FinAppDate = HPUnsignedNumToVBDate(New String(sQDBIInt.FinAppDate))
                    tInt.FinAppReason = HPStrToVBStr(New String(sQDBIInt.FinAppReason))
                    tInt.FinAppWho = HPStrToVBStr(New String(sQDBIInt.FinAppWho))
                    tInt.HeldUnapprovedDate = HPUnsignedNumToVBDate(New String(sQDBIInt.HeldUnapprovedDate))
                    tInt.HeldUnapprovedReason = HPStrToVBStr(New String(sQDBIInt.HeldUnapprovedReason))
                    tInt.HeldUnapprovedWho = HPStrToVBStr(New String(sQDBIInt.HeldUnapprovedWho))
                    tInt.ReAppDate = HPUnsignedNumToVBDate(New String(sQDBIInt.ReAppDate))
                    tInt.ReAppReason = HPStrToVBStr(New String(sQDBIInt.ReAppReason))
                    tInt.ReAppWho = HPStrToVBStr(New String(sQDBIInt.ReAppWho))
                Else
                    ' In HP mode, str is parsed into sHPInt, replacing whatever an earlier
                    ' AsString or FromString left there.
                    sHPInt = sHPInt.FromString(str)
                    ' HPStrToVBStr turns each fixed-width char array back into a VB string. It is
                    ' the counterpart of VBStrToHPStr in AsString.
                    tInt.RefDist = HPStrToVBStr(New String(sHPInt.RefDist))
                    tInt.PrRefYear = HPStrToVBStr(New String(sHPInt.PrRefYear))
                    tInt.PrNo = HPStrToVBStr(New String(sHPInt.PrNo))
                    tInt.Zero = HPStrToVBStr(New String(sHPInt.Zero))
                    tInt.PoRefDist = HPStrToVBStr(New String(sHPInt.PoRefDist))
                    tInt.PoRefYear = HPStrToVBStr(New String(sHPInt.PoRefYear))
                    tInt.PoNo = HPStrToVBStr(New String(sHPInt.PoNo))
                    ' COMPToVBDate reverses VBDateToCOMP. HP dates therefore round-trip only
                    ' through this pair, not through the QDBI date functions.
                    tInt.BoardDate = COMPToVBDate(New String(sHPInt.BoardDate))
                    tInt.BoardAgenda = HPStrToVBStr(New String(sHPInt.BoardAgenda))
                    tInt.BoardWho = HPStrToVBStr(New String(sHPInt.BoardWho))
                    tInt.FinAppDate = COMPToVBDate(New String(sHPInt.FinAppDate))
                    tInt.FinAppReason = HPStrToVBStr(New String(sHPInt.FinAppReason))
                    tInt.FinAppWho = HPStrToVBStr(New String(sHPInt.FinAppWho))
                    tInt.HeldUnapprovedDate = COMPToVBDate(New String(sHPInt.HeldUnapprovedDate))
                    tInt.HeldUnapprovedReason = HPStrToVBStr(New String(sHPInt.HeldUnapprovedReason))
                    tInt.HeldUnapprovedWho = HPStrToVBStr(New String(sHPInt.HeldUnapprovedWho))
                    tInt.ReAppDate = COMPToVBDate(New String(sHPInt.ReAppDate))
                    tInt.ReAppReason = HPStrToVBStr(New String(sHPInt.ReAppReason))
                    tInt.ReAppWho = HPStrToVBStr(New String(sHPInt.ReAppWho))
                    ' Rfu is the last of the twenty fields, so every HPStruct slot is read back.
                    tInt.Rfu = HPStrToVBStr(New String(sHPInt.Rfu))
                End If
                ' The result is returned by value, as a fresh structure.
                Return tInt
            Catch ex As Exception
                ' This uses the same show-then-rethrow handling as AsString, with "FromString" in
                ' the message text.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Delegates to AsString on this instance, so the string reflects the fields of the record
        ''' the call is made on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Delegates to FromString. The returned structure is boxed as IMasterfileRetriever, so
        ''' callers must cast it back to PO_REQ_CONTROL to read its fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#Region " HP Size Structure & functions "

        ' Small Strings stored in Big Strings for better RDBMS performance with small text strings
        ' and, they are converted to/from Rich VB Strings on entry/exit.

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Each array's SizeConst fixes its slot width in the marshalled record. Fields lie in
            ''' declaration order, one after another, and the twenty widths add up to 218 char
            ''' slots. Reordering fields or changing any SizeConst changes the string layout that
            ''' FromString must parse.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDist() As Char ' char[2]		Reference Distribution
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PrRefYear() As Char ' char[2]		PR Reference Year
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PrNo() As Char ' char[6]		PR Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Zero() As Char ' char[2]		Zero
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PoRefDist() As Char ' char[2]		PO Reference Distribution
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PoRefYear() As Char ' char[2]		PO Reference Year
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PoNo() As Char ' char[6]		PO Number
            ''' <summary>
            ''' The date slots are four characters wide, matching the width that VBDateToCOMP
            ''' produces and COMPToVBDate reads.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BoardDate() As Char ' FDP-4 Bytes	Latest Budget Execution Board Approval Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BoardAgenda() As Char ' char[8]		Latest Budget Execution Board Approval Agenda Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BoardWho() As Char ' char[8]		Latest Budget Execution Board Approval Who
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend FinAppDate() As Char ' FDP-4 Bytes	Latest Finance Approved Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend FinAppReason() As Char ' char[30]		Latest Finance Approved Reason
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FinAppWho() As Char ' char[8]		Latest Finance Approved Who
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend HeldUnapprovedDate() As Char ' FDP-4 Bytes	Latest Held Unapproved Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend HeldUnapprovedReason() As Char ' char[30]		Latest Held Unapproved Reason
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend HeldUnapprovedWho() As Char ' char[8]		Latest Held Unapproved Who
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ReAppDate() As Char ' FDP-4 Bytes	Latest Re-Application Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend ReAppReason() As Char ' char[30]		Latest Re-Application Reason
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ReAppWho() As Char ' char[8]		Latest Re-Application Who
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Rfu() As Char ' char[50]	Reserved for future use

            ''' <summary>
            ''' Renders the structure as a string. It marshals a copy of itself into a freshly
            ''' allocated unmanaged block, copies that block into a managed byte array, and converts
            ''' the bytes to a string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf uses the MarshalAs sizes, so the buffer length depends only
                    ' on the declared layout, not on the current contents of the arrays.
                    Dim tMySize As Integer = Marshal.SizeOf(Me)
                    ' The upper bound is size minus one, so the array holds exactly tMySize bytes,
                    ' one for each unmanaged byte that is copied.
                    Dim tIntBuf(Marshal.SizeOf(Me) - 1) As Byte
                    ' AllocHGlobal returns unmanaged memory that the garbage collector does not
                    ' free; the Finally block below releases it.
                    Dim tMyPtr As IntPtr = Marshal.AllocHGlobal(tMySize)
                    Try
                        ' This writes the field values into the unmanaged block in the marshalled
                        ' layout. It must run before Marshal.Copy, which reads the block.
                        Marshal.StructureToPtr(Me, tMyPtr, True)
                        Marshal.Copy(tMyPtr, tIntBuf, 0, tMySize)
                        ' The Finally frees the unmanaged block after Marshal.Copy has copied its
                        ' bytes into tIntBuf, and also when marshalling throws. The conversion below
                        ' works only on that managed copy.
                    Finally
                        Marshal.FreeHGlobal(tMyPtr)
                    End Try
                    ' ByteArrayToString works only on the managed copy, because the unmanaged
                    ' block has already been freed.
                    Return ByteArrayToString(tIntBuf)
                Catch ex As Exception
                    ' Errors raised while sizing, marshalling or converting end up here. They are
                    ' reported as "Internal AsString" to tell them apart from failures in the
                    ' outer AsString.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region

#Region " QDBI Size Structure & functions "

#End Region

    End Structure

End Class
